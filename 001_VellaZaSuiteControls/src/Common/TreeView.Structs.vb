Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace Common
Partial Public Class Treeview

#Region "Structs"

    ''' <summary>
    ''' Sequential layout keeps the fields in the order declared, so the structure matches the Win32
    ''' list-view item layout when it is marshalled to native code.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure LVITEM
        Public mask As Integer
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As Integer
        Public stateMask As Integer
        ''' <summary>
        ''' Marshalled as a string; cchTextMax gives the length of the text buffer in characters.
        ''' </summary>
        Public pszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As Integer
    End Structure

#End Region

End Class
End Namespace
