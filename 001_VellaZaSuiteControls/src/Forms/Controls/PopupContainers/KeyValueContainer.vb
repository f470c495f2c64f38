Imports SuitePopup = VellaZa.Suite.Controls.Popup

Namespace Forms.Controls.PopupContainers

    ''' <summary>
    ''' Lists keys with their descriptions. Choosing one (double-click or Enter) puts its key into
    ''' the caller's text box at the caret, or into the combo box's text, and closes the pop-up.
    ''' With Popup.KeyDescriptionOptions.Unique a key already in the text is not added again.
    ''' </summary>
    <System.ComponentModel.ToolboxItem(False)>
    Public Class KeyValueContainer
        Inherits BaseContainer

        Public Class KeyDescription
            Public Property Key As String
            Public Property Description As String

            Public Sub New(ByVal key As String, ByVal description As String)
                Me.Key = key
                Me.Description = description
            End Sub
        End Class

        Private ReadOnly _target As Control
        Private ReadOnly _options As SuitePopup.KeyDescriptionOptions
        Friend WithEvents lvwKeys As New System.Windows.Forms.ListView With {
            .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HeaderStyle = ColumnHeaderStyle.Nonclickable,
            .Location = New Point(1, 1), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}

        Public Sub New(ByVal keyValues As List(Of KeyDescription), ByVal textBox As TextBox, ByVal options As SuitePopup.KeyDescriptionOptions)
            Me.New(keyValues, DirectCast(textBox, Control), options)
        End Sub

        Public Sub New(ByVal keyValues As List(Of KeyDescription), ByVal comboBox As ComboBox, ByVal options As SuitePopup.KeyDescriptionOptions)
            Me.New(keyValues, DirectCast(comboBox, Control), options)
        End Sub

        Private Sub New(ByVal keyValues As List(Of KeyDescription), ByVal target As Control, ByVal options As SuitePopup.KeyDescriptionOptions)
            _target = target
            _options = options
            Size = New Size(320, 160)
            lvwKeys.Size = New Size(Width - 2, Height - 2)
            lvwKeys.Columns.Add("Key", 110)
            lvwKeys.Columns.Add("Description", 185)
            For Each keyValue As KeyDescription In keyValues
                lvwKeys.Items.Add(New ListViewItem({keyValue.Key, keyValue.Description}) With {.Tag = keyValue})
            Next
            Controls.Add(lvwKeys)
        End Sub

        ''' <summary>
        ''' Puts the key of the chosen item into the target's text and closes the pop-up.
        ''' </summary>
        Public Sub Choose(ByVal item As ListViewItem)
            Dim key As String = DirectCast(item.Tag, KeyDescription).Key
            If Not (_options.HasFlag(SuitePopup.KeyDescriptionOptions.Unique) AndAlso _target.Text.Contains(key)) Then
                If TypeOf _target Is TextBox Then
                    DirectCast(_target, TextBox).SelectedText = key
                Else
                    _target.Text &= key
                End If
            End If
            Close()
        End Sub

        Private Sub lvwKeys_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles lvwKeys.ItemActivate
            ' Chosen once the list has finished handling the click or key, since Choose closes
            ' the pop-up.
            If lvwKeys.SelectedItems.Count > 0 Then BeginInvoke(New Action(Of ListViewItem)(AddressOf Choose), lvwKeys.SelectedItems(0))
        End Sub

    End Class

End Namespace
