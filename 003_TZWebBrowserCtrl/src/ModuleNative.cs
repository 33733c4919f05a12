using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using TZWebBrowserCtrl;

// More of Module: the imports for the view's window and properties, CTzHtmlView's constructor and
// its host handlers, and CString's buffer helpers.
internal unsafe partial class Module
{
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewCreate(CHtmlView* p0, char* p1, char* p2, uint p3, tagRECT* p4, CWnd* p5, uint p6, CCreateContext* p7) => Afx.HtmlViewCreate(p0, p1, p2, p3, p4, p5, p6, p7);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewRefresh2(CHtmlView* p0, int p1) => Afx.HtmlViewRefresh2(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetTopLevelContainer(CHtmlView* p0) => Afx.HtmlViewGetTopLevelContainer(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetRegisterAsBrowser(CHtmlView* p0) => Afx.HtmlViewGetRegisterAsBrowser(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetRegisterAsDropTarget(CHtmlView* p0) => Afx.HtmlViewGetRegisterAsDropTarget(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static int HtmlViewGetAddressBar(CHtmlView* p0) => Afx.HtmlViewGetAddressBar(p0);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetVisible(CHtmlView* p0, int p1) => Afx.HtmlViewSetVisible(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetOffline(CHtmlView* p0, int p1) => Afx.HtmlViewSetOffline(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetSilent(CHtmlView* p0, int p1) => Afx.HtmlViewSetSilent(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetMenuBar(CHtmlView* p0, int p1) => Afx.HtmlViewSetMenuBar(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetFullScreen(CHtmlView* p0, int p1) => Afx.HtmlViewSetFullScreen(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetRegisterAsBrowser(CHtmlView* p0, int p1) => Afx.HtmlViewSetRegisterAsBrowser(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetRegisterAsDropTarget(CHtmlView* p0, int p1) => Afx.HtmlViewSetRegisterAsDropTarget(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetTheaterMode(CHtmlView* p0, int p1) => Afx.HtmlViewSetTheaterMode(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetAddressBar(CHtmlView* p0, int p1) => Afx.HtmlViewSetAddressBar(p0, p1);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static void HtmlViewSetStatusBar(CHtmlView* p0, int p1) => Afx.HtmlViewSetStatusBar(p0, p1);

    /// <summary>
    /// CTzHtmlView's constructor: CHtmlView's, then the view's own handlers where C++ sets its
    /// vtable.
    /// </summary>
    [SpecialName]
    public static CTzHtmlView* ConstructTzHtmlView(CTzHtmlView* e)
    {
        ConstructHtmlView((CHtmlView*)e);
        Afx.View((CHtmlView*)e).Table = new CTzHtmlViewTable();
        return e;
    }

    /// <summary>
    /// The control's flags go to the view as DOCHOSTUIFLAG bits, kept in the control's m_UIInfo.
    /// </summary>
    public static int OnGetHostInfo(CTzHtmlView* e, _DOCHOSTUIINFO* pInfo)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        if (gcHandle1.Target != null)
        {
            WebBrowserCtrl c = (WebBrowserCtrl)gcHandle1.Target;
            pInfo->dwFlags = (c.mDialogMode ? 0x1u : 0) // DIALOG
                | (c.mHELP_MENU ? 0x2u : 0) // DISABLE_HELP_MENU
                | (c.mWith3DBORDER ? 0 : 0x4u) // NO3DBORDER
                | (c.mNOSCROLLBAR ? 0x8u : 0) // SCROLL_NO
                | (c.mSCRIPT_INACTIVE ? 0x10u : 0) // DISABLE_SCRIPT_INACTIVE
                | (c.mOPENNEWWIN ? 0x20u : 0) // OPENNEWWIN
                | (c.mOFFSCREEN ? 0x40u : 0) // DISABLE_OFFSCREEN
                | (c.mFLAT_SCROLLBAR ? 0x80u : 0) // FLAT_SCROLLBAR
                | (c.mDIV_BLOCKDEFAULT ? 0x100u : 0) // DIV_BLOCKDEFAULT
                | (c.mACTIVATE_CLIENTHIT_ONLY ? 0x200u : 0) // ACTIVATE_CLIENTHIT_ONLY
                | (c.mOVERRIDEBEHAVIORFACTORY ? 0x400u : 0) // OVERRIDEBEHAVIORFACTORY
                | (c.mCODEPAGELINKEDFONTS ? 0x800u : 0) // CODEPAGELINKEDFONTS
                | (c.mURL_ENCODING_UTF8 ? 0x2000u : 0) // URL_ENCODING_ENABLE_UTF8
                | (c.mENABLE_FORMS_AUTOCOMPLETE ? 0x4000u : 0) // ENABLE_FORMS_AUTOCOMPLETE
                | (c.mENABLE_INPLACE_NAVIGATION ? 0x10000u : 0) // ENABLE_INPLACE_NAVIGATION
                | (c.mIME_ENABLE_RECONVERSION ? 0x20000u : 0) // IME_ENABLE_RECONVERSION
                | (c.mTHEME ? 0x40000u : 0) // THEME
                | (c.mNOPICS ? 0x100000u : 0) // NOPICS
                | (c.mNO3DOUTERBORDER ? 0x200000u : 0); // NO3DOUTERBORDER
            c.m_UIInfo = *pInfo;
        }
        return 0;
    }

    /// <summary>
    /// Hands the page the control's external object as the view takes an IDispatch: a GCHandle of
    /// it, which the view frees. With no object the pointer is null.
    /// </summary>
    public static int OnGetExternal(CTzHtmlView* e, IDispatch** lppDispatch)
    {
        GCHandle gcHandle1 = (GCHandle)new IntPtr(*(int*)((nint)e + 232));
        object external = gcHandle1.Target != null ? ((WebBrowserCtrl)gcHandle1.Target).Fire_OnGetExternal() : null;
        *lppDispatch = external != null ? (IDispatch*)(nint)GCHandle.ToIntPtr(GCHandle.Alloc(external)) : null;
        return 0;
    }

    // CString's internals, on the header 16 bytes before the characters: offset 4 the data length,
    // offset 8 the allocated length, offset 12 the reference count.

    /// <summary>Adds a reference to a string's header and returns the header.</summary>
    public static CStringData* AddReference(CStringData* pData)
    {
        ++*(int*)((nint)pData + 12);
        return pData;
    }

    /// <summary>Copies a shared buffer to a private one of nLength characters.</summary>
    public static void ForkBuffer(ATL.CSimpleStringT* e, int nLength)
    {
        CStringData* oldData = (CStringData*)(*(int*)e - 16);
        int oldLength = *(int*)((nint)oldData + 4);
        CStringData* newData = (CStringData*)Marshal.AllocHGlobal(16 + (nLength + 1) * 2);
        *(int*)newData = *(int*)oldData;
        *(int*)((nint)newData + 4) = oldLength;
        *(int*)((nint)newData + 8) = nLength;
        *(int*)((nint)newData + 12) = 1;
        int copied = (Math.Min(oldLength, nLength) + 1) * 2;
        Buffer.MemoryCopy((void*)(nint)(*(int*)e), (byte*)newData + 16, copied, copied);
        --*(int*)((nint)oldData + 12);
        *(int*)e = (int)((nint)newData + 16);
    }

    /// <summary>Reallocates an unshared buffer to nLength characters.</summary>
    public static void ReallocateBuffer(ATL.CSimpleStringT* e, int nLength)
    {
        nint data = Marshal.ReAllocHGlobal((nint)(*(int*)e - 16), (nint)(16 + (nLength + 1) * 2));
        *(int*)(data + 8) = nLength;
        *(int*)e = (int)(data + 16);
    }

    /// <summary>Sets the text to nLength characters from pszSrc.</summary>
    public static void SetString(ATL.CSimpleStringT* e, char* pszSrc, int nLength)
    {
        // The source may lie in this string's own buffer, which EnsureWritable can move.
        string text = pszSrc != null ? new string(pszSrc, 0, nLength) : "";
        char* buffer = EnsureWritable(e, nLength);
        for (int i = 0; i < nLength; i++)
            buffer[i] = text[i];
        buffer[nLength] = '\0';
        *(int*)(*(int*)e - 16 + 4) = nLength;
    }

    /// <summary>Loads string id from hInst's string table; 0 when it holds none.</summary>
    public static int LoadString(ATL.CStringT* e, HINSTANCE__* hInst, uint id)
    {
        ATLSTRINGRESOURCEIMAGE* image = FindStringResourceImage(hInst, id);
        if (image == null)
            return 0;
        // An image is a character count followed by the characters.
        SetString((ATL.CSimpleStringT*)e, (char*)((nint)image + 2), *(ushort*)image);
        return 1;
    }

    /// <summary>Finds entry id &amp; 15 in a block of the string table; null when it is empty.</summary>
    public static ATLSTRINGRESOURCEIMAGE* FindStringInBlock(HINSTANCE__* hInst, HRSRC__* hResource, uint id)
    {
        void* hGlobal = LoadResource(hInst, hResource);
        if (hGlobal == null)
            return null;
        byte* image = (byte*)LockResource(hGlobal);
        byte* end = image + SizeofResource(hInst, hResource);
        for (uint i = 0; i < (id & 15); i++)
            image += 2 + *(ushort*)image * 2;
        return image >= end || *(ushort*)image == 0 ? null : (ATLSTRINGRESOURCEIMAGE*)image;
    }
}
