Namespace Forms.Controls.PopupContainers

    ''' <summary>
    ''' The drop-down of a HotKeyTextBox: one check box a modifier, the Windows key among them, as
    ''' it cannot be typed. Checking one sets the text box's HotKeyModifiers.
    ''' </summary>
    <System.ComponentModel.ToolboxItem(False)>
    Public Class HotKeyTextBoxDropDownContainer
        Inherits BaseContainer

        Private ReadOnly _hotKeyTextBox As HotKeyTextBox

        Public Sub New(ByVal hotKeyTextBox As HotKeyTextBox)
            _hotKeyTextBox = hotKeyTextBox
            ' Width follows the text box; the height fits four check boxes at 22 pixels each, plus
            ' 6.
            Size = New Size(hotKeyTextBox.Width, 4 * 22 + 6)
            ' This order sets the boxes top to bottom, Windows first.
            Dim modifiers As HotKey.KeyModifiers() = {HotKey.KeyModifiers.Windows, HotKey.KeyModifiers.Control, HotKey.KeyModifiers.Alt, HotKey.KeyModifiers.Shift}
            For i As Integer = 0 To modifiers.Length - 1
                ' A box starts ticked only when every bit of its flag is set. It is set here
                ' before the handler is added, so the initial state does not write back to the
                ' text box.
                Dim box As New CheckBox With {.Text = modifiers(i).ToString(), .Tag = modifiers(i), .BackColor = Color.Transparent,
                    .Location = New Point(6, 3 + i * 22), .AutoSize = True,
                    .Checked = (hotKeyTextBox.HotKeyModifiers And modifiers(i)) = modifiers(i)}
                AddHandler box.CheckedChanged, AddressOf Modifier_CheckedChanged
                Controls.Add(box)
            Next
        End Sub

        Private Sub Modifier_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim box As CheckBox = DirectCast(sender, CheckBox)
            Dim modifier As HotKey.KeyModifiers = DirectCast(box.Tag, HotKey.KeyModifiers)
            ' Or adds this flag and And Not clears only this flag, so the other modifiers stay as
            ' they were.
            _hotKeyTextBox.HotKeyModifiers = If(box.Checked, _hotKeyTextBox.HotKeyModifiers Or modifier, _hotKeyTextBox.HotKeyModifiers And Not modifier)
        End Sub

    End Class

End Namespace
