Imports VellaZa.Suite.Controls
Imports SuiteForms = VellaZa.Suite.Controls.Forms

Public Class FolderTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID in "N" form (32 hex digits, no hyphens) gives each test class instance its own
    ''' temp root, so tests do not share folders.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "folder-tests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts with this tree: beta with a
    ''' subfolder inner, and alpha with none.
    ''' </summary>
    Sub New()
        Directory.CreateDirectory(Path.Combine(folder, "beta", "inner"))
        Directory.CreateDirectory(Path.Combine(folder, "alpha"))
    End Sub

    ''' <summary>
    ''' Deletes recursively, taking the whole tree with it; xUnit calls this after each test because
    ''' the class implements IDisposable.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' One dialog object is shown twice, so the second, cancelled run checks that SelectedPath
    ''' keeps the first run's choice.
    ''' </summary>
    <Fact>
    Public Sub FolderDialogReturnsTheChosenFolderOnOKOnly()
        Dim dialog As New FolderDialog With {.Title = "Pick a folder", .ShowNewFolderButton = False}
        Using owner As New System.Windows.Forms.Form()
            owner.Show()
            ' ShowDialog blocks until the form closes, so the user's steps are registered here,
            ' before it, and are meant to run while the dialog is up.
            WhenShown(Sub()
                          Dim form As SuiteForms.FolderDialogForm = Open(Of SuiteForms.FolderDialogForm)()
                          Assert.Equal("Pick a folder", form.Text)
                          Assert.False(form.tbrMain_NewFolder.Visible)
                          ' Selecting the first root node keeps Button2 disabled; only once Path
                          ' names a real folder does it become enabled.
                          form.tvwItems.SelectedNode = form.tvwItems.Nodes(0)
                          Assert.False(form.graFooter.Button2.Enabled)
                          form.tvwItems.Path = Path.Combine(folder, "beta")
                          Assert.True(form.graFooter.Button2.Enabled)
                          form.graFooter.Button2.PerformClick()
                      End Sub)
            Assert.Equal(DialogResult.OK, dialog.ShowDialog(owner))
            ' TrimEnd drops a trailing separator, so the check holds whether or not SelectedPath
            ' ends with one.
            Assert.Equal(Path.Combine(folder, "beta"), dialog.SelectedPath.TrimEnd(Path.DirectorySeparatorChar))

            ' This run picks alpha but presses Button1, which gives Cancel, so SelectedPath must
            ' still hold beta from the first run.
            WhenShown(Sub()
                          Dim form As SuiteForms.FolderDialogForm = Open(Of SuiteForms.FolderDialogForm)()
                          form.tvwItems.Path = Path.Combine(folder, "alpha")
                          form.graFooter.Button1.PerformClick()
                      End Sub)
            Assert.Equal(DialogResult.Cancel, dialog.ShowDialog(owner))
            Assert.Equal(Path.Combine(folder, "beta"), dialog.SelectedPath.TrimEnd(Path.DirectorySeparatorChar))
        End Using
    End Sub

    <Fact>
    Public Sub FolderTreeSelectsAndExpandsThePathAndReportsSelections()
        Dim tree As New FolderTreeView With {.Size = New Size(300, 300)}
        ' The event handlers fill these lists, so the test can count selections and read the most
        ' recent type and path.
        Dim types As New List(Of FolderTreeView.NodeTypes), paths As New List(Of String)
        AddHandler tree.SelectedNodeChanged, Sub(s, e) types.Add(e.NodeType)
        AddHandler tree.PathChanged, Sub(s, e) paths.Add(e.NewPath)
        Using form As System.Windows.Forms.Form = Show(tree)
            tree.Path = folder
            Assert.Equal(folder, tree.Path.TrimEnd(Path.DirectorySeparatorChar))
            Assert.True(tree.SelectedNode.IsExpanded)
            ' The names are sorted first, so the order in which the tree lists the folders does
            ' not matter.
            Assert.Equal({"alpha", "beta"}, tree.SelectedNode.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(t) t))
            Dim beta As TreeNode = tree.SelectedNode.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "beta")
            ' beta has the subfolder inner, so its unopened node holds a placeholder child rather
            ' than the real one.
            Assert.IsType(Of FolderTreeViewOld.PlaceholderNode)(beta.Nodes(0))
            ' The count is taken before selecting, so exactly one new SelectedNodeChanged event
            ' can be checked.
            Dim selections As Integer = types.Count
            tree.SelectedNode = beta
            ' Both checks at once: the selection raised exactly one more event, and it did not
            ' expand beta.
            Assert.Equal({selections + 1, 0}, {types.Count, If(beta.IsExpanded, 1, 0)})
            Assert.Equal(FolderTreeView.NodeTypes.Folder, types.Last())
            Assert.Equal(Path.Combine(folder, "beta"), paths.Last().TrimEnd(Path.DirectorySeparatorChar))
            tree.SelectedNode = tree.Nodes(0)
            Assert.Equal(FolderTreeView.NodeTypes.ThisPC, types.Last())
            ' The last folder in this path does not exist, so the tree stops at the deepest one
            ' that does.
            tree.Path = Path.Combine(folder, "beta", "missing")
            Assert.Equal("beta", tree.SelectedNode.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListViewColoursEveryOtherLine()
        ' Three items exist before AlternateLineColor is set and a fourth is added after showing,
        ' so both old and new items must be coloured.
        Dim list As New VellaZa.Suite.Controls.ListView With {.View = View.Details, .Size = New Size(200, 200)}
        list.Columns.Add("Name", 150)
        For i As Integer = 0 To 2
            list.Items.Add("item " & i)
        Next
        list.AlternateLineColor = Color.LightBlue
        Using form As System.Windows.Forms.Form = Show(list)
            list.Items.Add("item 3")
            list.Refresh()
            ' Items 0 and 2 keep the list's own BackColor; items 1 and 3 take the alternate
            ' colour.
            Assert.Equal({list.BackColor, Color.LightBlue, list.BackColor, Color.LightBlue}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.BackColor))
        End Using
    End Sub
End Class
