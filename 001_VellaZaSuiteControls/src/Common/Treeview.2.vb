Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace Common
Public Class Treeview

#Region "Structs"

    <StructLayout(LayoutKind.Sequential)>
    Private Structure LVITEM
        Public mask As Integer
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As Integer
        Public stateMask As Integer
        Public pszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As Integer
    End Structure

#End Region

#Region "Enums"

    ''' <summary>
    ''' The values are tree-view message codes: Children is 4352 + 19, the sort-children message.
    ''' </summary>
    Public Enum SortType As Integer
        First = 4352
        Children = 4371
    End Enum

#End Region

#Region "P/Invokes"

    <DllImport("user32.dll", EntryPoint:="SendMessageW", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    End Function

#End Region

#Region "Consts"

    Private Shared WM_NOTIFY As Integer = 78

#End Region

    ''' <summary>
    ''' Call from WndProc with the current message. Only WM_NOTIFY (78) triggers the sort, and both
    ''' wParam and lParam are sent as 0.
    ''' </summary>
    Public Shared Sub Sort(ByVal treeView As System.Windows.Forms.TreeView, ByVal sortType As SortType, ByRef m As Message)
        If m.Msg = WM_NOTIFY Then
            SendMessage(treeView.Handle, sortType, 0, 0)
        End If
    End Sub

End Class
End Namespace
