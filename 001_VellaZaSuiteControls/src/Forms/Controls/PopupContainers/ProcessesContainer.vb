Imports SuitePopup = VellaZa.Suite.Controls.Popup

Namespace Forms.Controls.PopupContainers

    ''' <summary>
    ''' Lists the running processes the options ask for (applications have a main window; the
    ''' others are background processes), less the ignored names. OK puts the chosen processes
    ''' into the caller's list and closes the pop-up with DialogResult.OK.
    ''' </summary>
    <System.ComponentModel.ToolboxItem(False)>
    Public Class ProcessesContainer
        Inherits BaseContainer

        ''' <summary>
        ''' The caller's list, filled in place on OK. It is not cleared first, so entries already in
        ''' it remain.
        ''' </summary>
        Private ReadOnly _selectedItems As List(Of Process)
        Friend WithEvents lvwProcesses As New System.Windows.Forms.ListView With {
            .View = View.Details, .FullRowSelect = True, .HeaderStyle = ColumnHeaderStyle.Nonclickable, .Sorting = SortOrder.Ascending,
            .Location = New Point(1, 1), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Friend WithEvents cmdOK As New System.Windows.Forms.Button With {.Text = "OK", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

        Public Sub New(ByVal parentControl As Control, ByVal selectedItems As List(Of Process), ByVal options As SuitePopup.ProcessesOptions, ByVal ignoreProcesses As List(Of String))
            _selectedItems = selectedItems
            ' At least 300 wide. The list leaves 34 pixels at the bottom for the OK button, which
            ' sits 6 pixels in from the right.
            Size = New Size(Math.Max(parentControl.Width, 300), 260)
            lvwProcesses.Size = New Size(Width - 2, Height - 34)
            lvwProcesses.MultiSelect = options.HasFlag(SuitePopup.ProcessesOptions.AllowMultiSelect)
            ' In multi-select mode the check boxes mark the choice, and OK reads CheckedItems;
            ' otherwise it reads the selection.
            lvwProcesses.CheckBoxes = lvwProcesses.MultiSelect
            lvwProcesses.Columns.Add("Process", 140)
            ' The title column takes the width left after the 140-pixel process column and 25 more
            ' pixels.
            lvwProcesses.Columns.Add("Title", Width - 165)
            cmdOK.Location = New Point(Width - cmdOK.Width - 6, Height - 29)
            For Each candidate As Process In Process.GetProcesses()
                Try
                    ' Reading these properties throws InvalidOperationException once the process
                    ' has exited, and the catch below skips it.
                    Dim isApplication As Boolean = candidate.MainWindowHandle <> IntPtr.Zero
                    ' Ignored names match without regard to case, so "EXPLORER" also drops
                    ' explorer.
                    If ignoreProcesses.Contains(candidate.ProcessName, StringComparer.OrdinalIgnoreCase) Then Continue For
                    ' A process with a main window needs the Applications flag, one without needs
                    ' BackgroundProcesses; with neither flag the list stays empty.
                    If Not options.HasFlag(If(isApplication, SuitePopup.ProcessesOptions.Applications, SuitePopup.ProcessesOptions.BackgroundProcesses)) Then Continue For
                    lvwProcesses.Items.Add(New ListViewItem({candidate.ProcessName, candidate.MainWindowTitle}) With {.Tag = candidate})
                Catch ex As InvalidOperationException
                    ' The process ended while the list was built.
                End Try
            Next

            Controls.AddRange({lvwProcesses, cmdOK})
        End Sub

        ''' <summary>
        ''' ItemActivate (double-click or Enter) acts as OK as well.
        ''' </summary>
        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click, lvwProcesses.ItemActivate
            Dim chosen As IEnumerable = If(lvwProcesses.CheckBoxes, CType(lvwProcesses.CheckedItems, IEnumerable), lvwProcesses.SelectedItems)
            For Each item As ListViewItem In chosen
                _selectedItems.Add(DirectCast(item.Tag, Process))
            Next
            ' Set even when nothing was chosen, so OK can come back with no new processes in the
            ' list.
            PopupForm.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
