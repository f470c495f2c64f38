' Sorts a ListView's items by the text of one subitem, acting as the list's ListViewItemSorter.
' The constructor that takes a list view attaches this comparer. ColumnClicked then sets
' SortColumn and SortOrder and asks the list to sort, which calls Compare for pairs of items.
' Clicking the sorted column again flips the order, while another column restarts at ascending.
' When SortColumn equals DateColumn, the texts are compared as dates.
Imports System.Windows.Forms
Imports System.Collections

Namespace Common
Public Class ListViewItemComparer
    Implements System.Collections.IComparer

    Private result As Integer

    Public Property ListView As System.Windows.Forms.ListView

    Public Property SortColumn As Integer
    Public Property DateColumn As Integer = -1

    Public Property SortOrder As SortOrder = SortOrder.Ascending

    Public Sub New()
    End Sub

    Public Sub New(listView As System.Windows.Forms.ListView)
        _listView = listView

        _listView.ListViewItemSorter = Me
    End Sub

    Public Sub ColumnClicked(ByVal e As ColumnClickEventArgs)
        If _listView Is Nothing Then Throw New Exception("The .ListView properly is null (Nothing in VB); please specify a listview to attach this sorter to in the constructor.")

        If e.Column = SortColumn Then
            If SortOrder = SortOrder.Ascending Then
                SortOrder = SortOrder.Descending
            Else
                SortOrder = SortOrder.Ascending
            End If
        Else
            SortColumn = e.Column
            SortOrder = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        _listView.Sort
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim compValue1 As String = CType(x, ListViewItem).SubItems(_sortColumn).Text
        Dim compValue2 As String = CType(y, ListViewItem).SubItems(_sortColumn).Text

        ' DateColumn defaults to -1, which no subitem index matches, so text comparison is used
        ' until a date column is set.
        If _sortColumn <> _dateColumn Then
            result = String.Compare(compValue1, compValue2, StringComparison.CurrentCulture)
        ElseIf _dateColumn > -1 Then
            result = Date.Compare(CDate(compValue1), CDate(compValue2))
        End If

        If SortOrder = SortOrder.Ascending Then
            Return result
        ElseIf SortOrder = SortOrder.Descending Then
            Return (-result)
        End If

        ' Reached for SortOrder.None, which makes every pair compare equal.
        Return 0
    End Function


End Class
End Namespace
