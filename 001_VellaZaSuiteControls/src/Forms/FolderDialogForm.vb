' A dialog window that works for a FolderDialog. On load it takes the title, the new-folder button
' setting and the checkbox setting from that parent. While the user moves through the folder tree,
' the OK button (Button2) is enabled only for nodes that are real folders. On OK it writes the
' tree's path into the parent's _selectedPath before it sets DialogResult, and Button1 cancels.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Namespace Forms
Public Class FolderDialogForm


#Region "Fields"
    Private _ParentFolderDialog As FolderDialog
#End Region

#Region "Properties"
    <Category(""), Description(""), Browsable(True)>
    Public ReadOnly Property ParentFolderDialog As FolderDialog
        Get
            Return _ParentFolderDialog
        End Get
    End Property
#End Region

#Region "Ctor"
    Sub New(parent As FolderDialog)
        ' Det anrop krävs av formdesignern.
        InitializeComponent()

        ' Lägg till eventuella initialiseringar i anrops satserna efter InitializeComponent().
        _ParentFolderDialog = parent
    End Sub
#End Region

#Region "Form level events"
    Private Sub FolderDialogForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        graFooter.SetupDefaultButtons()

        SettingsToGui()
    End Sub

    Private Sub FolderDialogForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub
#End Region

#Region "Treeview events"
    Private Sub tvwItems_SelectedNodeChanged(sender As Object, e As FolderTreeView.SelectedNodeChangedEventArgs) Handles tvwItems.SelectedNodeChanged
        ' Network, ThisPC and Placeholder nodes give no folder to return, so Button2 is disabled
        ' while one of them is selected.
        graFooter.Button2.Enabled = e.NodeType <> FolderTreeView.NodeTypes.Network _
            AndAlso e.NodeType <> FolderTreeView.NodeTypes.ThisPC _
            AndAlso e.NodeType <> FolderTreeView.NodeTypes.Placeholder
    End Sub

    Private Sub tvwItems_DoubleClick(sender As Object, e As EventArgs) Handles tvwItems.DoubleClick
        ' A double-click goes through Button2, so it follows the same path as an OK click.
        graFooter.Button2.PerformClick()
    End Sub
#End Region

#Region "Gradient pane buttons"
    Private Sub graFooter_Button1Clicked(sender As Object, e As EventArgs) Handles graFooter.Button1Clicked
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub graFooter_Button2Clicked(sender As Object, e As EventArgs) Handles graFooter.Button2Clicked
        ' The path is stored before DialogResult is set, because setting it closes a modal form.
        _ParentFolderDialog._selectedPath = tvwItems.Path
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
#End Region

#Region "Procedures"
    Private Sub SettingsToGui()
        Me.Text = ParentFolderDialog.Title
        tbrMain_NewFolder.Visible = ParentFolderDialog.ShowNewFolderButton
        ' The parent's CheckBoxes option controls multi-selection in the tree.
        tvwItems.MultiSelect = ParentFolderDialog.CheckBoxes

    End Sub
#End Region

End Class
End Namespace
