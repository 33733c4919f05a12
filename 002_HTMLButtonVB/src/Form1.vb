''' <summary>
''' Hosts a browser control and hands it this form as the page's external object, so the page and
''' the two menu sets reach the same public actions: opening a new Form2, showing a message box and
''' closing this window. The control's context menu is shown only when one is assigned.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click, MenuItem5.Click
        Me.FormShow()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click, MenuItem6.Click
        Me.MsgBoxShow("Hello from the menu")
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click, MenuItem7.Click
        Me.CloseWindow()
    End Sub

    Public Sub FormShow()
        Dim form2pj As New Form2()
        form2pj.Show()
    End Sub

    Public Sub MsgBoxShow(ByVal content As String)
        MsgBox(content)
    End Sub

    Public Sub CloseWindow()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returning Me exposes this form's public methods to the page, so renaming FormShow,
    ''' MsgBoxShow or CloseWindow changes what the page can call.
    ''' </summary>
    Private Function WebBrowserCtrl1_OnGetExternal() As Object Handles WebBrowserCtrl1.OnGetExternal
        Return Me
    End Function

    ''' <summary>
    ''' Returns True only after showing the control's own ContextMenu at Pos; returns False when
    ''' none is assigned.
    ''' </summary>
    Private Function WebBrowserCtrl1_OnShowContextMenu(ByVal Pos As System.Drawing.Point) As Boolean Handles WebBrowserCtrl1.OnShowContextMenu
        If Me.WebBrowserCtrl1.ContextMenu Is Nothing Then Return False
        Me.WebBrowserCtrl1.ContextMenu.Show(Me.WebBrowserCtrl1, Pos)
        Return True
    End Function
End Class
