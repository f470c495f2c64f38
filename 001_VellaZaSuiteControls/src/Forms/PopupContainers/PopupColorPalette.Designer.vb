Namespace Forms.PopupContainers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PopupColorPalette
    Inherits PopupContainer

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
        Me.components = New System.ComponentModel.Container()
        Me.graStandardColours = New VellaZa.Suite.Controls.GradientPanel()
        Me.SimpleLabel1 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel2 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel3 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel4 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel5 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel6 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel7 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel8 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel9 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel10 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel11 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel12 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel13 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel14 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel15 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel16 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel17 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel18 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel19 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.SimpleLabel20 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.graMoreColours = New VellaZa.Suite.Controls.GradientPanel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.labRecent10 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent9 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent8 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent7 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent6 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent5 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent4 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent3 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent2 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.labRecent1 = New VellaZa.Suite.Controls.SimpleLabel()
        Me.graRecentlyUsed = New VellaZa.Suite.Controls.GradientPanel()
        Me.SuspendLayout()
        '
        'graStandardColours
        '
        Me.graStandardColours.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graStandardColours.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graStandardColours.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graStandardColours.EndColor = System.Drawing.Color.Gainsboro
        Me.graStandardColours.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graStandardColours.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.graStandardColours.Location = New System.Drawing.Point(1, 1)
        Me.graStandardColours.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graStandardColours.Name = "graStandardColours"
        Me.graStandardColours.Size = New System.Drawing.Size(157, 20)
        Me.graStandardColours.TabIndex = 0
        Me.graStandardColours.Title = "Standard"
        Me.graStandardColours.TitleBodyOffset = New System.Drawing.Point(5, 3)
        Me.graStandardColours.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graStandardColours.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'SimpleLabel1
        '
        Me.SimpleLabel1.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel1.Location = New System.Drawing.Point(4, 24)
        Me.SimpleLabel1.Name = "SimpleLabel1"
        Me.SimpleLabel1.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel1.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimpleLabel1.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.SimpleLabel1, "Dark Red")
        '
        'SimpleLabel2
        '
        Me.SimpleLabel2.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel2.Location = New System.Drawing.Point(19, 24)
        Me.SimpleLabel2.Name = "SimpleLabel2"
        Me.SimpleLabel2.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel2.SwatchColor = System.Drawing.Color.Red
        Me.SimpleLabel2.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.SimpleLabel2, "Red")
        '
        'SimpleLabel3
        '
        Me.SimpleLabel3.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel3.Location = New System.Drawing.Point(49, 24)
        Me.SimpleLabel3.Name = "SimpleLabel3"
        Me.SimpleLabel3.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel3.SwatchColor = System.Drawing.Color.Yellow
        Me.SimpleLabel3.TabIndex = 4
        Me.ToolTip.SetToolTip(Me.SimpleLabel3, "Yellow")
        '
        'SimpleLabel4
        '
        Me.SimpleLabel4.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel4.Location = New System.Drawing.Point(34, 24)
        Me.SimpleLabel4.Name = "SimpleLabel4"
        Me.SimpleLabel4.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel4.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SimpleLabel4.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.SimpleLabel4, "Orange")
        '
        'SimpleLabel5
        '
        Me.SimpleLabel5.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel5.Location = New System.Drawing.Point(109, 24)
        Me.SimpleLabel5.Name = "SimpleLabel5"
        Me.SimpleLabel5.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel5.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SimpleLabel5.TabIndex = 8
        Me.ToolTip.SetToolTip(Me.SimpleLabel5, "Blue")
        '
        'SimpleLabel6
        '
        Me.SimpleLabel6.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel6.Location = New System.Drawing.Point(94, 24)
        Me.SimpleLabel6.Name = "SimpleLabel6"
        Me.SimpleLabel6.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel6.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SimpleLabel6.TabIndex = 7
        Me.ToolTip.SetToolTip(Me.SimpleLabel6, "Light Blue")
        '
        'SimpleLabel7
        '
        Me.SimpleLabel7.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel7.Location = New System.Drawing.Point(79, 24)
        Me.SimpleLabel7.Name = "SimpleLabel7"
        Me.SimpleLabel7.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel7.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.SimpleLabel7.TabIndex = 6
        Me.ToolTip.SetToolTip(Me.SimpleLabel7, "Green")
        '
        'SimpleLabel8
        '
        Me.SimpleLabel8.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel8.Location = New System.Drawing.Point(64, 24)
        Me.SimpleLabel8.Name = "SimpleLabel8"
        Me.SimpleLabel8.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel8.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.SimpleLabel8.TabIndex = 5
        Me.ToolTip.SetToolTip(Me.SimpleLabel8, "Light Green")
        '
        'SimpleLabel9
        '
        Me.SimpleLabel9.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel9.Location = New System.Drawing.Point(139, 24)
        Me.SimpleLabel9.Name = "SimpleLabel9"
        Me.SimpleLabel9.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel9.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.SimpleLabel9.TabIndex = 10
        Me.ToolTip.SetToolTip(Me.SimpleLabel9, "Dark Purple")
        '
        'SimpleLabel10
        '
        Me.SimpleLabel10.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel10.Location = New System.Drawing.Point(124, 24)
        Me.SimpleLabel10.Name = "SimpleLabel10"
        Me.SimpleLabel10.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel10.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.SimpleLabel10.TabIndex = 9
        Me.ToolTip.SetToolTip(Me.SimpleLabel10, "Dark Blue")
        '
        'SimpleLabel11
        '
        Me.SimpleLabel11.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel11.Location = New System.Drawing.Point(139, 39)
        Me.SimpleLabel11.Name = "SimpleLabel11"
        Me.SimpleLabel11.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel11.SwatchColor = System.Drawing.Color.Black
        Me.SimpleLabel11.TabIndex = 21
        Me.ToolTip.SetToolTip(Me.SimpleLabel11, "Black")
        '
        'SimpleLabel12
        '
        Me.SimpleLabel12.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel12.Location = New System.Drawing.Point(124, 39)
        Me.SimpleLabel12.Name = "SimpleLabel12"
        Me.SimpleLabel12.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel12.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SimpleLabel12.TabIndex = 20
        Me.ToolTip.SetToolTip(Me.SimpleLabel12, "Dim Grey")
        '
        'SimpleLabel13
        '
        Me.SimpleLabel13.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel13.Location = New System.Drawing.Point(109, 39)
        Me.SimpleLabel13.Name = "SimpleLabel13"
        Me.SimpleLabel13.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel13.SwatchColor = System.Drawing.Color.Gray
        Me.SimpleLabel13.TabIndex = 19
        Me.ToolTip.SetToolTip(Me.SimpleLabel13, "Grey")
        '
        'SimpleLabel14
        '
        Me.SimpleLabel14.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel14.Location = New System.Drawing.Point(94, 39)
        Me.SimpleLabel14.Name = "SimpleLabel14"
        Me.SimpleLabel14.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel14.SwatchColor = System.Drawing.Color.Silver
        Me.SimpleLabel14.TabIndex = 18
        Me.ToolTip.SetToolTip(Me.SimpleLabel14, "Silver")
        '
        'SimpleLabel15
        '
        Me.SimpleLabel15.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel15.Location = New System.Drawing.Point(79, 39)
        Me.SimpleLabel15.Name = "SimpleLabel15"
        Me.SimpleLabel15.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel15.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SimpleLabel15.TabIndex = 17
        Me.ToolTip.SetToolTip(Me.SimpleLabel15, "Light Grey")
        '
        'SimpleLabel16
        '
        Me.SimpleLabel16.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel16.Location = New System.Drawing.Point(64, 39)
        Me.SimpleLabel16.Name = "SimpleLabel16"
        Me.SimpleLabel16.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel16.SwatchColor = System.Drawing.Color.White
        Me.SimpleLabel16.TabIndex = 16
        Me.ToolTip.SetToolTip(Me.SimpleLabel16, "White")
        '
        'SimpleLabel17
        '
        Me.SimpleLabel17.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel17.Location = New System.Drawing.Point(49, 39)
        Me.SimpleLabel17.Name = "SimpleLabel17"
        Me.SimpleLabel17.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel17.SwatchColor = System.Drawing.Color.LavenderBlush
        Me.SimpleLabel17.TabIndex = 15
        Me.ToolTip.SetToolTip(Me.SimpleLabel17, "Lavender Blush")
        '
        'SimpleLabel18
        '
        Me.SimpleLabel18.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel18.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel18.Location = New System.Drawing.Point(34, 39)
        Me.SimpleLabel18.Name = "SimpleLabel18"
        Me.SimpleLabel18.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel18.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SimpleLabel18.TabIndex = 14
        Me.ToolTip.SetToolTip(Me.SimpleLabel18, "Violet")
        '
        'SimpleLabel19
        '
        Me.SimpleLabel19.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel19.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel19.Location = New System.Drawing.Point(19, 39)
        Me.SimpleLabel19.Name = "SimpleLabel19"
        Me.SimpleLabel19.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel19.SwatchColor = System.Drawing.Color.Magenta
        Me.SimpleLabel19.TabIndex = 13
        Me.ToolTip.SetToolTip(Me.SimpleLabel19, "Purple")
        '
        'SimpleLabel20
        '
        Me.SimpleLabel20.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.SimpleLabel20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SimpleLabel20.Location = New System.Drawing.Point(4, 39)
        Me.SimpleLabel20.Name = "SimpleLabel20"
        Me.SimpleLabel20.Size = New System.Drawing.Size(16, 16)
        Me.SimpleLabel20.SwatchColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SimpleLabel20.TabIndex = 12
        Me.ToolTip.SetToolTip(Me.SimpleLabel20, "Blue Violet")
        '
        'graMoreColours
        '
        Me.graMoreColours.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graMoreColours.BorderColor = System.Drawing.Color.Goldenrod
        Me.graMoreColours.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graMoreColours.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graMoreColours.Cursor = System.Windows.Forms.Cursors.Hand
        Me.graMoreColours.EndColor = System.Drawing.Color.Gainsboro
        Me.graMoreColours.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graMoreColours.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.graMoreColours.Image = Global.VellaZa.Suite.Controls.My.Resources.Resources.palette
        Me.graMoreColours.ImageOffset = New System.Drawing.Point(5, 2)
        Me.graMoreColours.Location = New System.Drawing.Point(1, 101)
        Me.graMoreColours.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graMoreColours.Name = "graMoreColours"
        Me.graMoreColours.Size = New System.Drawing.Size(157, 20)
        Me.graMoreColours.TabIndex = 22
        Me.graMoreColours.Title = "More Colours..."
        Me.graMoreColours.TitleBodyOffset = New System.Drawing.Point(23, 3)
        Me.graMoreColours.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graMoreColours.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'labRecent10
        '
        Me.labRecent10.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent10.Location = New System.Drawing.Point(139, 81)
        Me.labRecent10.Name = "labRecent10"
        Me.labRecent10.Size = New System.Drawing.Size(16, 16)
        Me.labRecent10.SwatchColor = System.Drawing.Color.White
        Me.labRecent10.TabIndex = 33
        Me.ToolTip.SetToolTip(Me.labRecent10, "Dark Purple")
        '
        'labRecent9
        '
        Me.labRecent9.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent9.Location = New System.Drawing.Point(124, 81)
        Me.labRecent9.Name = "labRecent9"
        Me.labRecent9.Size = New System.Drawing.Size(16, 16)
        Me.labRecent9.SwatchColor = System.Drawing.Color.White
        Me.labRecent9.TabIndex = 32
        Me.ToolTip.SetToolTip(Me.labRecent9, "Dark Blue")
        '
        'labRecent8
        '
        Me.labRecent8.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent8.Location = New System.Drawing.Point(109, 81)
        Me.labRecent8.Name = "labRecent8"
        Me.labRecent8.Size = New System.Drawing.Size(16, 16)
        Me.labRecent8.SwatchColor = System.Drawing.Color.White
        Me.labRecent8.TabIndex = 31
        Me.ToolTip.SetToolTip(Me.labRecent8, "Blue")
        '
        'labRecent7
        '
        Me.labRecent7.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent7.Location = New System.Drawing.Point(94, 81)
        Me.labRecent7.Name = "labRecent7"
        Me.labRecent7.Size = New System.Drawing.Size(16, 16)
        Me.labRecent7.SwatchColor = System.Drawing.Color.White
        Me.labRecent7.TabIndex = 30
        Me.ToolTip.SetToolTip(Me.labRecent7, "Light Blue")
        '
        'labRecent6
        '
        Me.labRecent6.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent6.Location = New System.Drawing.Point(79, 81)
        Me.labRecent6.Name = "labRecent6"
        Me.labRecent6.Size = New System.Drawing.Size(16, 16)
        Me.labRecent6.SwatchColor = System.Drawing.Color.White
        Me.labRecent6.TabIndex = 29
        Me.ToolTip.SetToolTip(Me.labRecent6, "Green")
        '
        'labRecent5
        '
        Me.labRecent5.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent5.Location = New System.Drawing.Point(64, 81)
        Me.labRecent5.Name = "labRecent5"
        Me.labRecent5.Size = New System.Drawing.Size(16, 16)
        Me.labRecent5.SwatchColor = System.Drawing.Color.White
        Me.labRecent5.TabIndex = 28
        Me.ToolTip.SetToolTip(Me.labRecent5, "Light Green")
        '
        'labRecent4
        '
        Me.labRecent4.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent4.Location = New System.Drawing.Point(49, 81)
        Me.labRecent4.Name = "labRecent4"
        Me.labRecent4.Size = New System.Drawing.Size(16, 16)
        Me.labRecent4.SwatchColor = System.Drawing.Color.White
        Me.labRecent4.TabIndex = 27
        Me.ToolTip.SetToolTip(Me.labRecent4, "Yellow")
        '
        'labRecent3
        '
        Me.labRecent3.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent3.Location = New System.Drawing.Point(34, 81)
        Me.labRecent3.Name = "labRecent3"
        Me.labRecent3.Size = New System.Drawing.Size(16, 16)
        Me.labRecent3.SwatchColor = System.Drawing.Color.White
        Me.labRecent3.TabIndex = 26
        Me.ToolTip.SetToolTip(Me.labRecent3, "Orange")
        '
        'labRecent2
        '
        Me.labRecent2.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent2.Location = New System.Drawing.Point(19, 81)
        Me.labRecent2.Name = "labRecent2"
        Me.labRecent2.Size = New System.Drawing.Size(16, 16)
        Me.labRecent2.SwatchColor = System.Drawing.Color.White
        Me.labRecent2.TabIndex = 25
        Me.ToolTip.SetToolTip(Me.labRecent2, "Red")
        '
        'labRecent1
        '
        Me.labRecent1.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.labRecent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labRecent1.Location = New System.Drawing.Point(4, 81)
        Me.labRecent1.Name = "labRecent1"
        Me.labRecent1.Size = New System.Drawing.Size(16, 16)
        Me.labRecent1.SwatchColor = System.Drawing.Color.White
        Me.labRecent1.TabIndex = 24
        Me.ToolTip.SetToolTip(Me.labRecent1, "Dark Red")
        '
        'graRecentlyUsed
        '
        Me.graRecentlyUsed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graRecentlyUsed.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graRecentlyUsed.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graRecentlyUsed.EndColor = System.Drawing.Color.Gainsboro
        Me.graRecentlyUsed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graRecentlyUsed.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.graRecentlyUsed.Location = New System.Drawing.Point(1, 58)
        Me.graRecentlyUsed.MiddleColor = System.Drawing.SystemColors.ScrollBar
        Me.graRecentlyUsed.Name = "graRecentlyUsed"
        Me.graRecentlyUsed.Size = New System.Drawing.Size(157, 20)
        Me.graRecentlyUsed.TabIndex = 23
        Me.graRecentlyUsed.Title = "Recently Used"
        Me.graRecentlyUsed.TitleBodyOffset = New System.Drawing.Point(5, 3)
        Me.graRecentlyUsed.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graRecentlyUsed.TitleFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'PopupColorPalette
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.labRecent10)
        Me.Controls.Add(Me.labRecent9)
        Me.Controls.Add(Me.labRecent8)
        Me.Controls.Add(Me.labRecent7)
        Me.Controls.Add(Me.labRecent6)
        Me.Controls.Add(Me.labRecent5)
        Me.Controls.Add(Me.labRecent4)
        Me.Controls.Add(Me.labRecent3)
        Me.Controls.Add(Me.labRecent2)
        Me.Controls.Add(Me.labRecent1)
        Me.Controls.Add(Me.graRecentlyUsed)
        Me.Controls.Add(Me.graMoreColours)
        Me.Controls.Add(Me.SimpleLabel11)
        Me.Controls.Add(Me.SimpleLabel12)
        Me.Controls.Add(Me.SimpleLabel13)
        Me.Controls.Add(Me.SimpleLabel14)
        Me.Controls.Add(Me.SimpleLabel15)
        Me.Controls.Add(Me.SimpleLabel16)
        Me.Controls.Add(Me.SimpleLabel17)
        Me.Controls.Add(Me.SimpleLabel18)
        Me.Controls.Add(Me.SimpleLabel19)
        Me.Controls.Add(Me.SimpleLabel20)
        Me.Controls.Add(Me.SimpleLabel9)
        Me.Controls.Add(Me.SimpleLabel10)
        Me.Controls.Add(Me.SimpleLabel5)
        Me.Controls.Add(Me.SimpleLabel6)
        Me.Controls.Add(Me.SimpleLabel7)
        Me.Controls.Add(Me.SimpleLabel8)
        Me.Controls.Add(Me.SimpleLabel3)
        Me.Controls.Add(Me.SimpleLabel4)
        Me.Controls.Add(Me.SimpleLabel2)
        Me.Controls.Add(Me.SimpleLabel1)
        Me.Controls.Add(Me.graStandardColours)
        Me.Name = "PopupColorPalette"
        Me.Size = New System.Drawing.Size(159, 122)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents graStandardColours As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents SimpleLabel1 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel2 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel3 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel4 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel5 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel6 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel7 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel8 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel9 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel10 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel11 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel12 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel13 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel14 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel15 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel16 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel17 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel18 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel19 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents SimpleLabel20 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents graMoreColours As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents labRecent10 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent9 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent8 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent7 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent6 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent5 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent4 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent3 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent2 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents labRecent1 As VellaZa.Suite.Controls.SimpleLabel
    Friend WithEvents graRecentlyUsed As VellaZa.Suite.Controls.GradientPanel
End Class
End Namespace
