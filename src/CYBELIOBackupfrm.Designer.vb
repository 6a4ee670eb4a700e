<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CYBELIOBackupfrm
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents btnBackup As System.Windows.Forms.Button
    Public WithEvents pbBackupProgress As System.Windows.Forms.ProgressBar
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents lblServiceEnabled As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CYBELIOBackupfrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnBackup = New System.Windows.Forms.Button
        Me.pbBackupProgress = New System.Windows.Forms.ProgressBar
        Me.lblComment = New System.Windows.Forms.Label
        Me.lblProgress = New System.Windows.Forms.Label
        Me.lblServiceNoCloud = New System.Windows.Forms.Label
        Me.lblServiceCloud = New System.Windows.Forms.Label
        Me.lblServiceEnabled = New System.Windows.Forms.Label
        Me.lblLegacyBackup = New System.Windows.Forms.Label
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController
        Me.pnlLockout = New System.Windows.Forms.Panel
        Me.lblLockoutTimer = New System.Windows.Forms.Label
        Me.picTime = New System.Windows.Forms.PictureBox
        Me.lblLockoutInfo = New System.Windows.Forms.Label
        Me.bgwCheckProgress = New System.ComponentModel.BackgroundWorker
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLockout.SuspendLayout()
        CType(Me.picTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'btnBackup
        '
        Me.btnBackup.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnBackup.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnBackup.Location = New System.Drawing.Point(157, 178)
        Me.btnBackup.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBackup.Size = New System.Drawing.Size(224, 36)
        Me.btnBackup.TabIndex = 1
        Me.btnBackup.Text = "Backup Database"
        Me.C1ThemeController1.SetTheme(Me.btnBackup, "(default)")
        Me.btnBackup.UseVisualStyleBackColor = True
        '
        'pbBackupProgress
        '
        Me.pbBackupProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbBackupProgress.ForeColor = System.Drawing.Color.Blue
        Me.pbBackupProgress.Location = New System.Drawing.Point(13, 139)
        Me.pbBackupProgress.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pbBackupProgress.Name = "pbBackupProgress"
        Me.pbBackupProgress.Size = New System.Drawing.Size(499, 18)
        Me.pbBackupProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbBackupProgress.TabIndex = 0
        '
        'lblComment
        '
        Me.lblComment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComment.AutoSize = True
        Me.lblComment.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.Location = New System.Drawing.Point(346, 238)
        Me.lblComment.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(165, 21)
        Me.lblComment.TabIndex = 7
        Me.lblComment.Text = "Add Backup Comment"
        Me.C1ThemeController1.SetTheme(Me.lblComment, "(default)")
        Me.lblComment.Visible = False
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(9, 106)
        Me.lblProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(0, 21)
        Me.lblProgress.TabIndex = 6
        Me.C1ThemeController1.SetTheme(Me.lblProgress, "(default)")
        '
        'lblServiceNoCloud
        '
        Me.lblServiceNoCloud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblServiceNoCloud.Location = New System.Drawing.Point(47, 26)
        Me.lblServiceNoCloud.Name = "lblServiceNoCloud"
        Me.lblServiceNoCloud.Size = New System.Drawing.Size(444, 82)
        Me.lblServiceNoCloud.TabIndex = 5
        Me.lblServiceNoCloud.Text = "This will create a workstation backup kept for a default of 10 business days."
        Me.lblServiceNoCloud.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.lblServiceNoCloud, "(default)")
        Me.lblServiceNoCloud.Visible = False
        '
        'lblServiceCloud
        '
        Me.lblServiceCloud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblServiceCloud.Location = New System.Drawing.Point(52, 24)
        Me.lblServiceCloud.Name = "lblServiceCloud"
        Me.lblServiceCloud.Size = New System.Drawing.Size(439, 87)
        Me.lblServiceCloud.TabIndex = 4
        Me.lblServiceCloud.Text = "This will create a workstation backup to be kept for 10 days. This may take a litt" & _
            "le longer than usual since we store them offsite for security purposes on the clo" & _
            "ud."
        Me.lblServiceCloud.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.lblServiceCloud, "(default)")
        Me.lblServiceCloud.Visible = False
        '
        'lblServiceEnabled
        '
        Me.lblServiceEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblServiceEnabled.AutoSize = True
        Me.lblServiceEnabled.Location = New System.Drawing.Point(13, 238)
        Me.lblServiceEnabled.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblServiceEnabled.Name = "lblServiceEnabled"
        Me.lblServiceEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblServiceEnabled.Size = New System.Drawing.Size(173, 21)
        Me.lblServiceEnabled.TabIndex = 3
        Me.lblServiceEnabled.Text = "Service Backup Enabled"
        Me.C1ThemeController1.SetTheme(Me.lblServiceEnabled, "(default)")
        Me.lblServiceEnabled.Visible = False
        '
        'lblLegacyBackup
        '
        Me.lblLegacyBackup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLegacyBackup.Location = New System.Drawing.Point(52, 29)
        Me.lblLegacyBackup.Name = "lblLegacyBackup"
        Me.lblLegacyBackup.Size = New System.Drawing.Size(435, 77)
        Me.lblLegacyBackup.TabIndex = 2
        Me.lblLegacyBackup.Text = "This will perform a local 'Workstation Backup' maintained for one day only."
        Me.lblLegacyBackup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.lblLegacyBackup, "(default)")
        '
        'pnlLockout
        '
        Me.pnlLockout.Controls.Add(Me.lblLockoutTimer)
        Me.pnlLockout.Controls.Add(Me.picTime)
        Me.pnlLockout.Controls.Add(Me.lblLockoutInfo)
        Me.pnlLockout.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlLockout.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.pnlLockout.Location = New System.Drawing.Point(-2, 300)
        Me.pnlLockout.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlLockout.Name = "pnlLockout"
        Me.pnlLockout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlLockout.Size = New System.Drawing.Size(532, 274)
        Me.pnlLockout.TabIndex = 20
        Me.pnlLockout.TabStop = True
        Me.C1ThemeController1.SetTheme(Me.pnlLockout, "(default)")
        '
        'lblLockoutTimer
        '
        Me.lblLockoutTimer.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockoutTimer.Location = New System.Drawing.Point(54, 158)
        Me.lblLockoutTimer.Name = "lblLockoutTimer"
        Me.lblLockoutTimer.Size = New System.Drawing.Size(437, 27)
        Me.lblLockoutTimer.TabIndex = 19
        Me.lblLockoutTimer.Text = "Lockout in 45 seconds"
        Me.lblLockoutTimer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.lblLockoutTimer, "(default)")
        '
        'picTime
        '
        Me.picTime.Image = Global.MainMenu.My.Resources.Resources.Time_Machine_32
        Me.picTime.Location = New System.Drawing.Point(246, 56)
        Me.picTime.Name = "picTime"
        Me.picTime.Size = New System.Drawing.Size(50, 43)
        Me.picTime.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picTime.TabIndex = 18
        Me.picTime.TabStop = False
        '
        'lblLockoutInfo
        '
        Me.lblLockoutInfo.AutoSize = True
        Me.lblLockoutInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLockoutInfo.Location = New System.Drawing.Point(141, 113)
        Me.lblLockoutInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLockoutInfo.Name = "lblLockoutInfo"
        Me.lblLockoutInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockoutInfo.Size = New System.Drawing.Size(261, 21)
        Me.lblLockoutInfo.TabIndex = 16
        Me.lblLockoutInfo.Text = "Alerting users of impending lockout."
        Me.C1ThemeController1.SetTheme(Me.lblLockoutInfo, "(default)")
        '
        'bgwCheckProgress
        '
        Me.bgwCheckProgress.WorkerReportsProgress = True
        Me.bgwCheckProgress.WorkerSupportsCancellation = True
        '
        'CYBELIOBackupfrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 267)
        Me.Controls.Add(Me.pnlLockout)
        Me.Controls.Add(Me.btnBackup)
        Me.Controls.Add(Me.pbBackupProgress)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.lblServiceNoCloud)
        Me.Controls.Add(Me.lblServiceEnabled)
        Me.Controls.Add(Me.lblServiceCloud)
        Me.Controls.Add(Me.lblLegacyBackup)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CYBELIOBackupfrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup Database"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLockout.ResumeLayout(False)
        Me.pnlLockout.PerformLayout()
        CType(Me.picTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblProgress As System.Windows.Forms.Label
    Private WithEvents lblServiceNoCloud As System.Windows.Forms.Label
    Private WithEvents lblServiceCloud As System.Windows.Forms.Label
    Private WithEvents lblLegacyBackup As System.Windows.Forms.Label
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Public WithEvents bgwCheckProgress As System.ComponentModel.BackgroundWorker
    Private WithEvents pnlLockout As System.Windows.Forms.Panel
    Friend WithEvents lblLockoutTimer As System.Windows.Forms.Label
    Friend WithEvents picTime As System.Windows.Forms.PictureBox
    Private WithEvents lblLockoutInfo As System.Windows.Forms.Label
#End Region
End Class
