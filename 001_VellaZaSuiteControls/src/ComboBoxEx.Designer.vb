<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ComboBoxEx
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then components.Dispose()
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	''' <summary>
	'''  Required method for Designer support - do not modify
	'''  the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		SuspendLayout()
		' 
		' ComboBoxEx
		' 
		DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
		DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Size = New System.Drawing.Size(231, 21)
		ResumeLayout(False)
	End Sub
End Class
