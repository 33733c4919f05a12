// Stand-in: the MFC, ATL and Win32 types that the control library's decompiled C# names. They
// are not MFC's: plain structs, empty unless a caller reads a member.
public struct AFX_MODULE_STATE { }
public struct ATLSTRINGRESOURCEIMAGE { }
public struct CArchive { }
public struct CByteArray { }
public struct CComVariant { }
public struct CCreateContext { }
public struct CDataExchange { }
public struct CException { }
public struct CFile { }
public struct CFileException { }
public struct CFormView { }
public struct CHtmlView { }
public struct CObject { }
public struct COleVariant { }
public struct CRuntimeClass { }
public struct CScrollView { }
public struct CSize { }
public struct CStringData { }
public struct CView { }
public struct CWinApp { }
public struct CWnd { }
public struct HBRUSH__ { }
public struct HICON__ { }
public struct HINSTANCE__ { }
public struct HRSRC__ { }
public struct HWND__ { }
public struct IAtlStringMgr { }
public struct IDispatch { }
public struct IUnknown { }
public struct _OSVERSIONINFOW { }
public struct tagCREATESTRUCTW { }
public struct tagMSG { }
public struct tagVARIANT { }
public struct tagPOINT { public int x, y; }
public struct tagRECT { public int left, top, right, bottom; }
public struct _DOCHOSTUIINFO { public uint dwFlags; }

namespace ATL
{
    public struct CSimpleStringT { }
    public struct CStringT { }
}
