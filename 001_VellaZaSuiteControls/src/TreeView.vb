Imports System.ComponentModel
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.Forms
Imports VellaZa.Suite.Controls.Utility
Imports VellaZa.Suite.Controls.Utility.Win32

Public Class TreeView
    Inherits Global.System.Windows.Forms.TreeView

    ' Extended
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum DragDropOperations
        Copy
        Move
    End Enum
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemMoving
        Unknown
        Before
        After
    End Enum
    Public Class TreeNodeDraggedEventArgs
        Inherits EventArgs
        Private _when As ItemMoving = ItemMoving.Unknown
        Private _treeView As TreeView 'the treeview being dragged from / dropped on
        Private _sourceNode As TreeNode 'the node being dragged
        Private _destinationNode As TreeNode 'the node that we're dragging something on top of
        Private _operation As DragDropOperations = DragDropOperations.Move
        Private _cancel As Boolean

        Public Sub New(ByVal treeView As TreeView, ByVal sourceNode As TreeNode, ByVal destinationNode As TreeNode, ByVal [when] As ItemMoving)
            _treeView = treeView
            _sourceNode = sourceNode
            _destinationNode = destinationNode
            _when = [when]
        End Sub

        Public ReadOnly Property [When] As ItemMoving
            Get
                Return _when
            End Get
        End Property

        Public ReadOnly Property TreeView As TreeView
            Get
                Return _treeView
            End Get
        End Property

        Public ReadOnly Property SourceNode As TreeNode
            Get
                Return _sourceNode
            End Get
        End Property

        Public ReadOnly Property DestinationNode As TreeNode
            Get
                Return _destinationNode
            End Get
        End Property

        Public Property Operation As DragDropOperations
            Get
                Return _operation
            End Get
            Set(value As DragDropOperations)
                _operation = value
            End Set
        End Property

        Public Property Cancel As Boolean
            Get
                Return _cancel
            End Get
            Set(value As Boolean)
                _cancel = value
            End Set
        End Property

    End Class
    Public Class TreeNodeDraggingEventArgs
        Inherits EventArgs
        Private _when As ItemMoving = ItemMoving.Unknown
        Private _treeView As TreeView 'the treeview being dragged from / dropped on
        Private _sourceNode As TreeNode 'the node being dragged
        Private _destinationNode As TreeNode 'the node that we're dragging something on top of
        Private _operation As DragDropOperations = DragDropOperations.Move
        Private _cancel As Boolean

        Public Sub New(ByVal treeView As TreeView, ByVal sourceNode As TreeNode, ByVal destinationNode As TreeNode, ByVal [when] As ItemMoving)
            _treeView = treeView
            _sourceNode = sourceNode
            _destinationNode = destinationNode
            _when = [when]
        End Sub

        Public ReadOnly Property [When] As ItemMoving
            Get
                Return _when
            End Get
        End Property

        Public ReadOnly Property TreeView As TreeView
            Get
                Return _treeView
            End Get
        End Property

        Public ReadOnly Property SourceNode As TreeNode
            Get
                Return _sourceNode
            End Get
        End Property

        Public ReadOnly Property DestinationNode As TreeNode
            Get
                Return _destinationNode
            End Get
        End Property

        Public Property Operation As DragDropOperations
            Get
                Return _operation
            End Get
            Set(value As DragDropOperations)
                _operation = value
            End Set
        End Property

        Public Property Cancel As Boolean
            Get
                Return _cancel
            End Get
            Set(value As Boolean)
                _cancel = value
            End Set
        End Property

    End Class

    ' Constants
    Const TV_FIRST As Integer = &H1100
    Const TVM_SETEXTENDEDSTYLE As Integer = TV_FIRST + 44
    Const TVM_GETEXTENDEDSTYLE As Integer = TV_FIRST + 45
    Const TVM_SETAUTOSCROLLINFO As Integer = TV_FIRST + 59
    Const TVS_EX_DOUBLEBUFFER As Integer = &H4
    Const TVS_EX_NOINDENTSTATE As Integer = &H8
    Const TVS_EX_RICHTOOLTIP As Integer = &H10
    Const TVS_EX_AUTOHSCROLL As Integer = &H20
    Const TVS_EX_FADEINOUTEXPANDOS As Integer = &H40
    Const TVS_EX_PARTIALCHECKBOXES As Integer = &H80
    Const TVS_EX_EXCLUSIONCHECKBOXES As Integer = &H100
    Const TVS_EX_DIMMEDCHECKBOXES As Integer = &H200
    Const TVS_EX_DRAWIMAGEASYNC As Integer = &H400

    Const TVS_NOHSCROLL As Int32 = &H8000
    Const GWL_STYLE As Integer = (-16)

    Const LVM_FIRST As Int32 = &H1000
    Const LVM_SETEXTENDEDLISTVIEWSTYLE As Int32 = (LVM_FIRST + 54)
    Const LVM_GETEXTENDEDLISTVIEWSTYLE As Int32 = (LVM_FIRST + 55)
    Const LVS_EX_DOUBLEBUFFER As Int32 = &H10000
    Const LVS_EX_BORDERSELECT As Int32 = &H8000

    ' Properties
    <Category("Behavior")>
    <DefaultValue(True)>
    <Description("Determines if the TreeView should auto-respond to key-presses (eg. F2 will label-edit the active item if LabelEdit is True, F5 refreshes the control, etc).")>
    <Browsable(True)>
    Public Property ProcessKeyPresses As Boolean = True

    <Category("Behavior")>
    <Description("Allow the dragging and dropping of TreeNodes within the TreeView itself; ignores outside sources.")>
    <Browsable(True)>
    <DefaultValue(False)>
    Public Property AllowDragDropNodes As Boolean
        Get
            Return _allowDragDropNodes
        End Get
        Set(ByVal value As Boolean)
            _allowDragDropNodes = value
            ' Keeps the base AllowDrop in step, so turning node dragging off also stops the
            ' control accepting drops.
            Me.AllowDrop = _allowDragDropNodes
        End Set
    End Property
    Dim _allowDragDropNodes As Boolean

    <Category("Behavior")>
    <Description("Determines whether right-clicking on a TreeNode selects that node.")>
    <Browsable(True)>
    <DefaultValue(True)>
    Public Property SelectNodeOnRightClick As Boolean = True

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        ' Reading Me.Handle here creates the window handle during construction. The theme and
        ' extended styles need that handle.
        If OperatingSystem.IsWindowsVistaOrAboveAndThemingBothAvailable Then
            Me.ShowLines = False
            Me.HotTracking = True
            UxTheme.UnsafeNativeMethods.SetWindowTheme(Me.Handle, "explorer", 0)

            ' The current extended style is read first so the bits below are added to it rather
            ' than replacing it.
            Dim ret As IntPtr = User32.UnsafeNativeMethods.SendMessage(Me.Handle, TVM_GETEXTENDEDSTYLE,
               New IntPtr(), New IntPtr())
            Dim dWord As Int32 = ret.ToInt32()

            dWord = dWord Or (TVS_EX_AUTOHSCROLL Or TVS_EX_FADEINOUTEXPANDOS Or TVS_EX_DOUBLEBUFFER Or
               TVS_EX_RICHTOOLTIP)

            User32.UnsafeNativeMethods.SendMessage(Me.Handle, TVM_SETEXTENDEDSTYLE, New IntPtr(),
               New IntPtr(dWord))
        End If
    End Sub

    Public Event NodeDragging(ByVal sender As Object, ByVal e As TreeNodeDraggingEventArgs)
    Public Event NodeDragged(ByVal sender As Object, ByVal e As TreeNodeDraggedEventArgs)

    Private Sub TreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Runs for every mouse button, not only the right one. A click on blank space leaves the
        ' selection as it is.
        If _SelectNodeOnRightClick = True Then
            ' Select the node under the mouse pointer. 
            Dim SelNode As TreeNode = Me.GetNodeAt(e.Location)
            If SelNode IsNot Nothing Then Me.SelectedNode = SelNode
        End If
    End Sub

    Private Sub TreeView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If _processKeyPresses = True Then
            Select Case e.KeyCode
                Case Keys.F5
                    ' Refresh TreeView
                    Me.Refresh()

                Case Keys.F2
                    ' Editing starts only when LabelEdit is on and a node is selected. Otherwise
                    ' BeginEdit is skipped.
                    If Me.LabelEdit = True AndAlso Me.SelectedNode IsNot Nothing Then Me.SelectedNode.BeginEdit()
            End Select
        End If
    End Sub

    Private Sub TreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        ' Only Move is offered to the drag source. Copy is chosen later by NodeDragged handlers.
        If _allowDragDropNodes Then Me.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub TreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Sets Move without checking the data. DragOver narrows it.
        If _allowDragDropNodes Then e.Effect = DragDropEffects.Move
    End Sub

    Private Sub TreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        If _allowDragDropNodes Then
            ' Only data stored under the TreeNode type name is accepted; autoconvert is off. Other
            ' drag sources keep the effect set in DragEnter.
            If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then Return

            ' Where are we?
            Dim pt = Me.PointToClient(New Point(e.X, e.Y))
            Dim destinationNode As TreeNode = Me.GetNodeAt(pt)
            sourceNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            ' Only Cancel is read back from these args. Operation is ignored here, and the tooltip
            ' always shows Move.
            Dim nodeBeingDraggedArgs As New TreeNodeDraggingEventArgs(Me, sourceNode, destinationNode, ItemMoving.Before)

            ' Raise Event
            RaiseEvent NodeDragging(Me, nodeBeingDraggedArgs)
            ' A cancelled hover hides the tooltip and shows the no-drop cursor, but the drag
            ' itself continues.
            If nodeBeingDraggedArgs.Cancel Then
                CloseToolTip()
                e.Effect = DragDropEffects.None
                Return
            End If

            ' Refuses a drop onto the node itself, a root node dropped on blank space (it would
            ' stay where it is), and a drop inside its own subtree. In that last case the clone
            ' would be added under a node that the following Remove takes out of the tree.
            If sourceNode Is destinationNode OrElse ((sourceNode.Parent Is Nothing AndAlso destinationNode Is Nothing) OrElse IsDestinationChildOfSource(sourceNode, destinationNode)) Then
                e.Effect = DragDropEffects.None
                CloseToolTip()
                Return
            End If

            e.Effect = DragDropEffects.Move
            ' A closed tooltip is disposed, so a new one is created for the next hover.
            If _toolTip Is Nothing OrElse _toolTip.IsDisposed Then CreateToolTip()
            ' Screen coordinates, placing the tooltip 20 pixels right of and 12 below the cursor.
            _toolTip.Location = New Point(e.X + 20, e.Y + 12)
            _toolTip.Operation = DragDropOperations.Move
            _toolTip.Text = String.Format("{0}", If(destinationNode IsNot Nothing, destinationNode.Text, "<root>"))
            _toolTip.Show()
        End If
    End Sub

    Private Sub TreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' Hidden before every exit path, so a returned or cancelled drop leaves no tooltip behind.
        CloseToolTip()
        If _allowDragDropNodes Then
            If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                CloseToolTip()
                Return
            End If

            ' Where are we?
            Dim pt = Me.PointToClient(New Point(e.X, e.Y))
            Dim destinationNode As TreeNode = Me.GetNodeAt(pt)
            Dim draggedNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            ' The node must match the one recorded by DragOver on this control. A drop that never
            ' passed through DragOver here is ignored.
            If sourceNode IsNot draggedNode Then
                CloseToolTip()
                Return
            End If

            If draggedNode Is Nothing Then
                CloseToolTip()
                Return
            End If

            If draggedNode Is destinationNode Then
                CloseToolTip()
                Return
            End If

            ' Handlers of this Before event may set Cancel or switch Operation to Copy. Both
            ' values are read back below. Settings made on the After event are not read.
            Dim nodeBeingDroppedArgs As New TreeNodeDraggedEventArgs(Me, draggedNode, destinationNode,
                                                                     ItemMoving.Before)

            RaiseEvent NodeDragged(Me, nodeBeingDroppedArgs)
            If nodeBeingDroppedArgs.Cancel Then
                CloseToolTip()
                Return
            End If

            ' The tree keeps a clone of the dragged node, not the dragged instance. For a Move the
            ' original is then removed, so any reference a caller held to it points at a detached
            ' node afterwards.
            If destinationNode Is Nothing Then
                'means that user dragged node to the blank space under nodes
                'which means we add it to the root
                Me.Nodes.Add(draggedNode.Clone())
            Else
                destinationNode.Nodes.Add(draggedNode.Clone())
                destinationNode.ExpandAll()
            End If

            'Remove the source node only when it's a move operation
            If nodeBeingDroppedArgs.Operation = DragDropOperations.Move Then draggedNode.Remove()

            ' Raised once the tree has changed. For a Move, SourceNode here is the removed
            ' original, not the clone now in the tree.
            RaiseEvent NodeDragged(Me, New TreeNodeDraggedEventArgs(Me, draggedNode, destinationNode,
                                                                    ItemMoving.After) With
                                                                    {.Operation = nodeBeingDroppedArgs.Operation})
        End If
    End Sub

    Private Sub TreeView_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DragLeave
        CloseToolTip()
    End Sub

    Private Sub TreeView_QueryContinueDrag(ByVal sender As Object,
                                           ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) _
        Handles Me.QueryContinueDrag
        ' Drop or cancel ends the drag, so the tooltip is hidden here too.
        If e.Action <> DragAction.Continue Then CloseToolTip()
    End Sub

    ''' <summary>
    ''' Selects the last node in the TreeView.
    ''' </summary>
    ''' <returns>Returns a reference to the last node in the TreeView.</returns>
    Public Function SelectLastNode() As TreeNode
        If Me.Nodes.Count = 0 Then
            Return Nothing
        End If

        SelectLastNode = Me.Nodes.Item(Me.Nodes.Count - 1)
        Me.SelectedNode = SelectLastNode
        Return SelectLastNode
    End Function

    ''' <summary>
    ''' Moves a TreeNode up one position. To move a node, either select it
    ''' before calling this method, or pass it to the method.
    ''' </summary>
    ''' <param name="node">The node to move, or null to use the selected node.</param>
    ''' <remarks></remarks>
    Public Sub MoveItemUp(ByRef node As TreeNode)
        'use selected node if node param isn't specified
        If node Is Nothing Then
            If Me.SelectedNode Is Nothing Then
                'no selection and no node
                Return
            Else
                node = Me.SelectedNode
            End If
        End If

        'the node moves among its siblings: its parent's nodes, or the tree's for a top-level node
        Dim siblings As TreeNodeCollection = If(node.Parent Is Nothing, Me.Nodes, node.Parent.Nodes)

        'make sure the node has somewhere to go
        If node.Index <> 0 Then
            ' Suppresses redrawing between the remove and the insert, so the node never flickers
            ' out of view.
            Me.BeginUpdate()

            ' Taken before removal, because a removed node no longer has its old Index. For
            ' example, index 2 becomes insert position 1.
            Dim insertIndex As Integer = node.Index - 1 'the index we're moving to

            'remove the node
            siblings.RemoveAt(node.Index)

            'insert the node in the new location
            siblings.Insert(insertIndex, node)

            'note: reselect node or treeview will forget that it's selected
            Me.SelectedNode = node
            node.EnsureVisible() 'ensure it scrolls into view
            Me.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Moves a TreeNode down one position. To move a node, either select it
    ''' before calling this method, or pass it to the method.
    ''' </summary>
    ''' <param name="node">The node to move, or null to use the selected node.</param>
    ''' <remarks></remarks>
    Public Sub MoveItemDown(ByVal node As TreeNode)
        'use selected node if node param isn't specified
        If node Is Nothing Then
            If Me.SelectedNode Is Nothing Then
                'no selection and no node, return
                Return
            Else
                node = Me.SelectedNode
            End If
        End If

        Dim siblings As TreeNodeCollection = If(node.Parent Is Nothing, Me.Nodes, node.Parent.Nodes)

        'make sure the node has somewhere to go
        If node.Index < (siblings.Count - 1) Then
            ' For example, a node at index 2 of 5 is removed, leaving 4 nodes, and is inserted at
            ' 3. It ends one place lower.
            Dim insertIndex As Integer = node.Index + 1 'the index we're moving to

            Me.BeginUpdate()

            'remove the node
            siblings.RemoveAt(node.Index)

            'insert the node in the new location
            siblings.Insert(insertIndex, node)

            'note: reselect node or treeview will forget that it's selected
            Me.SelectedNode = node
            node.EnsureVisible() 'ensure it scrolls into view
            Me.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Moves a TreeNode to the top of its level. To move a node, either select it
    ''' before calling this method, or pass it to the method.
    ''' </summary>
    ''' <param name="node">The node to move, or null to use the selected node.</param>
    ''' <remarks></remarks>
    Public Sub MoveItemToTop(ByVal node As TreeNode)
        'use selected node if node param isn't specified
        If node Is Nothing Then
            If Me.SelectedNode Is Nothing Then
                'no selection and no node, return
                Return
            Else
                node = Me.SelectedNode
            End If
        End If

        Dim siblings As TreeNodeCollection = If(node.Parent Is Nothing, Me.Nodes, node.Parent.Nodes)

        If node.Index > 0 Then
            Me.BeginUpdate()

            'remove the node
            siblings.RemoveAt(node.Index)

            'insert the node in the new location
            siblings.Insert(0, node)

            'note: reselect node or treeview will forget that it's selected
            Me.SelectedNode = node
            node.EnsureVisible() 'ensure it scrolls into view
            Me.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Moves a TreeNode to the bottom of its level. To move a node, either select it
    ''' before calling this method, or pass it to the method.
    ''' </summary>
    ''' <param name="node">The node to move, or null to use the selected node.</param>
    ''' <remarks></remarks>
    Public Sub MoveItemToBottom(ByVal node As TreeNode)
        'use selected node if node param isn't specified
        If node Is Nothing Then
            If Me.SelectedNode Is Nothing Then
                'no selection and no node, return
                Return
            Else
                node = Me.SelectedNode
            End If
        End If

        Dim siblings As TreeNodeCollection = If(node.Parent Is Nothing, Me.Nodes, node.Parent.Nodes)

        'make sure the node has somewhere to go
        If node.Index < (siblings.Count - 1) Then
            Me.BeginUpdate()

            'remove the node
            siblings.RemoveAt(node.Index)

            'insert the node in the new location
            siblings.Insert(siblings.Count, node)

            'note: reselect node or treeview will forget that it's selected
            Me.SelectedNode = node
            node.EnsureVisible() 'ensure it scrolls into view
            Me.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Updates the enabled status of a set of move controls. This method is called
    ''' by the control automatically, but as it does calculations, you can avoid
    ''' CPU usage by having the controls disabled.
    ''' </summary>
    ''' <param name="moveUpCtrl">The control used to move the node up.</param>
    ''' <param name="moveDownCtrl">The control used to move the node down.</param>
    ''' <param name="moveToTopCtrl">The control used to move the node to the top.</param>
    ''' <param name="moveToBottomCtrl">The control used to move the node to the bottom.</param>
    ''' <remarks></remarks>
    Public Sub MoveItemArrowsUpdate(ByVal moveUpCtrl As Object, ByVal moveDownCtrl As Object,
                                    ByVal moveToTopCtrl As Object, ByVal moveToBottomCtrl As Object)
        ' Or evaluates both sides. SelectedNode is only read below when it is set and the tree has
        ' nodes.
        If Me.Nodes.Count = 0 Or Me.SelectedNode Is Nothing Then
            'disable all if nothing there
            If moveUpCtrl IsNot Nothing AndAlso moveUpCtrl.Enabled Then moveUpCtrl.Enabled = False
            If moveDownCtrl IsNot Nothing AndAlso moveDownCtrl.Enabled Then moveDownCtrl.Enabled = False
            If moveToTopCtrl IsNot Nothing AndAlso moveToTopCtrl.Enabled Then moveToTopCtrl.Enabled = False
            If moveToBottomCtrl IsNot Nothing AndAlso moveToBottomCtrl.Enabled Then _
                moveToBottomCtrl.Enabled = False

            Return
        End If

        Dim isEnabled As Boolean = True

        If moveUpCtrl IsNot Nothing Then
            'do [up] - if node index = 0 (top node), disable up
            isEnabled = Me.SelectedNode.Index > 0
            ' Assigned only when different, which avoids redundant Enabled changes.
            If Not moveUpCtrl.Enabled = isEnabled Then moveUpCtrl.Enabled = isEnabled
        End If

        If moveDownCtrl IsNot Nothing Then
            'do [down] - if node index = last node index, disable down
            isEnabled = Me.SelectedNode.Index < Me.Nodes.Count - 1
            If Not moveDownCtrl.Enabled = isEnabled Then moveDownCtrl.Enabled = isEnabled
        End If

        If moveToTopCtrl IsNot Nothing Then
            'do [to top] - if node index = 0 (top node), disable to top
            isEnabled = Me.SelectedNode.Index > 0
            If Not moveToTopCtrl.Enabled = isEnabled Then moveToTopCtrl.Enabled = isEnabled
        End If

        If moveToBottomCtrl IsNot Nothing Then
            'do [to bottom] - if node index = last node index, disable to bottom
            isEnabled = Me.SelectedNode.Index < Me.Nodes.Count - 1
            If Not moveToBottomCtrl.Enabled = isEnabled Then moveToBottomCtrl.Enabled = isEnabled
        End If
    End Sub

    ''' <summary>Retrieves a Collection of All TreeNodes.</summary>
    ''' <returns>Returns a List collection of all TreeNodes in the TreeView.</returns>
    Public Function GetAllNodes() As List(Of TreeNode)
        Return TreeViewExtensions.GetAllNodes(Me)
    End Function

    ''' <summary>Recursively compare Node paths until a match is found.</summary>
    ''' <param name="path">Contains a string which represents the searched for TreeNode value.</param>
    ''' <param name="node">The TreeNode to search. Default is Nothing (searches all Nodes).</param>
    ''' <returns>Returns a TreeNode for the first match found. Null is returned if no match found.</returns>
    Public Function GetNodeByFullPath(ByVal path As String, Optional ByVal node As TreeNode = Nothing) As TreeNode
        GetNodeByFullPath = TreeViewExtensions.GetNodeByFullPath(Me, path, node)
    End Function

    ''' <summary>Recursively check a node and its children.</summary>
    ''' <returns>Returns the node whose Checked state was explicitly set (for use in exceptions).</returns>
    Public Function CheckNodeAndChildren(ByVal node As TreeNode, ByVal checked As Boolean) As TreeNode
        ' All three checks run before any state changes, so a failure leaves every Checked value
        ' as it was.
        If (node Is Nothing) Then Throw New ArgumentNullException("node", "The node parameter cannot be null (Nothing in Visual Basic).")
        If (node.TreeView Is Nothing) Then Throw New InvalidOperationException("The node must be attached to a TreeView before it and its children can have their checked state changed.")
        If Not (node.TreeView.CheckBoxes) Then Throw New InvalidOperationException("The node's TreeView must have its CheckBoxes property set to True.")

        ' The node's own Checked is set even when it has no children.
        node.Checked = checked
        For Each tn As TreeNode In node.Nodes
            tn.Checked = checked
            If (tn.Nodes.Count > 0) Then CheckNodeAndChildren(tn, checked)
        Next

        Return node
    End Function

    Private _toolTip As DragDropToolTip

    ''' <summary>
    ''' -1000 means "leave this coordinate unchanged". A real position of -1000 therefore cannot be
    ''' set through these parameters.
    ''' </summary>
    Private Sub CreateToolTip(Optional x As Integer = -1000, Optional y As Integer = -1000,
                              Optional text As String = Nothing)
        _toolTip = New DragDropToolTip()
        If x <> -1000 Then _toolTip.Left = x
        If y <> -1000 Then _toolTip.Top = y
        _toolTip.Text = text
        ' Shown with this control as owner.
        _toolTip.Show(Me)
    End Sub

    Private Sub UpdateToolTip(text As String)
        If _toolTip IsNot Nothing Then _toolTip.Text = text
    End Sub

    Private Sub CloseToolTip()
        If _toolTip IsNot Nothing AndAlso Not _toolTip.IsDisposed Then _toolTip.Close()
    End Sub

    ''' <summary>
    ''' Set by DragOver and compared in DragDrop; it is not cleared after a drop.
    ''' </summary>
    Private sourceNode As TreeNode

    ''' <summary>Recursively find nodes and check the destination node's ancestors.</summary>
    ''' <returns>Returns True if the destination node is a child of the source node.</returns>
    Private Function IsDestinationChildOfSource(sourceNode As TreeNode, destinationNode As TreeNode) As Boolean
        If destinationNode Is Nothing Then Return False

        Dim node As TreeNode = destinationNode
        While node.Parent IsNot Nothing
            If node Is sourceNode Then Return True
            If node.Parent Is sourceNode Then Return True
            node = node.Parent
        End While

        Return False
    End Function
End Class
