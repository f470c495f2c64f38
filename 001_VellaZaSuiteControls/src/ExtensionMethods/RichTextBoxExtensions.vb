' Exposes the Controls.Common.RichTextBox Add and AddLine helpers as extension methods, and adds
' ClearFormatting, which resets the colors and font of the whole text to the control's own.
Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module RichTextBoxExtensions

        ''' <summary>
        ''' Each Add overload passes its arguments unchanged to the Controls.Common.RichTextBox.Add
        ''' overload with the same parameter list, where the formatting work is done.
        ''' </summary>
        <Extension>
        Public Sub Add(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String,
            style As System.Drawing.FontStyle,
            foreColor As System.Drawing.Color,
            backColor As System.Drawing.Color)

            Controls.Common.RichTextBox.Add(richTextBox, text, style, foreColor, backColor)

        End Sub

        <Extension>
        Public Sub Add(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String,
            style As System.Drawing.FontStyle,
            foreColor As System.Drawing.Color)

            Controls.Common.RichTextBox.Add(richTextBox, text, style, foreColor)

        End Sub

        <Extension>
        Public Sub Add(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String,
            style As System.Drawing.FontStyle)

            Controls.Common.RichTextBox.Add(richTextBox, text, style)

        End Sub

        <Extension>
        Public Sub Add(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String)

            Controls.Common.RichTextBox.Add(richTextBox, text)

        End Sub

        ''' <summary>
        ''' The AddLine overloads forward in the same way to the matching
        ''' Controls.Common.RichTextBox.AddLine overload, down to the form that takes no text.
        ''' </summary>
        <Extension>
        Public Sub AddLine(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String,
            style As System.Drawing.FontStyle,
            foreColor As System.Drawing.Color,
            backColor As System.Drawing.Color)

            Controls.Common.RichTextBox.AddLine(richTextBox, text, style, foreColor, backColor)

        End Sub

        <Extension>
        Public Sub AddLine(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String,
            style As System.Drawing.FontStyle,
            foreColor As System.Drawing.Color)

            Controls.Common.RichTextBox.AddLine(richTextBox, text, style, foreColor)

        End Sub

        <Extension>
        Public Sub AddLine(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String,
            style As System.Drawing.FontStyle)

            Controls.Common.RichTextBox.AddLine(richTextBox, text, style)

        End Sub

        <Extension>
        Public Sub AddLine(
            richTextBox As System.Windows.Forms.RichTextBox,
            text As String)

            Controls.Common.RichTextBox.AddLine(richTextBox, text)

        End Sub

        <Extension>
        Public Sub AddLine(
            richTextBox As System.Windows.Forms.RichTextBox)

            Controls.Common.RichTextBox.AddLine(richTextBox)

        End Sub

        ''' <summary>
        ''' Resets all of the text, not just the current selection, to the control's BackColor,
        ''' ForeColor and Font.
        ''' </summary>
        <Extension>
        Public Sub ClearFormatting(ByVal rtb As System.Windows.Forms.RichTextBox)

            ' SelectAll is needed because the Selection properties act only on selected text. It
            ' also replaces the caller's selection, which is not restored, so the whole text stays
            ' selected afterwards.
            rtb.SelectAll()
            rtb.SelectionBackColor = rtb.BackColor
            rtb.SelectionColor = rtb.ForeColor
            rtb.SelectionFont = rtb.Font

        End Sub

    End Module

End Namespace
