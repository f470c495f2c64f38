Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports CommonForm = VellaZa.Suite.Controls.Common.Form
Imports MostRecentlyUsed = VellaZa.Suite.Controls.Common.Menu.MostRecentlyUsed

''' <summary>
''' Does the Windows Forms designer's part for the design-time editors: shows their dialog or
''' drop-down and lets the test act on it as a user would.
''' </summary>
Friend Class DesignerHost
    Implements ITypeDescriptorContext, IWindowsFormsEditorService

    ''' <summary>
    ''' The object the editors see as the context's Instance; it may be Nothing, as in the borders
    ''' editor check.
    ''' </summary>
    Private ReadOnly _instance As Object
    ''' <summary>
    ''' Called with the shown dialog or drop-down control; it acts as the user, and whatever
    ''' DialogResult or control state it leaves is what the editor reads back.
    ''' </summary>
    Private ReadOnly _edit As Action(Of Control)

    Sub New(ByVal instance As Object, ByVal edit As Action(Of Control))
        _instance = instance
        _edit = edit
    End Sub

    ''' <summary>
    ''' Only the editor service is offered, and it is this object itself; a request for any other
    ''' service gets Nothing.
    ''' </summary>
    Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
        Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
    End Function

    ''' <summary>
    ''' Show is used instead of ShowDialog, so the call does not block and _edit can act on the form
    ''' straight away; the result is the DialogResult its button click set.
    ''' </summary>
    Public Function ShowDialog(ByVal dialog As System.Windows.Forms.Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
        dialog.Show()
        _edit(dialog)
        Return dialog.DialogResult
    End Function

    ''' <summary>
    ''' The control lives on a temporary form only while _edit runs; the form is disposed on return,
    ''' and the editor then reads the control's state.
    ''' </summary>
    Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
        Using form As System.Windows.Forms.Form = Show(control)
            _edit(control)
        End Using
    End Sub

    ''' <summary>
    ''' Nothing is left to close, since the drop-down's form is already gone when DropDownControl
    ''' returns.
    ''' </summary>
    Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
    End Sub

    ''' <summary>
    ''' Container and PropertyDescriptor are auto properties that stay Nothing; the editors here
    ''' only need Instance and the service.
    ''' </summary>
    Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
    Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
        Get
            Return _instance
        End Get
    End Property
    Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor

    Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
    End Sub

    ''' <summary>
    ''' Returning True lets the editor go ahead with every change it asks to make.
    ''' </summary>
    Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
        Return True
    End Function
End Class

Public Class JobsTests

    <Fact>
    Public Sub DesignEditorsEditFlexiPanelGradientPanelAndListPage()
        Dim panel As New FlexiPanel()
        ' The edit adds a text item, types "Hello" into it and presses Button2, which the
        ' assertion below treats as accepting the dialog.
        Dim host As New DesignerHost(panel, Sub(dialog)
                                                Dim form = DirectCast(dialog, UITypeEditors.FlexiPanelItemForm)
                                                form.tbrMain_Add.PerformButtonClick()
                                                form.txtTextItem_Text.Text = "Hello"
                                                form.graFooter.Button2.PerformClick()
                                            End Sub)
        ' The same host serves as both the context and the service provider; EditValue returns the
        ' edited collection, which must hold only the new item.
        Dim texts = DirectCast(New FlexiPanel.FlexiPanelItemEditor().EditValue(host, host, panel.Texts), FlexiPanel.FlexiPanelTextItemCollection)
        Assert.Equal({"Hello"}, texts.Cast(Of FlexiPanel.TextItem)().Select(Function(t) t.Text))

        ' The borders editor starts from Top; checking Left in the drop-down ORs Left into it, so
        ' the result is Top Or Left.
        host = New DesignerHost(Nothing, Sub(control) DirectCast(control, UITypeEditors.GradientPanelBordersControl).chkLeft.Checked = True)
        Assert.Equal(GradientPanel.BordersFlag.Top Or GradientPanel.BordersFlag.Left, New GradientPanel.GradientPanelBordersEditor().EditValue(host, host, GradientPanel.BordersFlag.Top))

        Dim listPage As New ListPage()
        ' One page exists before editing, so after the editor's Add there is a second page at
        ' index 1 for the selection below.
        listPage.Pages.Add(New ListPageItem("Added") With {.Panel = New Panel()})
        host = New DesignerHost(listPage, Sub(dialog)
                                              ' The buttons are found by their captions, so a
                                              ' renamed caption makes Single throw.
                                              Dim buttons = dialog.Controls.OfType(Of System.Windows.Forms.Button)()
                                              buttons.Single(Function(b) b.Text = "Add").PerformClick()
                                              buttons.Single(Function(b) b.Text = "OK").PerformClick()
                                          End Sub)
        Call New ListPageItemCollectionEditor(GetType(ListPageItemCollection)).EditValue(host, host, listPage.Pages)
        ' The page added before editing shows as the first node of the ListPage's tree.
        Assert.Equal("Added", listPage.Controls.OfType(Of System.Windows.Forms.TreeView)().Single().Nodes(0).Text)
        listPage.SelectedPage = listPage.Pages(1)
        ' Selecting a page leaves it pointing back at its owning ListPage.
        Assert.Same(listPage, listPage.SelectedPage.ListPage)
        Assert.IsType(Of ListPageItemConverter)(TypeDescriptor.GetConverter(GetType(ListPageItem)))
    End Sub

    <Fact>
    Public Sub RichTextBoxTakesConsoleOutputAndStyledLines()
        Dim box As New VellaZa.Suite.Controls.RichTextBox With {.Size = New Size(300, 100)}
        Using form As System.Windows.Forms.Form = Show(box)
            box.AddLine("plain")
            box.Add("red", Color.Red)
            ' The original writer is kept and put back right after the write, so later console
            ' output does not go into the box.
            Dim console As IO.TextWriter = System.Console.Out
            ' LinePrefixes.None adds no prefix, so the redirected text follows "red" directly on
            ' the same line.
            System.Console.SetOut(New ConsoleRedirector(box) With {.LinePrefix = ConsoleRedirector.LinePrefixes.None})
            System.Console.Write("redirected")
            System.Console.SetOut(console)
            ' AddLine ends with a line feed and Add does not, which is why "red" and "redirected"
            ' share the second line.
            Assert.Equal("plain" & vbLf & "redredirected", box.ca.Text)
            ' "plain" plus its line feed takes offsets 0 to 5, so offset 6 is the first letter of
            ' "red", written in red.
            box.ca.Select(6, 1)
            Assert.Equal(Color.Red.ToArgb(), box.ca.SelectionColor.ToArgb())
            box.IsReadOnly = True
            ' OnKeyPress is raised directly; a read-only box marks the key as handled so it is not
            ' typed.
            Dim e As New KeyPressEventArgs("x"c)
            Raise(box.ca, "OnKeyPress", e)
            Assert.True(e.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub PulseTimesOutAndSequenceRunsOnce()
        Dim pulse As New Pulse With {.Interval = 50}
        ' beats starts at -1, so the wait below can tell that TimedOut has fired even if it
        ' reported zero beats.
        Dim beats As Integer = -1
        AddHandler pulse.TimedOut, Sub(s, e) beats = e.Beats.Count
        pulse.Enabled = True
        ' Two beats before the timeout, so TimedOut reports a count of 2.
        pulse.Beat() : pulse.Beat()
        WaitFor(Function() beats >= 0)
        Assert.Equal(2, beats)
        Assert.True(pulse.IsTimedOut)

        ' With EndValue 3 and ForwardOneShot, the values raised are 1, 2 and then -1, which is the
        ' last one and ends the wait below.
        Dim sequence As New Sequence With {.EndValue = 3, .Interval = 10, .Direction = Sequence.Directions.ForwardOneShot}
        Dim values As New List(Of Integer), ended As Boolean
        AddHandler sequence.PlayingSequence, Sub(s, e) values.Add(e.CurrentValue)
        AddHandler sequence.EndingSequence, Sub(s, e) ended = True
        sequence.Start()
        WaitFor(Function() values.Contains(-1))
        Assert.Equal({1, 2, -1}, values)
        ' EndingSequence must also have fired by the time -1 was raised.
        Assert.True(ended)
    End Sub

    <Fact>
    Public Sub PanelsPagesAndGridsRespondToTheCaller()
        Dim flexi As New FlexiPanel With {.Size = New Size(300, 100)}
        Dim tabs As New TabControlEx With {.Top = 100, .Size = New Size(300, 100)}
        Dim pages As New ListPage With {.Top = 200, .Size = New Size(300, 100)}
        Dim grid As New LabelGrid With {.Left = 300, .Size = New Size(200, 100)}
        Dim map As New ItemMap With {.Left = 300, .Top = 100, .Size = New Size(100, 40)}
        ' Each control was given its own Top and Left, so all five share one form without
        ' overlapping.
        Using form As System.Windows.Forms.Form = Show(flexi, tabs, pages, grid, map)
            Dim clicked As String = Nothing
            AddHandler flexi.ButtonClick, Sub(s, e) clicked = e.Button.Key
            flexi.Buttons.Add(New FlexiPanel.ButtonItem("Go", "go"))
            ' Redraw turns the new ButtonItem into a real Button on the panel, so Single finds
            ' exactly one to click.
            flexi.Redraw()
            flexi.Controls.OfType(Of System.Windows.Forms.Button)().Single().PerformClick()
            Assert.Equal("go", clicked)
            ' A button hidden and shown again comes back at the next layout.
            flexi.Buttons(0).Visible = False
            ' The offset is set once while hidden and once after showing again, each time laying
            ' the buttons out anew.
            flexi.ButtonsRightInitialOffset = 3
            flexi.Buttons(0).Visible = True
            flexi.ButtonsRightInitialOffset = 3
            Assert.True(flexi.Buttons(0).Button.Visible)
            ' The 4 by 4 image placed at 10, 10 covers pixels 10 to 13, so pixel 11, 11 lies
            ' inside it.
            Dim red As New Bitmap(4, 4)
            Graphics.FromImage(red).Clear(Color.Red)
            flexi.Images.Add(New FlexiPanel.ImageItem(red, 10, 10))
            Using shot As New Bitmap(300, 100)
                flexi.DrawToBitmap(shot, New Rectangle(0, 0, 300, 100))
                Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(11, 11).ToArgb())
            End Using

            tabs.TabPages.Add(New TabControlExPage With {.Text = "One"})
            tabs.TabPages.Add(New TabControlExPage With {.Text = "Two"})
            ' PageIndex is zero based, so 1 is the second page, "Two".
            tabs.PageIndex = 1
            Assert.Equal("Two", tabs.ActiveTabPage.Text)
            tabs.TabPages.Add(New TabControlExPage With {.Text = "Three"})
            tabs.PageIndex = 0
            Dim strip As TabControlExTabs = tabs.Controls.OfType(Of TabControlExTabs)().Single()
            Using shot As New Bitmap(strip.Width, strip.Height)
                strip.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                ' The third title is drawn in orange in its own slot, below the second.
                Assert.Contains(Pixels(shot, 64), Function(c) c.R > 200 AndAlso c.B < 100)
            End Using
            ' Removing the active page makes the page that takes its place active.
            tabs.TabPages.Remove(tabs.ActiveTabPage)
            ' "One" was active at index 0; removing it moves "Two" into its place.
            Assert.Equal("Two", tabs.ActiveTabPage.Text)

            Dim first As New ListPageItem("First"), second As New ListPageItem("Second")
            pages.Pages.AddRange({first, second})
            ' The colour is set before BuildPages and checked afterwards, showing that building
            ' the pages keeps an existing panel's settings.
            second.Panel.BackColor = Color.White
            pages.BuildPages()
            pages.SelectedPage = first
            pages.SelectedPage = second
            ' Only the selected page's panel is visible; the page selected before it is hidden
            ' again.
            Assert.Equal({False, True}, {first.Panel.Visible, second.Panel.Visible})
            Assert.Equal(Color.White, second.Panel.BackColor)
            ' A removed page leaves the tree, and the page left can be chosen.
            pages.Pages.Remove(1)
            Dim pageTree As System.Windows.Forms.TreeView = pages.Controls.OfType(Of System.Windows.Forms.TreeView)().Single()
            Assert.Equal(1, pageTree.Nodes.Count)
            ' A mouse down two pixels inside the remaining node's bounds selects its page and
            ' shows its panel.
            Raise(pageTree, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, pageTree.Nodes(0).Bounds.X + 2, pageTree.Nodes(0).Bounds.Y + 2, 0))
            Assert.True(first.Panel.Visible)

            grid.Items.Add(New LabelGrid.Item("Parent", "Child"))
            grid.Items.Add(New LabelGrid.Item("Second"))
            ' The second row's child cell is placed at x 100, y 20.
            Assert.Equal(New Point(100, 20), grid.Items(1).Child.Location)

            Dim list As New ItemList With {.Top = 300, .Size = New Size(200, 60)}
            form.Controls.Add(list)
            list.Items.AddRange({New ItemList.Item("one", "1"), New ItemList.Item("two", "2")})
            list.Columns.AddRange({New ItemList.Column(120), New ItemList.Column(80)})
            ' CalculateBounds lays the text cells out by column width: widths 120 and 80 give X
            ' positions 0 and 120.
            list.CalculateBounds()
            Assert.Equal({0, 120}, list.Items(1).Text.Select(Function(t) t.Bounds.X))
            Assert.Equal({120, 80}, list.Items(1).Text.Select(Function(t) t.Bounds.Width))
            ' The item is written to XML and read back, and the copy must keep both cell texts.
            Dim xml As New Xml.Serialization.XmlSerializer(GetType(ItemList.Item))
            Using text As New StringWriter()
                xml.Serialize(text, list.Items(1))
                Dim copy As ItemList.Item = DirectCast(xml.Deserialize(New StringReader(text.ToString())), ItemList.Item)
                Assert.Equal({"two", "2"}, copy.Text.Select(Function(t) t.Text))
            End Using
            Dim row As Rectangle = list.Items(1).Bounds
            Dim listClicked As Object = Nothing
            AddHandler list.ItemClick, Sub(s, e) listClicked = s
            ' The move comes first, so the row under the point is highlighted; the click at x 5,
            ' two pixels below the row's top, then picks that row.
            Raise(list, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, row.Top + 2, 0))
            Raise(list, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, row.Top + 2, 0))
            Assert.Equal({False, True}, list.Items.Select(Function(i) i.IsHighlighted))
            ' ItemClick passes the clicked item as the sender, not the list.
            Assert.Same(list.Items(1), listClicked)

            map.Items.AddRange(
{New ItemMap.Item(map, ItemMap.ItemStates.Good), New ItemMap.Item(map, ItemMap.ItemStates.Bad)})
            ' UpdateItems works out each item's ZoneRectangle, which the click below aims at.
            map.UpdateItems()
            Dim hit As ItemMap.Item = Nothing
            AddHandler map.ItemClicked, Sub(s, e) hit = e.NewItem
            ' A mouse up two pixels inside the second zone raises ItemClicked with that item as
            ' NewItem.
            Raise(map, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, map.Items(1).ZoneRectangle.X + 2, 2, 0))
            Assert.Same(map.Items(1), hit)
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewMovesNodes()
        Dim tree As New VellaZa.Suite.Controls.TreeView()
        Dim a As TreeNode = tree.Nodes.Add("a"), b As TreeNode = tree.Nodes.Add("b"), c As TreeNode = tree.Nodes.Add("c")
        Dim order = Function() String.Join(",", tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        ' Traced order: c up gives a,c,b; b to top gives b,a,c; the first node, b, to the bottom
        ' gives a,c,b; then the first node, a, down gives c,a,b.
        tree.MoveItemUp(c)
        Assert.Equal("a,c,b", order())
        tree.MoveItemToTop(b)
        Assert.Equal("b,a,c", order())
        tree.MoveItemToBottom(tree.Nodes(0))
        tree.MoveItemDown(tree.Nodes(0))
        Assert.Equal("c,a,b", order())
        Dim b1 As TreeNode = b.Nodes.Add("b1"), b2 As TreeNode = b.Nodes.Add("b2")
        ' Moves act only within a node's own collection: b2 up gives b2,b1, moving b1 down when it
        ' is already last leaves it, and the root order is unchanged.
        tree.MoveItemUp(b2)
        tree.MoveItemDown(b1)
        Assert.Equal("c,a,b", order())
        Assert.Equal({b2, b1}, b.Nodes.Cast(Of TreeNode)())
    End Sub

    <Fact>
    Public Sub MostRecentlyUsedNumbersItemsAndLoadsBackIntoTheMenu()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Dim menu As New ToolStripMenuItem("Recent")
        Dim mru As New MostRecentlyUsed(menu)
        mru.AddItem(New MostRecentlyUsed.Item("one", "/tmp/one.txt"))
        mru.AddItem(New MostRecentlyUsed.Item("two", "/tmp/two.txt"))
        ' Adding "one" again does not duplicate it: it moves to the top, and the list stays at two
        ' items numbered from 1.
        mru.AddItem(New MostRecentlyUsed.Item("one", "/tmp/one.txt"))
        Dim texts = Function(m As ToolStripMenuItem) m.DropDownItems.Cast(Of ToolStripMenuItem)().Select(Function(i) i.Text).ToArray()
        Assert.Equal({"1. one", "2. two"}, texts(menu))
        ' The first entry gets Ctrl+1 as its shortcut.
        Assert.Equal(Keys.Control Or Keys.D1, DirectCast(menu.DropDownItems(0), ToolStripMenuItem).ShortcutKeys)
        Assert.True(mru.Save(file))

        Dim loadedMenu As New ToolStripMenuItem("Recent")
        ' Load builds a new list bound to a fresh menu; PopulateMenu fills the menu, and the new
        ' "three" then goes first and pushes the others down to 2 and 3.
        Dim loaded As MostRecentlyUsed = MostRecentlyUsed.Load(loadedMenu, file)
        loaded.PopulateMenu()
        loaded.AddItem(New MostRecentlyUsed.Item("three", "/tmp/three.txt"))
        Assert.Equal({"1. three", "2. one", "3. two"}, texts(loadedMenu))
        Dim chosen As MostRecentlyUsed.Item = Nothing
        AddHandler loaded.ItemClick, Sub(s, e) chosen = e.Item
        ' Clicking a menu entry raises ItemClick with the matching item, so its File can be
        ' checked.
        loadedMenu.DropDownItems(0).PerformClick()
        Assert.Equal("/tmp/three.txt", chosen.File)
        ' The file is deleted only here, so a failed assertion above leaves it in the temp folder.
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub ListViewSortsByColumnAndKeepsColumnLayouts()
        Dim list As New System.Windows.Forms.ListView With {.View = View.Details}
        list.Columns.Add("name", "Name", 100)
        list.Columns.Add("date", "Date", 80)
        ' c has the earliest date and a the latest, so a date sort puts c, b, a in that order.
        For Each row In {({"b", "2020-01-02"}), ({"a", "2021-01-01"}), ({"c", "2019-05-05"})}
            list.Items.Add(New ListViewItem(row))
        Next
        Dim form As System.Windows.Forms.Form = Show(list)
        Dim sorter As New Common.ListViewItemComparer(list) With {.DateColumn = 1}
        Dim names = Function() String.Join("", list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        ' The first click on column 0 sorts the names descending, "cba"; column 1 is compared as
        ' dates, oldest first, which is also "cba".
        sorter.ColumnClicked(New ColumnClickEventArgs(0))
        Assert.Equal("cba", names())
        sorter.ColumnClicked(New ColumnClickEventArgs(1))
        Assert.Equal("cba", names())
        ' With SortColumn set to a column the list lacks, the next click on column 0 is not a
        ' repeat of the current column and sorts ascending, "abc".
        sorter.SortColumn = 5
        sorter.ColumnClicked(New ColumnClickEventArgs(0))
        Assert.Equal("abc", names())

        ' List starts empty so that Save fills it from the list's columns.
        Dim layout As New Common.ListView.Columns(list) With {.List = New List(Of Common.ListView.Columns.Column)}
        ' A width of 0 at save time is stored as a hidden column, so Load puts back 100 and 0 and
        ' marks List(1) as not visible.
        list.Columns(1).Width = 0
        layout.Save()
        list.Columns(0).Width = 30
        list.Columns(1).Width = 30
        layout.Load()
        Assert.Equal({100, 0}, {list.Columns(0).Width, list.Columns(1).Width})
        Assert.False(layout.List(1).Visible)
        list.Items(0).Selected = True
        ' Inverse with only item 0 selected leaves items 1 and 2 selected.
        Common.ListView.SelectItems(list, Common.ListView.ItemSelections.Inverse)
        Assert.Equal({1, 2}, list.SelectedIndices.Cast(Of Integer)())
        ' Without a selection, next and previous leave the list as it is.
        list.SelectedItems.Clear()
        Common.ListView.SelectNextItem(list)
        Common.ListView.SelectPreviousItem(list)
        Assert.Empty(list.SelectedIndices)
        ' The first item of a group that is not first in the list stays first in its group.
        Dim upper As New ListViewGroup("upper"), lower As New ListViewGroup("lower")
        list.Groups.AddRange({upper, lower})
        list.ShowGroups = True
        list.Items(0).Group = upper
        list.Items(1).Group = lower
        list.Items(2).Group = lower
        list.Items(1).Selected = True
        Common.ListView.MoveItemUp(list, Nothing)
        Assert.Same(list.Items(1), lower.Items(0))
        ' The form is not in a Using block, so it is disposed here; a failed assertion above
        ' leaves it open.
        form.Dispose()
    End Sub

    <Fact>
    Public Sub FormHelpersPlaceSaveAndCloseForms()
        ' Manual start keeps the given Bounds when the form is shown, so the saved metric holds
        ' 50, 60, 300, 200.
        Using form As New System.Windows.Forms.Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(50, 60, 300, 200)}
            form.Show()
            Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
            ' SaveXml returns Nothing when it succeeds, as this assertion expects.
            Assert.Null(Utility.File.SaveXml(New CommonForm.Metric(form), file))
            ' BottomRight puts the form's lower right corner on the working area's: a 300 by 200
            ' form goes to Right minus 300, Bottom minus 200.
            form.SetPosition(FormExtensions.FormPosition.BottomRight)
            Dim area As Rectangle = Screen.FromControl(form).WorkingArea
            Assert.Equal(New Point(area.Right - form.Width, area.Bottom - form.Height), form.Location)
            ' The metric was saved before the move, so applying it puts the form back at its first
            ' bounds.
            Utility.File.LoadXml(Of CommonForm.Metric)(file).Apply(form)
            Assert.Equal(New Rectangle(50, 60, 300, 200), form.Bounds)
            IO.File.Delete(file)
            ' Wrapping the form in a NativeWindow and disposing the wrapper must leave the form's
            ' own handle in place.
            Call New Utility.NativeWindow(form).Dispose()
            Assert.True(form.IsHandleCreated)
            ' CloseAsync returns before the form is closed, so the test polls until it is
            ' disposed.
            form.CloseAsync()
            WaitFor(Function() form.IsDisposed)
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayControlsPaintTheCallersValues()
        Dim red As New Bitmap(20, 20)
        Graphics.FromImage(red).Clear(Color.Red)
        ' Each control is painted at 160 by 40 below and must show more than one distinct colour;
        ' the type name is the failure message.
        Dim controls As Control() = {
            New VellaZa.Suite.Controls.ProgressBar With {.Value = 60},
            New Separator With {.Text = "Section"},
            New Seperator(),
            New GradientHeader With {.Text = "Header"},
            New SimpleGradientPanel(),
            New MetroButton With {.Text = "Metro"},
            New Strength With {.Value = 3},
            New ItemGrid With {.ColumnCount = 4, .RowCount = 3, .HighlightColumn = 1},
            New BreadcrumbLabel With {.Path = "/usr/share/doc"},
            New ScrollLabel With {.Text = "scrolling text"},
            New PictureBoxEx With {.Image = red, .Zoom = 2}}
        Using form As System.Windows.Forms.Form = Show(controls)
            For Each control As Control In controls
                control.Size = New Size(160, 40)
                Using shot As New Bitmap(160, 40)
                    control.DrawToBitmap(shot, New Rectangle(0, 0, 160, 40))
                    Dim colours As Integer = Pixels(shot).Select(Function(c) c.ToArgb()).Distinct().Count()
                    Assert.True(colours > 1, control.GetType().Name)
                End Using
            Next

            ' The fill counts from Minimum, so 75 of 50 to 100 leaves the right half empty.
            Dim bar As VellaZa.Suite.Controls.ProgressBar = DirectCast(controls(0), VellaZa.Suite.Controls.ProgressBar)
            bar.Minimum = 50
            bar.Value = 75
            Using shot As New Bitmap(160, 40)
                bar.DrawToBitmap(shot, New Rectangle(0, 0, 160, 40))
                ' The fill ends halfway, at x 80, so pixel 150 lies in the empty right half and
                ' shows the back colour.
                Assert.Equal(bar.BackColor.ToArgb(), shot.GetPixel(150, 20).ToArgb())
            End Using

            ' A hovered segment is still drawn, so the last one keeps its place at the end.
            Dim crumbs As BreadcrumbLabel = DirectCast(controls(8), BreadcrumbLabel)
            ' Finds the rightmost column holding any pixel that differs from the back colour,
            ' which marks where the last segment ends.
            Dim lastInk = Function() As Integer
                              Using shot As New Bitmap(160, 40)
                                  crumbs.DrawToBitmap(shot, New Rectangle(0, 0, 160, 40))
                                  Return Enumerable.Range(0, 160).Last(Function(x) Enumerable.Range(0, 40).Any(Function(y) shot.GetPixel(x, y).ToArgb() <> crumbs.BackColor.ToArgb()))
                              End Using
                          End Function
            Dim before As Integer = lastInk()
            ' Two pixels left of the last ink the mouse hovers the last segment, and that segment
            ' must still end at the same column.
            Raise(crumbs, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, before - 2, 5, 0))
            Assert.Equal(before, lastInk())

            ' Repainting the right half only leaves the text on the left out of it, and draws the
            ' right half of a separator's line.
            Dim label As New SimpleLabel With {.Text = "Hi", .Size = New Size(160, 40)}
            Dim line As New Separator With {.SeparatorStyle = Separator.Styles.HeaderGradientHorizontal, .SeparatorCustomColor = Color.Red, .BackColor = Color.White, .Size = New Size(160, 40)}
            form.Controls.AddRange({label, line})
            Using shot As New Bitmap(160, 40), g As Graphics = Graphics.FromImage(shot)
                ' The clip and the clip rectangle both cover only x 80 to 159.
                g.SetClip(New Rectangle(80, 0, 80, 40))
                Raise(label, "OnPaint", New PaintEventArgs(g, New Rectangle(80, 0, 80, 40)))
                ' No dark opaque pixel may appear, so the "Hi" at the left is not drawn into the
                ' right half.
                Assert.DoesNotContain(Pixels(shot), Function(c) c.A > 0 AndAlso c.GetBrightness() < 0.3)
                Raise(line, "OnPaint", New PaintEventArgs(g, New Rectangle(80, 0, 80, 40)))
                Assert.Contains(Pixels(shot).Skip(100 * 40), Function(c) c.R > c.G + 50)
            End Using

            ' A raised 3D border is drawn in 3D shades, not as an outset in the 2D colour.
            Dim framed As New PictureBoxEx With {.Size = New Size(40, 40), .Border2DColor = Color.Red, .BorderStyle = PictureBoxEx.BorderStyleFlags.Border3DRaised}
            form.Controls.Add(framed)
            Using shot As New Bitmap(40, 40)
                framed.DrawToBitmap(shot, New Rectangle(0, 0, 40, 40))
                ' No clearly red pixel may appear, so the red 2D colour is not used for the raised
                ' border.
                Assert.DoesNotContain(Pixels(shot), Function(c) c.R > c.G + 50)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TrackPadFollowsTheMouseAndItsValues()
        ' The 200 by 100 pad maps to 0 to 400 and 0 to 50, so the point 50, 60 gives 50 × 400 /
        ' 200 = 100 and 60 × 50 / 100 = 30.
        Dim pad As New TrackPad With {.Size = New Size(200, 100), .MaximumHorizontalValue = 400, .MaximumVerticalValue = 50}
        Using form As System.Windows.Forms.Form = Show(pad)
            For Each method In {"OnMouseDown", "OnMouseUp"}
                Raise(pad, method, New MouseEventArgs(MouseButtons.Left, 1, 50, 60, 0))
            Next
            Assert.Equal({100, 30}, {pad.HorizontalValue, pad.VerticalValue})
            pad.HorizontalValue = 400
            pad.VerticalValue = 0
            Using shot As New Bitmap(200, 100)
                pad.DrawToBitmap(shot, New Rectangle(0, 0, 200, 100))
                ' At the largest horizontal value and a vertical value of 0, the indicator sits at
                ' the top right; the pixel half its width in from the right edge is drawn
                ' LightSalmon.
                Assert.Equal(Color.LightSalmon.ToArgb(), shot.GetPixel(199 - pad.IndicatorSize.Width \ 2, 0).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AboutBoxShowsItsDisclaimer()


        ' Setting BottomLinkText is what makes the bottom link visible.
        Using about As New Forms.About With {.BottomLinkText = "Home page"}
            about.Show()
            Assert.StartsWith("This software is provided", about.labDisclaimer.Text)
            Assert.True(about.lnkBottomLink.Visible)
        End Using
    End Sub
End Class
