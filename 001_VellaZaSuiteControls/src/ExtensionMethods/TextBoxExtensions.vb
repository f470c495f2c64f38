Imports System.Runtime.CompilerServices
Imports VellaZa.Suite.Controls.Utility.Win32
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

Namespace ExtensionMethods

    <Extension>
    Public Module TextBoxExtensions

#Region "Cue Banner"

        ''' <summary>Set's a TextBox's CueBanner</summary>
        <Extension>
        Public Sub SetCueBanner(textBox As System.Windows.Forms.TextBox, text As String)

            Controls.Common.TextBox.SetCueBanner(textBox, text)

        End Sub

#End Region

#Region "Line Count"

        Private Const EM_GETLINECOUNT As Integer = &HBA

        ''' <summary>Get's the current line count of a TextBox/RichTextBox</summary>
        ''' <returns>Integer</returns>
        <Extension>
        Public Function GetLineCount(textBox As System.Windows.Forms.TextBox) As Integer

            ' Reading Handle creates the native window if it does not exist yet.
            Return User32.UnsafeNativeMethods.SendMessageAsInteger(textBox.Handle, EM_GETLINECOUNT, IntPtr.Zero, IntPtr.Zero)

        End Function

        Public Enum IgnoreTrailingEmptyLineModes
            None
            IgnoreSingleTrailingEmptyLine
            IgnoreAllTrailingEmptyLines
        End Enum

        ''' <summary>Gets the last line of the textbox.</summary>
        ''' <param name="textBox">this</param>
        ''' <param name="ignoreMode">If the last line is empty, ignore it. Optionally, ignore empty lines above the last (and the last, if empty)</param>
        ''' <returns>The value of the last line of the textbox</returns>
        <Extension>
        Public Function GetLastLine(textBox As System.Windows.Forms.TextBox,
            Optional ignoreMode As IgnoreTrailingEmptyLineModes = IgnoreTrailingEmptyLineModes.IgnoreSingleTrailingEmptyLine) As String

            ' The line count is taken from Lines, which it is used to index, so the two agree.
            Dim lineCount As Integer = textBox.Lines.Length

            ' An empty Lines array returns an empty string.
            If lineCount < 1 OrElse textBox.Lines.Length = 0 Then Return String.Empty

            Dim lastLineIndex As Integer = lineCount - 1

            If ignoreMode = IgnoreTrailingEmptyLineModes.IgnoreSingleTrailingEmptyLine Then
                ' Only one trailing empty line is dropped, for example when the text ends with a
                ' line break.
                If textBox.Lines(lastLineIndex).IsEmpty Then lastLineIndex -= 1
            ElseIf ignoreMode = IgnoreTrailingEmptyLineModes.IgnoreAllTrailingEmptyLines Then
                ' The loop stops at index 0. If every line is empty, the first (empty) line is
                ' returned.
                Do While lastLineIndex > 0
                    If Not textBox.Lines(lastLineIndex).IsEmpty Then Exit Do
                    lastLineIndex -= 1
                Loop
            End If

            Return textBox.Lines(lastLineIndex)

        End Function

        ''' <summary>Returns the character on the left on the SelectionStart</summary>
        <Extension>
        Public Function GetLastEnteredCharacter(textBox As System.Windows.Forms.TextBox) As String

            ' At position 0 there is nothing to the left, so an empty string is returned.
            ' Otherwise the result is one character.
            If textBox.SelectionStart > 0 Then
                Return textBox.Text.Substring(textBox.SelectionStart - 1, 1)
            End If

            Return String.Empty

        End Function

#End Region

    End Module

End Namespace
