Namespace UITypeEditors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GradientPanelBordersControl

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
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
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.chkRight = New System.Windows.Forms.CheckBox()
		Me.chkLeft = New System.Windows.Forms.CheckBox()
		Me.chkBottom = New System.Windows.Forms.CheckBox()
		Me.chkTop = New System.Windows.Forms.CheckBox()
		Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.SuspendLayout()
		'
		'chkRight
		'
		Me.chkRight.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkRight.BackColor = System.Drawing.Color.Transparent
		Me.chkRight.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkRight.Location = New System.Drawing.Point(94, 28)
		Me.chkRight.Name = "chkRight"
		Me.chkRight.Size = New System.Drawing.Size(21, 48)
		Me.chkRight.TabIndex = 1
		Me.chkRight.Text = "R"
		Me.chkRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ToolTip.SetToolTip(Me.chkRight, "Border along the right-side")
		Me.chkRight.UseVisualStyleBackColor = False
		'
		'chkLeft
		'
		Me.chkLeft.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkLeft.BackColor = System.Drawing.Color.Transparent
		Me.chkLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkLeft.Location = New System.Drawing.Point(3, 28)
		Me.chkLeft.Name = "chkLeft"
		Me.chkLeft.Size = New System.Drawing.Size(21, 48)
		Me.chkLeft.TabIndex = 3
		Me.chkLeft.Text = "L"
		Me.chkLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ToolTip.SetToolTip(Me.chkLeft, "Border along the left-side")
		Me.chkLeft.UseVisualStyleBackColor = False
		'
		'chkBottom
		'
		Me.chkBottom.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkBottom.BackColor = System.Drawing.Color.Transparent
		Me.chkBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkBottom.Location = New System.Drawing.Point(3, 78)
		Me.chkBottom.Name = "chkBottom"
		Me.chkBottom.Size = New System.Drawing.Size(112, 23)
		Me.chkBottom.TabIndex = 2
		Me.chkBottom.Text = "Bottom"
		Me.chkBottom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ToolTip.SetToolTip(Me.chkBottom, "Border along the bottom")
		Me.chkBottom.UseVisualStyleBackColor = False
		'
		'chkTop
		'
		Me.chkTop.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkTop.BackColor = System.Drawing.Color.Transparent
		Me.chkTop.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkTop.Location = New System.Drawing.Point(3, 3)
		Me.chkTop.Name = "chkTop"
		Me.chkTop.Size = New System.Drawing.Size(112, 23)
		Me.chkTop.TabIndex = 0
		Me.chkTop.Text = "Top"
		Me.chkTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ToolTip.SetToolTip(Me.chkTop, "Border along the top")
		Me.chkTop.UseVisualStyleBackColor = False
		'
		'GradientPanelBordersControl
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.chkTop)
		Me.Controls.Add(Me.chkBottom)
		Me.Controls.Add(Me.chkRight)
		Me.Controls.Add(Me.chkLeft)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "GradientPanelBordersControl"
		Me.Size = New System.Drawing.Size(118, 104)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents chkTop As System.Windows.Forms.CheckBox
	Friend WithEvents chkRight As System.Windows.Forms.CheckBox
	Friend WithEvents chkLeft As System.Windows.Forms.CheckBox
	Friend WithEvents chkBottom As System.Windows.Forms.CheckBox
	Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

End Class
End Namespace
