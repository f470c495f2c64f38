' Selects a tree node in its TreeView, and sets the Checked state of all of a node's descendants
' by depth-first recursion.
Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module TreeNodeExtensions

        ''' <summary>
        ''' Selects the TreeNode.
        ''' </summary>
        ''' <param name="node">TreeNode</param>
        ''' <exception cref="ArgumentNullException">Thrown when <paramref name="node" /> is either null (Nothing in VB.NET) or has no TreeView.</exception>
        <Extension>
        Public Sub [Select](node As System.Windows.Forms.TreeNode)

            ' A null node raises ArgumentNullException, and a node not yet in a TreeView raises
            ' InvalidOperationException, because SelectedNode is set through the owning TreeView.
            If node Is Nothing Then
                Throw New ArgumentNullException("node", String.Format("The {0} cannot be null (Nothing in Visual Basic).", "node"))
            ElseIf node.TreeView Is Nothing Then
                Throw New InvalidOperationException(String.Format("The {0}'s parent TreeView cannot be null (Nothing in Visual Basic).", "node"))
            End If

            node.TreeView.SelectedNode = node

        End Sub

        ''' <summary>
        ''' The node passed in keeps its own Checked value and only its descendants change. For A
        ''' with child B and grandchild C, B is set first, then recursion sets C, while A is left as
        ''' it was.
        ''' </summary>
        <Extension>
        Public Sub CheckmarkChildren(
            value As System.Windows.Forms.TreeNode,
            Optional checkmarked As Boolean = True)

            If value Is Nothing Then
                Throw New ArgumentNullException("value", String.Format("{0} is null (Nothing in Visual Basic).", "value"))
            End If

            If value.Nodes.Count > 0 Then
                For Each tn As System.Windows.Forms.TreeNode In value.Nodes
                    tn.Checked = checkmarked
                    If tn.Nodes.Count > 0 Then
                        CheckmarkChildren(tn, checkmarked)
                    End If
                Next
            End If

        End Sub

    End Module

End Namespace
