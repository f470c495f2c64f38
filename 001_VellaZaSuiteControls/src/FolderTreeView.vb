''' <summary>
''' The folder tree of FolderDialog: FolderTreeViewOld's computer, drives and folders, filled when
''' it is created, with the node types, options and selection event the dialog reads.
''' </summary>
Public Class FolderTreeView
    Inherits FolderTreeViewOld

    Public Enum FolderOptions
        None
        All
    End Enum

    Public Enum NodeTypes
        ThisPC
        Drive
        Network
        Folder
        Placeholder
    End Enum

    Public Class SelectedNodeChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Node As TreeNode
        Public ReadOnly Property NodeType As NodeTypes

        Public Sub New(ByVal node As TreeNode, ByVal nodeType As NodeTypes)
            Me.Node = node
            Me.NodeType = nodeType
        End Sub
    End Class

    Public Event SelectedNodeChanged(ByVal sender As Object, ByVal e As SelectedNodeChangedEventArgs)

    ''' <summary>
    ''' The options the dialog hands on (All by default, None in the dialog's designer).
    ''' </summary>
    <ComponentModel.DefaultValue(GetType(FolderOptions), "All")>
    Public Property Options As FolderOptions = FolderOptions.All

    ''' <summary>
    ''' Check boxes on the nodes, so that more than one folder can be chosen.
    ''' </summary>
    <ComponentModel.DefaultValue(False)>
    Public Property MultiSelect As Boolean
        Get
            Return CheckBoxes
        End Get
        Set(value As Boolean)
            CheckBoxes = value
        End Set
    End Property

    Public Sub New()
        If DesignMode Then Return
        PopulateRoot()
        Nodes(0).Expand()
    End Sub

    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        Dim nodeType As NodeTypes = NodeTypes.Placeholder
        If TypeOf e.Node Is RootNode Then
            nodeType = NodeTypes.ThisPC
        ElseIf TypeOf e.Node Is FolderNode Then
            nodeType = NodeTypes.Folder
        ElseIf TypeOf e.Node Is DriveNode Then
            nodeType = If(e.Node.ImageKey = ImageKeys.DriveNetwork, NodeTypes.Network, NodeTypes.Drive)
        End If
        RaiseEvent SelectedNodeChanged(Me, New SelectedNodeChangedEventArgs(e.Node, nodeType))
    End Sub

End Class
