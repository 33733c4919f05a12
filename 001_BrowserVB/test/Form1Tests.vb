''' <summary>
''' Tests run Form1's Main through Host.Run and check, inside the callback that receives the opened
''' form, that WebBrowserCtrl1 hosts a view filling its client area and that a refresh with no
''' server shows an error page. Each test compares the strings Host.Run returns once the run has
''' ended.
''' </summary>
Public Class Form1Tests

    Private Shared Function Browser(ByVal form As Form) As WebBrowserCtrl
        Return CType(form.Controls("WebBrowserCtrl1"), WebBrowserCtrl)
    End Function

    <Fact>
    Public Sub MainOpensForm1WithTheViewInsideWebBrowserCtrl1()
        Dim messages = Host.Run(AddressOf BrowserVB.Form1.Main,
            Sub(form)
                Dim control = Browser(form)
                Assert.IsType(Of BrowserVB.Form1)(form)
                ' Controls(0) is taken as the view, and its Bounds equalling ClientRectangle means
                ' it fills the control exactly.
                Assert.Equal(control.ClientRectangle, control.Controls(0).Bounds)
            End Sub)
        Assert.Equal({"This copy of WebBrowserCtrl is unlicensed."}, messages)
    End Sub

    <Fact>
    Public Sub WithNoServerTheSiteGivesAnErrorInASelectableScrollingView()
        Dim errors As New List(Of String)
        Host.Run(AddressOf BrowserVB.Form1.Main,
            Sub(form)
                Dim control = Browser(form)
                ' The handler is attached before RefreshBrowser2 so the error that refresh raises
                ' is recorded; the list is checked only after Host.Run returns.
                AddHandler control.OnNavigateError, Sub(url, frame, code, ByRef cancel) errors.Add(url)
                control.RefreshBrowser2(0)
                Dim page = Host.Find(Of TextBox)(control)
                Assert.Equal("The page cannot be displayed: http://www.demo-portal.example", page.Text)
                Assert.True(page.CanSelect)
                Assert.Equal(ScrollBars.Vertical, page.ScrollBars)
            End Sub)
        Assert.Equal({"http://www.demo-portal.example"}, errors)
    End Sub

End Class
