Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents WebBrowserCtrl1 As TZWebBrowserCtrl.WebBrowserCtrl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.WebBrowserCtrl1 = New TZWebBrowserCtrl.WebBrowserCtrl
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem4})
        Me.MenuItem1.Text = "File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "Show Form"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "MsgBox"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "Close"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6, Me.MenuItem7})
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "ShowForm"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "MsgBox"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "Close"
        '
        'WebBrowserCtrl1
        '
        Me.WebBrowserCtrl1.ACTIVATE_CLIENTHIT_ONLY = False
        Me.WebBrowserCtrl1.BrowserAddressBar = True
        Me.WebBrowserCtrl1.BrowserFullScreen = False
        Me.WebBrowserCtrl1.BrowserMenuBar = True
        Me.WebBrowserCtrl1.BrowserOffline = False
        Me.WebBrowserCtrl1.BrowserRegisterAsBrowser = False
        Me.WebBrowserCtrl1.BrowserRegisterAsDropTarget = True
        Me.WebBrowserCtrl1.BrowserSlient = False
        Me.WebBrowserCtrl1.BrowserStatusBar = True
        Me.WebBrowserCtrl1.BrowserTheaterMode = False
        Me.WebBrowserCtrl1.BrowserVisible = True
        Me.WebBrowserCtrl1.CODEPAGELINKEDFONTS = False
        Me.WebBrowserCtrl1.ContextMenu = Me.ContextMenu1
        Me.WebBrowserCtrl1.DialogMode = True
        Me.WebBrowserCtrl1.Disable_HELP_MENU = True
        Me.WebBrowserCtrl1.DIV_BLOCKDEFAULT = False
        Me.WebBrowserCtrl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserCtrl1.ENABLE_FORMS_AUTOCOMPLETE = False
        Me.WebBrowserCtrl1.ENABLE_INPLACE_NAVIGATION = False
        Me.WebBrowserCtrl1.FLAT_SCROLLBAR = False
        Me.WebBrowserCtrl1.IME_ENABLE_RECONVERSION = False
        Me.WebBrowserCtrl1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserCtrl1.Name = "WebBrowserCtrl1"
        Me.WebBrowserCtrl1.NO3DOUTERBORDER = True
        Me.WebBrowserCtrl1.NOPICS = True
        Me.WebBrowserCtrl1.NoScrollBar = True
        Me.WebBrowserCtrl1.OFFSCREEN = False
        Me.WebBrowserCtrl1.OPENNEWWIN = False
        Me.WebBrowserCtrl1.OVERRIDEBEHAVIORFACTORY = False
        Me.WebBrowserCtrl1.SCRIPT_INACTIVE = False
        Me.WebBrowserCtrl1.Size = New System.Drawing.Size(584, 486)
        Me.WebBrowserCtrl1.TabIndex = 0
        Me.WebBrowserCtrl1.Text = "WebBrowserCtrl1"
        Me.WebBrowserCtrl1.THEME = True
        Me.WebBrowserCtrl1.URL_Absolute = ""
        Me.WebBrowserCtrl1.URL_ENCODING_UTF8 = False
        Me.WebBrowserCtrl1.URL_Opposite = "index.htm"
        Me.WebBrowserCtrl1.With3DBORDER = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 486)
        Me.Controls.Add(Me.WebBrowserCtrl1)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
