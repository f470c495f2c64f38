Namespace Forms

    ''' <summary>
    ''' The small window that follows the mouse while a suite TreeView node is dragged. It reads
    ''' the operation and the node the dragged one would land under (its Text): "Move to Folder".
    ''' </summary>
    Public Class DragDropToolTip
        Inherits Form

        Private _operation As TreeView.DragDropOperations = TreeView.DragDropOperations.Move
        Friend labText As New Label With {.AutoSize = True, .Location = New Point(3, 3)}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            TopMost = True
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Padding = New Padding(0, 0, 3, 3)
            BackColor = SystemColors.Info
            ForeColor = SystemColors.InfoText
            Controls.Add(labText)
        End Sub

        Public Property Operation As TreeView.DragDropOperations
            Get
                Return _operation
            End Get
            Set(value As TreeView.DragDropOperations)
                _operation = value
                labText.Text = $"{_operation} to {Text}"
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            labText.Text = $"{_operation} to {Text}"
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
