''' <summary>
''' Tests start HTMLButtonVB's entry point through Host.Run and drive the opened Form1 from the
''' callback. The page's FlowLayoutPanel buttons, the form's menu and the browser's context menu are
''' clicked, and a raw right-button message is sent to the page TextBox. The count of open Form2
''' instances and a FormClosed flag show what each click did, and the strings Host.Run returns are
''' checked after the run ends.
''' </summary>
Public Class Form1Tests

    ''' <summary>Starts the program as its Main does, from its output folder.</summary>
    Private Shared Sub Main()
        ' The current directory is set first, so any relative path the program reads resolves
        ' against the output folder instead of the test runner's working directory.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        GetType(HTMLButtonVB.Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
    End Sub

    Private Shared Function Browser(ByVal form As Form) As WebBrowserCtrl
        Return CType(form.Controls("WebBrowserCtrl1"), WebBrowserCtrl)
    End Function

    Private Shared Sub ClickPageButton(ByVal form As Form, ByVal text As String)
        Dim buttons = Host.Find(Of FlowLayoutPanel)(Browser(form)).Controls
        ' Single throws if no button, or more than one, has this text, so a renamed or duplicated
        ' page button fails here.
        buttons.Cast(Of Button)().Single(Function(button) button.Text = text).PerformClick()
    End Sub

    Private Shared Function OpenForm2s() As Integer
        Return Application.OpenForms.OfType(Of HTMLButtonVB.Form2)().Count()
    End Function

    <Fact>
    Public Sub MainShowsIndexHtmInDialogModeInsideWebBrowserCtrl1()
        Dim messages = Host.Run(AddressOf Main,
            Sub(form)
                Dim control = Browser(form)
                Dim page = Host.Find(Of TextBox)(control)
                Assert.IsType(Of HTMLButtonVB.Form1)(form)
                Assert.Equal(control.ClientRectangle, control.Controls(0).Bounds)
                Assert.StartsWith("Each button calls Form1", page.Text)
                ' In dialog mode the page is a TextBox that cannot be selected and has no scroll
                ' bars.
                Assert.False(page.CanSelect)
                Assert.Equal(ScrollBars.None, page.ScrollBars)
            End Sub)
        Assert.Equal({"This copy of WebBrowserCtrl is unlicensed."}, messages)
    End Sub

    <Fact>
    Public Sub ThePageButtonsCallForm1()
        Dim closed = False
        Dim messages = Host.Run(AddressOf Main,
            Sub(form)
                AddHandler form.FormClosed, Sub() closed = True
                ClickPageButton(form, "Show Form")
                Assert.Equal(1, OpenForm2s())
                ClickPageButton(form, "MsgBox")
                ClickPageButton(form, "Close")
                Assert.True(closed)
            End Sub)
        ' Only the last message is checked, because the first one returned is the unlicensed-copy
        ' notice.
        Assert.Equal("Hello from the page", messages.Last())
    End Sub

    <Fact>
    Public Sub ARightClickShowsTheFormsContextMenuOnceAtItsClientPoint()
        Host.Run(AddressOf Main,
            Sub(form)
                Dim control = Browser(form)
                Dim page = Host.Find(Of TextBox)(control)
                Dim points As New List(Of Point)
                Dim shown = 0
                AddHandler control.OnShowContextMenu, Function(position)
                                                          points.Add(position)
                                                          Return True
                                                      End Function
                AddHandler control.ContextMenu.Popup, Sub() shown += 1
                Host.CloseWhenShown(control.ContextMenu)
                ' LParam packs the client point with x in the low word and y in the high word: 30
                ' Or (40 << 16) = 2621470.
                Dim rightButtonUp = Message.Create(page.Handle, &H205, IntPtr.Zero, New IntPtr(30 Or (40 << 16)))
                ' WndProc is protected, so reflection delivers the message straight to the
                ' TextBox.
                GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {rightButtonUp})
                ' The expected point maps (30, 40) from TextBox client coordinates to screen and
                ' back into WebBrowserCtrl's coordinates.
                Assert.Equal({control.PointToClient(page.PointToScreen(New Point(30, 40)))}, points)
                Assert.Equal(1, shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub APageButtonWithNoExternalObjectDoesNothing()
        Host.Run(AddressOf Main,
            Sub(form)
                ' Detaches Form1's handlers, OnGetExternal among them.
                GetType(HTMLButtonVB.Form1).GetProperty("WebBrowserCtrl1", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, Nothing)
                ClickPageButton(form, "Show Form")
                ClickPageButton(form, "Close")
                ' With the handlers detached, neither button opens a Form2 or closes the form.
                Assert.Equal(0, OpenForm2s())
                Assert.True(form.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheMenuItemsDoWhatTheirNamesSay()
        Dim closed = False
        Dim messages = Host.Run(AddressOf Main,
            Sub(form)
                AddHandler form.FormClosed, Sub() closed = True
                Dim file = form.Menu.MenuItems(0).MenuItems
                Dim context = Browser(form).ContextMenu.MenuItems
                file(0).PerformClick()
                context(0).PerformClick()
                ' The first File item and the first context item each open a Form2, which gives
                ' two.
                Assert.Equal(2, OpenForm2s())
                file(1).PerformClick()
                context(1).PerformClick()
                context(2).PerformClick()
                Assert.True(closed)
            End Sub)
        ' Skip(1) drops the first message returned, so exactly two menu greetings must follow it.
        Assert.Equal({"Hello from the menu", "Hello from the menu"}, messages.Skip(1))
    End Sub

End Class
