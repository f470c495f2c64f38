Partial Class TextBoxEx
    Inherits System.Windows.Forms.TextBox

    Private Sub InitializeComponent()

        SuspendLayout()

        Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        ForeColor = SystemColors.ControlText

        ResumeLayout(False)

    End Sub

End Class
