' Edits a FlexiPanel text-item or image-item collection in a dialog that works on a list-view copy
' of the items. The collection itself is rebuilt from that list only when footer Button2 is
' clicked. The constructor picks the editing mode from the runtime type of the collection it
' receives. Load then fills the list through Display, and each row keeps its item in Tag.
' Selecting a row loads the item into the text panel. While _userFired is True, text-box edits and
' check-box changes write straight to the tagged item object.
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethods.ListViewItemExtensions

Namespace UITypeEditors
Friend Class FlexiPanelItemForm

    ''' <summary>
    ''' None stays in effect when the constructor gets neither collection type, so adding rows,
    ''' filling the list and committing all skip the items.
    ''' </summary>
    Private Enum ItemTypes
        None = 0
        Text = 1
        Image = 2
    End Enum

    Friend Property TextItemCollection As FlexiPanel.FlexiPanelTextItemCollection
    Friend Property ImageItemCollection As FlexiPanel.FlexiPanelImageItemCollection

    ''' <summary>
    ''' Set once in the constructor and never changed afterwards.
    ''' </summary>
    Private _editingType As ItemTypes = ItemTypes.None
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    ''' <summary>
    ''' False while code is filling the editor, so TextChanged and ItemChecked do not write back
    ''' to items.
    ''' </summary>
    Private _userFired As Boolean
    Private _activeTextItem As FlexiPanel.TextItem
    Private _activeImageItem As FlexiPanel.ImageItem

    ''' <summary>
    ''' The parameter is typed Object so one form can serve both collection kinds, and the TypeOf
    ''' checks decide which property and mode get set.
    ''' </summary>
    Public Sub New(itemCollection As Object, editorService As System.Windows.Forms.Design.IWindowsFormsEditorService)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If TypeOf itemCollection Is FlexiPanel.FlexiPanelTextItemCollection Then
            TextItemCollection = CType(itemCollection, FlexiPanel.FlexiPanelTextItemCollection)
            _editingType = ItemTypes.Text
        ElseIf TypeOf itemCollection Is FlexiPanel.FlexiPanelImageItemCollection Then
            ImageItemCollection = CType(itemCollection, FlexiPanel.FlexiPanelImageItemCollection)
            _editingType = ItemTypes.Image
        End If

        _editorService = editorService

    End Sub

    Public Property ActiveTextItem As FlexiPanel.TextItem
        Get
            Return _activeTextItem
        End Get
        Set
            ' The flag is cleared while the text box is filled, so TextChanged does not copy the
            ' loaded text back onto the item.
            _activeTextItem = Value
            _userFired = False
            If _activeTextItem IsNot Nothing Then
                'Introduce Text Item properties...
                txtTextItem_Text.Text = _activeTextItem.Text
            Else
                'Clear Text Item properties...
                txtTextItem_Text.Clear()
            End If
            ' With no active item the panel is disabled, so TextChanged cannot run while there is
            ' no item to write to.
            panelTextItem.Enabled = _activeTextItem IsNot Nothing
            _userFired = True
        End Set
    End Property

    Public Property ActiveImageItem As FlexiPanel.ImageItem
        Get
            Return _activeImageItem
        End Get
        Set(value As FlexiPanel.ImageItem)
            ' Only stores the item; no editor fields are filled for image items.
            _activeImageItem = value
        End Set
    End Property

    Private Sub FlexiPanelItemForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        graFooter.SetupDefaultButtons

        Display
        ' The flag is raised only after Display, so check states set while rows are added do not
        ' fire writes to Visible.
        _userFired = True
        ' The text panel is shown only in text mode.
        If TextItemCollection IsNot Nothing Then panelTextItem.Visible = True

    End Sub

    Private Sub tbrMain_Add_ButtonClick(sender As Object, e As EventArgs) Handles tbrMain_Add.ButtonClick

        If _editingType <> ItemTypes.Text Then Exit Sub
        ' The new item exists only as a list row until the list is committed by Button2.
        Dim newItem = New FlexiPanel.TextItem("Text Item")
        Display(newItem).Select(False)
        txtTextItem_Text.Focus()
        txtTextItem_Text.SelectAll()

    End Sub

    Private Sub tbrMain_Add_TitleBody_Click(sender As Object, e As EventArgs) Handles tbrMain_Add_TitleBody.Click

        If _editingType <> ItemTypes.Text Then Exit Sub
        ' The title uses the form's font family at 12 points bold. The body keeps the default
        ' font.
        Dim titleItem As New FlexiPanel.TextItem("Title", 50, 9) With {
            .Font = New Drawing.Font(Font.Name, 12, Drawing.FontStyle.Bold)
        }
        Dim bodyItem As New FlexiPanel.TextItem("Body", 60, 29)

        Display(titleItem).Select(False)
        Display(bodyItem)
        txtTextItem_Text.Focus()
        txtTextItem_Text.SelectAll()

    End Sub

    Private Sub tbrMain_Remove_Click(sender As Object, e As EventArgs) Handles tbrMain_Remove.Click

        lvwItems.BeginUpdate()
        ' Rows are walked backwards so removing one does not shift the rows still to be visited.
        ' With rows 1 and 2 selected, row 2 is removed first, then row 1, and none is skipped.
        For i = lvwItems.Items.Count - 1 To 0 Step -1
            If lvwItems.Items(i).Selected Then
                lvwItems.Items(i).Remove
            End If
        Next
        lvwItems.EndUpdate

    End Sub

    Private Sub lvwItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwItems.SelectedIndexChanged

        ' An empty selection clears only the text editor.
        If lvwItems.SelectedItems.Count = 0 Then
            ActiveTextItem = Nothing
            Exit Sub
        End If

        If _editingType = ItemTypes.Text Then

            ActiveTextItem = CType(lvwItems.SelectedItems(0).Tag, FlexiPanel.TextItem)
        ElseIf _editingType = ItemTypes.Image Then
            ActiveImageItem = CType(lvwItems.SelectedItems(0).Tag, FlexiPanel.ImageItem)
        End If

    End Sub

    Private Sub lvwItems_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvwItems.ItemChecked

        If Not _userFired Then Exit Sub
        CType(e.Item.Tag, FlexiPanel.BaseItem).Visible = e.Item.Checked

    End Sub

    Private Sub txtTextItem_Text_TextChanged(sender As Object, e As EventArgs) Handles txtTextItem_Text.TextChanged
        If Not _userFired Then Exit Sub
        ' The row caption is kept in step with the item's text.
        _activeTextItem.Text = txtTextItem_Text.Text
        lvwItems.SelectedItems(0).Text = _activeTextItem.Text
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked

        If _editingType = ItemTypes.Text Then

            ' The collection is cleared and refilled in list order. Removed rows drop out and
            ' added rows come in, while Cancel leaves the membership unchanged.
            TextItemCollection.Clear
            For Each item As ListViewItem In lvwItems.Items
                TextItemCollection.Add(CType(item.Tag, FlexiPanel.TextItem))
            Next
        ElseIf _editingType = ItemTypes.Image Then

            ImageItemCollection.Clear
            For Each item As ListViewItem In lvwItems.Items
                ImageItemCollection.Add(CType(item.Tag, FlexiPanel.ImageItem))
            Next
        End If

        DialogResult = DialogResult.OK
        Close()

    End Sub

    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked

        DialogResult = DialogResult.Cancel
        Close()

    End Sub

    Private Function Display(item As FlexiPanel.TextItem) As ListViewItem

        ' The row's check box mirrors Visible, and Tag links the row back to its item for the
        ' other handlers.
        Dim lvwItem As New ListViewItem(item.Text) With {
            .Checked = item.Visible,
            .Tag = item
        }
        lvwItems.Items.Add(lvwItem)

        ' The row is returned so the add handlers can act on the newly shown item.
        Return lvwItem

    End Function

    Private Sub Display(item As FlexiPanel.ImageItem)

        ' Image rows are captioned by their Location text.
        Dim lvwItem As New ListViewItem(item.Location.ToString) With {
            .Checked = item.Visible,
            .Tag = item
        }
        lvwItems.Items.Add(lvwItem)

    End Sub

    Private Sub Display()

        lvwItems.BeginUpdate
        ' The list is cleared first so that a repeated call does not duplicate rows. BeginUpdate
        ' and EndUpdate batch the redraw.
        lvwItems.Items.Clear()
        If _editingType = ItemTypes.Text Then

            For Each item In TextItemCollection
                Display(item)
            Next

        ElseIf _editingType = ItemTypes.Image Then

            For Each item In ImageItemCollection
                Display(item)
            Next
        End If

        lvwItems.EndUpdate

    End Sub

End Class
End Namespace
