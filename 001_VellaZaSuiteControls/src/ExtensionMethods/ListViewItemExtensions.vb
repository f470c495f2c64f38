Namespace ExtensionMethods

    <System.Runtime.CompilerServices.Extension>
    Public Module ListViewItemExtensions

        ''' <summary>
        ''' The delegates let each Async method queue a call to itself on the UI thread. Their
        ''' signatures must match the method they wrap.
        ''' </summary>
        Private Delegate Sub EnsureVisibleAsyncDelegate(listViewItem As System.Windows.Forms.ListViewItem)
        Private Delegate Sub TextAsyncDelegate(listViewItem As System.Windows.Forms.ListViewItem, text As String)

        ''' <summary>Selects the ListViewItem and optionally ensures its visibility</summary>
        ''' <param name="item">ListViewItem</param>
        ''' <param name="doNotEnsureVisible">Do not also EnsureVisible()</param>
        <System.Runtime.CompilerServices.Extension>
        Public Function [Select](
            item As System.Windows.Forms.ListViewItem,
            Optional doNotEnsureVisible As Boolean = False) As System.Windows.Forms.ListViewItem

            ' The item must already belong to a ListView, because selection and focus are applied
            ' through the owning control.
            If item Is Nothing Then Throw New ArgumentNullException("item", String.Format("The {0} parameter cannot be null (Nothing in Visual Basic).", "item"))
            If item.ListView Is Nothing Then Throw New InvalidOperationException("Add the item to the listview first before calling Select() upon it.")

            ' Any existing selection is cleared first, so in a multi-select list this item ends up
            ' as the only selected one.
            If item.ListView.SelectedItems.Count > 0 Then
                item.ListView.SelectedItems.Clear()
            End If
            item.Selected = True
            item.Focused = True

            ' This scrolls the list so the item is in view; pass True to leave the scroll position
            ' alone.
            If Not doNotEnsureVisible Then
                item.EnsureVisible()
            End If

            Return item

        End Function

        ''' <summary>Sets the ListViewItem and all its Subitems with the same color</summary>
        ''' <param name="item">ListViewItem</param>
        ''' <param name="backColor">Color</param>
        <System.Runtime.CompilerServices.Extension>
        Public Sub SetItemBackColor(
            item As System.Windows.Forms.ListViewItem,
            backColor As System.Drawing.Color)

            If item Is Nothing Then Throw New ArgumentNullException("item", String.Format("The {0} parameter cannot be null (Nothing in Visual Basic).", "item"))

            ' SubItems(0) is the item itself, so the loop also colours the item. Sub item colours
            ' only show when UseItemStyleForSubItems is False.
            If item.SubItems.Count = 0 Then Exit Sub
            For i As Integer = 0 To item.SubItems.Count - 1
                item.SubItems(i).BackColor = backColor
            Next

        End Sub

        ''' <summary>Sets the ListViewItem and all its Subitems with the same forecolor</summary>
        ''' <param name="item">ListViewItem</param>
        ''' <param name="foreColor">Color</param>
        <System.Runtime.CompilerServices.Extension>
        Public Sub SetItemForeColor(
            item As System.Windows.Forms.ListViewItem,
            foreColor As System.Drawing.Color)

            If item Is Nothing Then Throw New ArgumentNullException("item", String.Format("The {0} parameter cannot be null (Nothing in Visual Basic).", "item"))

            ' As in SetItemBackColor, index 0 is the item itself, and sub item colours only show
            ' when UseItemStyleForSubItems is False.
            If item.SubItems.Count = 0 Then Exit Sub
            For index As Integer = 0 To item.SubItems.Count - 1
                item.SubItems(index).ForeColor = foreColor
            Next

        End Sub

        <System.Runtime.CompilerServices.Extension>
        Public Sub SetSubItemText(
            subItemCollection As System.Windows.Forms.ListViewItem.ListViewSubItemCollection,
            key As String,
            Optional text As String = "")

            If subItemCollection Is Nothing Then Throw New ArgumentNullException("subItemCollection", String.Format("{0} cannot be null (Nothing in Visual Basic).", "subItemCollection"))

            ' A key that is not present is ignored silently; no exception is raised.
            If subItemCollection.Count = 0 OrElse
                Not subItemCollection.ContainsKey(key) Then Exit Sub

            ' Nothing becomes an empty string, so the comparison below treats Nothing and ""
            ' alike.
            If String.IsNullOrEmpty(text) Then
                text = String.Empty
            End If

            ' When the text already matches, the assignment is skipped.
            If subItemCollection(key).Text = text Then Exit Sub
            subItemCollection(key).Text = text

        End Sub

        ''' <summary>EnsureVisible() on the ListViewItem from a different thread, safely.</summary>
        ''' <param name="listViewItem">The ListViewItem to call EnsureVisible() on</param>
        ''' <exception cref="InvalidOperationException">Thrown when the ListViewItem hasn't been added to a ListView's Items collection.</exception>
        <System.Runtime.CompilerServices.Extension>
        Public Sub EnsureVisibleAsync(listViewItem As System.Windows.Forms.ListViewItem)

            ' The owning ListView is needed for both InvokeRequired and BeginInvoke.
            If listViewItem.ListView Is Nothing Then
                Throw New InvalidOperationException("The ListViewItem hasn't been added to a ListView's Items collection.")
            End If

            ' BeginInvoke returns at once. The queued call re-enters this method on the UI thread,
            ' where InvokeRequired is False, so EnsureVisible may run after the caller has moved
            ' on.
            If listViewItem.ListView.InvokeRequired Then
                Dim d As New EnsureVisibleAsyncDelegate(AddressOf EnsureVisibleAsync)
                listViewItem.ListView.BeginInvoke(d, New Object() {listViewItem})
            Else
                listViewItem.EnsureVisible()
            End If

        End Sub

        ''' <summary>Sets the Text property of the ListViewItem from a different thread, safely.</summary>
        ''' <param name="listViewItem">The ListViewItem to set the Text property of</param>
        ''' <param name="text">The new Text to assign to the ListViewItem</param>
        ''' <exception cref="InvalidOperationException">Thrown when the ListViewItem hasn't been added to a ListView's Items collection.</exception>
        <System.Runtime.CompilerServices.Extension>
        Public Sub TextAsync(listViewItem As System.Windows.Forms.ListViewItem, text As String)

            If listViewItem.ListView Is Nothing Then
                Throw New InvalidOperationException("The ListViewItem hasn't been added to a ListView's Items collection.")
            End If

            ' This works the same way as EnsureVisibleAsync. The text travels in the argument
            ' array and is applied later on the UI thread.
            If listViewItem.ListView.InvokeRequired Then
                Dim d As New TextAsyncDelegate(AddressOf TextAsync)
                listViewItem.ListView.BeginInvoke(d, New Object() {listViewItem, text})
            Else
                listViewItem.Text = text
            End If

        End Sub

    End Module

End Namespace
