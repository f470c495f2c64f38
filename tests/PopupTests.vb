Imports System.Reflection
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.Forms.Controls.PopupContainers
Imports VellaZa.Suite.Controls.ToolStripManager
Imports SuiteForms = VellaZa.Suite.Controls.Forms

Public Class PopupTests

    <Fact>
    Public Sub KeyDescriptionPopupOpensBelowAndPutsTheChosenKeyInTheTextBox()
        ' The text ends with a space and the caret goes to the end, so the chosen key is appended
        ' to give "Hello %name%".
        Dim box As New TextBox With {.Text = "Hello ", .Location = New Point(20, 30)}
        Using form As System.Windows.Forms.Form = Show(box)
            box.Select(box.TextLength, 0)
            Popup.ShowKeyDescriptionPopup({New KeyValueContainer.KeyDescription("%name%", "The user's name")}.ToList(), box, box, Popup.PopupPosition.Bottom)
            Dim shown As SuiteForms.Popup = Open(Of SuiteForms.Popup)()
            ' Bottom places the popup at the box's left edge, one pixel above its bottom, in
            ' screen coordinates.
            Assert.Equal(form.PointToScreen(New Point(box.Left, box.Bottom - 1)), shown.Location)
            Dim container As KeyValueContainer = DirectCast(shown.PopupContainer, KeyValueContainer)
            Assert.Equal("The user's name", container.lvwKeys.Items(0).SubItems(1).Text)
            ' Choose inserts the key at the caret and closes the popup.
            container.Choose(container.lvwKeys.Items(0))
            Assert.Equal("Hello %name%", box.Text)
            Assert.True(shown.IsDisposed)
        End Using
        ' The combo already holds "%NAME%", so with the Unique option, choosing it again must not
        ' add a second copy.
        Dim combo As New ComboBox With {.Text = "Log_%NAME%"}
        Dim errors As New List(Of Exception)
        ' Exceptions thrown on the UI thread during the double click are collected here and must
        ' be none.
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, onError
        Using form As System.Windows.Forms.Form = Show(combo)
            Popup.ShowKeyDescriptionPopup({New KeyValueContainer.KeyDescription("%NAME%", "Name")}.ToList(), combo, combo, Popup.PopupPosition.Bottom, Popup.KeyDescriptionOptions.Unique)
            Dim shown As SuiteForms.Popup = Open(Of SuiteForms.Popup)()
            Dim list As System.Windows.Forms.ListView = DirectCast(shown.PopupContainer, KeyValueContainer).lvwKeys
            Dim spot As Point = list.PointToScreen(New Point(20, list.Items(0).Bounds.Top + 5))
            ' xdotool sends a real mouse double click at the item's screen point, with 80 ms
            ' between the clicks, so the second click may arrive after the popup has closed.
            Process.Start("xdotool", $"mousemove {spot.X} {spot.Y} click --repeat 2 --delay 80 1").WaitForExit()
            WaitFor(Function() shown.IsDisposed)
            ' A further 300 ms lets any late click messages be handled before the text is checked.
            Dim settled As Date = Date.Now.AddMilliseconds(300)
            WaitFor(Function() Date.Now > settled)
            Assert.Equal("Log_%NAME%", combo.Text)
        End Using
        ' The handler is removed before the assertion, so a failure does not leave it attached.
        RemoveHandler Application.ThreadException, onError
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub ProcessesPopupReturnsTheChosenProcess()
        Dim box As New TextBox With {.Width = 300}
        Using form As System.Windows.Forms.Form = Show(box)
            ' ShowProcessesPopup blocks until the popup closes, so this callback finds the test's
            ' own process by the Id in each item's Tag and presses OK.
            WhenShown(Sub()
                          Dim container As ProcessesContainer = DirectCast(Open(Of SuiteForms.Popup)().PopupContainer, ProcessesContainer)
                          Dim own As ListViewItem = container.lvwProcesses.Items.Cast(Of ListViewItem)().First(Function(i) DirectCast(i.Tag, Process).Id = Process.GetCurrentProcess().Id)
                          own.Selected = True
                          container.cmdOK.PerformClick()
                      End Sub)
            Dim chosen As List(Of Process) = Popup.ShowProcessesPopup(box, Popup.PopupPosition.Bottom)
            Assert.Equal(Process.GetCurrentProcess().Id, chosen.Single().Id)
        End Using
    End Sub

    <Fact>
    Public Sub HotKeyDropDownSetsTheWindowsModifier()
        Dim hotKeyBox As New HotKeyTextBox With {.Width = 150}
        Using form As System.Windows.Forms.Form = Show(hotKeyBox)
            hotKeyBox.HotKey = Keys.F5
            ' A mouse up five pixels in from the right edge opens the modifier drop-down.
            Raise(hotKeyBox, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, hotKeyBox.Width - 5, 5, 0))
            Dim shown As SuiteForms.Popup = Open(Of SuiteForms.Popup)()
            shown.PopupContainer.Controls.OfType(Of CheckBox)().First(Function(c) c.Text = "Windows").Checked = True
            ' Closing the popup applies the checked modifier while the key stays F5.
            shown.Close()

            Assert.Equal(HotKey.KeyModifiers.Windows, hotKeyBox.HotKeyModifiers)
            Assert.Equal(Keys.F5, hotKeyBox.HotKey)
        End Using
    End Sub

    <Fact>
    Public Sub PopupSliderCallsBackWithTheValue()
        Dim button As New System.Windows.Forms.Button()
        Dim values As New List(Of Integer)
        Using form As System.Windows.Forms.Form = Show(button)
            ' The slider runs from 0 to 10 starting at 5; the callback sees only the change to 8,
            ' not the starting value.
            PopupSlider.Show(form, button, Sub(value) values.Add(value), 0, 10, 5)
            Open(Of SuiteForms.PopupSlider)().trkValue.Value = 8
            Assert.Equal({8}, values)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorOverlayDimsTheControlAndClosesOnAClick()
        Dim panel As New Panel With {.Size = New Size(200, 100), .Location = New Point(10, 10)}
        Using form As System.Windows.Forms.Form = Show(panel)
            Overlay.ShowErrorOverlay(panel, "Disk full")
            ' Two overlay forms open, both covering the panel's client area in screen coordinates;
            ' the one that is not the error overlay dims at an opacity of 0.3.
            Dim overlays = Application.OpenForms.OfType(Of SuiteForms.Overlays.BaseOverlay)().ToList()
            Assert.Equal(2, overlays.Count)
            Assert.All(overlays, Sub(o) Assert.Equal(panel.RectangleToScreen(panel.ClientRectangle), o.Bounds))
            Dim label As Label = Open(Of SuiteForms.Overlays.ErrorOverlay)().Controls.OfType(Of Label)().Single()
            Assert.Equal("Disk full", label.Text)
            Assert.Equal(0.3, overlays.Single(Function(o) TypeOf o IsNot SuiteForms.Overlays.ErrorOverlay).TargetOpacity)
            ' A click on the message label closes both overlays.
            Raise(label, "OnClick", EventArgs.Empty)
            Assert.Empty(Application.OpenForms.OfType(Of SuiteForms.Overlays.BaseOverlay)())
        End Using
    End Sub

    <Fact>
    Public Sub InputDialogsReturnTheTextOnOKAndNothingOnCancel()
        WhenShown(Sub()
                      Dim dialog As SuiteForms.InputBox = Open(Of SuiteForms.InputBox)()
                      dialog.txtInput.Text = "42"
                      dialog.graFooter.Button2.PerformClick()
                  End Sub)
        ' With the Number option the typed "42" is returned as it is on OK.
        Assert.Equal("42", Input.ShowDialog("Count", "How many?", "1", Input.InputBoxOptions.Number))
        ' Button1 cancels, so InputBox returns Nothing.
        WhenShown(Sub() Open(Of SuiteForms.InputBox)().graFooter.Button1.PerformClick())
        Assert.Null(General.InputBox("Name", "Your name?", "me"))
        WhenShown(Sub()
                      Dim dialog As SuiteForms.InputBox = Open(Of SuiteForms.InputBox)()
                      ' OK with empty text also gives Nothing rather than an empty string.
                      dialog.txtInput.Text = ""
                      dialog.graFooter.Button2.PerformClick()
                  End Sub)
        Assert.Null(Input.ShowDialog("Name", "Your name?"))
    End Sub

    <Fact>
    Public Sub ToastShowsTitleAndText()
        Toast.Queue("Saved", "All files were saved.", New Bitmap(16, 16), Toast.ToastOptions.None)
        Dim window As SuiteForms.ToastForm = Open(Of SuiteForms.ToastForm)()
        ' The second toast is placed so its bounds do not overlap the first one's.
        Toast.Queue("Next", "Shown above the first.", Toast.ToastOptions.None)
        Dim above As SuiteForms.ToastForm = Application.OpenForms.OfType(Of SuiteForms.ToastForm)().Last()
        Assert.False(above.Bounds.IntersectsWith(window.Bounds))
        above.Close()
        ' The title and text labels sit inside the toast's first child control.
        Dim texts = window.Controls(0).Controls.OfType(Of Label)().Select(Function(l) l.Text).ToList()
        Assert.Contains("Saved", texts)
        Assert.Contains("All files were saved.", texts)
        Assert.True(Screen.PrimaryScreen.WorkingArea.Contains(window.Bounds))
        window.Close()
    End Sub

    <Fact>
    Public Sub TreeViewDragShowsTheToolTipAndMovesTheNode()
        Dim tree As New VellaZa.Suite.Controls.TreeView With {.AllowDragDropNodes = True, .Size = New Size(200, 200)}
        Dim folder As TreeNode = tree.Nodes.Add("Folder"), file As TreeNode = tree.Nodes.Add("File")
        Using form As System.Windows.Forms.Form = Show(tree)
            Dim target As Point = tree.PointToScreen(New Point(folder.Bounds.X + 2, folder.Bounds.Y + 2))
            ' The data carries the File node, the node being dragged.
            Dim data As New DataObject(file)
            ' DragEventArgs takes screen coordinates, which is why the target point was converted
            ' with PointToScreen.
            Raise(tree, "OnDragOver", New DragEventArgs(data, 0, target.X, target.Y, DragDropEffects.Move, DragDropEffects.None))
            Assert.Equal("Move to Folder", Open(Of SuiteForms.DragDropToolTip)().labText.Text)
            ' Dropping on Folder moves File under it as its first child and closes the tooltip.
            Raise(tree, "OnDragDrop", New DragEventArgs(data, 0, target.X, target.Y, DragDropEffects.Move, DragDropEffects.Move))
            Assert.Equal({"Folder"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal("File", tree.Nodes(0).Nodes(0).Text)
            Assert.Empty(Application.OpenForms.OfType(Of SuiteForms.DragDropToolTip)())
        End Using
    End Sub
End Class
