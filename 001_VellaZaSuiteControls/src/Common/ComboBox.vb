Namespace Common
    ''' <summary>
    ''' Helper methods for the ComboBox class. These methods provide additional functionality to ComboBox objects.
    ''' </summary>
    Public Class ComboBox
        ''' <summary>
        ''' Checks if a ComboBox contains an item with the given text.
        ''' </summary>
        ''' <param name="comboBox">The ComboBox to check.</param>
        ''' <param name="text">The text to search for.</param>
        ''' <returns>True if an item with the given text is found, false otherwise.</returns>
        Public Shared Function ContainsItemWithText(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal text As String) As Boolean
            ' A null box or an empty list returns False before text is used; otherwise text must
            ' not be Nothing.
            If comboBox Is Nothing OrElse comboBox.Items.Count = 0 Then
                Return False
            End If

            ' Matching is case-insensitive and compares each item's ToString, not any
            ' DisplayMember; lowering follows the current culture.
            text = text.ToLower()

            For Each item In comboBox.Items
                If item.ToString().ToLower() = text Then
                    Return True
                End If
            Next

            Return False
        End Function


        ''' <summary>
        ''' Selects an item in a ComboBox based on the given text.
        ''' </summary>
        ''' <param name="comboBox">The ComboBox to select the item from.</param>
        ''' <param name="text">The text to search for and select.</param>
        ''' <returns>The index of the selected item if found, -1 otherwise.</returns>
        ''' <exception cref="ArgumentNullException">Thrown if the comboBox parameter is null.</exception>
        Public Shared Function SelectItemViaText(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal text As String) As Integer
            If comboBox Is Nothing Then
                Throw New ArgumentNullException("comboBox", "The comboBox parameter cannot be null (Nothing in Visual Basic).")
            End If

            If comboBox.Items Is Nothing OrElse comboBox.Items.Count = 0 Then
                Return -1
            End If

            ' A Nothing text clears the selection instead of searching.
            If text Is Nothing Then
                If TypeOf comboBox Is Controls.ComboBoxEx Then
                    CType(comboBox, Controls.ComboBoxEx).SelectedIndex = -1
                Else
                    comboBox.SelectedIndex = -1
                End If

                Return -1
            End If

            text = text.ToLower()

            ' The first matching index wins, so of two items with the same text only the earlier
            ' one can be selected this way.
            For i = 0 To comboBox.Items.Count - 1
                If comboBox.Items(i).ToString().ToLower() = text Then
                    If TypeOf comboBox Is Controls.ComboBoxEx Then
                        CType(comboBox, Controls.ComboBoxEx).SelectedIndex = i
                        comboBox.Refresh()
                    Else
                        comboBox.SelectedIndex = i
                    End If

                    Return i
                End If
            Next

            ' When nothing matches the selection is cleared, so an earlier selection never
            ' survives a failed lookup.
            If TypeOf comboBox Is Controls.ComboBoxEx Then
                CType(comboBox, Controls.ComboBoxEx).SelectedIndex = -1
            Else
                comboBox.SelectedIndex = -1
            End If

            Return -1
        End Function

        ''' <summary>
        ''' Sets the cue banner text for a ComboBox, which is displayed as a watermark-like text in the ComboBox when it is empty.
        ''' </summary>
        '''<remarks>http://msdn.microsoft.com/en-us/library/aa511497.aspx</remarks>
        ''' <param name="comboBox">The ComboBox to set the cue banner text for.</param>
        ''' <param name="text">The text to set as the cue banner.</param>
        Public Shared Sub SetCueBanner(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal text As String)

            ' Reading Handle creates the window handle if it does not exist yet, and comboBox must
            ' not be Nothing here.
            If VellaZa.Suite.Controls.Utility.OperatingSystem.IsWindowsXpOrAbove Then
                ' CB_SETCUEBANNER
                Utility.Win32.User32.UnsafeNativeMethods.SendMessage(comboBox.Handle, &H1703UI, IntPtr.Zero, text)
            End If
        End Sub

    End Class
End Namespace
