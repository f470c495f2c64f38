Namespace UITypeEditors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlexiPanelItemForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel()
        Me.graFooter = New VellaZa.Suite.Controls.GradientPanel()
        Me.graBackground = New VellaZa.Suite.Controls.GradientPanel()
        Me.panelTextItem = New System.Windows.Forms.Panel()
        Me.txtTextItem_Text = New System.Windows.Forms.TextBox()
        Me.labTextItem_Text = New System.Windows.Forms.Label()
        Me.tbrMain = New System.Windows.Forms.ToolStrip()
        Me.tbrMain_Add = New System.Windows.Forms.ToolStripSplitButton()
        Me.tbrMain_Add_TitleBody = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbrMain_Remove = New System.Windows.Forms.ToolStripButton()
        Me.lvwItems = New VellaZa.Suite.Controls.ListView()
        Me.lvwItems_Item = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.graBackground.SuspendLayout
        Me.panelTextItem.SuspendLayout
        Me.tbrMain.SuspendLayout
        Me.SuspendLayout
        '
        'graHeader
        '
        Me.graHeader.Body = "Body text."
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.[Bottom]
        Me.graHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.graHeader.EndColor = System.Drawing.Color.White
        Me.graHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graHeader.HighlightBottom = 9
        Me.graHeader.ImageOffset = New System.Drawing.Point(14, 10)
        Me.graHeader.Location = New System.Drawing.Point(0, 0)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graHeader.Name = "graHeader"
        Me.graHeader.Size = New System.Drawing.Size(678, 54)
        Me.graHeader.StartColor = System.Drawing.Color.FromArgb(CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer))
        Me.graHeader.TabIndex = 1
        Me.graHeader.Title = "Title"
        Me.graHeader.TitleBodyOffset = New System.Drawing.Point(60, 10)
        Me.graHeader.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Bold)
        '
        'graFooter
        '
        Me.graFooter.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graFooter.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graFooter.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Top
        Me.graFooter.Button1Text = "Cancel"
        Me.graFooter.Button2Text = "Save"
        Me.graFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graFooter.EndColor = System.Drawing.Color.White
        Me.graFooter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graFooter.Location = New System.Drawing.Point(0, 408)
        Me.graFooter.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graFooter.Name = "graFooter"
        Me.graFooter.Size = New System.Drawing.Size(678, 37)
        Me.graFooter.StartColor = System.Drawing.Color.FromArgb(CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer))
        Me.graFooter.TabIndex = 2
        Me.graFooter.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graFooter.TitleFont = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Bold)
        '
        'graBackground
        '
        Me.graBackground.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graBackground.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graBackground.Controls.Add(Me.panelTextItem)
        Me.graBackground.Controls.Add(Me.tbrMain)
        Me.graBackground.Controls.Add(Me.lvwItems)
        Me.graBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.graBackground.EndColor = System.Drawing.Color.White
        Me.graBackground.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graBackground.Location = New System.Drawing.Point(0, 54)
        Me.graBackground.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graBackground.Name = "graBackground"
        Me.graBackground.Size = New System.Drawing.Size(678, 354)
        Me.graBackground.StartColor = System.Drawing.Color.FromArgb(CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer), CType(CType(230,Byte),Integer))
        Me.graBackground.TabIndex = 3
        Me.graBackground.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graBackground.TitleFont = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Bold)
        '
        'panelTextItem
        '
        Me.panelTextItem.BackColor = System.Drawing.Color.Transparent
        Me.panelTextItem.Controls.Add(Me.txtTextItem_Text)
        Me.panelTextItem.Controls.Add(Me.labTextItem_Text)
        Me.panelTextItem.Enabled = false
        Me.panelTextItem.Location = New System.Drawing.Point(213, 11)
        Me.panelTextItem.Name = "panelTextItem"
        Me.panelTextItem.Size = New System.Drawing.Size(453, 331)
        Me.panelTextItem.TabIndex = 6
        Me.panelTextItem.Visible = false
        '
        'txtTextItem_Text
        '
        Me.txtTextItem_Text.Location = New System.Drawing.Point(52, 21)
        Me.txtTextItem_Text.Name = "txtTextItem_Text"
        Me.txtTextItem_Text.Size = New System.Drawing.Size(308, 21)
        Me.txtTextItem_Text.TabIndex = 1
        '
        'labTextItem_Text
        '
        Me.labTextItem_Text.AutoSize = true
        Me.labTextItem_Text.Location = New System.Drawing.Point(17, 24)
        Me.labTextItem_Text.Name = "labTextItem_Text"
        Me.labTextItem_Text.Size = New System.Drawing.Size(29, 13)
        Me.labTextItem_Text.TabIndex = 0
        Me.labTextItem_Text.Text = "Text"
        '
        'tbrMain
        '
        Me.tbrMain.AutoSize = false
        Me.tbrMain.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Add, Me.tbrMain_Remove})
        Me.tbrMain.Location = New System.Drawing.Point(10, 317)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(197, 25)
        Me.tbrMain.TabIndex = 5
        Me.tbrMain.Text = "ToolStrip1"
        '
        'tbrMain_Add
        '
        Me.tbrMain_Add.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Add.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Add_TitleBody})
        Me.tbrMain_Add.Image = My.Resources.Resources.add
        Me.tbrMain_Add.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Add.Name = "tbrMain_Add"
        Me.tbrMain_Add.Size = New System.Drawing.Size(32, 22)
        Me.tbrMain_Add.Text = "Add Text Item"
        '
        'tbrMain_Add_TitleBody
        '
        Me.tbrMain_Add_TitleBody.Name = "tbrMain_Add_TitleBody"
        Me.tbrMain_Add_TitleBody.Size = New System.Drawing.Size(165, 22)
        Me.tbrMain_Add_TitleBody.Text = "Add Title && Body"
        '
        'tbrMain_Remove
        '
        Me.tbrMain_Remove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbrMain_Remove.Image = My.Resources.Resources.delete
        Me.tbrMain_Remove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Remove.Name = "tbrMain_Remove"
        Me.tbrMain_Remove.Size = New System.Drawing.Size(23, 22)
        Me.tbrMain_Remove.Text = "ToolStripButton2"
        '
        'lvwItems
        '
        Me.lvwItems.AlternateLineColor = System.Drawing.Color.Empty
        Me.lvwItems.CheckBoxes = true
        Me.lvwItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwItems_Item})
        Me.lvwItems.FullRowSelect = true
        Me.lvwItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwItems.Location = New System.Drawing.Point(10, 11)
        Me.lvwItems.Name = "lvwItems"
        Me.lvwItems.Size = New System.Drawing.Size(197, 304)
        Me.lvwItems.TabIndex = 4
        Me.lvwItems.UseCompatibleStateImageBehavior = false
        Me.lvwItems.View = System.Windows.Forms.View.Details
        '
        'lvwItems_Item
        '
        Me.lvwItems_Item.Text = "Item"
        Me.lvwItems_Item.Width = 168
        '
        'FlexiPanelItemForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 445)
        Me.Controls.Add(Me.graBackground)
        Me.Controls.Add(Me.graFooter)
        Me.Controls.Add(Me.graHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FlexiPanelItemForm"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FlexiPanel : Item Editor"
        Me.graBackground.ResumeLayout(false)
        Me.panelTextItem.ResumeLayout(false)
        Me.panelTextItem.PerformLayout
        Me.tbrMain.ResumeLayout(false)
        Me.tbrMain.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents graHeader As GradientPanel
    Friend WithEvents graFooter As GradientPanel
    Friend WithEvents graBackground As GradientPanel
    Friend WithEvents tbrMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tbrMain_Remove As System.Windows.Forms.ToolStripButton
    Friend WithEvents lvwItems As ListView
    Friend WithEvents lvwItems_Item As System.Windows.Forms.ColumnHeader
    Friend WithEvents panelTextItem As Panel
    Friend WithEvents txtTextItem_Text As TextBox
    Friend WithEvents labTextItem_Text As Label
    Friend WithEvents tbrMain_Add As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tbrMain_Add_TitleBody As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
