namespace TZWebBrowserCtrl
{
    // The project's own native types. Their memory is native and the code reads it by offset, so
    // the structs hold nothing.
    public struct CTzHtmlView { }
    internal struct CTZWebBrowserCtrlApp { }
    internal struct aj { }
    internal struct ao { }

    /// <summary>
    /// CTzHtmlView's overrides of the handlers that the view calls, as its vtable holds them; each
    /// goes to the Module function of the same name.
    /// </summary>
    internal unsafe class CTzHtmlViewTable : HtmlViewTable
    {
        /// <summary>
        /// The cast holds because the CTzHtmlView starts with its CHtmlView: ConstructTzHtmlView
        /// builds the base at the same address.
        /// </summary>
        public override void OnBeforeNavigate2(CHtmlView* view, char* url, uint flags, char* targetFrameName, CByteArray* postedData, char* headers, int* cancel)
            => Module.OnBeforeNavigate2((CTzHtmlView*)view, url, flags, targetFrameName, postedData, headers, cancel);
        public override void OnDownloadBegin(CHtmlView* view) => Module.OnDownloadBegin((CTzHtmlView*)view);
        public override void OnStatusTextChange(CHtmlView* view, char* text) => Module.OnStatusTextChange((CTzHtmlView*)view, text);
        /// <summary>
        /// Module's version returns 0 where the base gives E_NOTIMPL. Navigate calls this once a
        /// download ends and shapes the shown page from dwFlags.
        /// </summary>
        public override int OnGetHostInfo(CHtmlView* view, _DOCHOSTUIINFO* info) => Module.OnGetHostInfo((CTzHtmlView*)view, info);
        public override void OnNavigateError(CHtmlView* view, char* url, char* frame, uint statusCode, int* cancel)
            => Module.OnNavigateError((CTzHtmlView*)view, url, frame, statusCode, cancel);
        public override void OnNavigateComplete2(CHtmlView* view, char* url) => Module.OnNavigateComplete2((CTzHtmlView*)view, url);
        public override void OnTitleChange(CHtmlView* view, char* text) => Module.OnTitleChange((CTzHtmlView*)view, text);
        public override void OnProgressChange(CHtmlView* view, int progress, int progressMax) => Module.OnProgressChange((CTzHtmlView*)view, progress, progressMax);
        public override void OnDownloadComplete(CHtmlView* view) => Module.OnDownloadComplete((CTzHtmlView*)view);
        public override void OnDocumentComplete(CHtmlView* view, char* url) => Module.OnDocumentComplete((CTzHtmlView*)view, url);
        /// <summary>
        /// The pointer written here is a GCHandle, not a COM object. RunScript frees it after one
        /// use, so each script call asks again.
        /// </summary>
        public override int OnGetExternal(CHtmlView* view, IDispatch** dispatch) => Module.OnGetExternal((CTzHtmlView*)view, dispatch);
        public override int OnShowContextMenu(CHtmlView* view, uint id, tagPOINT* point, IUnknown* commandTarget, IDispatch* dispatchObject)
            => Module.OnShowContextMenu((CTzHtmlView*)view, id, point, commandTarget, dispatchObject);
        public override void OnToolBar(CHtmlView* view, int toolBar) => Module.OnToolBar((CTzHtmlView*)view, toolBar);
        public override void OnMenuBar(CHtmlView* view, int menuBar) => Module.OnMenuBar((CTzHtmlView*)view, menuBar);
        public override void OnStatusBar(CHtmlView* view, int statusBar) => Module.OnStatusBar((CTzHtmlView*)view, statusBar);
        public override void OnFullScreen(CHtmlView* view, int fullScreen) => Module.OnFullScreen((CTzHtmlView*)view, fullScreen);
        public override void OnTheaterMode(CHtmlView* view, int theaterMode) => Module.OnTheaterMode((CTzHtmlView*)view, theaterMode);
    }
}
