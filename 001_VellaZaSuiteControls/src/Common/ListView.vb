#Region "Options - Imports"

'----------------------------------------------------------------
' Options
'----------------------------------------------------------------

Option Explicit On 
Option Infer On

'----------------------------------------------------------------
' Imports
'----------------------------------------------------------------

Imports VellaZa.Suite.Controls.Utility.Win32.Constants
Imports VellaZa.Suite.Controls.Utility.Win32.Structures
Imports VellaZa.Suite.Controls.Utility.Win32.User32

Imports System.Drawing
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Imports System.Windows.Forms

Imports Newtonsoft.Json

#End Region

Namespace Common
''' <summary>
''' Contains common settings, functions, sub-routines, and properties.
''' </summary>
<System.Xml.Serialization.XmlType("Common.ListView")>
Partial Public Class ListView

#Region "Enumerations"    

    ''' <summary>
    ''' Specifies the ItemSelections mode to use.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ItemSelections
        None = 0
        Inverse = 1
        All = 2
    End Enum

    ''' <summary>
    ''' Specifies a direction in which items can be selected.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ItemDirection
        Back = 0
    End Enum

    ''' <summary>
    ''' Specifies the scrollbar to interact with.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ScrollBar
        Horizontal = 0
        Vertical = 1
    End Enum

#End Region

#Region "AddItem"

    ''' <summary>
    ''' Adds an item to the specified ListView.
    ''' </summary>
    ''' <param name="listView">The listView to add the item to.</param>
    ''' <param name="name">The name of the item.</param>
    ''' <param name="subItemText">The text for the first subitem.</param>
    ''' <param name="tag">Additional information to assign to the .Tag of the item.</param>
    ''' <remarks></remarks>
    Public Shared Sub AddItem(listView As System.Windows.Forms.ListView, name As String, Optional subItemText As String = "", Optional tag As String = "")
        Dim newItem = New ListViewItem
        newItem.Text = name
        ' Tag is stored as a String. FindItemByTag compares by reference, so finding the item
        ' needs this same string instance.
        newItem.Tag = tag

        ' subItemText must not be Nothing. An empty string adds no subitem, so the item then has
        ' only its main text.
        If subItemText.Length > 0 Then
            newItem.SubItems.Add(subItemText)
        End If

        listView.Items.Add(newItem)

        newItem = Nothing
    End Sub

#End Region

#Region "Check"

    ''' <summary>
    ''' Lets SelectPreviousItem re-enter itself through BeginInvoke on the control's thread.
    ''' </summary>
    Private Delegate Sub SelectPreviousItemCallback(ByVal listView As System.Windows.Forms.ListView)
    Private Delegate Sub SelectNextItemCallback(ByVal listView As System.Windows.Forms.ListView)

    Public Shared Function CheckedItemsCount(listView As System.Windows.Forms.ListView) As Integer
        ' Returns 0 for Nothing or an empty list.
        If listView Is Nothing Then Return 0
        If listView.Items.Count = 0 Then Return 0

        Dim count As Integer

        For Each item As ListViewItem In listView.Items
            If item.Checked Then count += 1
        Next

        Return count
    End Function

    Public Shared Sub RemoveChecked(listView As System.Windows.Forms.ListView)
        ' Walks from the end because each removal shrinks CheckedItems, which keeps the indices
        ' still to be visited valid.
        For i As Integer = listView.CheckedItems.Count - 1 To 0 Step -1
            listView.CheckedItems(i).Remove()
        Next
    End Sub


#End Region

#Region "Validation"

    Public Shared Function IsUniqueByText(listView As System.Windows.Forms.ListView, itemText As String) As Boolean

        ' Exact Text comparison. The first match returns False, and an empty list is always
        ' unique.
        For Each item As ListViewItem In listView.Items
            If item.Text = itemText Then Return False
        Next

        Return True
    End Function

#End Region

#Region "First/Last Item Methods"

    ''' <summary>
    ''' Returns the first item of the specified list view.
    ''' </summary>
    ''' <param name="listView">The list view to get the item from.</param>
    ''' <returns>The first item of the list view if found. Otherwise, returns Nothing.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFirstItem(listView As System.Windows.Forms.ListView) As System.Windows.Forms.ListViewItem
        If listView Is Nothing OrElse listView.Items.Count <= 0 Then
            Return Nothing
        End If

        Return listView.Items(0)
    End Function
    ''' <summary>
    ''' Returns the last item of the specified list view.
    ''' </summary>
    ''' <param name="listView">The list view to get the item from.</param>
    ''' <returns>The last item of the list view if found. Otherwise, returns Nothing.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLastItem(ByVal listView As System.Windows.Forms.ListView) As ListViewItem
        If listView Is Nothing OrElse listView.Items.Count <= 0 Then
            Return Nothing
        End If

        Return listView.Items(listView.Items.Count - 1)
    End Function


#End Region

#Region "Select Methods"

    ''' <summary>
    ''' Unselects all selected items.
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <remarks>Does not change an item's focus state.</remarks>
    Public Shared Sub SelectNoItems(listView As System.Windows.Forms.ListView)
        If listView IsNot Nothing AndAlso listView.SelectedItems.Count > 0 Then
            listView.SelectedItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Selects the single item specified.
    ''' </summary>
    ''' <param name="item">The item to be selected.</param>
    ''' <remarks>Requires that the item already be added to the listview.</remarks>
    Public Shared Sub SelectSingleItem(ByVal item As System.Windows.Forms.ListViewItem)
        If item Is Nothing Then
            Exit Sub
        End If

        If item.ListView Is Nothing Then
            Exit Sub
        End If

        If item.ListView.Items.Count = 0 Then
            Exit Sub
        End If

        ' Cleared first so only this item stays selected when MultiSelect is on.
        If item.ListView.SelectedItems.Count > 0 Then
            item.ListView.SelectedItems.Clear()
        End If

        item.Selected = True
        item.Focused = True
        item.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Selects the first item on the list.
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <remarks></remarks>
    Public Shared Sub SelectFirstItem(ByVal listView As System.Windows.Forms.ListView)
        If listView Is Nothing OrElse listView.Items.Count <= 0 Then
            Exit Sub
        End If

        ' Cleared first so the first item is the only one selected.
        listView.SelectedItems.Clear()

        listView.Items(0).Selected = True
        listView.Items(0).Focused = True
        listView.Items(0).EnsureVisible()
    End Sub
    ''' <summary>
    ''' Selects the last item from the list.
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <remarks></remarks>
    Public Shared Sub SelectLastItem(listView As System.Windows.Forms.ListView)
        If listView Is Nothing OrElse listView.Items.Count <= 0 Then
            Exit Sub
        End If

        listView.SelectedItems.Clear()

        listView.Items(listView.Items.Count - 1).Selected = True
        listView.Items(listView.Items.Count - 1).Focused = True
        listView.Items(listView.Items.Count - 1).EnsureVisible()
    End Sub

    ''' <summary>
    ''' Selects the previous item in the list.
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <remarks></remarks>
    Public Shared Sub SelectPreviousItem(listView As System.Windows.Forms.ListView)
        ' When called from another thread, this only posts the call to the control's thread and
        ' returns at once. The selection changes later.
        If listView.InvokeRequired Then
            Dim d As New SelectPreviousItemCallback(AddressOf SelectPreviousItem)

            listView.BeginInvoke(d, New Object() {listView})
        Else
            ' Nothing changes without a selection, or when the first selected item is already at
            ' index 0.
            If listView Is Nothing OrElse listView.Items.Count <= 0 OrElse listView.SelectedItems.Count = 0 OrElse listView.SelectedItems(0).Index <= 0 Then
                Exit Sub
            End If

            ' Read before Clear, because Clear empties SelectedItems.
            Dim pos As Integer = listView.SelectedItems(0).Index - 1

            listView.SelectedItems.Clear()

            listView.Items(pos).Selected = True
            listView.Items(pos).Focused = True
            listView.Items(pos).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Selects the next item of the list.
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <remarks></remarks>
    Public Shared Sub SelectNextItem(listView As System.Windows.Forms.ListView)
        ' Same cross-thread handling as SelectPreviousItem: the call is posted and not waited for.
        If listView.InvokeRequired Then
            Dim d As New SelectNextItemCallback(AddressOf SelectNextItem)

            listView.BeginInvoke(d, New Object() {listView})
        Else
            ' The last item's Index is Items.Count - 1, so this stops once the selection is at the
            ' bottom, and without a selection.
            If listView Is Nothing OrElse listView.Items.Count <= 0 OrElse listView.SelectedItems.Count = 0 OrElse listView.SelectedItems(0).Index >= listView.Items(listView.Items.Count - 1).Index Then
                Exit Sub
            End If

            ' Read before Clear, because Clear empties SelectedItems.
            Dim pos As Integer = listView.SelectedItems(0).Index + 1

            listView.SelectedItems.Clear()

            listView.Items(pos).Selected = True
            listView.Items(pos).Focused = True
            listView.Items(pos).EnsureVisible()
        End If
    End Sub

    Public Shared Sub SelectItems(ByVal listView As System.Windows.Forms.ListView, ByVal mode As VellaZa.Suite.Controls.Common.ListView.ItemSelections)
        ' The existing selection is cleared before the mode is applied to each item, except for
        ' Inverse, which inverts the selection as it was.
        If listView IsNot Nothing AndAlso mode <> ItemSelections.Inverse AndAlso listView.SelectedItems.Count > 0 Then
            listView.SelectedItems.Clear()
        End If

        ' BeginUpdate and EndUpdate hold off repainting until every item has been changed.
        listView.BeginUpdate()

        For i As Integer = 0 To listView.Items.Count - 1
            If mode = ItemSelections.All Then
                listView.Items(i).Selected = True
            ElseIf mode = ItemSelections.Inverse Then
                listView.Items(i).Selected = Not listView.Items(i).Selected
            ElseIf mode = ItemSelections.None Then
                listView.Items(i).Selected = False
            End If
        Next

        listView.EndUpdate()
    End Sub

#End Region

#Region "FindItemByTag"

    ''' <summary>
    ''' Returns the first <a>System.Windows.Forms.ListViewItem</a> found matching the specified Tag.
    ''' </summary>
    ''' <param name="listView">The listView containing the listViewItem.Tag.</param>
    ''' <param name="tag">The tag to match the listViewItem.Tag.</param>
    ''' <returns></returns>
    ''' <remarks>Returns Nothing if no item is found with the Tag specified.</remarks>
    Public Shared Function FindItemByTag(listView As System.Windows.Forms.ListView, tag As Object) As System.Windows.Forms.ListViewItem

        If listView Is Nothing Then
            Throw New ArgumentNullException("listView", "The listView property is null (Nothing in Visual Basic).")
        End If

        For Each item As ListViewItem In listView.Items
            ' Reference comparison (Is). A number or other structure is boxed separately, so it
            ' matches only when the same boxed object is passed. A string matches only as the same
            ' instance.
            If item.Tag Is tag Then
                Return item
            End If
        Next

        Return Nothing
    End Function

#End Region

#Region "GetGroupOrCreateNew"

    ''' <summary>
    ''' Returns the group by the specified name, or creates a new group if none exists with the given name specified.
    ''' </summary>
    ''' <param name="listView">The <a>System.Windows.Forms.ListView</a> that contains (or will contain) the specified Group.</param>
    ''' <param name="groupName">The name and text of the Group to search for or create.</param>
    ''' <returns></returns>
    Public Shared Function GetGroupOrCreateNew(listView As System.Windows.Forms.ListView, groupName As String, groupText As String) As System.Windows.Forms.ListViewGroup
        For Each grp As ListViewGroup In listView.Groups
            ' Case-insensitive match on Name, and the first match wins.
            If grp.Name.ToLower() = groupName.ToLower() Then Return grp
        Next

        ' groupText is used only here, so an existing group's text is never changed.
        Return listView.Groups.Add(groupName, groupText)
    End Function

#End Region

#Region "SetGroup"

    ''' <summary>
    ''' Sends LVM_SETGROUPINFO (Windows Vista and later) for the group. The list view knows the
    ''' group by the framework's internal group ID.
    ''' </summary>
    Private Shared Function SetGroupInfo(listView As System.Windows.Forms.ListView, group As ListViewGroup, info As LVGROUP) As Boolean
        info.cbSize = Marshal.SizeOf(GetType(LVGROUP))
        Dim id As Integer = GetType(ListViewGroup).GetProperty("ID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(group, Nothing)
        Return UnsafeNativeMethods.SendMessage(listView.Handle, ListViewMessages.LVM_SETGROUPINFO, New IntPtr(id), info) <> New IntPtr(-1)
    End Function

    ''' <summary>
    ''' Gives every group of the list view the state. Returns False when any group refused it.
    ''' </summary>
    Public Shared Function SetGroupState(listView As System.Windows.Forms.ListView, state As VellaZa.Suite.Controls.ListView.ListViewGroupState) As Boolean
        Dim result As Boolean = True
        For Each group As ListViewGroup In listView.Groups
            result = SetGroupInfo(listView, group, New LVGROUP With {.mask = ListViewGroupFlags.LVGF_STATE, .stateMask = &HFF, .state = state}) AndAlso result
        Next
        Return result
    End Function

    Public Shared Sub SetGroupState(listView As System.Windows.Forms.ListView, group As ListViewGroup, state As VellaZa.Suite.Controls.ListView.ListViewGroupState)
        SetGroupInfo(listView, group, New LVGROUP With {.mask = ListViewGroupFlags.LVGF_STATE, .stateMask = &HFF, .state = state})
    End Sub

    Public Shared Sub SetGroupTitleImage(listView As System.Windows.Forms.ListView, group As ListViewGroup, imageIndex As Integer)
        SetGroupInfo(listView, group, New LVGROUP With {.mask = ListViewGroupFlags.LVGF_TITLEIMAGE, .iTitleImage = imageIndex})
    End Sub

    Public Shared Sub SetGroupExtendedImage(listView As System.Windows.Forms.ListView, group As ListViewGroup, imageIndex As Integer)
        SetGroupInfo(listView, group, New LVGROUP With {.mask = ListViewGroupFlags.LVGF_EXTENDEDIMAGE, .iExtendedImage = imageIndex})
    End Sub

    Public Shared Sub SetGroupSubtitle(listView As System.Windows.Forms.ListView, group As ListViewGroup, text As String)
        SetGroupInfo(listView, group, New LVGROUP With {.mask = ListViewGroupFlags.LVGF_SUBTITLE, .pszSubtitle = text, .cchSubtitle = text.Length})
    End Sub

    ''' <summary>
    ''' The footer's alignment is LVGA_FOOTER_LEFT (8) shifted by align; the header keeps the
    ''' group's own alignment (LVGA_HEADER_LEFT 1, CENTER 2, RIGHT 4).
    ''' </summary>
    Public Shared Sub SetGroupFooter(listView As System.Windows.Forms.ListView, group As ListViewGroup, text As String, align As VellaZa.Suite.Controls.ListView.HeaderFooterAlign)
        Dim headerAlign As Integer = If(group.HeaderAlignment = HorizontalAlignment.Left, 1, If(group.HeaderAlignment = HorizontalAlignment.Center, 2, 4))
        SetGroupInfo(listView, group, New LVGROUP With {.mask = ListViewGroupFlags.LVGF_FOOTER Or ListViewGroupFlags.LVGF_ALIGN, .pszFooter = text, .cchFooter = text.Length, .uAlign = headerAlign Or (8 << align)})
    End Sub

#End Region

#Region "GetItemHeight"

    Public Shared Function GetItemHeight(ByVal listView As System.Windows.Forms.ListView) As Integer
        If listView.Items.Count = 0 Then
            Throw New InvalidOperationException("ListView needs to have at least one item within its Items collection.")
        End If

        ' Row height is taken from the first item alone, so uniform rows are assumed.
        Return listView.GetItemRect(0, ItemBoundsPortion.Entire).Height
    End Function

#End Region

#Region "GetScrollBarPositionNew"

    Public Shared Function GetScrollBarPositionNew(listView As System.Windows.Forms.ListView, orientation As System.Windows.Forms.Orientation) As Integer
        ' Orientation is passed unchanged as the bar argument.
        Return VellaZa.Suite.Controls.Utility.Win32.User32.UnsafeNativeMethods.GetScrollPos(listView.Handle, orientation)
    End Function

#End Region

#Region "SetScrollBarPositionNew"

    Public Shared Function SetScrollBarPositionNew(listView As System.Windows.Forms.ListView, orientation As System.Windows.Forms.Orientation, position As Integer) As Integer
        ' Fallback row height in pixels, used when there is no item to measure.
        Dim iH As Integer = 16

        If listView.Items.Count > 0 Then
            iH = listView.GetItemRect(0).Height
        End If

        ' Message 4116 scrolls relatively, so the distance is taken from the current position.
        ' A vertical distance in rows is converted to pixels. For example, from row 2 to row 5
        ' with 17-pixel rows gives 51. A horizontal one is in the bar's own units.
        Dim iPosition As Integer = (position - GetScrollBarPositionNew(listView, orientation)) * If(orientation = System.Windows.Forms.Orientation.Vertical, iH, 1)

        ' The distance goes in wParam for a horizontal bar and in lParam for a vertical one.
        VellaZa.Suite.Controls.Utility.Win32.User32.UnsafeNativeMethods.SendMessage(listView.Handle, _
                                                                                    CType(4116, UInt32),
                                                                                    If(orientation = System.Windows.Forms.Orientation.Horizontal, New IntPtr(iPosition), IntPtr.Zero),
                                                                                    If(orientation = System.Windows.Forms.Orientation.Horizontal, IntPtr.Zero, New IntPtr(iPosition)))
        ' Always 0, whatever the message returned.
        Return 0
    End Function

#End Region

#Region "GetScrollBarPosition"

    ''' <summary>
    ''' Retrieves the current position of the specified scroll bar.
    ''' </summary>
    ''' <param name="listView">The list view containing the scroll bar.</param>
    ''' <param name="bar">Specifies the <a>VellaZa.Suite.Controls.Common.ListView.ScrollBar</a> value, indicating which scroll bar to get the position.</param>
    ''' <returns></returns>
    Public Shared Function GetScrollBarPosition(listView As System.Windows.Forms.ListView, bar As VellaZa.Suite.Controls.Common.ListView.ScrollBar) As VellaZa.Suite.Controls.Utility.Win32.Structures.SCROLLINFO
        Dim scrollInfo As New VellaZa.Suite.Controls.Utility.Win32.Structures.SCROLLINFO()

        ' cbSize must hold the structure size before the native call, which reads it to know the
        ' layout.
        scrollInfo.cbSize = Marshal.SizeOf(scrollInfo)
        scrollInfo.fMask = VellaZa.Suite.Controls.Utility.Win32.Constants.ScrollBarFlags.SBS_SIZEGRIP

        UnsafeNativeMethods.GetScrollInfo(listView.Handle, bar, scrollInfo)

        Return scrollInfo
    End Function

#End Region

#Region "SetScrollBarPosition"

    ''' <summary>
    ''' Sets the scroll position of the specified scroll bar.
    ''' </summary>
    ''' <param name="listView">The list view containing the scroll bar.</param>
    ''' <param name="bar">Specifies the <a>VellaZa.Suite.Controls.Common.ListView.ScrollBar</a> value, indicating which scroll bar to set the position.</param>
    ''' <param name="scrollInfo">Specifies the <a>VellaZa.Suite.Controls.Utility.Win32.Structures.SCROLLINFO</a> object.</param>
    Public Shared Sub SetScrollBarPosition(listView As System.Windows.Forms.ListView,
                                                   bar As VellaZa.Suite.Controls.Common.ListView.ScrollBar,
                                                   ByRef scrollInfo As VellaZa.Suite.Controls.Utility.Win32.Structures.SCROLLINFO)

        ' Applies scrollInfo to the bar first. The view is then scrolled separately to the
        ' nTrackPos row, from the position it had before.
        Dim iCurrent As Integer = UnsafeNativeMethods.GetScrollPos(listView.Handle, bar)
        UnsafeNativeMethods.SetScrollInfo(listView.Handle, bar, scrollInfo, True)

        Dim iH As Integer = 16

        If listView.Items.Count > 0 Then
            iH = listView.GetItemRect(0).Height
        End If

        ' nTrackPos is the target: a row on the vertical bar, the bar's own units on the horizontal
        ' one. For example, from row 1 to row 4 at 16 pixels gives 48.
        Dim iPosition As Integer = (scrollInfo.nTrackPos - iCurrent) * If(bar = ScrollBar.Vertical, iH, 1)

        Console.WriteLine("nTrackPos: " + scrollInfo.nTrackPos.ToString + ", Pos: " + iPosition.ToString)

        UnsafeNativeMethods.SendMessage(listView.Handle, _
                                        CType(4116, UInt32), _
                                        If(bar = ScrollBar.Horizontal, New IntPtr(iPosition), IntPtr.Zero), _
                                        If(bar = ScrollBar.Horizontal, IntPtr.Zero, New IntPtr(iPosition)))
    End Sub

#End Region

#Region "RemoveSelected"

    ''' <summary>
    ''' Removes all the items that have been selected from the listview.
    ''' </summary>
    ''' <param name="listView">The listview to remove the selected items from.</param>
    ''' <param name="selectionDirection">A VellaZa.Suite.Controls.Common.ListView.ItemDirection value.</param>
    ''' <returns>The index of the item that was selected after the remove operation has taken place. If nothing selected, -1 is returned.</returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveSelected(listView As System.Windows.Forms.ListView,
                                           selectionDirection As VellaZa.Suite.Controls.Common.ListView.ItemDirection) As Integer

        If listView Is Nothing Then
            Throw New ArgumentException("The specified listview is null (Nothing in Visual Basic).", "listView")
        End If
        ' -1 means no item was removed.
        If listView.Items.Count = 0 Then Return -1
        If listView.SelectedItems.Count = 0 Then Return -1

        ' This is the first selected item's index moved back one, unless it is already 0. That
        ' item is never selected, so it survives removal at the same index. Example: five items
        ' with 2 and 3 selected gives 1. Removing item 0 alone gives 0, which is then the old item
        ' 1.
        Dim nextIndex As Integer = listView.SelectedItems(0).Index

        If nextIndex > 0 Then
            nextIndex -= 1
        End If

        listView.BeginUpdate()

        ' Walks from the end so removing an item does not shift the indices still to be visited.
        For i As Integer = listView.Items.Count - 1 To 0 Step -1
            If listView.Items(i).Selected Then
                listView.Items(i).Remove()
            End If
        Next

        If listView.Items.Count > 0 Then
            If nextIndex > listView.Items.Count - 1 Then
                nextIndex = listView.Items.Count - 1
            End If

            listView.Items(nextIndex).Selected = True
            listView.Items(nextIndex).Focused = True
            listView.Items(nextIndex).EnsureVisible()
        End If

        listView.EndUpdate()

        ' Read after EndUpdate. The result is -1 when the list is now empty.
        If listView.SelectedItems.Count > 0 Then
            Return listView.SelectedItems(0).Index
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Removes all the items that have been selected from the listview.
    ''' </summary>
    ''' <param name="listView">The listview to remove the selected items from.</param>
    Public Sub RemoveSelected(listView As System.Windows.Forms.ListView)
        ' Discards the index that the Shared overload returns.
        RemoveSelected(listView, ItemDirection.Back)
    End Sub

#End Region

#Region "MoveItem"

    ''' <summary>
    ''' Moves the specified item up within its parent items collection (if within a group doesn't move out of order).
    ''' </summary>
    ''' <param name="listView">The listview containing the first selected item.</param>
    ''' <param name="item">The item to move up.</param>
    ''' <remarks>If item is Nothing (Visual Basic) then the first selected item.</remarks>
    Public Shared Sub MoveItemUp(listView As System.Windows.Forms.ListView, ByRef item As ListViewItem)
        If listView Is Nothing Then Exit Sub

        ' item is ByRef here, so when Nothing is passed the caller's variable receives the first
        ' selected item.
        If item Is Nothing Then
            If listView.SelectedItems.Count = 0 Then Exit Sub
            item = listView.SelectedItems(0)
        End If

        If (listView.SelectedItems.Count > 0) AndAlso (listView.SelectedItems(0).Index > 0) Then
            listView.BeginUpdate()

            ' With groups shown, the item moves within its group's own item order, not the overall
            ' Items order.
            If listView.Groups.Count > 0 AndAlso listView.ShowGroups AndAlso item.Group IsNot Nothing Then
                Dim grp As ListViewGroup = item.Group
                ' The item's position in the group before removal, minus one. The first item of a
                ' group stays first.
                Dim pos As Integer = Math.Max(item.Group.Items.IndexOf(item) - 1, 0)

                grp.Items.Remove(item)
                grp.Items.Insert(pos, item)

                item.Group = grp
            Else
                ' Taken before RemoveAt. After removal this index is the slot directly above the
                ' item's old place.
                Dim pos As Integer = item.Index - 1

                listView.Items.RemoveAt(item.Index)
                listView.Items.Insert(pos, item)

                ' Selection, focus and visibility are set again on the reinserted item.
                item.Selected = True
                item.Focused = True
                item.EnsureVisible()
            End If

            listView.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Moves the specified item down within its parent items collection (if within a group doesn't move out of order).
    ''' </summary>
    ''' <param name="listView">The listview containing the first selected item.</param>
    ''' <param name="item">The item to move down.</param>
    ''' <remarks>If item is Nothing (Visual Basic) then the first selected item.</remarks>
    Public Shared Sub MoveItemDown(listView As System.Windows.Forms.ListView, item As ListViewItem)
        If listView Is Nothing Then Exit Sub

        If item Is Nothing Then
            If listView.SelectedItems.Count = 0 Then Exit Sub
            item = listView.SelectedItems(0)
        End If

        If (listView.SelectedItems.Count > 0) AndAlso (listView.SelectedItems(0).Index < listView.Items.Count - 1) Then
            ' Computed before removal. An item at index 2 of 5 is removed, leaving 4 items, and
            ' reinserted at 3, one below its old place.
            Dim pos As Integer = item.Index + 1

            listView.BeginUpdate()

            listView.Items.RemoveAt(item.Index)
            listView.Items.Insert(pos, item)

            item.Selected = True
            item.Focused = True
            item.EnsureVisible()

            listView.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Moves the specified item to the top of its parent items collection.
    ''' </summary>
    ''' <param name="listView">The listview containing the first selected item.</param>
    ''' <param name="item">The item to move to the top.</param>
    ''' <remarks>If item is Nothing (Visual Basic) then the first selected item.</remarks>
    Public Shared Sub MoveItemToTop(listView As System.Windows.Forms.ListView, item As ListViewItem)
        If listView Is Nothing Then Exit Sub

        If item Is Nothing Then
            If listView.SelectedItems.Count = 0 Then Exit Sub
            item = listView.SelectedItems(0)
        End If

        If (listView.SelectedItems.Count > 0) AndAlso (listView.SelectedItems(0).Index > 0) Then
            listView.BeginUpdate()

            listView.Items.RemoveAt(item.Index)
            listView.Items.Insert(0, item)

            item.Selected = True
            item.Focused = True
            item.EnsureVisible()

            listView.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Moves the specified item to the bottom of its parent items collection.
    ''' </summary>
    ''' <param name="listView">The listview containing the first selected item.</param>
    ''' <param name="item">The item to move to the bottom.</param>
    ''' <remarks>If item is Nothing (Visual Basic) then the first selected item.</remarks>
    Public Shared Sub MoveItemToBottom(listView As System.Windows.Forms.ListView, item As ListViewItem)
        If listView Is Nothing Then Exit Sub

        If item Is Nothing Then
            If listView.SelectedItems.Count = 0 Then Exit Sub
            item = listView.SelectedItems(0)
        End If

        If (listView.SelectedItems.Count > 0) AndAlso (listView.SelectedItems(0).Index < listView.Items.Count - 1) Then
            listView.BeginUpdate()

            listView.Items.RemoveAt(item.Index)
            ' After RemoveAt, Count is the end position, so this appends the item.
            listView.Items.Insert(listView.Items.Count, item)

            item.Selected = True
            item.Focused = True
            item.EnsureVisible()

            listView.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the specified buttons based upon their contextual availability at the time this is called.
    ''' </summary>
    ''' <param name="listView">The listview to by the function for determined whether or not the specified buttons should be enabled.</param>
    ''' <param name="moveUpCtrl">Optional. The control used to move the specified items up on the list.</param>
    ''' <param name="moveDownCtrl">Optional. The control used to move the specified items down on the list.</param>
    ''' <param name="moveToTopCtrl">Optional. The control used to move the specified items to the top on the list.</param>
    ''' <param name="moveToBottomCtrl">Optional. The control used to move the specified items to the bottom on the list.</param>
    ''' <remarks></remarks>
    Public Shared Sub MoveItemArrowsUpdate(listView As System.Windows.Forms.ListView,
                                            moveUpCtrl As Object,
                                            moveDownCtrl As Object,
                                            moveToTopCtrl As Object,
                                            moveToBottomCtrl As Object)

        If listView Is Nothing Then Exit Sub
        ' With no items or no selection, every given control is disabled and the rest is skipped.
        ' Controls passed as Nothing are ignored.
        If (listView.Items.Count = 0) Or (listView.SelectedItems.Count = 0) Then
            ' Controls are typed Object, so Enabled is resolved by late binding at run time. Any
            ' object with a Boolean Enabled property works, and one without it throws.
            If moveUpCtrl IsNot Nothing Then
                If moveUpCtrl.Enabled Then moveUpCtrl.Enabled = False
            End If

            If moveDownCtrl IsNot Nothing Then
                If moveDownCtrl.Enabled Then moveDownCtrl.Enabled = False
            End If

            If moveToTopCtrl IsNot Nothing Then
                If moveToTopCtrl.Enabled Then moveToTopCtrl.Enabled = False
            End If

            If moveToBottomCtrl IsNot Nothing Then
                If moveToBottomCtrl.Enabled Then moveToBottomCtrl.Enabled = False
            End If

            Exit Sub
        End If


        Dim enabled As Boolean = True

        If moveUpCtrl IsNot Nothing Then
            ' Up and To Top are enabled unless the first selected item is already first. Down and
            ' To Bottom are enabled unless it is last.
            enabled = (listView.SelectedItems(0).Index > 0)
            ' Enabled is only written when the value changes.
            If moveUpCtrl.Enabled <> enabled Then
                moveUpCtrl.Enabled = enabled
            End If
        End If

        If moveDownCtrl IsNot Nothing Then
            enabled = (listView.SelectedItems(0).Index < listView.Items.Count - 1)
            If moveDownCtrl.Enabled <> enabled Then
                moveDownCtrl.Enabled = enabled
            End If
        End If

        If moveToTopCtrl IsNot Nothing Then
            enabled = (listView.SelectedItems(0).Index > 0)
            If moveToTopCtrl.Enabled <> enabled Then
                moveToTopCtrl.Enabled = enabled
            End If
        End If

        If moveToBottomCtrl IsNot Nothing Then
            enabled = (listView.SelectedItems(0).Index < listView.Items.Count - 1)
            If moveToBottomCtrl.Enabled <> enabled Then
                moveToBottomCtrl.Enabled = enabled
            End If
        End If
    End Sub

#End Region

#Region "ListView Item Appearance"

    ''' <summary>
    ''' Applies the specified BackColor to the listViewItem, and all sub items.
    ''' </summary>
    ''' <param name="item">The item in which the subitems should have this BackColor applied to.</param>
    ''' <param name="backColor">The BackColor to apply to the item, and all subitems.</param>
    ''' <remarks></remarks>
    Public Shared Sub SetItemBackColor(item As ListViewItem, backColor As Color)
        If item Is Nothing Then
            Throw New ArgumentNullException("item", "The item parameter cannot be null (Nothing in Visual Basic).")
        End If

        If item.SubItems.Count = 0 Then
            Exit Sub
        End If

        ' SubItems(0) is the item itself, so this also colours the main text cell. Colours on
        ' later subitems show only when the item's UseItemStyleForSubItems is False.
        For s As Integer = 0 To item.SubItems.Count - 1
            item.SubItems(s).BackColor = backColor
        Next
    End Sub

    ''' <summary>
    ''' Applies the specified ForeColor to the listViewItem, and all sub items.
    ''' </summary>
    ''' <param name="item">The item in which the subitems should have this ForeColor applied to.</param>
    ''' <param name="foreColor">The ForeColor to apply to the item, and all subitems.</param>
    ''' <remarks></remarks>
    Public Shared Sub SetItemForeColor(item As ListViewItem, foreColor As Color)
        If item Is Nothing Then
            Throw New ArgumentNullException("item", "The item parameter cannot be null (Nothing in Visual Basic).")
        End If

        If item.SubItems.Count = 0 Then
            Exit Sub
        End If

        ' Follows the same rules as SetItemBackColor, for ForeColor.
        For s As Integer = 0 To item.SubItems.Count - 1
            item.SubItems(s).ForeColor = foreColor
        Next
    End Sub

#End Region

End Class
End Namespace
