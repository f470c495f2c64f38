' Declares the Win32 interop that the controls call: user32 and kernel32 window functions, the
' Magnification.dll magnifier calls and uxtheme's SetWindowTheme, along with the enum constants
' and the APPBARDATA structure they pass. Each function is an extern declaration, so a call goes
' straight to the native API and the caller must meet its preconditions. The SendMessage overloads
' differ only in how wParam and lParam are marshalled, so the caller picks the one that fits the
' message.
Imports System.Runtime.InteropServices
Imports VellaZa.Suite.Controls.Utility.Win32.Constants
Imports VellaZa.Suite.Controls.Utility.Win32.Structures

Namespace Utility.Win32

    ''' <summary>
    ''' The image types of BM_SETIMAGE's wParam.
    ''' </summary>
    Public Enum ImageType As Integer
        ''' <summary>
        ''' Sent as wParam of BM_SETIMAGE, telling the button whether lParam holds an HBITMAP or an
        ''' HICON.
        ''' </summary>
        Bitmap = 0
        Icon = 1
    End Enum

    ''' <summary>
    ''' user32 (and the kernel32 module handle) calls of the controls.
    ''' </summary>
    Public Class User32

        Public Class NativeMethods
            ''' <summary>
            ''' Sent through the Boolean-wParam SendMessage: False suspends a window's redrawing and
            ''' True resumes it, so a batch of changes is painted once; each suspend needs a
            ''' matching resume, or the window stops painting.
            ''' </summary>
            Public Const WM_SETREDRAW As Integer = &HB
        End Class

        Public Class UnsafeNativeMethods
            <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
            Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            End Function

            ''' <summary>
            ''' The string is marshalled as a pointer to UTF-16 text that stays valid only during
            ''' the call.
            ''' </summary>
            <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
            Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) As IntPtr
            End Function

            ''' <summary>
            ''' In this overload and the next, a Boolean argument is marshalled as a 32-bit BOOL, so
            ''' True arrives as 1 and False as 0.
            ''' </summary>
            <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
            Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As Boolean) As IntPtr
            End Function

            <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
            Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Boolean, ByVal lParam As IntPtr) As IntPtr
            End Function

            ''' <summary>
            ''' LVGROUP goes by reference, so the list view reads the caller's structure and any
            ''' fields it fills are copied back after the call.
            ''' </summary>
            <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
            Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef lParam As LVGROUP) As IntPtr
            End Function

            ''' <summary>
            ''' Binds SendMessageW by explicit entry point and returns Integer, so only the low 32
            ''' bits of the result reach the caller.
            ''' </summary>
            <DllImport("user32.dll", EntryPoint:="SendMessageW")>
            Public Shared Function SendMessageAsInteger(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
            End Function

            ''' <summary>
            ''' The same string yields the same message number in every process for the session, in
            ''' the range &amp;HC000 to &amp;HFFFF; zero means failure, with the cause in
            ''' Marshal.GetLastWin32Error.
            ''' </summary>
            <DllImport("user32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
            Public Shared Function RegisterWindowMessage(ByVal lpString As String) As Integer
            End Function

            <DllImport("user32.dll")>
            Public Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
            End Function

            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
            End Function

            <DllImport("user32.dll")>
            Public Shared Function GetScrollPos(ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer
            End Function

            ''' <summary>
            ''' The caller must set cbSize and fMask in lpsi before the call; the fields that fMask
            ''' names are filled on return.
            ''' </summary>
            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function GetScrollInfo(ByVal hWnd As IntPtr, ByVal fnBar As Integer, ByRef lpsi As SCROLLINFO) As Boolean
            End Function

            <DllImport("user32.dll")>
            Public Shared Function SetScrollInfo(ByVal hWnd As IntPtr, ByVal fnBar As Integer, ByRef lpsi As SCROLLINFO, ByVal fRedraw As Boolean) As Integer
            End Function

            <DllImport("user32.dll")>
            Public Shared Function GetDesktopWindow() As IntPtr
            End Function

            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
            End Function

            <DllImport("user32.dll")>
            Public Shared Function ReleaseCapture() As Boolean
            End Function

            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
            End Function

            ''' <summary>
            ''' Returns the previous value; as zero can also be a valid previous value, failure is
            ''' told apart through Marshal.GetLastWin32Error.
            ''' </summary>
            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
            End Function

            ''' <summary>
            ''' Passing Nothing returns the handle of the running executable, the usual hInstance
            ''' for CreateWindowEx.
            ''' </summary>
            <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
            Public Shared Function GetModuleHandle(ByVal lpModuleName As String) As IntPtr
            End Function

            <DllImport("user32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
            Public Shared Function CreateWindowEx(ByVal dwExStyle As Integer, ByVal lpClassName As String, ByVal lpWindowName As String, ByVal dwStyle As Integer,
                                                  ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer,
                                                  ByVal hWndParent As IntPtr, ByVal hMenu As IntPtr, ByVal hInstance As IntPtr, ByVal lpParam As IntPtr) As IntPtr
            End Function

            ''' <summary>
            ''' Takes effect only on a window whose extended style includes WS_EX_LAYERED, set
            ''' through SetWindowLong with GWL_EXSTYLE.
            ''' </summary>
            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function SetLayeredWindowAttributes(ByVal hWnd As IntPtr, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Boolean
            End Function

            <DllImport("user32.dll")>
            Public Shared Function GetCursorPos(ByRef lpPoint As POINTS) As Boolean
            End Function

            <DllImport("user32.dll", SetLastError:=True)>
            Public Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
            End Function
        End Class

    End Class

    ''' <summary>
    ''' Magnification.dll calls of the Magnifier.
    ''' </summary>
    Public Class Magnification

        Public Enum MagFilterModes As Integer
            MW_FILTERMODE_EXCLUDE = 0
            MW_FILTERMODE_INCLUDE = 1
        End Enum

        Friend Class UnsafeNativeMethods
            <DllImport("Magnification.dll")>
            Friend Shared Function MagSetWindowTransform(ByVal hwnd As IntPtr, ByRef pTransform As Magnifier.Transformation) As Boolean
            End Function

            ''' <summary>
            ''' The source rectangle is in screen coordinates and is passed by value, as the native
            ''' function takes the RECT itself rather than a pointer.
            ''' </summary>
            <DllImport("Magnification.dll")>
            Friend Shared Function MagSetWindowSource(ByVal hwnd As IntPtr, ByVal rect As RECT) As Boolean
            End Function

            ''' <summary>
            ''' ByRef pHWND passes the address of a single handle, so with this declaration count is
            ''' 1.
            ''' </summary>
            <DllImport("Magnification.dll")>
            Friend Shared Function MagSetWindowFilterList(ByVal hwnd As IntPtr, ByVal dwFilterMode As MagFilterModes, ByVal count As Integer, ByRef pHWND As IntPtr) As Boolean
            End Function
        End Class

    End Class

    Public Class UxTheme
        Public Class UnsafeNativeMethods
            ''' <summary>
            ''' pszSubIdList is an IntPtr so IntPtr.Zero passes a null list; the result is an
            ''' HRESULT, zero on success.
            ''' </summary>
            <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
            Public Shared Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As IntPtr) As Integer
            End Function
        End Class
    End Class

End Namespace

Namespace Utility.Win32.Constants

    ''' <summary>
    ''' Screen edges and messages for the shell's SHAppBarMessage, which takes an APPBARDATA whose
    ''' uEdge holds an ABEdge.
    ''' </summary>
    Public Enum ABEdge As Integer
        ABE_LEFT = 0
        ABE_TOP = 1
        ABE_RIGHT = 2
        ABE_BOTTOM = 3
    End Enum

    Public Enum ABMsg As Integer
        ABM_NEW = 0
        ABM_REMOVE = 1
        ABM_QUERYPOS = 2
        ABM_SETPOS = 3
    End Enum

    Public Enum ScrollBarFlags As Integer
        ''' <summary>
        ''' A scroll bar window created with this style shows a size grip instead of a scroll bar.
        ''' </summary>
        SBS_SIZEGRIP = &H10
    End Enum

    Public Enum SetWindowLongOffsets As Integer
        GWL_EXSTYLE = -20
    End Enum

    Public Enum WindowExStyle As Integer
        WS_EX_LEFT = 0
        WS_EX_LAYERED = &H80000
    End Enum

    Public Enum WindowStyle As Integer
        WS_VISIBLE = &H10000000
        WS_CHILD = &H40000000
    End Enum

    Public Enum ShowWindowStyles As Integer
        SW_HIDE = 0
        SW_SHOWNORMAL = 1
        SW_SHOWMINIMIZED = 2
        SW_SHOWMAXIMIZED = 3
        SW_SHOWNOACTIVATE = 4
        SW_SHOW = 5
        SW_MINIMIZE = 6
        SW_SHOWMINNOACTIVE = 7
        SW_SHOWNA = 8
        SW_RESTORE = 9
        SW_SHOWDEFAULT = 10
        SW_FORCEMINIMIZE = 11
    End Enum

End Namespace

Namespace Utility.Win32.Structures

    ''' <summary>
    ''' Sequential layout keeps the native field order; cbSize must be set to Marshal.SizeOf of this
    ''' structure, which differs between 32-bit and 64-bit processes because hWnd and lParam are
    ''' pointer-sized.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure APPBARDATA
        Public cbSize As Integer
        Public hWnd As IntPtr
        Public uCallbackMessage As Integer
        Public uEdge As ABEdge
        Public rc As RECT
        Public lParam As IntPtr
    End Structure

End Namespace
