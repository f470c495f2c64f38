Imports System.Drawing
Imports System.Windows.Forms
Namespace Utility.Win32.Structures
''' <summary>
''' Field order must match the native layout, since the fields are passed by position.
''' </summary>
Public Structure BROWSEINFO
    Public hOwner As Integer
    Public pidlRoot As Integer
    ''' <summary>
    ''' With no MarshalAs attribute, the marshaller picks the string form; in the shell folder
    ''' dialog this field receives the chosen item's display name.
    ''' </summary>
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
    ''' <summary>
    ''' dwFlags chooses what flashes, uCount how many times, and dwTimeout the rate in milliseconds,
    ''' where zero uses the cursor blink rate.
    ''' </summary>
    Public dwFlags As Integer
    Public uCount As Integer
    Public dwTimeout As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure POINTS
    Public x As Integer
    Public y As Integer
End Structure

''' <summary>
''' A list view group's details for LVM_SETGROUPINFO (the Windows Vista layout).
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
Public Structure LVGROUP
    ''' <summary>
    ''' Set cbSize from Marshal.SizeOf of this structure; the Unicode CharSet marshals each psz
    ''' field as a UTF-16 string pointer.
    ''' </summary>
    Public cbSize As Integer
    ''' <summary>
    ''' mask chooses which of the following fields the control reads or fills.
    ''' </summary>
    Public mask As Integer
    Public pszHeader As String
    ''' <summary>
    ''' Each cch field gives the character count of the psz string just before it.
    ''' </summary>
    Public cchHeader As Integer
    Public pszFooter As String
    Public cchFooter As Integer
    Public iGroupId As Integer
    ''' <summary>
    ''' Only the state bits named in stateMask are applied.
    ''' </summary>
    Public stateMask As Integer
    Public state As Integer
    Public uAlign As Integer
    Public pszSubtitle As String
    Public cchSubtitle As Integer
    Public pszTask As String
    Public cchTask As Integer
    Public pszDescriptionTop As String
    Public cchDescriptionTop As Integer
    Public pszDescriptionBottom As String
    Public cchDescriptionBottom As Integer
    Public iTitleImage As Integer
    Public iExtendedImage As Integer
    Public iFirstItem As Integer
    Public cItems As Integer
    Public pszSubsetTitle As String
    Public cchSubsetTitle As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure RECT
    ''' <summary>
    ''' Width is right minus left; for example, left 10 and right 110 give 100.
    ''' </summary>
    Public left As Integer
    Public top As Integer
    Public right As Integer
    Public bottom As Integer
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure SCROLLINFO
    Public cbSize As Integer
    ''' <summary>
    ''' fMask chooses which of the range, page and position fields are used.
    ''' </summary>
    Public fMask As Constants.ScrollBarInfoFlags
    Public nMin As Integer
    Public nMax As Integer
    ''' <summary>
    ''' The highest position is nMax minus nPage plus one; for example, 0 to 99 with a page of 10
    ''' gives 90.
    ''' </summary>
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
    ''' <summary>
    ''' length must hold the marshalled size of this structure before the call.
    ''' </summary>
    Public length As Integer
    Public flags As Integer
    Public showCmd As Constants.ShowWindowStyles
    Public ptMinPosition As POINTS
    Public ptNormalPosition As POINTS
    Public rcNormalPosition As RECT
End Structure
End Namespace
