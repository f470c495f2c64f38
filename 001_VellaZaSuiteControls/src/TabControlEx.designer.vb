<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
Global.System.Xml.Serialization.XmlTypeAttribute("VellaZa.Suite.Controls.TabControlEx")> _
Partial Class TabControlEx
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.tabs = New VellaZa.Suite.Controls.TabControlExTabs()
        Me.innerPanel = New VellaZa.Suite.Controls.SimpleGradientPanel()
        Me.SuspendLayout()
        '
        'tabs
        '
        Me.tabs.Location = New System.Drawing.Point(3, 3)
        Me.tabs.Name = "tabs"
        Me.tabs.SelectedTabColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.tabs.Size = New System.Drawing.Size(441, 75)
        Me.tabs.TabIndex = 0
        '
        'innerPanel
        '
        Me.innerPanel.EndColor = System.Drawing.SystemColors.Control
        Me.innerPanel.Location = New System.Drawing.Point(91, 179)
        Me.innerPanel.Name = "innerPanel"
        Me.innerPanel.Size = New System.Drawing.Size(233, 115)
        Me.innerPanel.TabIndex = 1
        Me.innerPanel.Text = "SimpleGradientPanel1"
        '
        'TabControlEx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.innerPanel)
        Me.Controls.Add(Me.tabs)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "TabControlEx"
        Me.Size = New System.Drawing.Size(448, 314)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabs As TabControlExTabs
    Protected Friend WithEvents innerPanel As SimpleGradientPanel

End Class
