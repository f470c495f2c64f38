<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RadioPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.radButton = New System.Windows.Forms.RadioButton()
        Me.graPanel = New VellaZa.Suite.Controls.GradientPanel()
        Me.SuspendLayout()
        '
        'radButton
        '
        Me.radButton.AutoSize = True
        Me.radButton.Location = New System.Drawing.Point(1, 4)
        Me.radButton.Name = "radButton"
        Me.radButton.Size = New System.Drawing.Size(14, 13)
        Me.radButton.TabIndex = 0
        Me.radButton.TabStop = True
        Me.radButton.UseVisualStyleBackColor = True
        '
        'graPanel
        '
        Me.graPanel.Body = ""
        Me.graPanel.BorderColor = System.Drawing.Color.Black
        Me.graPanel.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graPanel.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graPanel.BorderStyle = VellaZa.Suite.Controls.GradientPanel.BorderFlags.Single3D
        Me.graPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graPanel.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.graPanel.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.graPanel.Image = Nothing
        Me.graPanel.ImageOffset = New System.Drawing.Point(14, 11)
        Me.graPanel.StartColor = System.Drawing.SystemColors.Control
        Me.graPanel.Location = New System.Drawing.Point(18, 0)
        Me.graPanel.MiddleColor = System.Drawing.SystemColors.AppWorkspace
        Me.graPanel.Name = "graPanel"
        Me.graPanel.EndColor = System.Drawing.SystemColors.ControlLightLight
        Me.graPanel.Size = New System.Drawing.Size(100, 22)
        Me.graPanel.TabIndex = 1
        Me.graPanel.TextColor = System.Drawing.Color.Black
        Me.graPanel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        Me.graPanel.TextString = ""
        Me.graPanel.Title = ""
        Me.graPanel.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.graPanel.VerticalAlignment = System.Drawing.StringAlignment.Center
        '
        'RadioPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.graPanel)
        Me.Controls.Add(Me.radButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "RadioPanel"
        Me.Size = New System.Drawing.Size(118, 22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents radButton As RadioButton
    Friend WithEvents graPanel As GradientPanel
End Class
