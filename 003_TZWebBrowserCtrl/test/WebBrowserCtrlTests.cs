using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TZWebBrowserCtrl;
using Xunit;

public unsafe class WebBrowserCtrlTests
{
    /// <summary>
    /// A GUID in the name gives every call its own file, so no two tests read the same page.
    /// </summary>
    static string Page(string html)
    {
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".htm");
        File.WriteAllText(path, html);
        return path;
    }

    /// <summary>
    /// This can return null: a cancelled navigation error never calls Show, so no text box is made.
    /// </summary>
    static TextBox PageText(WebBrowserCtrl control) => Host.Find<TextBox>(control);

    [Fact]
    public void APageFileLoadsAndRaisesItsEvents()
    {
        string path = Page("<html><head><title>First page</title></head><body><p>Hello</p></body></html>");
        var control = new WebBrowserCtrl { URL_Absolute = path };
        var events = new List<string>();
        control.OnDownloadBegin += () => events.Add("busy " + control.BrowserBusy);
        control.OnStatusTextChange += text => events.Add("status " + text);
        control.OnNavigateComplete2 += url => events.Add("complete " + url);
        control.OnTitleChange += title => events.Add("title " + title);
        control.OnDocumentComplete += url => events.Add("document " + url);
        Host.Show(control, form =>
        {
            Assert.Equal(control.ClientRectangle, control.Controls[0].Bounds);
            Assert.Equal("Hello", PageText(control).Text);
        });
        // Busy is 1 when OnDownloadBegin fires and set back to 0 before the later events. The
        // title comes from the title element, not the body.
        Assert.Equal(new[] { "busy True", "status " + path, "complete " + path, "title First page", "document " + path }, events);
    }

    [Fact]
    public void AnUnlicensedControlSaysSoAndStillShowsItsPage()
    {
        var control = new WebBrowserCtrl { URL_Absolute = Page("<body>Shown</body>") };
        control.SetLicenseString("not a key");
        List<string> messages = Host.Show(control, form => Assert.Equal("Shown", PageText(control).Text));
        // A bad license key adds one message but does not stop the page from loading.
        Assert.Equal(new[] { "This copy of WebBrowserCtrl is unlicensed." }, messages);
    }

    [Theory]
    [InlineData(false)]
    [InlineData(true)]
    public void AMissingPageRaisesOnNavigateErrorAndShowsAnErrorLineUnlessCancelled(bool cancelled)
    {
        // The file is never written, so reading it throws and the error code is
        // INET_E_RESOURCE_NOT_FOUND. OnNavigateComplete2 never fires, which leaves only the url in
        // errors.
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".htm");
        var control = new WebBrowserCtrl { URL_Absolute = path };
        var errors = new List<string>();
        control.OnNavigateError += (string url, string frame, uint code, ref bool cancel) => { errors.Add(url); cancel = cancelled; };
        control.OnNavigateComplete2 += url => errors.Add("completed");
        Host.Show(control, form => Assert.Equal(cancelled ? null : "The page cannot be displayed: " + path, PageText(control)?.Text));
        Assert.Equal(new[] { path }, errors);
        // A new window's handler sets its cancel flag for the caller the same way.
        control.OnNewWindow2 += (object window, ref bool cancel) => cancel = cancelled;
        bool newWindowCancelled = false;
        control.Fire_OnNewWindow2(null, ref newWindowCancelled);
        Assert.Equal(cancelled, newWindowCancelled);
    }

    [Theory]
    [InlineData(true)]
    [InlineData(false)]
    public void DialogModeNoScrollBarAndBorderShapeThePage(bool on)
    {
        // With on true the host flags are 0x1|0x8|0x4 = 0xD. The text box is then unselectable,
        // has no scroll bars and has no border. With on false none of these bits is set.
        var control = new WebBrowserCtrl { URL_Absolute = Page("<body>Text</body>"), DialogMode = on, NoScrollBar = on, With3DBORDER = !on };
        Host.Show(control, form =>
        {
            TextBox text = PageText(control);
            Assert.Equal(!on, text.CanSelect);
            Assert.Equal(on ? ScrollBars.None : ScrollBars.Vertical, text.ScrollBars);
            Assert.Equal(on ? BorderStyle.None : BorderStyle.Fixed3D, text.BorderStyle);
        });
    }

    [Fact]
    public void BarSettersOnALiveViewReadBackAndRaiseTheirOwnEvents()
    {
        var control = new WebBrowserCtrl { URL_Absolute = Page("<body></body>") };
        var events = new List<string>();
        control.OnMenuBar += value => events.Add("menu " + value);
        control.OnStatusBar += value => events.Add("status " + value);
        control.OnFullScreen += value => events.Add("full screen " + value);
        control.OnTheaterMode += value => events.Add("theater " + value);
        control.OnToolBar += value => events.Add("tool " + value);
        Host.Show(control, form =>
        {
            // Each setter reaches the view's property store and fires its handler with 1, so
            // events come in the same order as the calls.
            control.BrowserMenuBar = true;
            control.BrowserStatusBar = true;
            control.BrowserFullScreen = true;
            control.BrowserTheaterMode = true;
            // The tool bar changes on the browser's side.
            Afx.HtmlViewSetToolBar((CHtmlView*)control.m_pBKHtmlView, 1);
            Assert.True(control.BrowserMenuBar && control.BrowserStatusBar && control.BrowserFullScreen && control.BrowserTheaterMode);
            // The tool bar reads back as the stored 1 wrapped in an IntPtr.
            Assert.Equal(new IntPtr(1), control.BrowserToolBar);
        });
        Assert.Equal(new[] { "menu 1", "status 1", "full screen 1", "theater 1", "tool 1" }, events);
    }

    [Fact]
    public void TheViewFollowsTheControlsSize()
    {
        var control = new WebBrowserCtrl { URL_Absolute = Page("<body></body>") };
        Host.Show(control, form =>
        {
            // The view's ScaleControl and ScaleCore do nothing, so only the control's resizing can
            // change its bounds.
            form.ClientSize = new Size(321, 123);
            Assert.Equal(new Rectangle(0, 0, 321, 123), control.Controls[0].Bounds);
        });
    }

    [Fact]
    public void RefreshBrowser2LoadsThePageAgain()
    {
        string path = Page("<body>Before</body>");
        var control = new WebBrowserCtrl { URL_Absolute = path };
        int loads = 0;
        control.OnDocumentComplete += url => loads++;
        Host.Show(control, form =>
        {
            File.WriteAllText(path, "<body>After</body>");
            control.RefreshBrowser2(0);
            Assert.Equal("After", PageText(control).Text);
        });
        // One load comes from showing the control and one from the refresh.
        Assert.Equal(2, loads);
    }
}
