/*
 * Hosts a native HTML view inside a Windows Forms control and exposes it to managed callers. When
 * the control's window handle is created, the license string is checked, the native view is
 * allocated and given a handle to this control, then created as a child window that fills the
 * control and navigated to the chosen URL. Resizing keeps the view filling the control. The
 * Browser* properties forward to native getters and setters through the view pointer, and they
 * fall back to false or a zero pointer while that pointer is null. Public Fire_ methods forward to
 * protected raise_ methods, which invoke the handlers stored for each event under a lock on this
 * control.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace TZWebBrowserCtrl
{
    public partial class WebBrowserCtrl : System.Windows.Forms.Control
    {
        /// <summary>
        /// Null until the handle-created handler builds the native view. Every member here that
        /// talks to native code tests it first, so before that point setters do nothing and getters
        /// return defaults.
        /// </summary>
        public unsafe TZWebBrowserCtrl.CTzHtmlView* m_pBKHtmlView;
        public _DOCHOSTUIINFO m_UIInfo;
        /// <summary>
        /// Set by SetLicenseString and read by CheckLicense, which runs when the window handle is
        /// created.
        /// </summary>
        public string m_strLic;
        /// <summary>
        /// Backing field for URL_Opposite. It holds a path that the handle-created handler joins to
        /// the current directory when m_strAURL is null or empty.
        /// </summary>
        public string m_strURL;
        /// <summary>
        /// Backing field for URL_Absolute. When it is non-empty at handle creation it is navigated
        /// to as it stands, and m_strURL is ignored.
        /// </summary>
        public string m_strAURL;
        /// <summary>
        /// These three flags back DialogMode, Disable_HELP_MENU and With3DBORDER. Their getters
        /// report false until the native view exists, even when the field holds true.
        /// </summary>
        public bool mDialogMode;
        public bool mHELP_MENU;
        public bool mWith3DBORDER;
        /// <summary>
        /// The flags from here down are plain storage for the same-named properties, which read and
        /// write them with no check on the native view.
        /// </summary>
        public bool mNOSCROLLBAR;
        public bool mSCRIPT_INACTIVE;
        public bool mOPENNEWWIN;
        public bool mOFFSCREEN;
        public bool mFLAT_SCROLLBAR;
        public bool mDIV_BLOCKDEFAULT;
        public bool mACTIVATE_CLIENTHIT_ONLY;
        public bool mOVERRIDEBEHAVIORFACTORY;
        public bool mCODEPAGELINKEDFONTS;
        public bool mURL_ENCODING_UTF8;
        public bool mENABLE_FORMS_AUTOCOMPLETE;
        public bool mENABLE_INPLACE_NAVIGATION;
        public bool mIME_ENABLE_RECONVERSION;
        public bool mTHEME;
        public bool mNOPICS;
        public bool mNO3DOUTERBORDER;
        /// <summary>
        /// Sets the control name and wires the handle, resize and destroy handlers. No native
        /// object exists yet, so the view pointer stays null until the control gets a window
        /// handle.
        /// </summary>
        public WebBrowserCtrl()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Must be called before the window handle is created to have any effect, because the
        /// license is checked in the handle-created handler. A later call changes the field but
        /// starts no new check.
        /// </summary>
        public void SetLicenseString(string strLic)
        {
            m_strLic = strLic;
        }
        /// <summary>
        /// Reports the native busy state as a bool, where any nonzero native result maps to true.
        /// With no native view it returns false rather than throwing, so false can also mean "not
        /// created yet".
        /// </summary>
        public unsafe bool BrowserBusy
        {
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retBusy = false;
                    if (Module.HtmlViewGetBusy((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retBusy = true;
                    }
                    return retBusy;
                }
                return false;
            }
        }
        /// <summary>
        /// The setter passes 1 or 0 to the native view and is dropped silently while the view is
        /// null, so a value set before handle creation is not kept. The getter maps any nonzero
        /// native result to true.
        /// </summary>
        public unsafe bool BrowserVisible
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetVisible((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retVisible = false;
                    if (Module.HtmlViewGetVisible((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retVisible = true;
                    }
                    return retVisible;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards the same way as BrowserVisible. The offline flag goes to native code as 1 or 0,
        /// and nothing is stored on the managed side.
        /// </summary>
        public unsafe bool BrowserOffline
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetOffline((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retOffline = false;
                    if (Module.HtmlViewGetOffline((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retOffline = true;
                    }
                    return retOffline;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards to the native silent getter and setter. Callers must use the property name as
        /// it is spelled here.
        /// </summary>
        public unsafe bool BrowserSlient
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetSilent((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retSlient = false;
                    if (Module.HtmlViewGetSilent((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retSlient = true;
                    }
                    return retSlient;
                }
                return false;
            }
        }
        /// <summary>
        /// Read-only. With no native view it reports false, which a caller cannot tell apart from a
        /// real false answer.
        /// </summary>
        public unsafe bool BrowserTopLevelContainer
        {
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retTopLevelContainer = false;
                    if (Module.HtmlViewGetTopLevelContainer((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retTopLevelContainer = true;
                    }
                    return retTopLevelContainer;
                }
                return false;
            }
        }
        /// <summary>
        /// Wraps the native toolbar result in an IntPtr. A zero pointer comes back both when there
        /// is no view and when the native call itself returns zero.
        /// </summary>
        public unsafe IntPtr BrowserToolBar
        {
            get
            {
                if (m_pBKHtmlView != null)
                {
                    IntPtr PtrToolBar = new IntPtr(Module.HtmlViewGetToolBar((CHtmlView*)m_pBKHtmlView));
                    return PtrToolBar;
                }
                return new IntPtr(0);
            }
        }
        /// <summary>
        /// Forwards menu bar visibility as 1 or 0. Like the other Browser* setters, it has no
        /// effect before the handle exists.
        /// </summary>
        public unsafe bool BrowserMenuBar
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetMenuBar((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retMenuBar = false;
                    if (Module.HtmlViewGetMenuBar((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retMenuBar = true;
                    }
                    return retMenuBar;
                }
                return false;
            }
        }
        /// <summary>
        /// Passes the full-screen flag through as 1 or 0 and reads it back with a nonzero test.
        /// </summary>
        public unsafe bool BrowserFullScreen
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetFullScreen((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retFullScreen = false;
                    if (Module.HtmlViewGetFullScreen((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retFullScreen = true;
                    }
                    return retFullScreen;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards to the native register-as-browser setting, and reads false whenever the view
        /// pointer is null.
        /// </summary>
        public unsafe bool BrowserRegisterAsBrowser
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetRegisterAsBrowser((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retAsBrowser = false;
                    if (Module.HtmlViewGetRegisterAsBrowser((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retAsBrowser = true;
                    }
                    return retAsBrowser;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards drop-target registration the same way. Reading it before the handle exists
        /// gives false.
        /// </summary>
        public unsafe bool BrowserRegisterAsDropTarget
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetRegisterAsDropTarget((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retAsDropTarget = false;
                    if (Module.HtmlViewGetRegisterAsDropTarget((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retAsDropTarget = true;
                    }
                    return retAsDropTarget;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards theater mode as 1 or 0. The getter's false before handle creation is a default,
        /// not the native state.
        /// </summary>
        public unsafe bool BrowserTheaterMode
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetTheaterMode((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retTheaterMode = false;
                    if (Module.HtmlViewGetTheaterMode((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retTheaterMode = true;
                    }
                    return retTheaterMode;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards the address bar flag. No managed copy is kept, so each read asks the native
        /// view again.
        /// </summary>
        public unsafe bool BrowserAddressBar
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetAddressBar((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retAddressBar = false;
                    if (Module.HtmlViewGetAddressBar((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retAddressBar = true;
                    }
                    return retAddressBar;
                }
                return false;
            }
        }
        /// <summary>
        /// Forwards the status bar flag, with the same null-pointer fallback as the other Browser*
        /// properties.
        /// </summary>
        public unsafe bool BrowserStatusBar
        {
            set
            {
                if (m_pBKHtmlView != null)
                    Module.HtmlViewSetStatusBar((CHtmlView*)m_pBKHtmlView, value ? 1 : 0);
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    bool retStatusBar = false;
                    if (Module.HtmlViewGetStatusBar((CHtmlView*)m_pBKHtmlView) != 0)
                    {
                        retStatusBar = true;
                    }
                    return retStatusBar;
                }
                return false;
            }
        }
        /// <summary>
        /// Unlike the Browser* properties, the setter stores the value even with no view, but the
        /// getter hides it behind the view check. For example, set true before the handle exists
        /// and a read returns false until the view is built, then true.
        /// </summary>
        public unsafe bool DialogMode
        {
            set { mDialogMode = value; }
            get
            {
                if (m_pBKHtmlView != null)
                    return mDialogMode;
                return false;
            }
        }
        /// <summary>
        /// Follows the same store-always, read-after-view rule as DialogMode, here for the help
        /// menu flag.
        /// </summary>
        public unsafe bool Disable_HELP_MENU
        {
            set { mHELP_MENU = value; }
            get
            {
                if (m_pBKHtmlView != null)
                    return mHELP_MENU;
                return false;
            }
        }
        /// <summary>
        /// Uses the same gated read as DialogMode. The stored value survives handle creation
        /// because it lives in a managed field, not in the native view.
        /// </summary>
        public unsafe bool With3DBORDER
        {
            set { mWith3DBORDER = value; }
            get
            {
                if (m_pBKHtmlView != null)
                    return mWith3DBORDER;
                return false;
            }
        }
        /// <summary>
        /// From here on, the flag properties read and write their fields directly, so their values
        /// are visible before the native view exists.
        /// </summary>
        public bool NoScrollBar
        {
            set { mNOSCROLLBAR = value; }
            get { return mNOSCROLLBAR; }
        }
        public bool SCRIPT_INACTIVE
        {
            set { mSCRIPT_INACTIVE = value; }
            get { return mSCRIPT_INACTIVE; }
        }
        public bool OPENNEWWIN
        {
            set { mOPENNEWWIN = value; }
            get { return mOPENNEWWIN; }
        }
        public bool OFFSCREEN
        {
            set { mOFFSCREEN = value; }
            get { return mOFFSCREEN; }
        }
        public bool FLAT_SCROLLBAR
        {
            set { mFLAT_SCROLLBAR = value; }
            get { return mFLAT_SCROLLBAR; }
        }
        public bool DIV_BLOCKDEFAULT
        {
            set { mDIV_BLOCKDEFAULT = value; }
            get { return mDIV_BLOCKDEFAULT; }
        }
        public bool ACTIVATE_CLIENTHIT_ONLY
        {
            set { mACTIVATE_CLIENTHIT_ONLY = value; }
            get { return mACTIVATE_CLIENTHIT_ONLY; }
        }
        public bool OVERRIDEBEHAVIORFACTORY
        {
            set { mOVERRIDEBEHAVIORFACTORY = value; }
            get { return mOVERRIDEBEHAVIORFACTORY; }
        }
        public bool CODEPAGELINKEDFONTS
        {
            set { mCODEPAGELINKEDFONTS = value; }
            get { return mCODEPAGELINKEDFONTS; }
        }
        public bool URL_ENCODING_UTF8
        {
            set { mURL_ENCODING_UTF8 = value; }
            get { return mURL_ENCODING_UTF8; }
        }
        public bool ENABLE_FORMS_AUTOCOMPLETE
        {
            set { mENABLE_FORMS_AUTOCOMPLETE = value; }
            get { return mENABLE_FORMS_AUTOCOMPLETE; }
        }
        public bool ENABLE_INPLACE_NAVIGATION
        {
            set { mENABLE_INPLACE_NAVIGATION = value; }
            get { return mENABLE_INPLACE_NAVIGATION; }
        }
        public bool IME_ENABLE_RECONVERSION
        {
            set { mIME_ENABLE_RECONVERSION = value; }
            get { return mIME_ENABLE_RECONVERSION; }
        }
        public bool THEME
        {
            set { mTHEME = value; }
            get { return mTHEME; }
        }
        public bool NOPICS
        {
            set { mNOPICS = value; }
            get { return mNOPICS; }
        }
        public bool NO3DOUTERBORDER
        {
            set { mNO3DOUTERBORDER = value; }
            get { return mNO3DOUTERBORDER; }
        }
        /// <summary>
        /// The setter stores the absolute URL at any time, but the getter returns null until the
        /// native view exists. The handle-created handler reads the field once, so a value set
        /// after the handle is created is not navigated to by that handler.
        /// </summary>
        public unsafe string URL_Absolute
        {
            set
            {
                m_strAURL = value;
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    return m_strAURL;
                }
                return null;
            }
        }
        /// <summary>
        /// Gated the same way as URL_Absolute. The stored path is combined with the current
        /// directory at the moment the handle is created, not when it is set.
        /// </summary>
        public unsafe string URL_Opposite
        {
            set
            {
                m_strURL = value;
            }
            get
            {
                if (m_pBKHtmlView != null)
                {
                    return m_strURL;
                }
                return null;
            }
        }
        /// <summary>
        /// Passes Level to the native refresh unchanged, with no range check. Does nothing before
        /// the handle exists.
        /// </summary>
        public unsafe void RefreshBrowser2(int Level)
        {
            if (m_pBKHtmlView != null)
            {
                Module.HtmlViewRefresh2((CHtmlView*)m_pBKHtmlView, Level);
            }
        }
        /// <summary>
        /// Returns whatever the context-menu handlers return, or false when none are attached.
        /// </summary>
        public bool Fire_OnShowContextMenu(Point Pos)
        {
            return raise_OnShowContextMenu(Pos);
        }
        /// <summary>
        /// Returns the handler's object, or null when no handler is attached.
        /// </summary>
        public object Fire_OnGetExternal()
        {
            return raise_OnGetExternal();
        }
        /// <summary>
        /// Each Fire_ method from here down forwards to its protected raise_ counterpart, so
        /// behaviour with no handlers attached is decided there.
        /// </summary>
        public void Fire_OnNavigateComplete2(string strURL)
        {
            raise_OnNavigateComplete2(strURL);
        }
        public void Fire_OnPropertyChange(string lpszProperty)
        {
            raise_OnPropertyChange(lpszProperty);
        }
        public void Fire_OnStatusTextChange(string lpszText)
        {
            raise_OnStatusTextChange(lpszText);
        }
        public void Fire_OnTitleChange(string lpszText)
        {
            raise_OnTitleChange(lpszText);
        }
        public void Fire_OnDocumentComplete(string strURL)
        {
            raise_OnDocumentComplete(strURL);
        }
        public void Fire_OnDownloadBegin()
        {
            raise_OnDownloadBegin();
        }
        public void Fire_OnDownloadComplete()
        {
            raise_OnDownloadComplete();
        }
        public void Fire_OnQuit()
        {
            raise_OnQuit();
        }
        /// <summary>
        /// Flag values such as bVisible arrive as int and are passed on as int, not converted to
        /// bool as the properties do.
        /// </summary>
        public void Fire_OnVisible(int bVisible)
        {
            raise_OnVisible(bVisible);
        }
        public void Fire_OnToolBar(int bToolBar)
        {
            raise_OnToolBar(bToolBar);
        }
        public void Fire_OnMenuBar(int bMenuBar)
        {
            raise_OnMenuBar(bMenuBar);
        }
        public void Fire_OnStatusBar(int bStatusBar)
        {
            raise_OnStatusBar(bStatusBar);
        }
        public void Fire_OnFullScreen(int bFullScreen)
        {
            raise_OnFullScreen(bFullScreen);
        }
        public void Fire_OnTheaterMode(int bTheaterMode)
        {
            raise_OnTheaterMode(bTheaterMode);
        }
        /// <summary>
        /// The progress pair is forwarded unchanged, so handlers see the raw values as they were
        /// passed in.
        /// </summary>
        public void Fire_OnProgressChange(int nProgress, int nProgressMax)
        {
            raise_OnProgressChange(nProgress, nProgressMax);
        }
        public void Fire_OnCommandStateChange(int nCommand, int bEnable)
        {
            raise_OnCommandStateChange(nCommand, bEnable);
        }
        /// <summary>
        /// Cancel is passed by reference, so a handler can set it for the caller.
        /// </summary>
        public void Fire_OnNewWindow2(object pObj, ref bool Cancel)
        {
            raise_OnNewWindow2(pObj, ref Cancel);
        }
        /// <summary>
        /// Cancel is passed by reference here too, so a handler can set it for the caller.
        /// </summary>
        public void Fire_OnNavigateError(string lpszURL, string lpszFrame, uint dwError, ref bool Cancel)
        {
            raise_OnNavigateError(lpszURL, lpszFrame, dwError, ref Cancel);
        }
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }
        /// <summary>
        /// Wiring HandleCreated is what creates the native view, so a control whose handle is never
        /// created never gets one. Resize can fire earlier, and its handler guards against that
        /// with a null check.
        /// </summary>
        private void InitializeComponent()
        {
            this.Name = nameof(WebBrowserCtrl);
            HandleCreated += WebBrowserCtrl_OnCreate;
            HandleDestroyed += WebBrowserCtrl_OnDestory;
            Resize += WebBrowserCtrl_Resize;
        }
        private bool CheckLicense()
        {
            // A null or empty string fails before any index is read. The exact length of 49
            // guarantees that every position read below, up to 47, exists.
            if (m_strLic != null && m_strLic != "" && m_strLic.Length == 49)
            {
                // Subtracting '0' turns the characters '0' through '9' into 0 through 9. Any other
                // character gives a value outside that range, which the tests below still use
                // rather than reject.
                int t0 = m_strLic[0] - '0';
                int t1 = m_strLic[1] - '0';
                int t6 = m_strLic[6] - '0';
                int t7 = m_strLic[7] - '0';
                int t19 = m_strLic[19] - '0';
                int t24 = m_strLic[24] - '0';
                int t28 = m_strLic[28] - '0';
                int t33 = m_strLic[33] - '0';
                int t47 = m_strLic[47] - '0';
                // Builds a four-digit number from positions 24, 28, 33 and 47. For example, digits
                // 1, 2, 3 and 4 there give 1234.
                int tA1 = ((((t24 * 10) + t28) * 10) + t33) * 10 + t47;
                // All three tests must hold: the number from positions 0, 1, 6 and 7 divisible by
                // 3, the number from positions 6, 7 and 19 divisible by 7, and tA1 plus 16
                // divisible by 21. For example, digits 1, 2, 3 and 4 in the first group give 1234,
                // and 1234 mod 3 is 1, so the check fails. A tA1 of 1234 also fails, since 1250
                // mod 21 is 11.
                if (((((t0 * 10 + t1) * 10 + t6) * 10 + t7) % 3 == 0) &&
                    (((t6 * 10 + t7) * 10 + t19) % 7 == 0) &&
                    ((tA1 + 16) % 21 == 0))
                {
                    return true;
                }
            }
            // Reached on a null, empty or wrong-length string, or when any test fails.
            return false;
        }
        /// <summary>
        /// An unlicensed copy says so and goes on. The native view is then made, rooted to this
        /// control at offset 232, its window created as a child filling the control, and sent to
        /// URL_Absolute when it is set, else to URL_Opposite in the current directory.
        /// </summary>
        private unsafe void WebBrowserCtrl_OnCreate(object sender, EventArgs e)
        {
            // The message box is modal, so it blocks inside the HandleCreated event until
            // dismissed, before the native view exists.
            if (!CheckLicense())
            {
                System.Windows.Forms.MessageBox.Show("This copy of WebBrowserCtrl is unlicensed.", Name);
            }
            // Allocates a 236-byte native block and runs the view constructor on it. The result
            // becomes the pointer that every other member tests.
            m_pBKHtmlView = Module.ConstructTzHtmlView((CTzHtmlView*)Module.@new(236u));
            *(int*)((byte*)m_pBKHtmlView + 232) = (int)System.Runtime.InteropServices.GCHandle.ToIntPtr(System.Runtime.InteropServices.GCHandle.Alloc(this));
            // Left and top default to zero, so the view starts at the control's origin with the
            // control's current width and height.
            tagRECT rect = new tagRECT { right = Width, bottom = Height };
            // WS_CHILD | WS_VISIBLE
            Module.HtmlViewCreate((CHtmlView*)m_pBKHtmlView, null, null, 0x50000000u, &rect, Module.WndFromHandle((HWND__*)Handle), 0u, null);
            // For example, with URL_Absolute empty, a current directory of D:\work and
            // URL_Opposite set to page.htm, the target is D:\work\page.htm. If URL_Opposite is a
            // rooted path, Path.Combine returns it as it stands, and if it is null the target is
            // the current directory itself.
            string url = string.IsNullOrEmpty(m_strAURL) ? System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory(), m_strURL ?? "") : m_strAURL;
            // fixed pins the string so the char pointer stays valid during the native call. The
            // pointer must not be kept after the block ends.
            fixed (char* pUrl = url)
            {
                Module.HtmlViewNavigate2((CHtmlView*)m_pBKHtmlView, pUrl, 0u, null, null, null, 0u);
            }
        }
        private void WebBrowserCtrl_OnGetHostInfo(object sender, EventArgs e)
        {
        }
        private void WebBrowserCtrl_OnDestory(object sender, EventArgs e)
        {
        }
        private unsafe void WebBrowserCtrl_Resize(object sender, EventArgs e)
        {
            // Skips the resize until the view exists, because Resize can fire before the handle is
            // created.
            if (m_pBKHtmlView != null)
            {
                // Reads the window handle stored at byte offset 28 of the view and resizes only if
                // that window exists. This avoids moving a window that was never created or is
                // already gone.
                if (Module.IsWindow(*((HWND__**)((byte*)m_pBKHtmlView + 28))) != 0)
                {
                    // Moves the view to 0,0 and sizes it to the control's current width and
                    // height, so it keeps filling the control after every resize.
                    Module.WndSetWindowPos((CWnd*)m_pBKHtmlView, null, 0, 0, Width, Height, 28u);
                }
            }
        }
        /// <summary>
        /// Delegate types for the events. The context-menu delegate returns bool, the external
        /// delegate returns object, and the last two take Cancel by reference.
        /// </summary>
        public delegate bool __Delegate_OnShowContextMenu(Point Pos);
        public delegate object __Delegate_OnGetExternal();
        public delegate void __Delegate_OnNavigateComplete2(string strURL);
        public delegate void __Delegate_OnPropertyChange(string lpszProperty);
        public delegate void __Delegate_OnStatusTextChange(string lpszText);
        public delegate void __Delegate_OnTitleChange(string lpszText);
        public delegate void __Delegate_OnDocumentComplete(string strURL);
        public delegate void __Delegate_OnDownloadBegin();
        public delegate void __Delegate_OnDownloadComplete();
        public delegate void __Delegate_OnQuit();
        public delegate void __Delegate_OnVisible(int bVisible);
        public delegate void __Delegate_OnToolBar(int bToolBar);
        public delegate void __Delegate_OnMenuBar(int bMenuBar);
        public delegate void __Delegate_OnStatusBar(int bStatusBar);
        public delegate void __Delegate_OnFullScreen(int bFullScreen);
        public delegate void __Delegate_OnTheaterMode(int bTheaterMode);
        public delegate void __Delegate_OnProgressChange(int nProgress, int nProgressMax);
        public delegate void __Delegate_OnCommandStateChange(int nCommand, int bEnable);
        public delegate void __Delegate_OnNewWindow2(object pObj, ref bool Cancel);
        public delegate void __Delegate_OnNavigateError(string lpszURL, string lpszFrame, uint dwError, ref bool Cancel);
        /// <summary>
        /// One backing delegate per event. Each is null while no handler is attached, and the
        /// matching raise_ method tests for that before invoking.
        /// </summary>
        private __Delegate_OnShowContextMenu m_OnShowContextMenu;
        private __Delegate_OnGetExternal m_OnGetExternal;
        private __Delegate_OnNavigateComplete2 m_OnNavigateComplete2;
        private __Delegate_OnPropertyChange m_OnPropertyChange;
        private __Delegate_OnStatusTextChange m_OnStatusTextChange;
        private __Delegate_OnTitleChange m_OnTitleChange;
        private __Delegate_OnDocumentComplete m_OnDocumentComplete;
        private __Delegate_OnDownloadBegin m_OnDownloadBegin;
        private __Delegate_OnDownloadComplete m_OnDownloadComplete;
        private __Delegate_OnQuit m_OnQuit;
        private __Delegate_OnVisible m_OnVisible;
        private __Delegate_OnToolBar m_OnToolBar;
        private __Delegate_OnMenuBar m_OnMenuBar;
        private __Delegate_OnStatusBar m_OnStatusBar;
        private __Delegate_OnFullScreen m_OnFullScreen;
        private __Delegate_OnTheaterMode m_OnTheaterMode;
        private __Delegate_OnProgressChange m_OnProgressChange;
        private __Delegate_OnCommandStateChange m_OnCommandStateChange;
        private __Delegate_OnNewWindow2 m_OnNewWindow2;
        private __Delegate_OnNavigateError m_OnNavigateError;
        public event __Delegate_OnShowContextMenu OnShowContextMenu
        {
            // Synchronized on an instance accessor locks this control object, so adds, removes and
            // raises for all events on one control are serialized against each other.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // Delegate.Combine with a null first argument returns the new handler alone, so
                // the first subscription needs no special case.
                m_OnShowContextMenu = (__Delegate_OnShowContextMenu)System.Delegate.Combine(m_OnShowContextMenu, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // Delegate.Remove returns the list unchanged when the handler is absent, and null
                // when the last handler is removed.
                m_OnShowContextMenu = (__Delegate_OnShowContextMenu)System.Delegate.Remove(m_OnShowContextMenu, value);
            }
        }
        /// <summary>
        /// The same lock is held while the handlers run. A handler that waits on another thread
        /// that is adding or removing a handler on this control would therefore block.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected bool raise_OnShowContextMenu(Point Pos)
        {
            if (m_OnShowContextMenu != null)
            {
                // With several handlers attached, the bool returned is the last handler's, and
                // earlier results are discarded.
                return m_OnShowContextMenu(Pos);
            }
            else
            {
                return false;
            }
        }
        public event __Delegate_OnGetExternal OnGetExternal
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnGetExternal = (__Delegate_OnGetExternal)System.Delegate.Combine(m_OnGetExternal, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnGetExternal = (__Delegate_OnGetExternal)System.Delegate.Remove(m_OnGetExternal, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected object raise_OnGetExternal()
        {
            if (m_OnGetExternal != null)
            {
                // Multicast invocation returns the object from the last handler in the list.
                return m_OnGetExternal();
            }
            else
            {
                return null;
            }
        }
        public event __Delegate_OnNavigateComplete2 OnNavigateComplete2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnNavigateComplete2 = (__Delegate_OnNavigateComplete2)System.Delegate.Combine(m_OnNavigateComplete2, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnNavigateComplete2 = (__Delegate_OnNavigateComplete2)System.Delegate.Remove(m_OnNavigateComplete2, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnNavigateComplete2(string strURL)
        {
            if (m_OnNavigateComplete2 != null)
            {
                // Handlers receive the URL string exactly as passed to Fire_OnNavigateComplete2,
                // with no null check on it.
                m_OnNavigateComplete2(strURL);
            }
        }
        public event __Delegate_OnPropertyChange OnPropertyChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnPropertyChange = (__Delegate_OnPropertyChange)System.Delegate.Combine(m_OnPropertyChange, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnPropertyChange = (__Delegate_OnPropertyChange)System.Delegate.Remove(m_OnPropertyChange, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnPropertyChange(string lpszProperty)
        {
            if (m_OnPropertyChange != null)
            {
                // The property name string is passed through unchanged.
                m_OnPropertyChange(lpszProperty);
            }
        }
        public event __Delegate_OnStatusTextChange OnStatusTextChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnStatusTextChange = (__Delegate_OnStatusTextChange)System.Delegate.Combine(m_OnStatusTextChange, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnStatusTextChange = (__Delegate_OnStatusTextChange)System.Delegate.Remove(m_OnStatusTextChange, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnStatusTextChange(string lpszText)
        {
            if (m_OnStatusTextChange != null)
            {
                m_OnStatusTextChange(lpszText);
            }
        }
        public event __Delegate_OnTitleChange OnTitleChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnTitleChange = (__Delegate_OnTitleChange)System.Delegate.Combine(m_OnTitleChange, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnTitleChange = (__Delegate_OnTitleChange)System.Delegate.Remove(m_OnTitleChange, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnTitleChange(string lpszText)
        {
            if (m_OnTitleChange != null)
            {
                // Title text reaches handlers as given, so an empty title is passed on, not
                // filtered out.
                m_OnTitleChange(lpszText);
            }
        }
        public event __Delegate_OnDocumentComplete OnDocumentComplete
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnDocumentComplete = (__Delegate_OnDocumentComplete)System.Delegate.Combine(m_OnDocumentComplete, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnDocumentComplete = (__Delegate_OnDocumentComplete)System.Delegate.Remove(m_OnDocumentComplete, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnDocumentComplete(string strURL)
        {
            if (m_OnDocumentComplete != null)
            {
                // Runs the handlers in the order they were added, as multicast delegates do.
                m_OnDocumentComplete(strURL);
            }
        }
        public event __Delegate_OnDownloadBegin OnDownloadBegin
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnDownloadBegin = (__Delegate_OnDownloadBegin)System.Delegate.Combine(m_OnDownloadBegin, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnDownloadBegin = (__Delegate_OnDownloadBegin)System.Delegate.Remove(m_OnDownloadBegin, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnDownloadBegin()
        {
            if (m_OnDownloadBegin != null)
            {
                // Takes no arguments and only signals that a download began.
                m_OnDownloadBegin();
            }
        }
        public event __Delegate_OnDownloadComplete OnDownloadComplete
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnDownloadComplete = (__Delegate_OnDownloadComplete)System.Delegate.Combine(m_OnDownloadComplete, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnDownloadComplete = (__Delegate_OnDownloadComplete)System.Delegate.Remove(m_OnDownloadComplete, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnDownloadComplete()
        {
            if (m_OnDownloadComplete != null)
            {
                m_OnDownloadComplete();
            }
        }
        public event __Delegate_OnQuit OnQuit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnQuit = (__Delegate_OnQuit)System.Delegate.Combine(m_OnQuit, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnQuit = (__Delegate_OnQuit)System.Delegate.Remove(m_OnQuit, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnQuit()
        {
            if (m_OnQuit != null)
            {
                m_OnQuit();
            }
        }
        public event __Delegate_OnVisible OnVisible
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnVisible = (__Delegate_OnVisible)System.Delegate.Combine(m_OnVisible, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnVisible = (__Delegate_OnVisible)System.Delegate.Remove(m_OnVisible, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnVisible(int bVisible)
        {
            if (m_OnVisible != null)
            {
                // bVisible is handed on as an int, so handlers must test it against zero
                // themselves.
                m_OnVisible(bVisible);
            }
        }
        public event __Delegate_OnToolBar OnToolBar
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnToolBar = (__Delegate_OnToolBar)System.Delegate.Combine(m_OnToolBar, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnToolBar = (__Delegate_OnToolBar)System.Delegate.Remove(m_OnToolBar, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnToolBar(int bToolBar)
        {
            if (m_OnToolBar != null)
            {
                m_OnToolBar(bToolBar);
            }
        }
        public event __Delegate_OnMenuBar OnMenuBar
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnMenuBar = (__Delegate_OnMenuBar)System.Delegate.Combine(m_OnMenuBar, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnMenuBar = (__Delegate_OnMenuBar)System.Delegate.Remove(m_OnMenuBar, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnMenuBar(int bMenuBar)
        {
            if (m_OnMenuBar != null)
            {
                m_OnMenuBar(bMenuBar);
            }
        }
        public event __Delegate_OnStatusBar OnStatusBar
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnStatusBar = (__Delegate_OnStatusBar)System.Delegate.Combine(m_OnStatusBar, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnStatusBar = (__Delegate_OnStatusBar)System.Delegate.Remove(m_OnStatusBar, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnStatusBar(int bStatusBar)
        {
            if (m_OnStatusBar != null)
            {
                m_OnStatusBar(bStatusBar);
            }
        }
        public event __Delegate_OnFullScreen OnFullScreen
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnFullScreen = (__Delegate_OnFullScreen)System.Delegate.Combine(m_OnFullScreen, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnFullScreen = (__Delegate_OnFullScreen)System.Delegate.Remove(m_OnFullScreen, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnFullScreen(int bFullScreen)
        {
            if (m_OnFullScreen != null)
            {
                m_OnFullScreen(bFullScreen);
            }
        }
        public event __Delegate_OnTheaterMode OnTheaterMode
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnTheaterMode = (__Delegate_OnTheaterMode)System.Delegate.Combine(m_OnTheaterMode, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnTheaterMode = (__Delegate_OnTheaterMode)System.Delegate.Remove(m_OnTheaterMode, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnTheaterMode(int bTheaterMode)
        {
            if (m_OnTheaterMode != null)
            {
                m_OnTheaterMode(bTheaterMode);
            }
        }
        public event __Delegate_OnProgressChange OnProgressChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnProgressChange = (__Delegate_OnProgressChange)System.Delegate.Combine(m_OnProgressChange, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnProgressChange = (__Delegate_OnProgressChange)System.Delegate.Remove(m_OnProgressChange, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnProgressChange(int nProgress, int nProgressMax)
        {
            if (m_OnProgressChange != null)
            {
                // Both progress values reach handlers unchanged.
                m_OnProgressChange(nProgress, nProgressMax);
            }
        }
        public event __Delegate_OnCommandStateChange OnCommandStateChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnCommandStateChange = (__Delegate_OnCommandStateChange)System.Delegate.Combine(m_OnCommandStateChange, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnCommandStateChange = (__Delegate_OnCommandStateChange)System.Delegate.Remove(m_OnCommandStateChange, value);
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnCommandStateChange(int nCommand, int bEnable)
        {
            if (m_OnCommandStateChange != null)
            {
                // nCommand and bEnable are raw ints, and no mapping is done here.
                m_OnCommandStateChange(nCommand, bEnable);
            }
        }
        public event __Delegate_OnNewWindow2 OnNewWindow2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnNewWindow2 = (__Delegate_OnNewWindow2)System.Delegate.Combine(m_OnNewWindow2, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnNewWindow2 = (__Delegate_OnNewWindow2)System.Delegate.Remove(m_OnNewWindow2, value);
            }
        }
        /// <summary>
        /// Cancel is passed by reference, so changes a handler makes to it are seen by the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnNewWindow2(object pObj, ref bool Cancel)
        {
            if (m_OnNewWindow2 != null)
            {
                // With several handlers attached, each one sees the Cancel value left by the one
                // before it, so the final value is whatever the last handler leaves.
                m_OnNewWindow2(pObj, ref Cancel);
            }
        }
        public event __Delegate_OnNavigateError OnNavigateError
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_OnNavigateError = (__Delegate_OnNavigateError)System.Delegate.Combine(m_OnNavigateError, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_OnNavigateError = (__Delegate_OnNavigateError)System.Delegate.Remove(m_OnNavigateError, value);
            }
        }
        /// <summary>
        /// Cancel is passed by reference, so changes a handler makes to it are seen by the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        protected void raise_OnNavigateError(string lpszURL, string lpszFrame, uint dwError, ref bool Cancel)
        {
            if (m_OnNavigateError != null)
            {
                // The error code is passed on as an unchanged uint. Cancel is shared across
                // handlers in the same way as for OnNewWindow2.
                m_OnNavigateError(lpszURL, lpszFrame, dwError, ref Cancel);
            }
        }
    }
}
