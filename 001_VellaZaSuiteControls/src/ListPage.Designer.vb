Imports System.ComponentModel
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ListPage
    Inherits System.Windows.Forms.UserControl

    'Field Variables 
    Friend WithEvents tvwList As System.Windows.Forms.TreeView
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend ImageList As New ImageList With {.ImageSize = New Size(16, 16), .ColorDepth = ColorDepth.Depth32Bit}

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing Then
                ImageList.Dispose()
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
        Me.tvwList = New System.Windows.Forms.TreeView()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.SuspendLayout()
        '
        'tvwList
        '
        Me.tvwList.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwList.Location = New System.Drawing.Point(0, 0)
        Me.tvwList.Name = "tvwList"
        Me.tvwList.Size = New System.Drawing.Size(138, 320)
        Me.tvwList.TabIndex = 0
        '
        'Splitter
        '
        Me.Splitter.Location = New System.Drawing.Point(138, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(3, 320)
        Me.Splitter.TabIndex = 1
        Me.Splitter.TabStop = False
        '
        'ListPage
        '
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.tvwList)
        Me.Name = "ListPage"
        Me.Size = New System.Drawing.Size(581, 320)
        Me.ResumeLayout(False)

    End Sub

End Class
