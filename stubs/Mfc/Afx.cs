// Stand-in for MFC, the Win32 window calls and the Internet Explorer WebBrowser that MFC's
// CHtmlView hosts, none of which exists under Mono. It is not MFC and not a browser: a window is
// a Windows Forms control, its HWND the control's Handle, and a view is an HtmlViewWindow. Only
// what the control library calls is here.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

public static unsafe class Afx
{
    static readonly Dictionary<IntPtr, IntPtr> windowObjects = new Dictionary<IntPtr, IntPtr>();

    /// <summary>operator new: native memory, zeroed.</summary>
    public static void* New(uint size)
    {
        IntPtr memory = Marshal.AllocHGlobal((int)size);
        Marshal.Copy(new byte[size], 0, memory, (int)size);
        return (void*)memory;
    }

    // Offset 28 of a window object holds its HWND.
    static HWND__** HandleOf(void* wnd) => (HWND__**)((byte*)wnd + 28);

    static Control Window(HWND__* hWnd) => Control.FromHandle((IntPtr)hWnd);

    public static int IsWindow(HWND__* p0) => Window(p0) != null ? 1 : 0;

    public static HWND__* GetParent(HWND__* p0)
    {
        Control parent = Window(p0)?.Parent;
        return parent == null ? null : (HWND__*)parent.Handle;
    }

    /// <summary>The window object kept for a handle, as CWnd::FromHandle keeps a temporary one.</summary>
    public static CWnd* WndFromHandle(HWND__* p0)
    {
        if (!windowObjects.TryGetValue((IntPtr)p0, out IntPtr wnd))
        {
            windowObjects[(IntPtr)p0] = wnd = (IntPtr)New((uint)(28 + sizeof(IntPtr)));
            *HandleOf((void*)wnd) = p0;
        }
        return (CWnd*)wnd;
    }

    public static int ScreenToClient(HWND__* p0, tagPOINT* p1) => Convert(p1, Window(p0).PointToClient);

    public static int ClientToScreen(HWND__* p0, tagPOINT* p1) => Convert(p1, Window(p0).PointToScreen);

    static int Convert(tagPOINT* point, Func<Point, Point> convert)
    {
        Point converted = convert(new Point(point->x, point->y));
        point->x = converted.X;
        point->y = converted.Y;
        return 1;
    }

    /// <summary>Moves and sizes the window; the insert-after window and the flags are not used.</summary>
    public static int WndSetWindowPos(CWnd* p0, CWnd* p1, int p2, int p3, int p4, int p5, uint p6)
    {
        Window(*HandleOf(p0)).SetBounds(p2, p3, p4, p5);
        return 1;
    }

    /// <summary>CHtmlView's constructor: the view's own state goes behind offset 0, where MFC
    /// keeps the vtable.</summary>
    public static CHtmlView* ConstructHtmlView(CHtmlView* p0)
    {
        *(int*)p0 = (int)GCHandle.ToIntPtr(GCHandle.Alloc(new HtmlViewWindow(p0)));
        return p0;
    }

    public static HtmlViewWindow View(CHtmlView* p0) => (HtmlViewWindow)GCHandle.FromIntPtr((IntPtr)(*(int*)p0)).Target;

    /// <summary>Makes the view's window a child of the parent window, at the given place.</summary>
    public static int HtmlViewCreate(CHtmlView* p0, char* p1, char* p2, uint p3, tagRECT* p4, CWnd* p5, uint p6, CCreateContext* p7)
    {
        HtmlViewWindow view = View(p0);
        view.SetBounds(p4->left, p4->top, p4->right - p4->left, p4->bottom - p4->top);
        Window(*HandleOf(p5)).Controls.Add(view);
        *HandleOf(p0) = (HWND__*)view.Handle;
        return 1;
    }

    public static int HtmlViewGetBusy(CHtmlView* p0) => View(p0).Busy;
    public static int HtmlViewGetVisible(CHtmlView* p0) => Get(p0, "Visible");
    public static int HtmlViewGetOffline(CHtmlView* p0) => Get(p0, "Offline");
    public static int HtmlViewGetSilent(CHtmlView* p0) => Get(p0, "Silent");
    public static int HtmlViewGetTopLevelContainer(CHtmlView* p0) => Get(p0, "TopLevelContainer");
    public static int HtmlViewGetToolBar(CHtmlView* p0) => Get(p0, "ToolBar");
    public static int HtmlViewGetMenuBar(CHtmlView* p0) => Get(p0, "MenuBar");
    public static int HtmlViewGetFullScreen(CHtmlView* p0) => Get(p0, "FullScreen");
    public static int HtmlViewGetRegisterAsBrowser(CHtmlView* p0) => Get(p0, "RegisterAsBrowser");
    public static int HtmlViewGetRegisterAsDropTarget(CHtmlView* p0) => Get(p0, "RegisterAsDropTarget");
    public static int HtmlViewGetTheaterMode(CHtmlView* p0) => Get(p0, "TheaterMode");
    public static int HtmlViewGetAddressBar(CHtmlView* p0) => Get(p0, "AddressBar");
    public static int HtmlViewGetStatusBar(CHtmlView* p0) => Get(p0, "StatusBar");

    public static void HtmlViewSetVisible(CHtmlView* p0, int p1) => Set(p0, "Visible", p1);
    public static void HtmlViewSetOffline(CHtmlView* p0, int p1) => Set(p0, "Offline", p1);
    public static void HtmlViewSetSilent(CHtmlView* p0, int p1) => Set(p0, "Silent", p1);
    public static void HtmlViewSetRegisterAsBrowser(CHtmlView* p0, int p1) => Set(p0, "RegisterAsBrowser", p1);
    public static void HtmlViewSetRegisterAsDropTarget(CHtmlView* p0, int p1) => Set(p0, "RegisterAsDropTarget", p1);
    public static void HtmlViewSetAddressBar(CHtmlView* p0, int p1) => Set(p0, "AddressBar", p1);

    // Setting a bar or a screen mode fires the view's handler with the new value.
    public static void HtmlViewSetToolBar(CHtmlView* p0, int p1) => View(Set(p0, "ToolBar", p1)).Table.OnToolBar(p0, p1);
    public static void HtmlViewSetMenuBar(CHtmlView* p0, int p1) => View(Set(p0, "MenuBar", p1)).Table.OnMenuBar(p0, p1);
    public static void HtmlViewSetStatusBar(CHtmlView* p0, int p1) => View(Set(p0, "StatusBar", p1)).Table.OnStatusBar(p0, p1);
    public static void HtmlViewSetFullScreen(CHtmlView* p0, int p1) => View(Set(p0, "FullScreen", p1)).Table.OnFullScreen(p0, p1);
    public static void HtmlViewSetTheaterMode(CHtmlView* p0, int p1) => View(Set(p0, "TheaterMode", p1)).Table.OnTheaterMode(p0, p1);

    static int Get(CHtmlView* view, string name) => View(view).Properties.TryGetValue(name, out int value) ? value : 0;

    static CHtmlView* Set(CHtmlView* view, string name, int value)
    {
        View(view).Properties[name] = value;
        return view;
    }

    public static void HtmlViewNavigate2(CHtmlView* p0, char* p1, uint p2, char* p3, char* p4, void* p5, uint p6) => View(p0).Navigate(new string(p1));

    /// <summary>Loads the current address again; a view that has none does nothing.</summary>
    public static void HtmlViewRefresh2(CHtmlView* p0, int p1)
    {
        HtmlViewWindow view = View(p0);
        if (view.Address != null)
            view.Navigate(view.Address);
    }
}
