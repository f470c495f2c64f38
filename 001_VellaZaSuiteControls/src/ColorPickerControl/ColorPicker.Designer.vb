Namespace ColorPickerControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColorPicker
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.tmrColourCopied = New System.Windows.Forms.Timer(Me.components)
		Me.graBottom = New VellaZa.Suite.Controls.GradientPanel()
		Me.labColourCopiedOk = New System.Windows.Forms.Label()
		Me.GradientPanel1 = New VellaZa.Suite.Controls.GradientPanel()
		Me.updDecimal = New System.Windows.Forms.NumericUpDown()
		Me.panelSwatches = New System.Windows.Forms.Panel()
		Me.labSwatches_Custom6 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labSwatches_Custom5 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labSwatches_Custom4 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labSwatches_Custom3 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labSwatches_Custom2 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labSwatches_Custom1 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel75 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel76 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel77 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel78 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel79 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel80 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel65 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel66 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel67 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel68 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel69 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel70 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel55 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel56 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel57 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel58 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel59 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel60 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel45 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel46 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel47 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel48 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel49 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel50 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel35 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel36 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel37 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel38 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel39 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel40 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel25 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel26 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel27 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel28 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel29 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel30 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel13 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel14 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel15 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel16 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel17 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel18 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel5 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel6 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel3 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel4 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel2 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.SimpleLabel1 = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labColorWheel = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labBrightness = New System.Windows.Forms.Label()
		Me.panelAlpha = New VellaZa.Suite.Controls.GradientPanel()
		Me.updAlpha = New System.Windows.Forms.NumericUpDown()
		Me.updSaturation = New System.Windows.Forms.NumericUpDown()
		Me.panelColours = New VellaZa.Suite.Controls.GradientPanel()
		Me.labOldColor = New VellaZa.Suite.Controls.SimpleLabel()
		Me.labNewColor = New VellaZa.Suite.Controls.SimpleLabel()
		Me.txtHtml = New System.Windows.Forms.TextBox()
		Me.updHue = New System.Windows.Forms.NumericUpDown()
		Me.updBrightness = New System.Windows.Forms.NumericUpDown()
		Me.updRed = New System.Windows.Forms.NumericUpDown()
		Me.lnkARGB = New System.Windows.Forms.LinkLabel()
		Me.lnkHSB = New System.Windows.Forms.LinkLabel()
		Me.updGreen = New System.Windows.Forms.NumericUpDown()
		Me.lnkHtml = New System.Windows.Forms.LinkLabel()
		Me.updBlue = New System.Windows.Forms.NumericUpDown()
		Me.lnkDecimal = New System.Windows.Forms.LinkLabel()
		Me.graBottom.SuspendLayout()
		Me.GradientPanel1.SuspendLayout()
		CType(Me.updDecimal, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.panelSwatches.SuspendLayout()
		CType(Me.updAlpha, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.updSaturation, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.panelColours.SuspendLayout()
		CType(Me.updHue, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.updBrightness, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.updRed, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.updGreen, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.updBlue, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'tmrColourCopied
		'
		Me.tmrColourCopied.Interval = 2500
		'
		'graBottom
		'
		Me.graBottom.BorderHighlight = System.Drawing.SystemColors.ControlDark
		Me.graBottom.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
		Me.graBottom.Borders = VellaZa.Suite.Controls.GradientPanel.BordersFlag.Top
		Me.graBottom.Button1Text = "Cancel"
		Me.graBottom.Button2Text = "OK"
		Me.graBottom.Controls.Add(Me.labColourCopiedOk)
		Me.graBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.graBottom.EndColor = System.Drawing.Color.White
		Me.graBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.graBottom.Location = New System.Drawing.Point(0, 198)
		Me.graBottom.MiddleColor = System.Drawing.SystemColors.ScrollBar
		Me.graBottom.Name = "graBottom"
		Me.graBottom.Size = New System.Drawing.Size(580, 37)
		Me.graBottom.StartColor = System.Drawing.Color.FromArgb(230, 230, 230)
		Me.graBottom.TabIndex = 36
		Me.graBottom.TitleColor = System.Drawing.SystemColors.ControlText
		Me.graBottom.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
		'
		'labColourCopiedOk
		'
		Me.labColourCopiedOk.BackColor = System.Drawing.Color.Transparent
		Me.labColourCopiedOk.Image = My.Resources.Resources.check
		Me.labColourCopiedOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.labColourCopiedOk.Location = New System.Drawing.Point(9, 12)
		Me.labColourCopiedOk.Name = "labColourCopiedOk"
		Me.labColourCopiedOk.Size = New System.Drawing.Size(213, 16)
		Me.labColourCopiedOk.TabIndex = 4
		Me.labColourCopiedOk.Text = "Colour copied to clipboard successfully."
		Me.labColourCopiedOk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.labColourCopiedOk.Visible = False
		'
		'GradientPanel1
		'
		Me.GradientPanel1.BorderHighlight = System.Drawing.SystemColors.ControlDark
		Me.GradientPanel1.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
		Me.GradientPanel1.Controls.Add(Me.updDecimal)
		Me.GradientPanel1.Controls.Add(Me.panelSwatches)
		Me.GradientPanel1.Controls.Add(Me.labColorWheel)
		Me.GradientPanel1.Controls.Add(Me.labBrightness)
		Me.GradientPanel1.Controls.Add(Me.panelAlpha)
		Me.GradientPanel1.Controls.Add(Me.updAlpha)
		Me.GradientPanel1.Controls.Add(Me.updSaturation)
		Me.GradientPanel1.Controls.Add(Me.panelColours)
		Me.GradientPanel1.Controls.Add(Me.txtHtml)
		Me.GradientPanel1.Controls.Add(Me.updHue)
		Me.GradientPanel1.Controls.Add(Me.updBrightness)
		Me.GradientPanel1.Controls.Add(Me.updRed)
		Me.GradientPanel1.Controls.Add(Me.lnkARGB)
		Me.GradientPanel1.Controls.Add(Me.lnkHSB)
		Me.GradientPanel1.Controls.Add(Me.updGreen)
		Me.GradientPanel1.Controls.Add(Me.lnkHtml)
		Me.GradientPanel1.Controls.Add(Me.updBlue)
		Me.GradientPanel1.Controls.Add(Me.lnkDecimal)
		Me.GradientPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GradientPanel1.EndColor = System.Drawing.Color.FromArgb(230, 230, 230)
		Me.GradientPanel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GradientPanel1.Location = New System.Drawing.Point(0, 0)
		Me.GradientPanel1.MiddleColor = System.Drawing.SystemColors.ScrollBar
		Me.GradientPanel1.Name = "GradientPanel1"
		Me.GradientPanel1.Size = New System.Drawing.Size(580, 235)
		Me.GradientPanel1.TabIndex = 38
		Me.GradientPanel1.TitleColor = System.Drawing.SystemColors.ControlText
		Me.GradientPanel1.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
		'
		'updDecimal
		'
		Me.updDecimal.Location = New System.Drawing.Point(389, 64)
		Me.updDecimal.Name = "updDecimal"
		Me.updDecimal.Size = New System.Drawing.Size(134, 21)
		Me.updDecimal.TabIndex = 53
		'
		'panelSwatches
		'
		Me.panelSwatches.Controls.Add(Me.labSwatches_Custom6)
		Me.panelSwatches.Controls.Add(Me.labSwatches_Custom5)
		Me.panelSwatches.Controls.Add(Me.labSwatches_Custom4)
		Me.panelSwatches.Controls.Add(Me.labSwatches_Custom3)
		Me.panelSwatches.Controls.Add(Me.labSwatches_Custom2)
		Me.panelSwatches.Controls.Add(Me.labSwatches_Custom1)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel75)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel76)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel77)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel78)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel79)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel80)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel65)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel66)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel67)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel68)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel69)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel70)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel55)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel56)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel57)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel58)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel59)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel60)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel45)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel46)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel47)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel48)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel49)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel50)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel35)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel36)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel37)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel38)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel39)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel40)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel25)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel26)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel27)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel28)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel29)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel30)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel13)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel14)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel15)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel16)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel17)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel18)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel5)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel6)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel3)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel4)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel2)
		Me.panelSwatches.Controls.Add(Me.SimpleLabel1)
		Me.panelSwatches.Location = New System.Drawing.Point(243, 12)
		Me.panelSwatches.Name = "panelSwatches"
		Me.panelSwatches.Size = New System.Drawing.Size(91, 139)
		Me.panelSwatches.TabIndex = 35
		'
		'labSwatches_Custom6
		'
		Me.labSwatches_Custom6.BackColor = System.Drawing.Color.White
		Me.labSwatches_Custom6.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labSwatches_Custom6.Cursor = System.Windows.Forms.Cursors.Hand
		Me.labSwatches_Custom6.Location = New System.Drawing.Point(75, 123)
		Me.labSwatches_Custom6.Name = "labSwatches_Custom6"
		Me.labSwatches_Custom6.Size = New System.Drawing.Size(16, 16)
		Me.labSwatches_Custom6.SwatchColor = System.Drawing.Color.White
		Me.labSwatches_Custom6.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labSwatches_Custom6.TabIndex = 119
		'
		'labSwatches_Custom5
		'
		Me.labSwatches_Custom5.BackColor = System.Drawing.Color.White
		Me.labSwatches_Custom5.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labSwatches_Custom5.Cursor = System.Windows.Forms.Cursors.Hand
		Me.labSwatches_Custom5.Location = New System.Drawing.Point(60, 123)
		Me.labSwatches_Custom5.Name = "labSwatches_Custom5"
		Me.labSwatches_Custom5.Size = New System.Drawing.Size(16, 16)
		Me.labSwatches_Custom5.SwatchColor = System.Drawing.Color.White
		Me.labSwatches_Custom5.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labSwatches_Custom5.TabIndex = 118
		'
		'labSwatches_Custom4
		'
		Me.labSwatches_Custom4.BackColor = System.Drawing.Color.White
		Me.labSwatches_Custom4.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labSwatches_Custom4.Cursor = System.Windows.Forms.Cursors.Hand
		Me.labSwatches_Custom4.Location = New System.Drawing.Point(45, 123)
		Me.labSwatches_Custom4.Name = "labSwatches_Custom4"
		Me.labSwatches_Custom4.Size = New System.Drawing.Size(16, 16)
		Me.labSwatches_Custom4.SwatchColor = System.Drawing.Color.White
		Me.labSwatches_Custom4.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labSwatches_Custom4.TabIndex = 117
		'
		'labSwatches_Custom3
		'
		Me.labSwatches_Custom3.BackColor = System.Drawing.Color.White
		Me.labSwatches_Custom3.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labSwatches_Custom3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.labSwatches_Custom3.Location = New System.Drawing.Point(30, 123)
		Me.labSwatches_Custom3.Name = "labSwatches_Custom3"
		Me.labSwatches_Custom3.Size = New System.Drawing.Size(16, 16)
		Me.labSwatches_Custom3.SwatchColor = System.Drawing.Color.White
		Me.labSwatches_Custom3.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labSwatches_Custom3.TabIndex = 116
		'
		'labSwatches_Custom2
		'
		Me.labSwatches_Custom2.BackColor = System.Drawing.Color.White
		Me.labSwatches_Custom2.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labSwatches_Custom2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.labSwatches_Custom2.Location = New System.Drawing.Point(15, 123)
		Me.labSwatches_Custom2.Name = "labSwatches_Custom2"
		Me.labSwatches_Custom2.Size = New System.Drawing.Size(16, 16)
		Me.labSwatches_Custom2.SwatchColor = System.Drawing.Color.White
		Me.labSwatches_Custom2.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labSwatches_Custom2.TabIndex = 115
		'
		'labSwatches_Custom1
		'
		Me.labSwatches_Custom1.BackColor = System.Drawing.Color.White
		Me.labSwatches_Custom1.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labSwatches_Custom1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.labSwatches_Custom1.Location = New System.Drawing.Point(0, 123)
		Me.labSwatches_Custom1.Name = "labSwatches_Custom1"
		Me.labSwatches_Custom1.Size = New System.Drawing.Size(16, 16)
		Me.labSwatches_Custom1.SwatchColor = System.Drawing.Color.White
		Me.labSwatches_Custom1.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labSwatches_Custom1.TabIndex = 114
		'
		'SimpleLabel75
		'
		Me.SimpleLabel75.BackColor = System.Drawing.Color.White
		Me.SimpleLabel75.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel75.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel75.Location = New System.Drawing.Point(75, 105)
		Me.SimpleLabel75.Name = "SimpleLabel75"
		Me.SimpleLabel75.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel75.SwatchColor = System.Drawing.Color.FromArgb(255, 192, 255)
		Me.SimpleLabel75.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel75.TabIndex = 113
		'
		'SimpleLabel76
		'
		Me.SimpleLabel76.BackColor = System.Drawing.Color.White
		Me.SimpleLabel76.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel76.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel76.Location = New System.Drawing.Point(60, 105)
		Me.SimpleLabel76.Name = "SimpleLabel76"
		Me.SimpleLabel76.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel76.SwatchColor = System.Drawing.Color.FromArgb(255, 128, 255)
		Me.SimpleLabel76.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel76.TabIndex = 112
		'
		'SimpleLabel77
		'
		Me.SimpleLabel77.BackColor = System.Drawing.Color.White
		Me.SimpleLabel77.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel77.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel77.Location = New System.Drawing.Point(45, 105)
		Me.SimpleLabel77.Name = "SimpleLabel77"
		Me.SimpleLabel77.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel77.SwatchColor = System.Drawing.Color.Magenta
		Me.SimpleLabel77.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel77.TabIndex = 111
		'
		'SimpleLabel78
		'
		Me.SimpleLabel78.BackColor = System.Drawing.Color.White
		Me.SimpleLabel78.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel78.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel78.Location = New System.Drawing.Point(30, 105)
		Me.SimpleLabel78.Name = "SimpleLabel78"
		Me.SimpleLabel78.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel78.SwatchColor = System.Drawing.Color.FromArgb(192, 0, 192)
		Me.SimpleLabel78.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel78.TabIndex = 110
		'
		'SimpleLabel79
		'
		Me.SimpleLabel79.BackColor = System.Drawing.Color.White
		Me.SimpleLabel79.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel79.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel79.Location = New System.Drawing.Point(15, 105)
		Me.SimpleLabel79.Name = "SimpleLabel79"
		Me.SimpleLabel79.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel79.SwatchColor = System.Drawing.Color.Purple
		Me.SimpleLabel79.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel79.TabIndex = 109
		'
		'SimpleLabel80
		'
		Me.SimpleLabel80.BackColor = System.Drawing.Color.White
		Me.SimpleLabel80.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel80.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel80.Location = New System.Drawing.Point(0, 105)
		Me.SimpleLabel80.Name = "SimpleLabel80"
		Me.SimpleLabel80.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel80.SwatchColor = System.Drawing.Color.FromArgb(64, 0, 64)
		Me.SimpleLabel80.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel80.TabIndex = 108
		'
		'SimpleLabel65
		'
		Me.SimpleLabel65.BackColor = System.Drawing.Color.White
		Me.SimpleLabel65.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel65.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel65.Location = New System.Drawing.Point(75, 90)
		Me.SimpleLabel65.Name = "SimpleLabel65"
		Me.SimpleLabel65.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel65.SwatchColor = System.Drawing.Color.FromArgb(192, 192, 255)
		Me.SimpleLabel65.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel65.TabIndex = 103
		'
		'SimpleLabel66
		'
		Me.SimpleLabel66.BackColor = System.Drawing.Color.White
		Me.SimpleLabel66.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel66.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel66.Location = New System.Drawing.Point(60, 90)
		Me.SimpleLabel66.Name = "SimpleLabel66"
		Me.SimpleLabel66.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel66.SwatchColor = System.Drawing.Color.FromArgb(128, 128, 255)
		Me.SimpleLabel66.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel66.TabIndex = 102
		'
		'SimpleLabel67
		'
		Me.SimpleLabel67.BackColor = System.Drawing.Color.White
		Me.SimpleLabel67.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel67.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel67.Location = New System.Drawing.Point(45, 90)
		Me.SimpleLabel67.Name = "SimpleLabel67"
		Me.SimpleLabel67.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel67.SwatchColor = System.Drawing.Color.Blue
		Me.SimpleLabel67.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel67.TabIndex = 101
		'
		'SimpleLabel68
		'
		Me.SimpleLabel68.BackColor = System.Drawing.Color.White
		Me.SimpleLabel68.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel68.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel68.Location = New System.Drawing.Point(30, 90)
		Me.SimpleLabel68.Name = "SimpleLabel68"
		Me.SimpleLabel68.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel68.SwatchColor = System.Drawing.Color.FromArgb(0, 0, 192)
		Me.SimpleLabel68.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel68.TabIndex = 100
		'
		'SimpleLabel69
		'
		Me.SimpleLabel69.BackColor = System.Drawing.Color.White
		Me.SimpleLabel69.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel69.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel69.Location = New System.Drawing.Point(15, 90)
		Me.SimpleLabel69.Name = "SimpleLabel69"
		Me.SimpleLabel69.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel69.SwatchColor = System.Drawing.Color.Navy
		Me.SimpleLabel69.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel69.TabIndex = 99
		'
		'SimpleLabel70
		'
		Me.SimpleLabel70.BackColor = System.Drawing.Color.White
		Me.SimpleLabel70.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel70.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel70.Location = New System.Drawing.Point(0, 90)
		Me.SimpleLabel70.Name = "SimpleLabel70"
		Me.SimpleLabel70.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel70.SwatchColor = System.Drawing.Color.FromArgb(0, 0, 64)
		Me.SimpleLabel70.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel70.TabIndex = 98
		'
		'SimpleLabel55
		'
		Me.SimpleLabel55.BackColor = System.Drawing.Color.White
		Me.SimpleLabel55.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel55.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel55.Location = New System.Drawing.Point(75, 75)
		Me.SimpleLabel55.Name = "SimpleLabel55"
		Me.SimpleLabel55.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel55.SwatchColor = System.Drawing.Color.FromArgb(192, 255, 255)
		Me.SimpleLabel55.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel55.TabIndex = 93
		'
		'SimpleLabel56
		'
		Me.SimpleLabel56.BackColor = System.Drawing.Color.White
		Me.SimpleLabel56.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel56.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel56.Location = New System.Drawing.Point(60, 75)
		Me.SimpleLabel56.Name = "SimpleLabel56"
		Me.SimpleLabel56.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel56.SwatchColor = System.Drawing.Color.FromArgb(128, 255, 255)
		Me.SimpleLabel56.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel56.TabIndex = 92
		'
		'SimpleLabel57
		'
		Me.SimpleLabel57.BackColor = System.Drawing.Color.White
		Me.SimpleLabel57.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel57.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel57.Location = New System.Drawing.Point(45, 75)
		Me.SimpleLabel57.Name = "SimpleLabel57"
		Me.SimpleLabel57.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel57.SwatchColor = System.Drawing.Color.Cyan
		Me.SimpleLabel57.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel57.TabIndex = 91
		'
		'SimpleLabel58
		'
		Me.SimpleLabel58.BackColor = System.Drawing.Color.White
		Me.SimpleLabel58.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel58.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel58.Location = New System.Drawing.Point(30, 75)
		Me.SimpleLabel58.Name = "SimpleLabel58"
		Me.SimpleLabel58.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel58.SwatchColor = System.Drawing.Color.FromArgb(0, 192, 192)
		Me.SimpleLabel58.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel58.TabIndex = 90
		'
		'SimpleLabel59
		'
		Me.SimpleLabel59.BackColor = System.Drawing.Color.White
		Me.SimpleLabel59.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel59.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel59.Location = New System.Drawing.Point(15, 75)
		Me.SimpleLabel59.Name = "SimpleLabel59"
		Me.SimpleLabel59.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel59.SwatchColor = System.Drawing.Color.Teal
		Me.SimpleLabel59.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel59.TabIndex = 89
		'
		'SimpleLabel60
		'
		Me.SimpleLabel60.BackColor = System.Drawing.Color.White
		Me.SimpleLabel60.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel60.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel60.Location = New System.Drawing.Point(0, 75)
		Me.SimpleLabel60.Name = "SimpleLabel60"
		Me.SimpleLabel60.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel60.SwatchColor = System.Drawing.Color.FromArgb(0, 64, 64)
		Me.SimpleLabel60.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel60.TabIndex = 88
		'
		'SimpleLabel45
		'
		Me.SimpleLabel45.BackColor = System.Drawing.Color.White
		Me.SimpleLabel45.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel45.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel45.Location = New System.Drawing.Point(75, 60)
		Me.SimpleLabel45.Name = "SimpleLabel45"
		Me.SimpleLabel45.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel45.SwatchColor = System.Drawing.Color.FromArgb(192, 255, 192)
		Me.SimpleLabel45.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel45.TabIndex = 83
		'
		'SimpleLabel46
		'
		Me.SimpleLabel46.BackColor = System.Drawing.Color.White
		Me.SimpleLabel46.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel46.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel46.Location = New System.Drawing.Point(60, 60)
		Me.SimpleLabel46.Name = "SimpleLabel46"
		Me.SimpleLabel46.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel46.SwatchColor = System.Drawing.Color.FromArgb(128, 255, 128)
		Me.SimpleLabel46.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel46.TabIndex = 82
		'
		'SimpleLabel47
		'
		Me.SimpleLabel47.BackColor = System.Drawing.Color.White
		Me.SimpleLabel47.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel47.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel47.Location = New System.Drawing.Point(45, 60)
		Me.SimpleLabel47.Name = "SimpleLabel47"
		Me.SimpleLabel47.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel47.SwatchColor = System.Drawing.Color.Lime
		Me.SimpleLabel47.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel47.TabIndex = 81
		'
		'SimpleLabel48
		'
		Me.SimpleLabel48.BackColor = System.Drawing.Color.White
		Me.SimpleLabel48.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel48.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel48.Location = New System.Drawing.Point(30, 60)
		Me.SimpleLabel48.Name = "SimpleLabel48"
		Me.SimpleLabel48.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel48.SwatchColor = System.Drawing.Color.FromArgb(0, 192, 0)
		Me.SimpleLabel48.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel48.TabIndex = 80
		'
		'SimpleLabel49
		'
		Me.SimpleLabel49.BackColor = System.Drawing.Color.White
		Me.SimpleLabel49.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel49.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel49.Location = New System.Drawing.Point(15, 60)
		Me.SimpleLabel49.Name = "SimpleLabel49"
		Me.SimpleLabel49.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel49.SwatchColor = System.Drawing.Color.Green
		Me.SimpleLabel49.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel49.TabIndex = 79
		'
		'SimpleLabel50
		'
		Me.SimpleLabel50.BackColor = System.Drawing.Color.White
		Me.SimpleLabel50.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel50.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel50.Location = New System.Drawing.Point(0, 60)
		Me.SimpleLabel50.Name = "SimpleLabel50"
		Me.SimpleLabel50.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel50.SwatchColor = System.Drawing.Color.FromArgb(0, 64, 0)
		Me.SimpleLabel50.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel50.TabIndex = 78
		'
		'SimpleLabel35
		'
		Me.SimpleLabel35.BackColor = System.Drawing.Color.White
		Me.SimpleLabel35.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel35.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel35.Location = New System.Drawing.Point(75, 45)
		Me.SimpleLabel35.Name = "SimpleLabel35"
		Me.SimpleLabel35.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel35.SwatchColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.SimpleLabel35.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel35.TabIndex = 73
		'
		'SimpleLabel36
		'
		Me.SimpleLabel36.BackColor = System.Drawing.Color.White
		Me.SimpleLabel36.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel36.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel36.Location = New System.Drawing.Point(60, 45)
		Me.SimpleLabel36.Name = "SimpleLabel36"
		Me.SimpleLabel36.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel36.SwatchColor = System.Drawing.Color.FromArgb(255, 255, 128)
		Me.SimpleLabel36.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel36.TabIndex = 72
		'
		'SimpleLabel37
		'
		Me.SimpleLabel37.BackColor = System.Drawing.Color.White
		Me.SimpleLabel37.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel37.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel37.Location = New System.Drawing.Point(45, 45)
		Me.SimpleLabel37.Name = "SimpleLabel37"
		Me.SimpleLabel37.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel37.SwatchColor = System.Drawing.Color.Yellow
		Me.SimpleLabel37.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel37.TabIndex = 71
		'
		'SimpleLabel38
		'
		Me.SimpleLabel38.BackColor = System.Drawing.Color.White
		Me.SimpleLabel38.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel38.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel38.Location = New System.Drawing.Point(30, 45)
		Me.SimpleLabel38.Name = "SimpleLabel38"
		Me.SimpleLabel38.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel38.SwatchColor = System.Drawing.Color.FromArgb(192, 192, 0)
		Me.SimpleLabel38.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel38.TabIndex = 70
		'
		'SimpleLabel39
		'
		Me.SimpleLabel39.BackColor = System.Drawing.Color.White
		Me.SimpleLabel39.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel39.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel39.Location = New System.Drawing.Point(15, 45)
		Me.SimpleLabel39.Name = "SimpleLabel39"
		Me.SimpleLabel39.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel39.SwatchColor = System.Drawing.Color.Olive
		Me.SimpleLabel39.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel39.TabIndex = 69
		'
		'SimpleLabel40
		'
		Me.SimpleLabel40.BackColor = System.Drawing.Color.White
		Me.SimpleLabel40.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel40.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel40.Location = New System.Drawing.Point(0, 45)
		Me.SimpleLabel40.Name = "SimpleLabel40"
		Me.SimpleLabel40.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel40.SwatchColor = System.Drawing.Color.FromArgb(64, 64, 0)
		Me.SimpleLabel40.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel40.TabIndex = 68
		'
		'SimpleLabel25
		'
		Me.SimpleLabel25.BackColor = System.Drawing.Color.White
		Me.SimpleLabel25.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel25.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel25.Location = New System.Drawing.Point(75, 30)
		Me.SimpleLabel25.Name = "SimpleLabel25"
		Me.SimpleLabel25.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel25.SwatchColor = System.Drawing.Color.FromArgb(255, 224, 192)
		Me.SimpleLabel25.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel25.TabIndex = 63
		'
		'SimpleLabel26
		'
		Me.SimpleLabel26.BackColor = System.Drawing.Color.White
		Me.SimpleLabel26.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel26.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel26.Location = New System.Drawing.Point(60, 30)
		Me.SimpleLabel26.Name = "SimpleLabel26"
		Me.SimpleLabel26.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel26.SwatchColor = System.Drawing.Color.FromArgb(255, 192, 128)
		Me.SimpleLabel26.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel26.TabIndex = 62
		'
		'SimpleLabel27
		'
		Me.SimpleLabel27.BackColor = System.Drawing.Color.White
		Me.SimpleLabel27.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel27.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel27.Location = New System.Drawing.Point(45, 30)
		Me.SimpleLabel27.Name = "SimpleLabel27"
		Me.SimpleLabel27.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel27.SwatchColor = System.Drawing.Color.FromArgb(255, 128, 0)
		Me.SimpleLabel27.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel27.TabIndex = 61
		'
		'SimpleLabel28
		'
		Me.SimpleLabel28.BackColor = System.Drawing.Color.White
		Me.SimpleLabel28.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel28.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel28.Location = New System.Drawing.Point(30, 30)
		Me.SimpleLabel28.Name = "SimpleLabel28"
		Me.SimpleLabel28.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel28.SwatchColor = System.Drawing.Color.FromArgb(192, 64, 0)
		Me.SimpleLabel28.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel28.TabIndex = 60
		'
		'SimpleLabel29
		'
		Me.SimpleLabel29.BackColor = System.Drawing.Color.White
		Me.SimpleLabel29.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel29.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel29.Location = New System.Drawing.Point(15, 30)
		Me.SimpleLabel29.Name = "SimpleLabel29"
		Me.SimpleLabel29.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel29.SwatchColor = System.Drawing.Color.FromArgb(128, 64, 0)
		Me.SimpleLabel29.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel29.TabIndex = 59
		'
		'SimpleLabel30
		'
		Me.SimpleLabel30.BackColor = System.Drawing.Color.White
		Me.SimpleLabel30.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel30.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel30.Location = New System.Drawing.Point(0, 30)
		Me.SimpleLabel30.Name = "SimpleLabel30"
		Me.SimpleLabel30.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel30.SwatchColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.SimpleLabel30.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel30.TabIndex = 58
		'
		'SimpleLabel13
		'
		Me.SimpleLabel13.BackColor = System.Drawing.Color.White
		Me.SimpleLabel13.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel13.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel13.Location = New System.Drawing.Point(75, 15)
		Me.SimpleLabel13.Name = "SimpleLabel13"
		Me.SimpleLabel13.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel13.SwatchColor = System.Drawing.Color.FromArgb(255, 192, 192)
		Me.SimpleLabel13.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel13.TabIndex = 52
		'
		'SimpleLabel14
		'
		Me.SimpleLabel14.BackColor = System.Drawing.Color.White
		Me.SimpleLabel14.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel14.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel14.Location = New System.Drawing.Point(60, 15)
		Me.SimpleLabel14.Name = "SimpleLabel14"
		Me.SimpleLabel14.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel14.SwatchColor = System.Drawing.Color.FromArgb(255, 128, 128)
		Me.SimpleLabel14.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel14.TabIndex = 51
		'
		'SimpleLabel15
		'
		Me.SimpleLabel15.BackColor = System.Drawing.Color.White
		Me.SimpleLabel15.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel15.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel15.Location = New System.Drawing.Point(45, 15)
		Me.SimpleLabel15.Name = "SimpleLabel15"
		Me.SimpleLabel15.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel15.SwatchColor = System.Drawing.Color.Red
		Me.SimpleLabel15.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel15.TabIndex = 50
		'
		'SimpleLabel16
		'
		Me.SimpleLabel16.BackColor = System.Drawing.Color.White
		Me.SimpleLabel16.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel16.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel16.Location = New System.Drawing.Point(30, 15)
		Me.SimpleLabel16.Name = "SimpleLabel16"
		Me.SimpleLabel16.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel16.SwatchColor = System.Drawing.Color.FromArgb(192, 0, 0)
		Me.SimpleLabel16.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel16.TabIndex = 49
		'
		'SimpleLabel17
		'
		Me.SimpleLabel17.BackColor = System.Drawing.Color.White
		Me.SimpleLabel17.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel17.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel17.Location = New System.Drawing.Point(15, 15)
		Me.SimpleLabel17.Name = "SimpleLabel17"
		Me.SimpleLabel17.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel17.SwatchColor = System.Drawing.Color.Maroon
		Me.SimpleLabel17.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel17.TabIndex = 48
		'
		'SimpleLabel18
		'
		Me.SimpleLabel18.BackColor = System.Drawing.Color.White
		Me.SimpleLabel18.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel18.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel18.Location = New System.Drawing.Point(0, 15)
		Me.SimpleLabel18.Name = "SimpleLabel18"
		Me.SimpleLabel18.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel18.SwatchColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Me.SimpleLabel18.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel18.TabIndex = 47
		'
		'SimpleLabel5
		'
		Me.SimpleLabel5.BackColor = System.Drawing.Color.White
		Me.SimpleLabel5.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel5.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel5.Location = New System.Drawing.Point(75, 0)
		Me.SimpleLabel5.Name = "SimpleLabel5"
		Me.SimpleLabel5.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel5.SwatchColor = System.Drawing.Color.White
		Me.SimpleLabel5.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel5.TabIndex = 43
		'
		'SimpleLabel6
		'
		Me.SimpleLabel6.BackColor = System.Drawing.Color.White
		Me.SimpleLabel6.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel6.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel6.Location = New System.Drawing.Point(60, 0)
		Me.SimpleLabel6.Name = "SimpleLabel6"
		Me.SimpleLabel6.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel6.SwatchColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.SimpleLabel6.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel6.TabIndex = 42
		'
		'SimpleLabel3
		'
		Me.SimpleLabel3.BackColor = System.Drawing.Color.White
		Me.SimpleLabel3.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel3.Location = New System.Drawing.Point(45, 0)
		Me.SimpleLabel3.Name = "SimpleLabel3"
		Me.SimpleLabel3.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel3.SwatchColor = System.Drawing.Color.Silver
		Me.SimpleLabel3.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel3.TabIndex = 41
		'
		'SimpleLabel4
		'
		Me.SimpleLabel4.BackColor = System.Drawing.Color.White
		Me.SimpleLabel4.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel4.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel4.Location = New System.Drawing.Point(30, 0)
		Me.SimpleLabel4.Name = "SimpleLabel4"
		Me.SimpleLabel4.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel4.SwatchColor = System.Drawing.Color.Gray
		Me.SimpleLabel4.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel4.TabIndex = 40
		'
		'SimpleLabel2
		'
		Me.SimpleLabel2.BackColor = System.Drawing.Color.White
		Me.SimpleLabel2.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel2.Location = New System.Drawing.Point(15, 0)
		Me.SimpleLabel2.Name = "SimpleLabel2"
		Me.SimpleLabel2.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel2.SwatchColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.SimpleLabel2.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel2.TabIndex = 39
		'
		'SimpleLabel1
		'
		Me.SimpleLabel1.BackColor = System.Drawing.Color.White
		Me.SimpleLabel1.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.SimpleLabel1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.SimpleLabel1.Location = New System.Drawing.Point(0, 0)
		Me.SimpleLabel1.Name = "SimpleLabel1"
		Me.SimpleLabel1.Size = New System.Drawing.Size(16, 16)
		Me.SimpleLabel1.SwatchColor = System.Drawing.Color.Black
		Me.SimpleLabel1.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.SimpleLabel1.TabIndex = 38
		'
		'labColorWheel
		'
		Me.labColorWheel.BackColor = System.Drawing.Color.Transparent
		Me.labColorWheel.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labColorWheel.BorderStyle = VellaZa.Suite.Controls.SimpleLabel.BorderStyleFlag.None
		Me.labColorWheel.Cursor = System.Windows.Forms.Cursors.Default
		Me.labColorWheel.Location = New System.Drawing.Point(10, 11)
		Me.labColorWheel.Name = "labColorWheel"
		Me.labColorWheel.Size = New System.Drawing.Size(176, 176)
		Me.labColorWheel.SwatchColor = System.Drawing.Color.Empty
		Me.labColorWheel.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labColorWheel.TabIndex = 38
		'
		'labBrightness
		'
		Me.labBrightness.BackColor = System.Drawing.Color.DarkGray
		Me.labBrightness.Location = New System.Drawing.Point(193, 11)
		Me.labBrightness.Name = "labBrightness"
		Me.labBrightness.Size = New System.Drawing.Size(16, 176)
		Me.labBrightness.TabIndex = 39
		'
		'panelAlpha
		'
		Me.panelAlpha.BackColor = System.Drawing.Color.LightGray
		Me.panelAlpha.BorderHighlight = System.Drawing.SystemColors.ControlDark
		Me.panelAlpha.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
		Me.panelAlpha.DisplayGradient = False
		Me.panelAlpha.EndColor = System.Drawing.Color.Silver
		Me.panelAlpha.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.panelAlpha.Location = New System.Drawing.Point(215, 11)
		Me.panelAlpha.MiddleColor = System.Drawing.SystemColors.ScrollBar
		Me.panelAlpha.Name = "panelAlpha"
		Me.panelAlpha.Size = New System.Drawing.Size(16, 176)
		Me.panelAlpha.TabIndex = 42
		Me.panelAlpha.TitleColor = System.Drawing.SystemColors.ControlText
		Me.panelAlpha.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
		'
		'updAlpha
		'
		Me.updAlpha.Location = New System.Drawing.Point(389, 12)
		Me.updAlpha.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updAlpha.Name = "updAlpha"
		Me.updAlpha.Size = New System.Drawing.Size(44, 21)
		Me.updAlpha.TabIndex = 44
		Me.updAlpha.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'updSaturation
		'
		Me.updSaturation.Location = New System.Drawing.Point(434, 38)
		Me.updSaturation.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updSaturation.Name = "updSaturation"
		Me.updSaturation.Size = New System.Drawing.Size(44, 21)
		Me.updSaturation.TabIndex = 24
		Me.updSaturation.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'panelColours
		'
		Me.panelColours.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.panelColours.BorderHighlight = System.Drawing.SystemColors.ControlDark
		Me.panelColours.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
		Me.panelColours.BordersStyle = System.Windows.Forms.Border3DStyle.Flat
		Me.panelColours.BorderStyle = VellaZa.Suite.Controls.GradientPanel.BorderFlags.SingleSolid
		Me.panelColours.Controls.Add(Me.labOldColor)
		Me.panelColours.Controls.Add(Me.labNewColor)
		Me.panelColours.DisplayGradient = False
		Me.panelColours.EndColor = System.Drawing.Color.FromArgb(230, 230, 230)
		Me.panelColours.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.panelColours.Location = New System.Drawing.Point(243, 153)
		Me.panelColours.MiddleColor = System.Drawing.SystemColors.ScrollBar
		Me.panelColours.Name = "panelColours"
		Me.panelColours.Size = New System.Drawing.Size(91, 35)
		Me.panelColours.TabIndex = 37
		Me.panelColours.TitleColor = System.Drawing.SystemColors.ControlText
		Me.panelColours.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
		'
		'labOldColor
		'
		Me.labOldColor.BackColor = System.Drawing.Color.Black
		Me.labOldColor.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labOldColor.BorderStyle = VellaZa.Suite.Controls.SimpleLabel.BorderStyleFlag.None
		Me.labOldColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.labOldColor.Location = New System.Drawing.Point(46, 3)
		Me.labOldColor.Name = "labOldColor"
		Me.labOldColor.Size = New System.Drawing.Size(42, 29)
		Me.labOldColor.SwatchColor = System.Drawing.Color.Empty
		Me.labOldColor.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labOldColor.TabIndex = 48
		'
		'labNewColor
		'
		Me.labNewColor.BackColor = System.Drawing.Color.Black
		Me.labNewColor.BorderColor = System.Drawing.SystemColors.ActiveCaption
		Me.labNewColor.BorderStyle = VellaZa.Suite.Controls.SimpleLabel.BorderStyleFlag.None
		Me.labNewColor.Cursor = System.Windows.Forms.Cursors.Default
		Me.labNewColor.Location = New System.Drawing.Point(3, 3)
		Me.labNewColor.Name = "labNewColor"
		Me.labNewColor.Size = New System.Drawing.Size(43, 29)
		Me.labNewColor.SwatchColor = System.Drawing.Color.Empty
		Me.labNewColor.SwatchDefaultColor = System.Drawing.Color.Empty
		Me.labNewColor.TabIndex = 47
		'
		'txtHtml
		'
		Me.txtHtml.Location = New System.Drawing.Point(389, 90)
		Me.txtHtml.Name = "txtHtml"
		Me.txtHtml.Size = New System.Drawing.Size(134, 21)
		Me.txtHtml.TabIndex = 46
		'
		'updHue
		'
		Me.updHue.Location = New System.Drawing.Point(389, 38)
		Me.updHue.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updHue.Name = "updHue"
		Me.updHue.Size = New System.Drawing.Size(44, 21)
		Me.updHue.TabIndex = 23
		Me.updHue.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'updBrightness
		'
		Me.updBrightness.Location = New System.Drawing.Point(479, 38)
		Me.updBrightness.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updBrightness.Name = "updBrightness"
		Me.updBrightness.Size = New System.Drawing.Size(44, 21)
		Me.updBrightness.TabIndex = 25
		Me.updBrightness.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'updRed
		'
		Me.updRed.Location = New System.Drawing.Point(434, 12)
		Me.updRed.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updRed.Name = "updRed"
		Me.updRed.Size = New System.Drawing.Size(44, 21)
		Me.updRed.TabIndex = 20
		Me.updRed.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'lnkARGB
		'
		Me.lnkARGB.AutoSize = True
		Me.lnkARGB.BackColor = System.Drawing.Color.Transparent
		Me.lnkARGB.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.lnkARGB.Location = New System.Drawing.Point(352, 14)
		Me.lnkARGB.Name = "lnkARGB"
		Me.lnkARGB.Size = New System.Drawing.Size(34, 13)
		Me.lnkARGB.TabIndex = 49
		Me.lnkARGB.TabStop = True
		Me.lnkARGB.Text = "ARGB"
		'
		'lnkHSB
		'
		Me.lnkHSB.AutoSize = True
		Me.lnkHSB.BackColor = System.Drawing.Color.Transparent
		Me.lnkHSB.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.lnkHSB.Location = New System.Drawing.Point(360, 40)
		Me.lnkHSB.Name = "lnkHSB"
		Me.lnkHSB.Size = New System.Drawing.Size(26, 13)
		Me.lnkHSB.TabIndex = 50
		Me.lnkHSB.TabStop = True
		Me.lnkHSB.Text = "HSB"
		'
		'updGreen
		'
		Me.updGreen.Location = New System.Drawing.Point(479, 12)
		Me.updGreen.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updGreen.Name = "updGreen"
		Me.updGreen.Size = New System.Drawing.Size(44, 21)
		Me.updGreen.TabIndex = 21
		Me.updGreen.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'lnkHtml
		'
		Me.lnkHtml.AutoSize = True
		Me.lnkHtml.BackColor = System.Drawing.Color.Transparent
		Me.lnkHtml.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.lnkHtml.Location = New System.Drawing.Point(353, 93)
		Me.lnkHtml.Name = "lnkHtml"
		Me.lnkHtml.Size = New System.Drawing.Size(33, 13)
		Me.lnkHtml.TabIndex = 51
		Me.lnkHtml.TabStop = True
		Me.lnkHtml.Text = "HTML"
		'
		'updBlue
		'
		Me.updBlue.Location = New System.Drawing.Point(524, 12)
		Me.updBlue.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
		Me.updBlue.Name = "updBlue"
		Me.updBlue.Size = New System.Drawing.Size(44, 21)
		Me.updBlue.TabIndex = 22
		Me.updBlue.Value = New Decimal(New Integer() {255, 0, 0, 0})
		'
		'lnkDecimal
		'
		Me.lnkDecimal.AutoSize = True
		Me.lnkDecimal.BackColor = System.Drawing.Color.Transparent
		Me.lnkDecimal.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.lnkDecimal.Location = New System.Drawing.Point(343, 66)
		Me.lnkDecimal.Name = "lnkDecimal"
		Me.lnkDecimal.Size = New System.Drawing.Size(43, 13)
		Me.lnkDecimal.TabIndex = 52
		Me.lnkDecimal.TabStop = True
		Me.lnkDecimal.Text = "Decimal"
		'
		'ColorPicker
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(580, 235)
		Me.Controls.Add(Me.graBottom)
		Me.Controls.Add(Me.GradientPanel1)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ColorPicker"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Color Picker"
		Me.graBottom.ResumeLayout(False)
		Me.GradientPanel1.ResumeLayout(False)
		Me.GradientPanel1.PerformLayout()
		CType(Me.updDecimal, System.ComponentModel.ISupportInitialize).EndInit()
		Me.panelSwatches.ResumeLayout(False)
		CType(Me.updAlpha, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.updSaturation, System.ComponentModel.ISupportInitialize).EndInit()
		Me.panelColours.ResumeLayout(False)
		CType(Me.updHue, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.updBrightness, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.updRed, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.updGreen, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.updBlue, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents updRed As System.Windows.Forms.NumericUpDown
	Friend WithEvents updGreen As System.Windows.Forms.NumericUpDown
	Friend WithEvents updBlue As System.Windows.Forms.NumericUpDown
	Friend WithEvents updBrightness As System.Windows.Forms.NumericUpDown
	Friend WithEvents updSaturation As System.Windows.Forms.NumericUpDown
	Friend WithEvents updHue As System.Windows.Forms.NumericUpDown
	Friend WithEvents panelSwatches As System.Windows.Forms.Panel
	Friend WithEvents graBottom As VellaZa.Suite.Controls.GradientPanel
	Friend WithEvents panelColours As VellaZa.Suite.Controls.GradientPanel
	Friend WithEvents SimpleLabel1 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel2 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel5 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel6 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel3 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel4 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel75 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel76 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel77 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel78 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel79 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel80 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel65 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel66 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel67 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel68 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel69 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel70 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel55 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel56 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel57 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel58 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel59 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel60 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel45 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel46 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel47 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel48 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel49 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel50 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel35 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel36 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel37 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel38 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel39 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel40 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel25 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel26 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel27 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel28 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel29 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel30 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel13 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel14 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel15 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel16 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel17 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents SimpleLabel18 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents GradientPanel1 As VellaZa.Suite.Controls.GradientPanel
	Friend WithEvents labColorWheel As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labBrightness As System.Windows.Forms.Label
	Friend WithEvents panelAlpha As VellaZa.Suite.Controls.GradientPanel
	Friend WithEvents updAlpha As System.Windows.Forms.NumericUpDown
	Friend WithEvents txtHtml As System.Windows.Forms.TextBox
	Friend WithEvents labNewColor As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labSwatches_Custom6 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labSwatches_Custom5 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labSwatches_Custom4 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labSwatches_Custom3 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labSwatches_Custom2 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labSwatches_Custom1 As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labOldColor As VellaZa.Suite.Controls.SimpleLabel
	Friend WithEvents labColourCopiedOk As System.Windows.Forms.Label
    Friend WithEvents tmrColourCopied As System.Windows.Forms.Timer
    Friend WithEvents lnkARGB As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkHSB As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkHtml As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDecimal As System.Windows.Forms.LinkLabel
    Friend WithEvents updDecimal As System.Windows.Forms.NumericUpDown
#End Region
End Class
End Namespace
