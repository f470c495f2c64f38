' Static helpers that append formatted text to a WinForms RichTextBox and work on its last line.
' Every Add and AddLine overload funnels into the five-argument Add, which marshals to the UI
' thread when needed and applies colour and style before appending. AddLine only adds
' Environment.NewLine to the text.
Namespace Common
    Public Class RichTextBox

#Region "Public Methods"

        Public Shared Sub AddLine(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle, foreColor As Drawing.Color, backColor As Drawing.Color)
            Add(richTextBox, text & Environment.NewLine, style, foreColor, backColor)
        End Sub

        Public Shared Sub AddLine(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle, foreColor As Drawing.Color)
            Add(richTextBox, text & Environment.NewLine, style, foreColor)
        End Sub

        Public Shared Sub AddLine(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle)
            Add(richTextBox, text & Environment.NewLine, style)
        End Sub

        Public Shared Sub AddLine(richTextBox As Windows.Forms.RichTextBox, text As String)
            Add(richTextBox, text & Environment.NewLine)
        End Sub

        Public Shared Sub AddLine(richTextBox As Windows.Forms.RichTextBox)
            Add(richTextBox, Environment.NewLine)
        End Sub

        Public Shared Sub Add(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle, foreColor As Drawing.Color, backColor As Drawing.Color)
            ' A disposed box is skipped silently, so late calls from background work do nothing.
            If richTextBox.IsDisposed Then
                Return
            End If

            If richTextBox.InvokeRequired Then
                Dim [delegate] As AddCallback = AddressOf Add
                ' BeginInvoke posts the same call to the control's thread and returns at once, so
                ' the text appears later, in the order the calls were posted.
                richTextBox.BeginInvoke([delegate], New Object() {richTextBox, text, style, foreColor, backColor})
            Else
                If Not foreColor.Equals(Drawing.Color.Empty) Then
                    richTextBox.SelectionColor = foreColor
                End If

                If Not backColor.Equals(Drawing.Color.Empty) Then
                    richTextBox.SelectionBackColor = backColor
                End If

                ' Nothing for an enum is 0, which is FontStyle.Regular, so a Regular request
                ' leaves the font unchanged and the shorter overloads keep the current style.
                If (Not style.Equals(Nothing)) AndAlso (richTextBox.SelectionFont.Style <> style) Then
                    richTextBox.SelectionFont = New Drawing.Font(richTextBox.SelectionFont.Name, richTextBox.SelectionFont.Size, style)
                End If

                richTextBox.AppendText(text)
            End If
        End Sub

        Public Shared Sub Add(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle, foreColor As Drawing.Color)
            Add(richTextBox, text, style, foreColor, Drawing.Color.Empty)
        End Sub

        Public Shared Sub Add(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle)
            Add(richTextBox, text, style, Drawing.Color.Empty, Drawing.Color.Empty)
        End Sub

        Public Shared Sub Add(richTextBox As Windows.Forms.RichTextBox, text As String)
            Add(richTextBox, text, Drawing.FontStyle.Regular, Drawing.Color.Empty, Drawing.Color.Empty)
        End Sub

        Public Shared Sub EditLastLine(richTextBox As Windows.Forms.RichTextBox, text As String)
            Dim contents As String = richTextBox.Text
            Dim lastCrIndex As Integer = contents.LastIndexOf(vbLf, StringComparison.OrdinalIgnoreCase)
            ' This holds the number of characters from the last line feed to the end, line feed
            ' included. For "abc" + LF + "hello world" it is 15 - 3 = 12, so the line feed and the
            ' final line are deleted. A final line under five characters is kept.
            Dim lastLineStartIndex As Integer = contents.Length - lastCrIndex
            If lastCrIndex >= 0 AndAlso lastLineStartIndex > 5 Then
                richTextBox.SelectionStart = lastCrIndex
                richTextBox.SelectionLength = lastLineStartIndex
                richTextBox.SelectedText = ""
            End If
        End Sub

        Public Shared Sub AddToLastLine(richTextBox As Windows.Forms.RichTextBox, text As String, Optional embolden As Boolean = False)
            ' Sets the font of the whole box, not only the appended text, to bold 9-point Courier.
            richTextBox.Font = New Drawing.Font("Courier", 9, Drawing.FontStyle.Bold)
            richTextBox.AppendText(text)
            ' Moves the caret to the end so the next edit starts after the new text.
            richTextBox.SelectionStart = richTextBox.Text.Length
        End Sub

        Public Shared Function GetLastLine(richTextBox As Windows.Forms.RichTextBox) As String
            Dim lines As String() = richTextBox.Lines
            ' Takes the next-to-last element of Lines, which is the last complete line when the
            ' text ends with a line break, as AddLine leaves it. With fewer than two lines, the
            ' result is an empty string.
            If lines.Length > 1 Then
                Return lines(lines.Length - 2)
            End If
            Return ""
        End Function

        Private Delegate Sub AddCallback(richTextBox As Windows.Forms.RichTextBox, text As String, style As Drawing.FontStyle, foreColor As Drawing.Color, backColor As Drawing.Color)

        Private Shared Function DoCr(richTextBox As Windows.Forms.RichTextBox) As String
            If richTextBox.Text.Length > 0 Then
                Return vbCrLf
            End If
            Return ""
        End Function

#End Region

    End Class
End Namespace
