Imports System.Drawing
Imports System.Windows.Forms
Namespace Utility.Win32.Structures
''' <summary>
''' Field order must match the native layout, since the fields are passed by position.
''' </summary>
Public Structure BROWSEINFO
    Public hOwner As Integer
    Public pidlRoot As Integer
    Public pszDisplayName As String
    Public lpszTitle As String
    Public ulFlags As Integer
    Public lpfn As Integer
    Public lParam As Integer
    Public iImage As Integer
End Structure

''' <summary>
''' Win32 requires cbSize to be set to the marshalled size of this structure before the call.
''' </summary>
Public Structure FLASHWINDOWEX
    Public cbSize As Integer
    Public hwnd As Integer
    Public dwFlags As Integer
    Public uCount As Integer
    Public dwTimeout As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure POINTS
    Public x As Integer
    Public y As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure RECT
    Public left As Integer
    Public top As Integer
    Public right As Integer
    Public bottom As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure SCROLLINFO
    Public cbSize As Integer
    Public fMask As Constants.ScrollBarInfoFlags
    Public nMin As Integer
    Public nMax As Integer
    Public nPage As Integer
    Public nPos As Integer
    Public nTrackPos As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure SIZE
    Public cx As Integer
    Public cy As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure WINDOWPLACEMENT
    Public length As Integer
    Public flags As Integer
    Public showCmd As Constants.ShowWindowStyles
    Public ptMinPosition As POINTS
    Public ptNormalPosition As POINTS
    Public rcNormalPosition As RECT
End Structure
End Namespace
