#Region "Imports"

Imports VellaZa.Suite.Controls.Utility.Win32.Constants
Imports VellaZa.Suite.Controls.Utility.Win32.Structures
Imports VellaZa.Suite.Controls.Utility.Win32.User32

Imports VellaZa.Suite.Controls.Common

Imports System.Runtime.InteropServices

#End Region

Namespace ExtensionMethods
Public Module ListBoxItemExtensions
#Region "Extension: first last index"

    '''<summary>
    ''' Selects the last item in the <see cref="System.Windows.Forms.ListView"/>.
    ''' </summary>
    ''' <param name="listView"></param>
    Public Sub SelectLastItem(ByVal listView As System.Windows.Forms.ListView)
        ' Does nothing when the list view is Nothing or empty. Otherwise it clears the selection
        ' and leaves only the last item selected, focused and scrolled into view.
        VellaZa.Suite.Controls.Common.ListView.SelectLastItem(listView)
    End Sub

#End Region

End Module
Public Module ListViewExtensions

    ''' <summary>
    ''' Returns the first ListViewItem found matching the specified Tag.
    ''' </summary>
    ''' <param name="listView">The ListView control to look for the Tag at.</param>
    ''' <param name="tag">The Tag to search for within the Items collection of the specified ListViews.</param>
    ''' <returns></returns>
    Public Function FindItemByTag(listView As System.Windows.Forms.ListView, tag As Object) As System.Windows.Forms.ListViewItem
        ' Matches by reference (Is), not by Equals. An equal but separate string or boxed value is
        ' not found. Throws ArgumentNullException when listView is Nothing and returns Nothing
        ' when no item matches.
        Return VellaZa.Suite.Controls.Common.ListView.FindItemByTag(listView, tag)
    End Function

    ''' <summary>
    ''' Returns the height of the items in the specified listview.
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <returns>Height of itemds</returns>
    ''' <remarks></remarks>
    Public Function GetItemHeight(ByVal listView As System.Windows.Forms.ListView) As Integer
        ' Measures only the first item, so every row is taken to have the same height. Throws
        ' InvalidOperationException on an empty list.
        Return VellaZa.Suite.Controls.Common.ListView.GetItemHeight(listView)
    End Function

    ''' <summary>
    ''' Retrieves the current position of the specified scroll bar.
    ''' </summary>
    ''' <param name="listView">The list view containing the scroll bar.</param>
    ''' <param name="orientation">Specifies the scroll bar orientation to retrieve, as either horizontal or vertical.</param>
    ''' <returns>Returns the scroll position of the scroll bar.</returns>
    ''' <remarks></remarks>
    Public Function GetScrollBarPosition(ByVal listView As System.Windows.Forms.ListView, ByVal orientation As System.Windows.Forms.Orientation) As Integer
        ' The Orientation value is passed straight through as the native bar argument, so its
        ' numeric value is what the native call receives.
        Return VellaZa.Suite.Controls.Common.ListView.GetScrollBarPositionNew(listView, orientation)
    End Function

    ''' <summary>
    ''' Sets the scroll position of the specified scroll bar.
    ''' </summary>
    ''' <param name="listView">The list view containing the scroll bar.</param>
    ''' <param name="orientation">The scroll bar orientation to set, as either horizontal or vertical.</param>
    ''' <param name="position">The scroll bar position to set.</param>
    ''' <returns>Returns the scroll position of the scroll bar.</returns>
    ''' <remarks></remarks>
    Public Function SetScrollBarPosition(ByVal listView As System.Windows.Forms.ListView, ByVal orientation As System.Windows.Forms.Orientation, ByVal position As Integer) As Integer
        ' A vertical position counts rows, not pixels. It is multiplied by the first item's height,
        ' or by 16 when the list is empty. The return value is always 0.
        Return VellaZa.Suite.Controls.Common.ListView.SetScrollBarPositionNew(listView, orientation, position)
    End Function

    '''<summary>
    ''' Returns the group by the specified name, or creates a new group if none exists with the given name specified.
    ''' </summary>
    ''' <param name="listView">The ListView that contains (or will contain) the specified Group.</param>
    ''' <param name="groupName">The name and text of the Group to search for or create.</param>
    ''' <returns></returns>
    Public Function GetGroupOrCreateNew(ByVal listView As System.Windows.Forms.ListView, ByVal groupName As String, groupText As String) As System.Windows.Forms.ListViewGroup
        ' Group names are matched case-insensitively. groupText is used only when a new group is
        ' created, and an existing group keeps its text.
        Return VellaZa.Suite.Controls.Common.ListView.GetGroupOrCreateNew(listView, groupName, groupText)
    End Function

    Public Function SetGroupState(ByVal listView As System.Windows.Forms.ListView, ByVal state As ListView.ListViewGroupState) As Boolean
        Return VellaZa.Suite.Controls.Common.ListView.SetGroupState(listView, state)
    End Function

    Public Sub SetGroupTitleImage(ByVal listView As System.Windows.Forms.ListView, ByVal group As System.Windows.Forms.ListViewGroup, ByVal imageIndex As Integer)
        VellaZa.Suite.Controls.Common.ListView.SetGroupTitleImage(listView, group, imageIndex)
    End Sub

    Public Sub SetGroupExtendedImage(ByVal listView As System.Windows.Forms.ListView, ByVal group As System.Windows.Forms.ListViewGroup, ByVal imageIndex As Integer)
        VellaZa.Suite.Controls.Common.ListView.SetGroupExtendedImage(listView, group, imageIndex)
    End Sub

    Public Sub SetGroupState(ByVal listView As System.Windows.Forms.ListView, ByVal group As System.Windows.Forms.ListViewGroup, ByVal state As ListView.ListViewGroupState)
        VellaZa.Suite.Controls.Common.ListView.SetGroupState(listView, group, state)
    End Sub

    Public Sub SetGroupSubtitle(ByVal listView As System.Windows.Forms.ListView, ByVal group As System.Windows.Forms.ListViewGroup, ByVal text As String)
        VellaZa.Suite.Controls.Common.ListView.SetGroupSubtitle(listView, group, text)
    End Sub

    Public Sub SetGroupFooter(ByVal listView As System.Windows.Forms.ListView, ByVal group As System.Windows.Forms.ListViewGroup, ByVal text As String, ByVal align As ListView.HeaderFooterAlign)
        VellaZa.Suite.Controls.Common.ListView.SetGroupFooter(listView, group, text, align)
    End Sub


    ''' <summary>
    ''' Removes all selected items from the listview.
    ''' </summary>
    ''' <param name="listView">The listview from which the selected items will be removed.</param>
    ''' <param name="selectionDirection">After the selected items are remove, what item should then be selected.</param>
    ''' <remarks></remarks>
    Public Sub RemoveSelected(ByVal listView As System.Windows.Forms.ListView, ByVal selectionDirection As VellaZa.Suite.Controls.Common.ListView.ItemDirection)
        ' Removes every selected item, then selects the item just before the first removed one, or
        ' the new first item.
        VellaZa.Suite.Controls.Common.ListView.RemoveSelected(listView, selectionDirection)
    End Sub

    ''' <summary>
    ''' Removes all selected items from the listview.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveSelected(ByVal listView As System.Windows.Forms.ListView)
        ' Behaves like the overload above called with ItemDirection.Back.
        VellaZa.Suite.Controls.Common.ListView.RemoveSelected(listView, VellaZa.Suite.Controls.Common.ListView.ItemDirection.Back)
    End Sub

    ''' <summary>
    ''' If the containing listview allows multiselections, it clears the currently selected items and selects the specified item. 
    ''' Otherwise, it just sets the selected status of the item to true (assuming not set to true already).
    ''' </summary>
    ''' <param name="item">The item to select</param>
    ''' <remarks>Requires that the item already be added to the listview.</remarks>
    Public Sub [Select](item As ListViewItem)
        ' SelectSingleItem returns silently on these cases, but this throws for a missing item or
        ' one not yet added to a list view.
        If item Is Nothing Then
            Throw New ArgumentNullException("listViewItem", "The listViewItem is null (Nothing in Visual Basic).")
        End If

        If item.ListView Is Nothing Then
            Throw New ArgumentNullException("listViewItem.ListView", "The listViewItem has not yet been added to any ListView Items collection.")
        End If

        ' Any existing selection is cleared first, so the item ends up as the only selected one
        ' even when MultiSelect is on.
        VellaZa.Suite.Controls.Common.ListView.SelectSingleItem(item)
    End Sub

End Module
End Namespace
