' Provides two shared pieces of WinForms menu plumbing: one lazily built context menu for
' RichTextBox controls, and a most-recently-used list shown as numbered entries in a parent menu's
' drop-down. The context menu's Opening handler enables commands from the state of whichever box
' opened it, and each click handler finds that box again through the clicked item's owning menu.
' The recently-used list keeps its Item list and the drop-down in step, newest first. AddItem,
' RemoveItem and PopulateMenu change both and then renumber labels and shortcuts, while clicks
' surface through ItemClick. Load and Save persist the list as XML.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty.StringEmptyExtensions
Imports Newtonsoft.Json
Imports ItemClickEventArgs = VellaZa.Suite.Controls.Common.Menu.MostRecentlyUsed.ItemClickEventArgs

Namespace Common
    Public Class Menu

#Region "Rich Text Box Context Menu"

        Private Shared _richTextBoxContextMenu As ContextMenuStrip

        Public Shared ReadOnly Property RichTextBoxContextMenu As ContextMenuStrip
            Get
                ' The menu is built on first access and then reused, so every box shares the same
                ' item objects. The box being served is worked out on each use from SourceControl.
                If _richTextBoxContextMenu Is Nothing Then
                    _richTextBoxContextMenu = CreateRichTextBoxContextMenu()
                End If
                Return _richTextBoxContextMenu
            End Get
        End Property

        Private Shared Function CreateRichTextBoxContextMenu() As ContextMenuStrip
            Dim contextMenu As New ContextMenuStrip()
            ' Each item gets a Name so the Opening handler can look it up by key rather than by
            ' position, which the separators would otherwise shift.
            contextMenu.Items.Add(New ToolStripMenuItem("&Undo", My.Resources.undo, AddressOf RichTextBoxContextMenu_Undo_Click) With {.Name = "rtbUndo"})
            contextMenu.Items.Add(New ToolStripSeparator())
            contextMenu.Items.Add(New ToolStripMenuItem("C&ut", My.Resources.cut, AddressOf RichTextBoxContextMenu_Cut_Click) With {.Name = "rtbCut"})
            contextMenu.Items.Add(New ToolStripMenuItem("&Copy", My.Resources.copy, AddressOf RichTextBoxContextMenu_Copy_Click) With {.Name = "rtbCopy"})
            contextMenu.Items.Add(New ToolStripMenuItem("&Paste", My.Resources.paste, AddressOf RichTextBoxContextMenu_Paste_Click) With {.Name = "rtbPaste"})
            contextMenu.Items.Add(New ToolStripSeparator())
            contextMenu.Items.Add(New ToolStripMenuItem("Go to Address...", Nothing, AddressOf RichTextBoxContextMenu_GoTo_Click) With {.Name = "rtbGoToAddress"})
            contextMenu.Items.Add(New ToolStripMenuItem("Search Google...", Nothing, AddressOf RichTextBoxContextMenu_Search_Click) With {.Name = "rtbSearchGoogle"})
            contextMenu.Items.Add(New ToolStripSeparator())
            contextMenu.Items.Add(New ToolStripMenuItem("Select &All", Nothing, AddressOf RichTextBoxContextMenu_SelectAll_Click) With {.Name = "rtbSelectAll"})
            contextMenu.Items.Add(New ToolStripMenuItem("&Delete", Nothing, AddressOf RichTextBoxContextMenu_Delete_Click) With {.Name = "rtbDelete"})
            AddHandler contextMenu.Opening, AddressOf RichTextBoxContextMenu_Opening
            Return contextMenu
        End Function

        Private Shared Sub RichTextBoxContextMenu_Opening(sender As Object, e As CancelEventArgs)
            ' CType throws when the source control is not a RichTextBox, so the menu is meant only
            ' for those boxes. The Nothing check covers an opening with no source control.
            Dim owner As System.Windows.Forms.RichTextBox = CType(CType(sender, ContextMenuStrip).SourceControl, System.Windows.Forms.RichTextBox)
            If owner IsNot Nothing Then
                _richTextBoxContextMenu.Items("rtbUndo").Enabled = owner.CanUndo
                _richTextBoxContextMenu.Items("rtbCut").Enabled = Not owner.ReadOnly
                ' Copy stays enabled with no selection because the Copy handler falls back to the
                ' whole text; it only needs some text to exist.
                _richTextBoxContextMenu.Items("rtbCopy").Enabled = owner.TextLength > 0
                _richTextBoxContextMenu.Items("rtbPaste").Enabled = Not owner.ReadOnly
                _richTextBoxContextMenu.Items("rtbSelectAll").Enabled = owner.TextLength > 0
                _richTextBoxContextMenu.Items("rtbDelete").Enabled = Not owner.ReadOnly
                _richTextBoxContextMenu.Items("rtbGoToAddress").Enabled = owner.SelectedText.Length > 0 AndAlso (owner.SelectedText.StartsWith("http://") OrElse owner.SelectedText.StartsWith("www."))
                _richTextBoxContextMenu.Items("rtbSearchGoogle").Enabled = owner.SelectedText.Length > 0
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_Undo_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                owner.Undo()
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_Cut_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                owner.Cut()
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_Copy_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                ' With nothing selected, the whole text is selected first, so Copy always puts
                ' something on the clipboard when the box has text.
                If owner.SelectedText.Length = 0 Then
                    owner.SelectAll()
                End If
                owner.Copy()
                ' The selection is cleared in both cases, so a selection the user had made does
                ' not survive the copy.
                owner.DeselectAll()
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_Paste_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                owner.Paste()
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_SelectAll_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                owner.SelectAll()
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_Delete_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                ' Assigning an empty string removes only the selected text; with nothing selected,
                ' the text is unchanged.
                owner.SelectedText = ""
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_GoTo_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                Dim address As String = owner.SelectedText.Trim()
                If Not address.IsEmpty() Then
                    Try
                        ' The string is handed to the shell, which opens it with its associated
                        ' program. Failures are reported in a message box instead of propagating.
                        Process.Start(address)
                    Catch ex As Exception
                        MessageBox.Show("There was an error attempting to launch the system's default web-browser." & vbCrLf & vbCrLf & "    Error: " & ex.Message, "Goto Address Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End Try
                End If
            End If
        End Sub

        Private Shared Sub RichTextBoxContextMenu_Search_Click(sender As Object, e As EventArgs)
            Dim owner As System.Windows.Forms.RichTextBox = GetRtbOwner(sender)
            If owner IsNot Nothing Then
                Dim query As String = owner.SelectedText.Trim()
                If Not query.IsEmpty() Then
                    Try
                        ' The query is percent-encoded so that spaces and reserved characters stay
                        ' inside the q parameter, e.g. "a b&c" becomes "a%20b%26c".
                        Process.Start("https://www.google.co.uk/search?q=" & Uri.EscapeDataString(query))
                    Catch ex As Exception
                        MessageBox.Show("There was an error attempting to launch a web-browser." & vbCrLf & vbCrLf & "    Error: " & ex.Message, "Search Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Finds the box a click applies to through the clicked item's owning strip and that
        ''' strip's SourceControl. Returns Nothing if the sender is not a tool strip item or has no
        ''' owner.
        ''' </summary>
        Private Shared Function GetRtbOwner(sender As Object) As System.Windows.Forms.RichTextBox
            If Not TypeOf sender Is ToolStripItem Then
                Return Nothing
            End If

            Dim ownerMenu As ContextMenuStrip = CType(CType(sender, ToolStripItem).Owner, ContextMenuStrip)
            If ownerMenu Is Nothing Then
                Return Nothing
            End If

            Return CType(ownerMenu.SourceControl, System.Windows.Forms.RichTextBox)
        End Function

#End Region

#Region "Code"

        ''' <summary>
        ''' Keeps an Item list and ParentMenu's drop-down entries in parallel, newest at index 0,
        ''' and each entry's Tag holds its Item. ParentMenu must be set before any method touches
        ''' the menu, and the drop-down must hold only entries created here, because RemoveItem
        ''' casts every Tag to Item.
        ''' </summary>
        Public Class MostRecentlyUsed
            Implements IDisposable

            Public Class Item
                <Category(""), DefaultValue(""), Description(""), Browsable(True), XmlAttribute>
                Public Property Name As String = ""
                <Category(""), DefaultValue(""), Description(""), Browsable(True), XmlAttribute>
                Public Property File As String
                    Get
                        Return m_File
                    End Get
                    Set(value As String)
                        m_File = value
                        ' Setting File also derives Name. A value containing a backslash gives its
                        ' file-name part (dir\report.txt gives report.txt), and a 3-character
                        ' value without a backslash is used as is. An empty value clears Name, and
                        ' any other value leaves Name unchanged.
                        If m_File.IsNotEmpty() Then
                            If (m_File.Contains("\")) Then
                                _name = Path.GetFileName(m_File)
                            ElseIf m_File.Length = 3 Then
                                _name = m_File
                            End If
                        Else
                            _name = ""
                        End If
                    End Set
                End Property
                <Category(""), DefaultValue(GetType(Object), Nothing), Description(""), Browsable(True), XmlIgnore, JsonIgnore>
                Public Property Tag As Object
                Private m_File As String = ""

                ''' <summary>
                ''' Sets the fields directly, bypassing the File setter, so the given name is kept
                ''' rather than derived from the path.
                ''' </summary>
                Public Sub New(name As String, file As String)
                    m_File = file
                    _name = name
                End Sub

                Public Sub New(file As String)
                    Me.File = file
                End Sub

                ''' <summary>
                ''' XmlSerializer needs this parameterless constructor to create items when a list
                ''' is loaded.
                ''' </summary>
                Public Sub New()

                End Sub

            End Class

            ''' <summary>
            ''' Clearing removes every entry from the list and from the drop-down, detaching its
            ''' click handler. The flag makes later calls do nothing.
            ''' </summary>
            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not disposedValue Then
                    If disposing Then
                        ClearItems()
                    End If
                End If
                disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

            Public Class ItemClickEventArgs
                Inherits EventArgs

                Public ReadOnly Property MenuItem() As ToolStripMenuItem
                    Get
                        Return m_menuItem
                    End Get
                End Property

                Public ReadOnly Property Item() As Item
                    Get
                        Return m_item
                    End Get
                End Property

                Public Sub New(menuItem As ToolStripMenuItem, item As Item)
                    m_menuItem = menuItem
                    m_item = item
                End Sub

                Private ReadOnly m_menuItem As ToolStripMenuItem
                Private ReadOnly m_item As Item
            End Class

            Public Event ItemClick As ItemClickEventHandler
            Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

            ''' <summary>
            ''' Modifier keys combined with digit keys to form entry shortcuts. Unless this includes
            ''' Control, Shift or Alt, RecalculateItems assigns no shortcuts.
            ''' </summary>
            <Category(""), DefaultValue(GetType(Keys), "Control"), Description(""), Browsable(True)>
            Public Property ShortcutQualifiers As Keys = Keys.Control
            <Category(""), DefaultValue(GetType(ToolStripMenuItem), Nothing), Description(""), Browsable(True), XmlIgnore, JsonIgnore>
            Public Property ParentMenu As ToolStripMenuItem

            ''' <summary>
            ''' Returns the live list, not a copy. Items added through it get no menu entries until
            ''' PopulateMenu runs.
            ''' </summary>
            Public ReadOnly Property Items() As List(Of MostRecentlyUsed.Item)
                Get
                    Return _items
                End Get
            End Property

            Public Sub New(parentMenu As ToolStripMenuItem)
                Me.ParentMenu = parentMenu
                _items = New List(Of Item)()
            End Sub

            Public Sub New()
                _items = New List(Of Item)()
            End Sub

            Public Sub AddItem([file] As String)
                AddItem(New Item([file]))
            End Sub

            ''' <summary>
            ''' An existing entry with the same File is moved to the top instead of being
            ''' duplicated. For example, adding b to [a, b, c] removes b and inserts it at 0, and
            ''' the menu is relabelled 1. b, 2. a, 3. c.
            ''' </summary>
            Public Sub AddItem(item As Item)
                If GetItemByFile(item) IsNot Nothing Then
                    RemoveItem(item)
                End If

                _items.Insert(0, item)

                ParentMenu.DropDownItems.Insert(0, _
                New ToolStripMenuItem(item.Name, Nothing, _
                AddressOf DoItemClick) With { _
                .Tag = item _
                })

                RecalculateItems()
            End Sub

            ''' <summary>
            ''' Matches by File, not by reference, so any Item with the same path removes the stored
            ''' one and its menu entry.
            ''' </summary>
            Public Sub RemoveItem(item As Item)
                Dim existing = GetItemByFile(item)

                If existing IsNot Nothing Then
                    _items.Remove(existing)

                    For Each dropDownItem As ToolStripItem In ParentMenu.DropDownItems
                        If DirectCast(dropDownItem.Tag, Item).File = item.File Then
                            RemoveHandler dropDownItem.Click, AddressOf DoItemClick
                            ParentMenu.DropDownItems.Remove(dropDownItem)

                            ' Returning right after the removal stops the For Each before it
                            ' continues over the drop-down it has just changed. Only the first
                            ' matching entry is removed.
                            RecalculateItems()
                            Return
                        End If
                    Next
                End If
            End Sub

            Public Sub ClearItems()
                If _items IsNot Nothing AndAlso _items.Count <> 0 Then
                    ' Runs backwards because each RemoveItem call shortens the list.
                    For i As Integer = _items.Count - 1 To 0 Step -1
                        RemoveItem(_items(i))
                    Next
                End If
            End Sub

            Public Function GetItemByFile(item As Item) As Item
                For Each existingItem As Item In _items
                    If existingItem.File = item.File Then
                        Return existingItem
                    End If
                Next

                Return Nothing
            End Function

            Public Sub RemoveInvalidEntries()
                If _items.Count <> 0 Then
                    Dim item As Item
                    For i As Integer = _items.Count - 1 To 0 Step -1
                        item = _items(i)
                        ' Only values that look like paths (they contain a slash or backslash) are
                        ' checked against the file system. Empty values and other values are kept.
                        If Not item.File.IsEmpty Then

                            If ((item.File.Contains("\") OrElse item.File.Contains("/"))) Then
                                If Not Utility.File.Exists(item.File) Then
                                    RemoveItem(item)
                                End If
                            End If

                        End If
                    Next
                End If
            End Sub

            ''' <summary>
            ''' The loaded list is bound to parentMenu. When the file yields nothing, a new empty
            ''' list bound to parentMenu is returned instead.
            ''' </summary>
            Public Shared Function Load(parentMenu As ToolStripMenuItem, fileName As String) As MostRecentlyUsed
                ' Loading creates no menu entries; call PopulateMenu afterwards to show the items.
                Dim mru = Utility.File.LoadXml(Of MostRecentlyUsed)(fileName)
                If mru Is Nothing Then
                    mru = New MostRecentlyUsed(parentMenu)
                Else
                    mru.ParentMenu = parentMenu
                End If


                Return mru
            End Function

            Public Function Save(fileName As String) As Boolean
                ' An empty string returned by SaveXml counts as success, and anything else counts
                ' as failure.
                Return Utility.File.SaveXml(Me, fileName).IsEmpty()
            End Function

            Private Sub DoItemClick(sender As Object, e As EventArgs)
                Dim item As Item = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, Item)
                RaiseEvent ItemClick(sender, New ItemClickEventArgs(DirectCast(sender, ToolStripMenuItem), item))
            End Sub

            ''' <summary>
            ''' Adds entries without clearing the drop-down first, so run it once, on a menu that
            ''' does not yet hold them, for example after Load.
            ''' </summary>
            Public Sub PopulateMenu()
                Dim item As Item
                If _items IsNot Nothing AndAlso _items.Count <> 0 Then
                    For Each item In _items
                        ' Each entry takes its item's place, so the menu keeps the list's order.
                        ParentMenu.DropDownItems.Insert(_items.IndexOf(item), _
                        New ToolStripMenuItem(item.Name, Nothing, _
                        AddressOf DoItemClick) With { _
                        .Tag = item _
                    })
                    Next

                    RecalculateItems()
                End If
            End Sub

            ''' <summary>
            ''' Relabels each menu-item entry with its 1-based position and its name, and gives the
            ''' first ten entries digit shortcuts. Separators and other non-menu items are skipped
            ''' and not counted.
            ''' </summary>
            Private Sub RecalculateItems()
                Dim number As Integer
                For Each ctrl As ToolStripItem In ParentMenu.DropDownItems
                    If TypeOf ctrl Is ToolStripMenuItem Then
                        Dim listItem As ToolStripMenuItem = DirectCast(ctrl, ToolStripMenuItem)
                        Dim item As Item = DirectCast(listItem.Tag, Item)
                        number += 1

                        listItem.Text = number.ToString() & ". " & item.Name
                        If _shortcutQualifiers.HasFlag(Keys.Control) OrElse _shortcutQualifiers.HasFlag(Keys.Shift) OrElse _shortcutQualifiers.HasFlag(Keys.Alt) Then
                            If number < 10 Then
                                ' Keys.D0 is 48, so 48 + number gives D1 to D9. With the Control
                                ' qualifier, the third entry gets Ctrl+3.
                                listItem.ShortcutKeys = (_shortcutQualifiers Or (48 + number))
                            ElseIf number = 10 Then
                                ' The tenth entry takes the 0 key, and entries past the tenth get
                                ' no new shortcut.
                                listItem.ShortcutKeys = (_shortcutQualifiers Or Keys.D0)
                            End If
                        End If

                    End If
                Next
            End Sub

            Private _items As List(Of Item)
            Private disposedValue As Boolean

        End Class

#End Region

    End Class
End Namespace
