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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WebBrowserCtrl1 As TZWebBrowserCtrl.WebBrowserCtrl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.WebBrowserCtrl1 = New TZWebBrowserCtrl.WebBrowserCtrl
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(584, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Navigate to www.demo-portal.example, please wait"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Tomato
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(584, 40)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Use ""noScrollBar"" && ""DialogMode"" property to make the webbrowser scrollable and " & _
        "the HTML contents selectable."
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
        Me.WebBrowserCtrl1.DialogMode = False
        Me.WebBrowserCtrl1.Disable_HELP_MENU = True
        Me.WebBrowserCtrl1.DIV_BLOCKDEFAULT = False
        Me.WebBrowserCtrl1.ENABLE_FORMS_AUTOCOMPLETE = False
        Me.WebBrowserCtrl1.ENABLE_INPLACE_NAVIGATION = False
        Me.WebBrowserCtrl1.FLAT_SCROLLBAR = False
        Me.WebBrowserCtrl1.IME_ENABLE_RECONVERSION = False
        Me.WebBrowserCtrl1.Location = New System.Drawing.Point(8, 88)
        Me.WebBrowserCtrl1.Name = "WebBrowserCtrl1"
        Me.WebBrowserCtrl1.NO3DOUTERBORDER = True
        Me.WebBrowserCtrl1.NOPICS = True
        Me.WebBrowserCtrl1.NoScrollBar = False
        Me.WebBrowserCtrl1.OFFSCREEN = False
        Me.WebBrowserCtrl1.OPENNEWWIN = False
        Me.WebBrowserCtrl1.OVERRIDEBEHAVIORFACTORY = False
        Me.WebBrowserCtrl1.SCRIPT_INACTIVE = False
        Me.WebBrowserCtrl1.Size = New System.Drawing.Size(584, 432)
        Me.WebBrowserCtrl1.TabIndex = 3
        Me.WebBrowserCtrl1.Text = "WebBrowserCtrl1"
        Me.WebBrowserCtrl1.THEME = False
        Me.WebBrowserCtrl1.URL_Absolute = "www.demo-portal.example"
        Me.WebBrowserCtrl1.URL_ENCODING_UTF8 = False
        Me.WebBrowserCtrl1.URL_Opposite = ""
        Me.WebBrowserCtrl1.With3DBORDER = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 526)
        Me.Controls.Add(Me.WebBrowserCtrl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
