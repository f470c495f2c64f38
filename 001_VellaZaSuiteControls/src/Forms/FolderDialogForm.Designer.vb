Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderDialogForm
    Inherits Form

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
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
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderDialogForm))
        Me.tbrMain = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.tbrMain_NewFolder = New System.Windows.Forms.ToolStripButton()
        Me.panelShadow = New VellaZa.Suite.Controls.SimpleGradientPanel()
        Me.tvwItems = New VellaZa.Suite.Controls.FolderTreeView()
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.tbrMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbrMain
        '
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.tbrMain_NewFolder})
        Me.tbrMain.Location = New System.Drawing.Point(0, 0)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(444, 25)
        Me.tbrMain.TabIndex = 2
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'tbrMain_NewFolder
        '
        Me.tbrMain_NewFolder.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbrMain_NewFolder.Image = CType(resources.GetObject("tbrMain_NewFolder.Image"), System.Drawing.Image)
        Me.tbrMain_NewFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_NewFolder.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.tbrMain_NewFolder.Name = "tbrMain_NewFolder"
        Me.tbrMain_NewFolder.Size = New System.Drawing.Size(87, 22)
        Me.tbrMain_NewFolder.Text = "New Folder"
        Me.tbrMain_NewFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.tbrMain_NewFolder.ToolTipText = "Create a new folder in the currently-selected location"
        '
        'panelShadow
        '
        Me.panelShadow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelShadow.EndColor = System.Drawing.SystemColors.Control
        Me.panelShadow.Location = New System.Drawing.Point(-6, 28)
        Me.panelShadow.Name = "panelShadow"
        Me.panelShadow.Size = New System.Drawing.Size(479, 4)
        Me.panelShadow.StartColor = System.Drawing.Color.Silver
        Me.panelShadow.TabIndex = 3
        '
        'tvwItems
        '
        Me.tvwItems.AllowDrop = True
        Me.tvwItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwItems.Location = New System.Drawing.Point(3, 34)
        Me.tvwItems.Name = "tvwItems"
        Me.tvwItems.Options = VellaZa.Suite.Controls.FolderTreeView.FolderOptions.None
        Me.tvwItems.Size = New System.Drawing.Size(438, 347)
        Me.tvwItems.TabIndex = 0
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Top
        Me.graFooter.Button1Text = "&Cancel"
        Me.graFooter.Button2Text = "&OK"
        Me.graFooter.DisplayGradient = False
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.SystemColors.Control
        Me.graFooter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graFooter.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.graFooter.Location = New System.Drawing.Point(0, 384)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(444, 37)
        Me.graFooter.StartColor = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.TabIndex = 1
        Me.graFooter.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graFooter.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'FolderDialogForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(444, 421)
        Me.Controls.Add(Me.panelShadow)
        Me.Controls.Add(Me.tbrMain)
        Me.Controls.Add(Me.tvwItems)
        Me.Controls.Add(Me.graFooter)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FolderDialogForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Browse..."
        Me.tbrMain.ResumeLayout(False)
        Me.tbrMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents graFooter As GradientPanel
    Friend WithEvents tvwItems As FolderTreeView
    Friend WithEvents tbrMain As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents tbrMain_NewFolder As ToolStripButton
    Friend WithEvents panelShadow As SimpleGradientPanel
End Class
End Namespace
