Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdDownload = New System.Windows.Forms.Button()
        Me.txtChangelog = New System.Windows.Forms.TextBox()
        Me.labStatus = New System.Windows.Forms.Label()
        Me.tmrDownloadChangelog = New System.Windows.Forms.Timer(Me.components)
        Me.picStatus = New System.Windows.Forms.PictureBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.bkgWorker = New System.ComponentModel.BackgroundWorker()
        Me.prgDownload = New System.Windows.Forms.ProgressBar()
        Me.graTop = New VellaZa.Update.Controls.GradientPanel()
        Me.seperatorBottom = New VellaZa.Update.Controls.Separator()
        CType(Me.picStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(482, 400)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(89, 24)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.ToolTip.SetToolTip(Me.cmdClose, "Close the update window")
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdDownload
        '
        Me.cmdDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDownload.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDownload.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDownload.Location = New System.Drawing.Point(390, 400)
        Me.cmdDownload.Name = "cmdDownload"
        Me.cmdDownload.Size = New System.Drawing.Size(89, 24)
        Me.cmdDownload.TabIndex = 0
        Me.cmdDownload.Text = "Download"
        Me.ToolTip.SetToolTip(Me.cmdDownload, "Download the update or visit the website...")
        Me.cmdDownload.UseVisualStyleBackColor = True
        '
        'txtChangelog
        '
        Me.txtChangelog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtChangelog.Location = New System.Drawing.Point(7, 67)
        Me.txtChangelog.Multiline = True
        Me.txtChangelog.Name = "txtChangelog"
        Me.txtChangelog.ReadOnly = True
        Me.txtChangelog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtChangelog.Size = New System.Drawing.Size(563, 319)
        Me.txtChangelog.TabIndex = 2
        '
        'labStatus
        '
        Me.labStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labStatus.Location = New System.Drawing.Point(29, 405)
        Me.labStatus.Name = "labStatus"
        Me.labStatus.Size = New System.Drawing.Size(352, 16)
        Me.labStatus.TabIndex = 4
        Me.labStatus.Text = "Downloading change log information..."
        Me.ToolTip.SetToolTip(Me.labStatus, "Status information")
        '
        'picStatus
        '
        Me.picStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picStatus.Image = My.Resources.Resources.about
        Me.picStatus.Location = New System.Drawing.Point(12, 404)
        Me.picStatus.Name = "picStatus"
        Me.picStatus.Size = New System.Drawing.Size(16, 16)
        Me.picStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picStatus.TabIndex = 5
        Me.picStatus.TabStop = False
        Me.ToolTip.SetToolTip(Me.picStatus, "Status information")
        '
        'bkgWorker
        '
        Me.bkgWorker.WorkerReportsProgress = True
        Me.bkgWorker.WorkerSupportsCancellation = True
        '
        'prgDownload
        '
        Me.prgDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgDownload.Location = New System.Drawing.Point(146, 401)
        Me.prgDownload.Name = "prgDownload"
        Me.prgDownload.Size = New System.Drawing.Size(240, 22)
        Me.prgDownload.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.prgDownload.TabIndex = 7
        Me.prgDownload.Visible = False
        '
        'graTop
        '
        Me.graTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graTop.Body = "An update is available. The change log is detailed below."
        Me.graTop.BodyOffset = New System.Drawing.Point(0, -6)
        Me.graTop.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graTop.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graTop.Borders = VellaZa.Update.Controls.GradientPanel.BordersFlag.Bottom
        Me.graTop.EndColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(31, Byte), Integer))
        Me.graTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graTop.Image = CType(resources.GetObject("graTop.Image"), System.Drawing.Image)
        Me.graTop.ImageOffset = New System.Drawing.Point(14, 7)
        Me.graTop.Location = New System.Drawing.Point(-1, -1)
        Me.graTop.MiddleColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.graTop.Name = "graTop"
        Me.graTop.PanelStyle = VellaZa.Update.Controls.GradientPanel.GradientStyle.Vista
        Me.graTop.Size = New System.Drawing.Size(578, 61)
        Me.graTop.StartColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(31, Byte), Integer))
        Me.graTop.TabIndex = 6
        Me.graTop.Title = "An Update is Available"
        Me.graTop.TitleBodyOffset = New System.Drawing.Point(74, 14)
        Me.graTop.TitleColor = System.Drawing.Color.White
        Me.graTop.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'seperatorBottom
        '
        Me.seperatorBottom.Alignment = VellaZa.Update.Controls.Separator.AlignmentFlag.Horizontal
        Me.seperatorBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.seperatorBottom.BackColor = System.Drawing.SystemColors.Control
        Me.seperatorBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seperatorBottom.Location = New System.Drawing.Point(-18, 392)
        Me.seperatorBottom.Name = "seperatorBottom"
        Me.seperatorBottom.SeperatorStyle = VellaZa.Update.Controls.Separator.StyleFlag.Standard
        Me.seperatorBottom.Size = New System.Drawing.Size(626, 5)
        Me.seperatorBottom.TabIndex = 0
        '
        'Main
        '
        Me.AcceptButton = Me.cmdDownload
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(577, 430)
        Me.Controls.Add(Me.prgDownload)
        Me.Controls.Add(Me.graTop)
        Me.Controls.Add(Me.picStatus)
        Me.Controls.Add(Me.labStatus)
        Me.Controls.Add(Me.txtChangelog)
        Me.Controls.Add(Me.cmdDownload)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.seperatorBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(469, 135)
        Me.Name = "Main"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Update Checker"
        CType(Me.picStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents seperatorBottom As VellaZa.Update.Controls.Separator
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdDownload As System.Windows.Forms.Button
    Friend WithEvents txtChangelog As System.Windows.Forms.TextBox
    Friend WithEvents labStatus As System.Windows.Forms.Label
    Friend WithEvents picStatus As System.Windows.Forms.PictureBox
    Friend WithEvents tmrDownloadChangelog As System.Windows.Forms.Timer
    Friend WithEvents graTop As VellaZa.Update.Controls.GradientPanel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents bkgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents prgDownload As System.Windows.Forms.ProgressBar

End Class
End Namespace
