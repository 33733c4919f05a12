// Stand-in for the Internet Explorer WebBrowser that MFC's CHtmlView hosts. It is not a browser:
// it reads a page from disk or over http, shows the body's text in a read-only text box and the
// page's buttons as Buttons, and of script runs only window.external.Name(args) calls in an
// onclick. It calls the view's handlers through the view's HtmlViewTable, where the WebBrowser
// fires its events.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;

/// <summary>
/// CHtmlView's handlers that the stand-in calls; each default is MFC's base handler. A view class
/// derives its own table, as C++ overrides them in the view's vtable.
/// </summary>
public unsafe class HtmlViewTable
{
    public const int S_FALSE = 1, E_NOTIMPL = unchecked((int)0x80004001);

    /// <summary>A table that holds only the base handlers, for calls to them.</summary>
    public static readonly HtmlViewTable Base = new HtmlViewTable();

    public virtual void OnBeforeNavigate2(CHtmlView* view, char* url, uint flags, char* targetFrameName, CByteArray* postedData, char* headers, int* cancel) { }
    public virtual void OnDownloadBegin(CHtmlView* view) { }
    public virtual void OnStatusTextChange(CHtmlView* view, char* text) { }
    public virtual int OnGetHostInfo(CHtmlView* view, _DOCHOSTUIINFO* info) => E_NOTIMPL;
    public virtual void OnNavigateError(CHtmlView* view, char* url, char* frame, uint statusCode, int* cancel) { }
    public virtual void OnNavigateComplete2(CHtmlView* view, char* url) { }
    public virtual void OnTitleChange(CHtmlView* view, char* text) { }
    public virtual void OnProgressChange(CHtmlView* view, int progress, int progressMax) { }
    public virtual void OnDownloadComplete(CHtmlView* view) { }
    public virtual void OnDocumentComplete(CHtmlView* view, char* url) { }

    public virtual int OnGetExternal(CHtmlView* view, IDispatch** dispatch)
    {
        *dispatch = null;
        return S_FALSE;
    }

    /// <summary>S_FALSE lets the browser show its own menu; the stand-in has none.</summary>
    public virtual int OnShowContextMenu(CHtmlView* view, uint id, tagPOINT* point, IUnknown* commandTarget, IDispatch* dispatchObject) => S_FALSE;
    public virtual void OnToolBar(CHtmlView* view, int toolBar) { }
    public virtual void OnMenuBar(CHtmlView* view, int menuBar) { }
    public virtual void OnStatusBar(CHtmlView* view, int statusBar) { }
    public virtual void OnFullScreen(CHtmlView* view, int fullScreen) { }
    public virtual void OnTheaterMode(CHtmlView* view, int theaterMode) { }
}

/// <summary>
/// A view's window and the state the WebBrowser keeps for it. An IDispatch that OnGetExternal
/// hands back is a GCHandle of the object, which the caller frees.
/// </summary>
public unsafe class HtmlViewWindow : Panel
{
    const uint DOCHOSTUIFLAG_DIALOG = 0x1, DOCHOSTUIFLAG_NO3DBORDER = 0x4, DOCHOSTUIFLAG_SCROLL_NO = 0x8;
    const uint INET_E_RESOURCE_NOT_FOUND = 0x800C0005;
    const int WM_CONTEXTMENU = 0x7B, WM_MOUSEMOVE = 0x200, WM_LBUTTONDBLCLK = 0x203;
    const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.Singleline;
    static readonly Regex Element = new Regex(@"<button\b([^>]*)>(.*?)</button\s*>|<input\b([^>]*)>", Options);
    static readonly Regex ExternalCall = new Regex(@"window\.external\.(\w+)\s*\(([^)]*)\)");
    static readonly Regex Literal = new Regex(@"'([^']*)'|""([^""]*)""|(-?\d+(\.\d+)?)");

    readonly CHtmlView* view;
    public HtmlViewTable Table = HtmlViewTable.Base;
    public readonly Dictionary<string, int> Properties = new Dictionary<string, int>();
    public string Address;
    public int Busy;

    public HtmlViewWindow(CHtmlView* view)
    {
        this.view = view;
    }

    /// <summary>
    /// A path or file: address is read from disk, one with no scheme gets http://, and http is
    /// read from the network; the page or a one-line error then shows with the host's flags.
    /// </summary>
    public void Navigate(string address)
    {
        int cancel = 0;
        fixed (char* requested = address)
            Table.OnBeforeNavigate2(view, requested, 0, null, null, null, &cancel);
        if (cancel != 0)
            return;
        Address = address;
        Busy = 1;
        Table.OnDownloadBegin(view);
        string url = Uri.TryCreate(address, UriKind.Absolute, out _) ? address : "http://" + address;
        fixed (char* status = url)
            Table.OnStatusTextChange(view, status);
        string page = null;
        uint error = 0;
        try
        {
            var uri = new Uri(url);
            page = uri.IsFile ? File.ReadAllText(uri.LocalPath) : new WebClient().DownloadString(uri);
        }
        catch (Exception e)
        {
            // The http status when a server answered.
            error = (e as WebException)?.Response is HttpWebResponse response ? (uint)response.StatusCode : INET_E_RESOURCE_NOT_FOUND;
        }
        Busy = 0;
        _DOCHOSTUIINFO info = default;
        Table.OnGetHostInfo(view, &info);
        fixed (char* shown = url, frame = "")
        {
            if (page == null)
            {
                Table.OnNavigateError(view, shown, frame, error, &cancel);
                if (cancel == 0)
                    Show("The page cannot be displayed: " + url, info.dwFlags);
                return;
            }
            Table.OnNavigateComplete2(view, shown);
            Match title = Regex.Match(page, @"<title[^>]*>(.*?)</title\s*>", Options);
            fixed (char* text = title.Success ? PlainText(title.Groups[1].Value) : url)
                Table.OnTitleChange(view, text);
            Show(page, info.dwFlags);
            Table.OnProgressChange(view, page.Length, page.Length);
            Table.OnDownloadComplete(view);
            Table.OnDocumentComplete(view, shown);
        }
    }

    void Show(string page, uint flags)
    {
        while (Controls.Count > 0)
            Controls[0].Dispose();
        Match bodyElement = Regex.Match(page, @"<body[^>]*>(.*)</body\s*>", Options);
        string body = bodyElement.Success ? bodyElement.Groups[1].Value : page;
        var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
        foreach (Match element in Element.Matches(body))
        {
            string tag = element.Groups[1].Value + element.Groups[3].Value;
            bool input = element.Groups[3].Success;
            if (input && !"button".Equals(Attribute(tag, "type"), StringComparison.OrdinalIgnoreCase))
                continue;
            string script = Attribute(tag, "onclick");
            var button = new Button { AutoSize = true, Text = input ? Attribute(tag, "value") : PlainText(element.Groups[2].Value) };
            button.Click += delegate { if (script != null) RunScript(script); };
            buttons.Controls.Add(button);
        }
        Controls.Add(new PageText((flags & DOCHOSTUIFLAG_DIALOG) == 0)
        {
            Text = PlainText(Element.Replace(body, "")),
            ReadOnly = true,
            Multiline = true,
            Dock = DockStyle.Fill,
            ScrollBars = (flags & DOCHOSTUIFLAG_SCROLL_NO) != 0 ? ScrollBars.None : ScrollBars.Vertical,
            BorderStyle = (flags & DOCHOSTUIFLAG_NO3DBORDER) != 0 ? BorderStyle.None : BorderStyle.Fixed3D,
        });
        Controls.Add(buttons);
    }

    static string Attribute(string tag, string name)
    {
        Match value = Regex.Match(tag, @"\b" + name + @"\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase);
        return value.Success ? WebUtility.HtmlDecode(value.Groups[1].Value + value.Groups[2].Value + value.Groups[3].Value) : null;
    }

    /// <summary>The text of some HTML: scripts and tags dropped, a line for each block.</summary>
    static string PlainText(string html)
    {
        html = Regex.Replace(html, @"<(script|style)\b.*?</\1\s*>", "", Options);
        html = Regex.Replace(html, @"\s+", " ");
        html = Regex.Replace(html, @"<(br|/p|/h\d|/div|/li|/tr)\b[^>]*>", "\n", RegexOptions.IgnoreCase);
        html = WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]*>", ""));
        return string.Join("\r\n", html.Split('\n').Select(line => line.Trim()).Where(line => line != ""));
    }

    /// <summary>Runs each window.external.Name(args) call on the object OnGetExternal gives;
    /// with none, the call does nothing.</summary>
    void RunScript(string script)
    {
        foreach (Match call in ExternalCall.Matches(script))
        {
            IDispatch* dispatch = null;
            Table.OnGetExternal(view, &dispatch);
            if (dispatch == null)
                continue;
            GCHandle handle = GCHandle.FromIntPtr((IntPtr)dispatch);
            object external = handle.Target;
            handle.Free();
            object[] arguments = Literal.Matches(call.Groups[2].Value).Cast<Match>().Select(literal =>
                !literal.Groups[3].Success ? literal.Groups[1].Value + literal.Groups[2].Value
                : literal.Groups[4].Success ? double.Parse(literal.Value, CultureInfo.InvariantCulture)
                : (object)int.Parse(literal.Value, CultureInfo.InvariantCulture)).ToArray();
            external.GetType().InvokeMember(call.Groups[1].Value, BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase, null, external, arguments);
        }
    }

    /// <summary>A right click goes to OnShowContextMenu as menu 0 at its screen point.</summary>
    protected override void WndProc(ref Message m)
    {
        if (m.Msg != WM_CONTEXTMENU)
        {
            base.WndProc(ref m);
            return;
        }
        long position = m.LParam.ToInt64();
        var point = new tagPOINT { x = (short)position, y = (short)(position >> 16) };
        Table.OnShowContextMenu(view, 0, &point, null, null);
    }

    // The view's window is the browser's own, not a form's: a form's scaling leaves it alone.
    protected override void ScaleControl(SizeF factor, BoundsSpecified specified) { }
    protected override void ScaleCore(float dx, float dy) { }

    /// <summary>The page's text; in dialog mode it can't be selected.</summary>
    class PageText : TextBox
    {
        readonly bool selectable;

        public PageText(bool selectable)
        {
            this.selectable = selectable;
            SetStyle(ControlStyles.Selectable, selectable);
        }

        // The view answers a right click, not the text box's own menu; in dialog mode the left
        // button neither focuses nor selects.
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_CONTEXTMENU)
                ((HtmlViewWindow)Parent).WndProc(ref m);
            else if (selectable || m.Msg < WM_MOUSEMOVE || m.Msg > WM_LBUTTONDBLCLK)
                base.WndProc(ref m);
        }
    }
}
