<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class SimpleLabel
	Inherits Label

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

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.SuspendLayout()
		Me.Name = "SimplePanel"
		Me.Size = New System.Drawing.Size(86, 29)
		Me.ResumeLayout(False)
	End Sub

End Class
