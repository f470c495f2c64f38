Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module TreeViewExtensions

        ''' <summary>
        ''' Returns a List of all of the TreeViews nodes.
        ''' </summary>
        ''' <param name="treeView">TreeView</param>
        <Extension>
        Public Function GetAllNodes(treeView As System.Windows.Forms.TreeView) As List(Of System.Windows.Forms.TreeNode)

            ' Nodes are listed in pre-order: each node comes before its children, and siblings
            ' keep collection order. For root A with children B (which has D) and C, the result is
            ' A, B, D, C.
            Dim list As New List(Of System.Windows.Forms.TreeNode)

            For Each node As System.Windows.Forms.TreeNode In treeView.Nodes
                RecurseNodes(node, list)
            Next

            Return list

        End Function

        Private Sub RecurseNodes(node As System.Windows.Forms.TreeNode,
                                    ByRef list As List(Of System.Windows.Forms.TreeNode))

            ' Every recursive call appends to the same list instance.
            list.Add(node)

            For Each currentNode As System.Windows.Forms.TreeNode In node.Nodes
                RecurseNodes(currentNode, list)
            Next

        End Sub

        ''' <summary>Gets a node by it's full path. Search is NOT case-sensitive, however the search however DOES search the full path.</summary>
        ''' <param name="treeView">this</param>
        ''' <param name="path">Full path to search for</param>
        ''' <param name="node">Current node. Leave as Nothing to use the TreeView's root Nodes</param>
        ''' <returns>TreeNode : Node with the matching path.</returns>
        <Extension>
        Public Function GetNodeByFullPath(
            treeView As System.Windows.Forms.TreeView,
            path As String,
            Optional node As System.Windows.Forms.TreeNode = Nothing) As System.Windows.Forms.TreeNode

            ' Passing Nothing starts the search at the TreeView's root nodes.
            Dim nodeCollection As System.Windows.Forms.TreeNodeCollection = If(node Is Nothing, treeView.Nodes, node.Nodes)
            ' The path is lowercased once here. Recursive calls receive the lowered path and
            ' lowercase it again, which does not change it.
            path = path.ToLower()

            For Each n As System.Windows.Forms.TreeNode In nodeCollection
                ' FullPath joins node labels with TreeView.PathSeparator, so path must use the
                ' same separator, for example "Root\Child" with the default backslash.
                If n.FullPath.ToLower() = path Then
                    Return n
                ElseIf n.Nodes.Count > 0 Then
                    Dim found As System.Windows.Forms.TreeNode = GetNodeByFullPath(treeView, path, n)
                    If found IsNot Nothing Then Return found
                End If
            Next

            ' Nothing is returned when no node matches.
            Return Nothing

        End Function

    End Module

End Namespace
