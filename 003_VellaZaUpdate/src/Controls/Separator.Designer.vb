Namespace Controls
    Partial Class Separator

        Private components As System.ComponentModel.IContainer

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'Separator
            '
            Me.BackColor = Color.Transparent
            Me.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "Separator"
            Me.Size = New System.Drawing.Size(149, 5)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
