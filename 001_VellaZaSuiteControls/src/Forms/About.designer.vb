Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me.labDisclaimer = New System.Windows.Forms.Label()
        Me.labFullNameVersion = New System.Windows.Forms.Label()
        Me.labCompilationDate = New System.Windows.Forms.Label()
        Me.lnkProductSupport = New System.Windows.Forms.LinkLabel()
        Me.lnkProductForum = New System.Windows.Forms.LinkLabel()
        Me.lnkProductWebsite = New System.Windows.Forms.LinkLabel()
        Me.lnkPublisherWebsite = New System.Windows.Forms.LinkLabel()
        Me.grpInformation = New System.Windows.Forms.GroupBox()
        Me.labInformation = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.graBottom = New VellaZa.Suite.Controls.GradientPanel()
        Me.lnkBottomLink = New System.Windows.Forms.LinkLabel()
        Me.picBottomLink = New System.Windows.Forms.PictureBox()
        Me.graTop = New VellaZa.Suite.Controls.GradientPanel()
        Me.grpInformation.SuspendLayout()
        Me.graBottom.SuspendLayout()
        CType(Me.picBottomLink, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labDisclaimer
        '
        Me.labDisclaimer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDisclaimer.Location = New System.Drawing.Point(11, 86)
        Me.labDisclaimer.Name = "labDisclaimer"
        Me.labDisclaimer.Size = New System.Drawing.Size(423, 41)
        Me.labDisclaimer.TabIndex = 4
        Me.labDisclaimer.Text = resources.GetString("labDisclaimer.Text")
        '
        'labFullNameVersion
        '
        Me.labFullNameVersion.AutoSize = True
        Me.labFullNameVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labFullNameVersion.Location = New System.Drawing.Point(11, 70)
        Me.labFullNameVersion.Name = "labFullNameVersion"
        Me.labFullNameVersion.Size = New System.Drawing.Size(165, 13)
        Me.labFullNameVersion.TabIndex = 5
        Me.labFullNameVersion.Text = "Full Product Name + Version"
        '
        'labCompilationDate
        '
        Me.labCompilationDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labCompilationDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labCompilationDate.Location = New System.Drawing.Point(267, 70)
        Me.labCompilationDate.Name = "labCompilationDate"
        Me.labCompilationDate.Size = New System.Drawing.Size(164, 13)
        Me.labCompilationDate.TabIndex = 6
        Me.labCompilationDate.Text = "Compilation Date"
        Me.labCompilationDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lnkProductSupport
        '
        Me.lnkProductSupport.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lnkProductSupport.AutoSize = True
        Me.lnkProductSupport.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkProductSupport.Location = New System.Drawing.Point(54, 211)
        Me.lnkProductSupport.Name = "lnkProductSupport"
        Me.lnkProductSupport.Size = New System.Drawing.Size(118, 13)
        Me.lnkProductSupport.TabIndex = 12
        Me.lnkProductSupport.TabStop = True
        Me.lnkProductSupport.Text = "%PRODUCT% Support"
        '
        'lnkProductForum
        '
        Me.lnkProductForum.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lnkProductForum.AutoSize = True
        Me.lnkProductForum.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkProductForum.Location = New System.Drawing.Point(54, 229)
        Me.lnkProductForum.Name = "lnkProductForum"
        Me.lnkProductForum.Size = New System.Drawing.Size(110, 13)
        Me.lnkProductForum.TabIndex = 13
        Me.lnkProductForum.TabStop = True
        Me.lnkProductForum.Text = "%PRODUCT% Forum"
        '
        'lnkProductWebsite
        '
        Me.lnkProductWebsite.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lnkProductWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkProductWebsite.Location = New System.Drawing.Point(216, 211)
        Me.lnkProductWebsite.Name = "lnkProductWebsite"
        Me.lnkProductWebsite.Size = New System.Drawing.Size(175, 13)
        Me.lnkProductWebsite.TabIndex = 14
        Me.lnkProductWebsite.TabStop = True
        Me.lnkProductWebsite.Text = "software.publisher.example"
        Me.lnkProductWebsite.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lnkPublisherWebsite
        '
        Me.lnkPublisherWebsite.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lnkPublisherWebsite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkPublisherWebsite.Location = New System.Drawing.Point(219, 229)
        Me.lnkPublisherWebsite.Name = "lnkPublisherWebsite"
        Me.lnkPublisherWebsite.Size = New System.Drawing.Size(172, 13)
        Me.lnkPublisherWebsite.TabIndex = 15
        Me.lnkPublisherWebsite.TabStop = True
        Me.lnkPublisherWebsite.Text = "www.publisher.example"
        Me.lnkPublisherWebsite.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpInformation
        '
        Me.grpInformation.Controls.Add(Me.labInformation)
        Me.grpInformation.Location = New System.Drawing.Point(53, 135)
        Me.grpInformation.Name = "grpInformation"
        Me.grpInformation.Size = New System.Drawing.Size(338, 64)
        Me.grpInformation.TabIndex = 16
        Me.grpInformation.TabStop = False
        Me.grpInformation.Text = "Information"
        '
        'labInformation
        '
        Me.labInformation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labInformation.Location = New System.Drawing.Point(11, 16)
        Me.labInformation.Name = "labInformation"
        Me.labInformation.Size = New System.Drawing.Size(318, 39)
        Me.labInformation.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(351, 7)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(89, 24)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'graBottom
        '
        Me.graBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graBottom.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graBottom.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graBottom.Borders = CType((VellaZa.Suite.Controls.GradientPanel.BordersFlag.Top Or VellaZa.Suite.Controls.GradientPanel.BordersFlag.Bottom), VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graBottom.Controls.Add(Me.lnkBottomLink)
        Me.graBottom.Controls.Add(Me.picBottomLink)
        Me.graBottom.Controls.Add(Me.cmdClose)
        Me.graBottom.EndColor = System.Drawing.SystemColors.Control
        Me.graBottom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.graBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graBottom.Location = New System.Drawing.Point(-2, 255)
        Me.graBottom.MiddleColor = System.Drawing.SystemColors.AppWorkspace
        Me.graBottom.Name = "graBottom"
        Me.graBottom.Size = New System.Drawing.Size(448, 38)
        Me.graBottom.StartColor = System.Drawing.SystemColors.ControlLightLight
        Me.graBottom.TabIndex = 1
        Me.graBottom.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graBottom.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        '
        'lnkBottomLink
        '
        Me.lnkBottomLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkBottomLink.AutoSize = True
        Me.lnkBottomLink.BackColor = System.Drawing.Color.Transparent
        Me.lnkBottomLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkBottomLink.Location = New System.Drawing.Point(28, 12)
        Me.lnkBottomLink.Name = "lnkBottomLink"
        Me.lnkBottomLink.Size = New System.Drawing.Size(0, 13)
        Me.lnkBottomLink.TabIndex = 2
        Me.lnkBottomLink.Visible = False
        '
        'picBottomLink
        '
        Me.picBottomLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picBottomLink.BackColor = System.Drawing.Color.Transparent
        Me.picBottomLink.Image = My.Resources.Resources.about
        Me.picBottomLink.Location = New System.Drawing.Point(10, 11)
        Me.picBottomLink.Name = "picBottomLink"
        Me.picBottomLink.Size = New System.Drawing.Size(16, 16)
        Me.picBottomLink.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBottomLink.TabIndex = 1
        Me.picBottomLink.TabStop = False
        Me.picBottomLink.Visible = False
        '
        'graTop
        '
        Me.graTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graTop.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graTop.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graTop.Borders = CType(VellaZa.Suite.Controls.GradientPanel.BordersFlag.Bottom, VellaZa.Suite.Controls.GradientPanel.BordersFlag)
        Me.graTop.EndColor = System.Drawing.SystemColors.Control
        Me.graTop.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graTop.HighlightAlpha = 210
        Me.graTop.HighlightBottom = 0
        Me.graTop.Location = New System.Drawing.Point(-2, 0)
        Me.graTop.MiddleColor = System.Drawing.SystemColors.AppWorkspace
        Me.graTop.Name = "graTop"
        Me.graTop.PanelStyle = VellaZa.Suite.Controls.GradientPanel.GradientStyle.Vista
        Me.graTop.Size = New System.Drawing.Size(448, 60)
        Me.graTop.StartColor = System.Drawing.SystemColors.ControlLightLight
        Me.graTop.TabIndex = 0
        Me.graTop.TitleColor = System.Drawing.SystemColors.ControlText
        Me.graTop.TitleFont = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(444, 292)
        Me.Controls.Add(Me.grpInformation)
        Me.Controls.Add(Me.lnkPublisherWebsite)
        Me.Controls.Add(Me.lnkProductWebsite)
        Me.Controls.Add(Me.lnkProductForum)
        Me.Controls.Add(Me.lnkProductSupport)
        Me.Controls.Add(Me.labCompilationDate)
        Me.Controls.Add(Me.labFullNameVersion)
        Me.Controls.Add(Me.labDisclaimer)
        Me.Controls.Add(Me.graBottom)
        Me.Controls.Add(Me.graTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.grpInformation.ResumeLayout(False)
        Me.graBottom.ResumeLayout(False)
        Me.graBottom.PerformLayout()
        CType(Me.picBottomLink, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents graTop As GradientPanel
    Friend WithEvents graBottom As GradientPanel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents picBottomLink As PictureBox
    Friend WithEvents lnkBottomLink As LinkLabel
    Friend WithEvents labDisclaimer As Label
    Friend WithEvents labFullNameVersion As Label
    Friend WithEvents labCompilationDate As Label
    Friend WithEvents lnkProductSupport As LinkLabel
    Friend WithEvents lnkProductForum As LinkLabel
    Friend WithEvents lnkProductWebsite As LinkLabel
    Friend WithEvents lnkPublisherWebsite As LinkLabel
    Friend WithEvents grpInformation As GroupBox
    Friend WithEvents labInformation As Label
End Class
End Namespace
