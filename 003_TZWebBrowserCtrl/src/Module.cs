/*
 * Connects a managed WebBrowserCtrl to an MFC HTML view that lives in native memory. The first
 * block binds native MFC, ATL, Win32 and COM routines, either as extern declarations or as bodies
 * that forward to Afx or HtmlViewTable.Base. The CTzHtmlView handlers read a GCHandle stored in
 * the view at byte offset 232. When that handle has a target, they raise the matching Fire_ event
 * on the managed control, then pass the event to the base CHtmlView routine. The remaining methods
 * forward to MFC base classes, free GCHandles held in native slots, and work on reference-counted
 * ATL string buffers and string-table resources through raw field offsets.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using System.Windows.Forms;
using ATL;
using Microsoft.VisualC;
using TZWebBrowserCtrl;

internal unsafe partial class Module
{
    /// <summary>
    /// Each extern in this block has its body in native code. PreserveSig passes return values such
    /// as HRESULTs back unchanged instead of turning them into exceptions.
    /// SuppressUnmanagedCodeSecurity skips the runtime's security stack walk on every call, so
    /// these entry points run with no permission check.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int _DllMainCRTStartup(void* p0, uint p1, void* p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void Sleep(uint p0);

    /// <summary>
    /// Atomically stores p1 into the int at p0 and returns the value that was there before, so two
    /// threads cannot both see the old value.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int InterlockedExchange(int* p0, int p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint GetCurrentThreadId();

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint GetACP();

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int GetLocaleInfoA(uint p0, uint p1, sbyte* p2, int p3);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint GetThreadLocale();

    /// <summary>
    /// Fills the caller's _OSVERSIONINFOW. In the Win32 contract the caller sets that struct's size
    /// field before the call.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int GetVersionExW(_OSVERSIONINFOW* p0);

    /// <summary>
    /// ThrowHResult calls this for every HRESULT except the out-of-memory code.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void AfxThrowOleException(int p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void AfxThrowMemoryException();

    /// <summary>
    /// The Interlocked pair returns the counter's new value after the atomic change, so a caller
    /// can act when the count reaches zero.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int InterlockedIncrement(int* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int InterlockedDecrement(int* p0);

    /// <summary>
    /// This is the string manager that ATL string buffers are allocated from. The CStringData
    /// header that EnsureWritable and GrowBuffer read holds that manager in its first field.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern IAtlStringMgr* AfxGetStringManager();

    /// <summary>
    /// DestroyHtmlView reaches this through a cast, so the CTzHtmlView layout must begin with the
    /// CFormView part.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void DestroyFormView(CFormView* p0);

    /// <summary>
    /// PreCreateWindow edits the CREATESTRUCTW first and then hands it here.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int ViewPreCreateWindow(CView* p0, tagCREATESTRUCTW* p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern char* AfxRegisterWndClass(uint p0, HICON__* p1, HBRUSH__* p2, HICON__* p3);

    /// <summary>
    /// PreTranslateMessage forwards each message here unchanged.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewPreTranslateMessage(CHtmlView* p0, tagMSG* p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int ScrollViewOnScroll(CScrollView* p0, uint p1, uint p2, int p3);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int ScrollViewOnScrollBy(CScrollView* p0, CSize p1, int p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewOnCommandStateChange(CHtmlView* p0, int p1, int p2);

    /// <summary>
    /// Unlike the plain externs, this member and the others with expression bodies forward to
    /// HtmlViewTable.Base or to Afx. The CTzHtmlView handlers below call them after raising their
    /// managed events.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnBeforeNavigate2(CHtmlView* p0, char* p1, uint p2, char* p3, CByteArray* p4, char* p5, int* p6) => HtmlViewTable.Base.OnBeforeNavigate2(p0, p1, p2, p3, p4, p5, p6);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void delete(void* p0);

    /// <summary>
    /// p0 is the size in bytes, passed as is to Afx.New.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void* @new(uint p0) => Afx.New(p0);

    /// <summary>
    /// ClientToScreen and ScreenToClient convert the POINT in place, so the same buffer holds the
    /// result.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int ClientToScreen(HWND__* p0, tagPOINT* p1) => Afx.ClientToScreen(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int ScreenToClient(HWND__* p0, tagPOINT* p1) => Afx.ScreenToClient(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static HWND__* GetParent(HWND__* p0) => Afx.GetParent(p0);

    /// <summary>
    /// OnShowContextMenu calls this on a parent handle to reach the parent's CWnd, then reads that
    /// CWnd's window handle at offset 28.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static CWnd* WndFromHandle(HWND__* p0) => Afx.WndFromHandle(p0);

    /// <summary>
    /// The SpecialName constructors take the storage to build into as p0 and return a pointer to
    /// the built object.
    /// </summary>
    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static CHtmlView* ConstructHtmlView(CHtmlView* p0) => Afx.ConstructHtmlView(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int EnableWindow(HWND__* p0, int p1);

    /// <summary>
    /// The WndGetAcc and WndAcc externs are the CWnd accessibility routines. The AccHitTest through
    /// GetAccChildCount members below forward to them.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WndGetAccChild(CWnd* p0, tagVARIANT p1, IDispatch** p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WndGetAccChildCount(CWnd* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WndGetAccName(CWnd* p0, tagVARIANT p1, char** p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WndAccLocation(CWnd* p0, tagVARIANT p1, int* p2, int* p3, int* p4, int* p5);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WndAccHitTest(CWnd* p0, int p1, int p2, tagVARIANT* p3);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewDestroy(CHtmlView* p0);

    /// <summary>
    /// OnShowContextMenu ends here unless the managed handler claims the menu. By that point the
    /// point has been converted back to screen coordinates.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewShowContextMenu(CHtmlView* p0, uint p1, tagPOINT* p2, IUnknown* p3, IDispatch* p4) => HtmlViewTable.Base.OnShowContextMenu(p0, p1, p2, p3, p4);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnNavigateComplete2(CHtmlView* p0, char* p1) => HtmlViewTable.Base.OnNavigateComplete2(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnStatusTextChange(CHtmlView* p0, char* p1) => HtmlViewTable.Base.OnStatusTextChange(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnTheaterMode(CHtmlView* p0, int p1) => HtmlViewTable.Base.OnTheaterMode(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnTitleChange(CHtmlView* p0, char* p1) => HtmlViewTable.Base.OnTitleChange(p0, p1);

    /// <summary>
    /// OnPropertyChange, OnQuit and OnNewWindow2 are declared extern here rather than forwarded to
    /// HtmlViewTable.Base like their neighbours.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewOnPropertyChange(CHtmlView* p0, char* p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnFullScreen(CHtmlView* p0, int p1) => HtmlViewTable.Base.OnFullScreen(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnDocumentComplete(CHtmlView* p0, char* p1) => HtmlViewTable.Base.OnDocumentComplete(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnDownloadBegin(CHtmlView* p0) => HtmlViewTable.Base.OnDownloadBegin(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnDownloadComplete(CHtmlView* p0) => HtmlViewTable.Base.OnDownloadComplete(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnMenuBar(CHtmlView* p0, int p1) => HtmlViewTable.Base.OnMenuBar(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewOnQuit(CHtmlView* p0);

    /// <summary>
    /// OnNavigateError calls this after the managed handler has had the chance to rewrite *p4, so
    /// the base routine sees the updated cancel flag.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnNavigateError(CHtmlView* p0, char* p1, char* p2, uint p3, int* p4) => HtmlViewTable.Base.OnNavigateError(p0, p1, p2, p3, p4);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewOnNewWindow2(CHtmlView* p0, IDispatch** p1, int* p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnProgressChange(CHtmlView* p0, int p1, int p2) => HtmlViewTable.Base.OnProgressChange(p0, p1, p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnStatusBar(CHtmlView* p0, int p1) => HtmlViewTable.Base.OnStatusBar(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewOnToolBar(CHtmlView* p0, int p1) => HtmlViewTable.Base.OnToolBar(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void FreeNative(void* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ScrollViewOnSize(CScrollView* p0, uint p1, int p2, int p3);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WinAppInitInstance(CWinApp* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int WinAppExitInstance(CWinApp* p0);

    /// <summary>
    /// SizeofResource, LockResource, LoadResource and FindResourceW are the Win32 steps for
    /// reaching a resource's bytes: find it, load it, lock it for a pointer, and measure its size.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint SizeofResource(HINSTANCE__* p0, HRSRC__* p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* LockResource(void* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* LoadResource(HINSTANCE__* p0, HRSRC__* p1);

    /// <summary>
    /// FindStringResourceImage passes integer resource IDs through p1 and p2 as pointer-typed
    /// values, following the Win32 MAKEINTRESOURCE convention.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern HRSRC__* FindResourceW(HINSTANCE__* p0, char* p1, char* p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern AFX_MODULE_STATE* AfxGetModuleState();

    /// <summary>
    /// Counts UTF-16 units up to the terminating zero, not counting the zero. SetString only calls
    /// it on a non-null pointer.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint wcslen(char* p0);

    /// <summary>
    /// Returns the module that holds string nID, or null if none does. Both LoadString and
    /// TryLoadImplicit stop loading when it returns null.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern HINSTANCE__* AfxFindStringResourceHandle(uint p0);

    /// <summary>
    /// memmove allows the source and destination ranges to overlap.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* memmove(void* p0, void* p1, uint p2);

    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CWinApp* ConstructWinApp(CWinApp* p0, char* p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void DestroyWinApp(CWinApp* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern uint GetCurrentDirectoryW(uint p0, char* p1);

    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CException* ConstructException(CException* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void FileClose(CFile* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void FileWrite(CFile* p0, void* p1, uint p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void DestroyFile(CFile* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int FileOpen(CFile* p0, char* p1, uint p2, CFileException* p3);

    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CFile* ConstructFile(CFile* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void ThrowInvalidArgException();

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern IDispatch* HtmlViewGetApplication(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern IDispatch* HtmlViewGetHtmlDocument(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern IDispatch* HtmlViewGetParentBrowser(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern IDispatch* HtmlViewGetContainer(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewGetTop(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewGetLeft(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewGetHeight(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewGetWidth(CHtmlView* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetVisible(CHtmlView* p0) => Afx.HtmlViewGetVisible(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetBusy(CHtmlView* p0) => Afx.HtmlViewGetBusy(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetOffline(CHtmlView* p0) => Afx.HtmlViewGetOffline(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetSilent(CHtmlView* p0) => Afx.HtmlViewGetSilent(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetFullScreen(CHtmlView* p0) => Afx.HtmlViewGetFullScreen(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetStatusBar(CHtmlView* p0) => Afx.HtmlViewGetStatusBar(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetToolBar(CHtmlView* p0) => Afx.HtmlViewGetToolBar(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetMenuBar(CHtmlView* p0) => Afx.HtmlViewGetMenuBar(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetTheaterMode(CHtmlView* p0) => Afx.HtmlViewGetTheaterMode(p0);

    /// <summary>
    /// Allocates a BSTR of p1 characters copied from p0, and returns null if allocation fails.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern char* SysAllocStringLen(char* p0, uint p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int WndSetWindowPos(CWnd* p0, CWnd* p1, int p2, int p3, int p4, int p5, uint p6) => Afx.WndSetWindowPos(p0, p1, p2, p3, p4, p5, p6);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int IsWindow(HWND__* p0) => Afx.IsWindow(p0);

    /// <summary>
    /// VariantClear releases what the variant owns and leaves it empty. ClearOleVariant and
    /// ClearComVariant both call it and discard its HRESULT.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int VariantClear(tagVARIANT* p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewPutProperty(CHtmlView* p0, char* p1, tagVARIANT* p2);

    /// <summary>
    /// The three ConstructVariant overloads differ only in the value type, which is int, short or a
    /// wide string. p2 carries the variant type that goes with it.
    /// </summary>
    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern COleVariant* ConstructVariant(COleVariant* p0, int p1, ushort p2);

    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern COleVariant* ConstructVariant(COleVariant* p0, short p1, ushort p2);

    [SpecialName]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern COleVariant* ConstructVariant(COleVariant* p0, char* p1, ushort p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void HtmlViewNavigate(CHtmlView* p0, char* p1, uint p2, char* p3, char* p4, void* p5, uint p6);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewNavigate2(CHtmlView* p0, char* p1, uint p2, char* p3, char* p4, void* p5, uint p6) => Afx.HtmlViewNavigate2(p0, p1, p2, p3, p4, p5, p6);

    /// <summary>
    /// Two overloads: one writes the property text into a CStringT and returns a status, the other
    /// builds the result into the COleVariant at p1 and returns it.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewGetProperty(CHtmlView* p0, char* p1, ATL.CStringT* p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern COleVariant* HtmlViewGetProperty(CHtmlView* p0, COleVariant* p1, char* p2);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int HtmlViewGetSource(CHtmlView* p0, ATL.CStringT* p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern CObject* CreateRuntimeObject(CRuntimeClass* p0);

    public static uint GetConstant() => 3u;

    /// <summary>
    /// Maps an HRESULT to an MFC exception. The out-of-memory code 0x8007000E becomes a memory
    /// exception, and any other value goes to AfxThrowOleException. The value is not checked for
    /// success first, so callers should pass only failure codes.
    /// </summary>
    public static void ThrowHResult(int hr)
    {
        if (hr == -2147024882)
            AfxThrowMemoryException();
        AfxThrowOleException(hr);
    }

    [SpecialName]
    public static ATL.CSimpleStringT* ConstructStringCopy(ATL.CSimpleStringT* e, ATL.CSimpleStringT* strSrc)
    {
        // The header is found 16 bytes before the character pointer; the copy takes a reference
        // through AddReference and points past that header, so both strings share one buffer.
        CStringData* stringData = (CStringData*)(*(int*)strSrc - 16);
        *(int*)e = (int)((nint)AddReference(stringData) + 16);
        // The copy owns one reference, which must be released when the copy is destroyed, or the
        // shared buffer is never freed.
        return e;
    }

    /// <summary>
    /// Passes the same out-of-memory HRESULT that ThrowHResult tests for, so this always takes the
    /// memory-exception branch.
    /// </summary>
    public static void ThrowOutOfMemory() => ThrowHResult(-2147024882);

    public static void DestroyHtmlView(CTzHtmlView* e) => DestroyFormView((CFormView*)e);

    /// <summary>
    /// Gives the managed control first refusal on the default context menu. Any other menu kind
    /// goes straight to the base handler.
    /// </summary>
    public static int OnShowContextMenu(CTzHtmlView* e, uint dwID, tagPOINT* ppt, IUnknown* pcmdtReserved, IDispatch* pdispReserved)
    {
        // In MSHTML, a dwID of 0 is the default menu shown for a page background. Only that menu
        // is offered to the managed side.
        if (dwID == 0U)
        {
            // The point arrives in screen coordinates. Offset 28 of the view holds its window
            // handle, and the parent's CWnd supplies the parent handle. The conversion turns the
            // point into the parent's client coordinates, which is the space the managed event
            // receives.
            ScreenToClient(*(HWND__**)((nint)WndFromHandle(GetParent(*(HWND__**)((nint)e + 28))) + 28), ppt);
            // The managed control is pinned to the native view through a GCHandle kept at offset
            // 232. Converting a zero IntPtr to a GCHandle throws, so that slot must be set before
            // any event arrives.
            GCHandle gcHandle = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
            Point position = new Point(ppt->x, ppt->y);
            // A true result means the managed side handled the menu. Returning 0 (S_OK) tells the
            // browser not to show its own menu, and ppt is left in client coordinates.
            if (((WebBrowserCtrl)gcHandle.Target).Fire_OnShowContextMenu(position))
                return 0;
            // Restores screen coordinates so the base handler gets the point as it came in.
            ClientToScreen(*(HWND__**)((nint)WndFromHandle(GetParent(*(HWND__**)((nint)e + 28))) + 28), ppt);
        }
        return HtmlViewShowContextMenu((CHtmlView*)e, dwID, ppt, pcmdtReserved, pdispReserved);
    }

    /// <summary>
    /// Changes the creation parameters before the base view creates the window, so the change
    /// applies from the window's first message.
    /// </summary>
    public static int PreCreateWindow(CTzHtmlView* e, tagCREATESTRUCTW* cs)
    {
        *(int*)((nint)cs + 40) = (int)AfxRegisterWndClass(0U, null, null, null);
        *(int*)((nint)cs + 44) &= -513;
        *(int*)((nint)cs + 32) |= 67108864;
        return ViewPreCreateWindow((CView*)e, cs);
    }

    public static int PreTranslateMessage(CTzHtmlView* e, tagMSG* pMsg) => HtmlViewPreTranslateMessage((CHtmlView*)e, pMsg);

    /// <summary>
    /// Builds the managed string before it checks the handle, so a null strURL would fail here even
    /// when no managed control is attached.
    /// </summary>
    public static void OnNavigateComplete2(CTzHtmlView* e, char* strURL)
    {
        string str = new string(strURL);
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        // A handle with no target skips only the managed event. The base handler below still runs
        // in every case.
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnNavigateComplete2(str);
        }
        HtmlViewOnNavigateComplete2((CHtmlView*)e, strURL);
    }

    /// <summary>
    /// Like each event handler that follows, this raises the managed event first and then calls the
    /// base routine with the original arguments.
    /// </summary>
    public static void OnStatusTextChange(CTzHtmlView* e, char* lpszText)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnStatusTextChange(new string(lpszText));
        }
        HtmlViewOnStatusTextChange((CHtmlView*)e, lpszText);
    }

    public static void OnTheaterMode(CTzHtmlView* e, int bTheaterMode)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnTheaterMode(bTheaterMode);
        }
        HtmlViewOnTheaterMode((CHtmlView*)e, bTheaterMode);
    }

    public static void OnTitleChange(CTzHtmlView* e, char* lpszText)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnTitleChange(new string(lpszText));
        }
        HtmlViewOnTitleChange((CHtmlView*)e, lpszText);
    }

    /// <summary>
    /// The property name is copied into a managed string. The pointer stays with the caller and is
    /// passed unchanged to the base routine.
    /// </summary>
    public static void OnPropertyChange(CTzHtmlView* e, char* lpszProperty)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnPropertyChange(new string(lpszProperty));
        }
        HtmlViewOnPropertyChange((CHtmlView*)e, lpszProperty);
    }

    public static void OnFullScreen(CTzHtmlView* e, int bFullScreen)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnFullScreen(bFullScreen);
        }
        HtmlViewOnFullScreen((CHtmlView*)e, bFullScreen);
    }

    public static void OnDocumentComplete(CTzHtmlView* e, char* lpszURL)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnDocumentComplete(new string(lpszURL));
        }
        HtmlViewOnDocumentComplete((CHtmlView*)e, lpszURL);
    }

    public static void OnDownloadBegin(CTzHtmlView* e)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnDownloadBegin();
        }
        HtmlViewOnDownloadBegin((CHtmlView*)e);
    }

    public static void OnDownloadComplete(CTzHtmlView* e)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnDownloadComplete();
        }
        HtmlViewOnDownloadComplete((CHtmlView*)e);
    }

    public static void OnMenuBar(CTzHtmlView* e, int bMenuBar)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnMenuBar(bMenuBar);
        }
        HtmlViewOnMenuBar((CHtmlView*)e, bMenuBar);
    }

    public static void OnQuit(CTzHtmlView* e)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnQuit();
        }
        HtmlViewOnQuit((CHtmlView*)e);
    }

    /// <summary>
    /// Lets the managed control cancel a failed navigation before the base handler acts on it.
    /// </summary>
    public static void OnNavigateError(CTzHtmlView* e, char* lpszURL, char* lpszFrame, uint dwError, int* pbCancel)
    {
        // The managed handler gets the cancel flag by reference; what it sets there goes back to
        // *pbCancel before the base handler gets it.
        bool bCancelFlag = false;
        // Any nonzero native flag counts as true. If no control is attached, *pbCancel is never
        // written, so the base handler sees the value that came in.
        if (*pbCancel != 0)
            bCancelFlag = true;
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnNavigateError(new string(lpszURL), new string(lpszFrame), dwError, ref bCancelFlag);
            *pbCancel = bCancelFlag ? 1 : 0;
        }
        HtmlViewOnNavigateError((CHtmlView*)e, lpszURL, lpszFrame, dwError, pbCancel);
    }

    public static void OnProgressChange(CTzHtmlView* e, int nProgress, int nProgressMax)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnProgressChange(nProgress, nProgressMax);
        }
        HtmlViewOnProgressChange((CHtmlView*)e, nProgress, nProgressMax);
    }

    public static void OnStatusBar(CTzHtmlView* e, int bStatusBar)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnStatusBar(bStatusBar);
        }
        HtmlViewOnStatusBar((CHtmlView*)e, bStatusBar);
    }

    /// <summary>
    /// OnScroll and OnScrollBy pass straight to CScrollView and raise no managed event.
    /// </summary>
    public static int OnScroll(CTzHtmlView* e, uint nScrollCode, uint nPos, int bDoScroll)
    {
        return ScrollViewOnScroll((CScrollView*)e, nScrollCode, nPos, bDoScroll);
    }

    public static int OnScrollBy(CTzHtmlView* e, CSize sizeScroll, int bDoScroll)
    {
        return ScrollViewOnScrollBy((CScrollView*)e, sizeScroll, bDoScroll);
    }

    public static void OnToolBar(CTzHtmlView* e, int bToolBar)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            ((WebBrowserCtrl)gcHandle1.Target).Fire_OnToolBar(bToolBar);
        }
        HtmlViewOnToolBar((CHtmlView*)e, bToolBar);
    }

    public static void OnCommandStateChange(CTzHtmlView* e, int nCommand, int bEnable) => HtmlViewOnCommandStateChange((CHtmlView*)e, nCommand, bEnable);

    /// <summary>
    /// No managed event is raised here, so the managed side cannot cancel a navigation at this
    /// stage. pbCancel goes to the base routine as it was received.
    /// </summary>
    public static void OnBeforeNavigate2(
      CTzHtmlView* e,
      char* lpszURL,
      uint nFlags,
      char* lpszTargetFrameName,
      CByteArray* baPostedData,
      char* lpszHeaders,
      int* pbCancel)
    {
        HtmlViewOnBeforeNavigate2((CHtmlView*)e, lpszURL, nFlags, lpszTargetFrameName, baPostedData, lpszHeaders, pbCancel);
    }

    /// <summary>
    /// Frees the GCHandle stored in the first int of the struct and zeroes that int. A zero slot
    /// converts to no valid handle, so this must run once per allocation.
    /// </summary>
    public static void ReleaseRoot(aj* e)
    {
        GCHandle gcHandle = (GCHandle)new IntPtr(*(int*)e);
        gcHandle.Free();
        *(int*)e = 0;
    }

    /// <summary>
    /// EnableWnd and DisableWnd pass the CWnd's window handle at offset 28, with 1 to enable input
    /// and 0 to disable it.
    /// </summary>
    public static void EnableWnd(CWnd* e) => EnableWindow(*(HWND__**)((nint)e + 28), 1);

    public static void DisableWnd(CWnd* e) => EnableWindow(*(HWND__**)((nint)e + 28), 0);

    public static void DoDataExchange(CWnd* e, CDataExchange* pDX)
    {
    }

    public static int AccHitTest(CFormView* e, int xLeft, int yTop, tagVARIANT* pvarChild)
    {
        return WndAccHitTest((CWnd*)e, xLeft, yTop, pvarChild);
    }

    /// <summary>
    /// The parameter order differs from the CWnd routine: varChild comes last here but goes first
    /// in the call below.
    /// </summary>
    public static int AccLocation(
      CFormView* e,
      int* pxLeft,
      int* pyTop,
      int* pcxWidth,
      int* pcyHeight,
      tagVARIANT varChild)
    {
        return WndAccLocation((CWnd*)e, varChild, pxLeft, pyTop, pcxWidth, pcyHeight);
    }

    public static int GetAccName(CFormView* e, tagVARIANT varChild, char** pszName)
    {
        return WndGetAccName((CWnd*)e, varChild, pszName);
    }

    public static int GetAccChild(CFormView* e, tagVARIANT varChild, IDispatch** ppdispChild)
    {
        return WndGetAccChild((CWnd*)e, varChild, ppdispChild);
    }

    /// <summary>
    /// The count is written through the out pointer and the method always returns 0 (S_OK). Any
    /// failure inside WndGetAccChildCount is not reported as an HRESULT.
    /// </summary>
    public static int GetAccChildCount(CFormView* e, int* pcountChildren)
    {
        *pcountChildren = WndGetAccChildCount((CWnd*)e);
        return 0;
    }

    public static void Serialize(CObject* e, CArchive* ar)
    {
    }

    public static void FreeMemory(void* p) => delete(p);

    /// <summary>
    /// Runs the CWinApp start-up but ignores its result and returns 1 in every case, so application
    /// start always continues.
    /// </summary>
    public static int InitInstance(CTZWebBrowserCtrlApp* e)
    {
        WinAppInitInstance((CWinApp*)e);
        return 1;
    }

    public static int ExitInstance(CTZWebBrowserCtrlApp* e) => WinAppExitInstance((CWinApp*)e);

    /// <summary>
    /// Same release as the overload for aj, applied to an ao slot. Free, then zero.
    /// </summary>
    public static void ReleaseRoot(ao* e)
    {
        GCHandle gcHandle = (GCHandle)new IntPtr(*(int*)e);
        gcHandle.Free();
        *(int*)e = 0;
    }

    /// <summary>
    /// Returns a character pointer that the caller may write at least nLength characters into. It
    /// grows or forks the buffer only when needed.
    /// </summary>
    public static char* EnsureWritable(ATL.CSimpleStringT* e, int nLength)
    {
        // The ATL CStringData header sits 16 bytes before the characters. Its fields are length at
        // +4, allocated length at +8 and reference count at +12.
        CStringData* stringData = (CStringData*)(*(int*)e - 16);
        // A single test for two conditions: the buffer is shared, or it is too small. With one
        // reference, 1 - refs is 0. With an allocation of 10 and nLength 12, 10 - 12 is -2, and
        // the OR is negative, so the buffer grows. With 2 references, 1 - refs is -1, so even a
        // large enough buffer is forked.
        if ((1 - *(int*)((nint)stringData + 12) | *(int*)((nint)stringData + 8) - nLength) < 0)
            GrowBuffer(e, nLength);
        // Read again after any growth, because GrowBuffer may have moved the characters to a new
        // block.
        return *(char**)e;
    }

    public static void GrowBuffer(ATL.CSimpleStringT* e, int nLength)
    {
        CStringData* stringData = (CStringData*)(*(int*)e - 16);
        int nOldLength = *(int*)((nint)stringData + 4);
        // Never shrinks below the current length, so the existing characters always fit in the new
        // buffer.
        if (nOldLength > nLength)
            nLength = nOldLength;
        // A shared buffer is copied into a private one rather than resized, so the other strings
        // holding it keep their contents.
        if (*(int*)((nint)stringData + 12) > 1)
        {
            ForkBuffer(e, nLength);
        }
        else
        {
            int nAllocLength = *(int*)((nint)stringData + 8);
            if (nAllocLength < nLength)
            {
                // Doubles up to 1024 and then adds 1024 at a time. An allocation of 100 needing
                // 150 becomes 200. An allocation of 2000 needing 2100 becomes 3024.
                int nNewLength = nAllocLength <= 1024 ? nAllocLength << 1 : nAllocLength + 1024;
                // If the growth step is still too small, the exact need is used. An allocation of
                // 10 needing 50 would double to 20, so 50 is used.
                if (nNewLength < nLength)
                    nNewLength = nLength;
                ReallocateBuffer(e, nNewLength);
            }
        }
    }

    public static void SetString(ATL.CSimpleStringT* e, char* pszSrc)
    {
        // A null source becomes length 0 and is passed on with that length, not measured.
        int length = pszSrc != null ? (int)wcslen(pszSrc) : 0;
        SetString(e, pszSrc, length);
    }

    /// <summary>
    /// Returns true when pv is a resource ID rather than a string pointer, even if no module holds
    /// that string. In that case e is left unchanged.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public static bool TryLoadImplicit(ATL.CStringT* e, void* pv)
    {
        bool isResourceId = false;
        // By the MAKEINTRESOURCE convention, a non-null value with its upper 16 bits zero is an
        // integer ID. For example, 0x0065 gives ID 101.
        if (pv != null && ((nint)pv & -65536) == 0)
        {
            uint nID = (ushort)(nint)pv;
            HINSTANCE__* hInstance = AfxFindStringResourceHandle(nID);
            if (hInstance != null)
                LoadString(e, hInstance, nID);
            isResourceId = true;
        }
        return isResourceId;
    }

    public static int LoadString(ATL.CStringT* e, uint nID)
    {
        HINSTANCE__* resourceHandle = AfxFindStringResourceHandle(nID);
        // Returns 0 when no module holds the ID. Otherwise it returns the result of the overload
        // that loads from the found module.
        return resourceHandle == null ? 0 : LoadString(e, resourceHandle, nID);
    }

    /// <summary>
    /// Finds the string-table block that holds id and then the entry for id within it. Returns null
    /// when the module has no such block.
    /// </summary>
    public static ATLSTRINGRESOURCEIMAGE* FindStringResourceImage(HINSTANCE__* hInstance, uint id)
    {
        // String tables keep 16 strings per block, and block IDs start at 1. For ID 37, 37 >> 4 is
        // 2, so block 3. Type 6 is RT_STRING.
        HRSRC__* hResource = FindResourceW(hInstance, (char*)(ushort)((id >> 4) + 1u), (char*)6);
        return hResource == null ? null : FindStringInBlock(hInstance, hResource, id);
    }

    public static void ClearOleVariant(COleVariant* e) => VariantClear((tagVARIANT*)e);

    public static void ClearComVariant(CComVariant* e) => VariantClear((tagVARIANT*)e);
}
