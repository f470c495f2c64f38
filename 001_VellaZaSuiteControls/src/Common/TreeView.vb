Imports System.Windows.Forms

Namespace Common
    Partial Public Class TreeView
        Private Shared WM_NOTIFY As Integer = &H4E
        Private Const TVM_SORTCHILDREN As Integer = &H1100 + 19

        ''' <summary>
        ''' Meant to be called from WndProc: it sorts on every WM_NOTIFY passed in. wParam zero
        ''' sorts only immediate children.
        ''' </summary>
        Public Shared Sub Sort(treeView As Windows.Forms.TreeView, sortType As SortType, ByRef m As Message)
            If m.Msg = WM_NOTIFY Then
                SendMessage(treeView.Handle, sortType, 0, 0)
            End If
        End Sub

        Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageW" (hwnd As IntPtr, wMsg As Integer, wParam As Integer, ByVal lParam As Integer) As Integer

        ''' <summary>
        ''' Values are sent unchanged as the message id. First is only the base of the tree view
        ''' message range and not a sort message itself.
        ''' </summary>
        Public Enum SortType As Integer
            First = &H1100
            ''' <summary>
            ''' Only child items of the specified parent are sorted. The tvcbSortCB member of the TreeView is ignored, and the standard string comparison function is used.
            ''' </summary>
            Children = TVM_SORTCHILDREN
        End Enum

    End Class
End Namespace
