Imports CYBELIO.Trends.Data.TrendsGlobals

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class AboutFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(Disposing As Boolean)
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
    Public WithEvents lblContactUsPhone As System.Windows.Forms.Label
    Public WithEvents lblContactUsEmail As System.Windows.Forms.Label
    Public WithEvents lblLastUpdate As System.Windows.Forms.Label
    Public WithEvents lblLastUpdateLabel As System.Windows.Forms.Label
    Public WithEvents lblSharedPath As System.Windows.Forms.Label
    Public WithEvents lblSharedPathLabel As System.Windows.Forms.Label
    Public WithEvents lblOffsiteBackupLabel As System.Windows.Forms.Label
    Public WithEvents lblNightlyBackupLabel As System.Windows.Forms.Label
    Public WithEvents lblOffsiteBackup As System.Windows.Forms.Label
    Public WithEvents lblNightlyBackup As System.Windows.Forms.Label
    Public WithEvents lblSupportLabel As System.Windows.Forms.Label
    Public WithEvents lblSchoolID As System.Windows.Forms.Label
    Public WithEvents lblSchoolName As System.Windows.Forms.Label
    Public WithEvents lblLicensedToLabel As System.Windows.Forms.Label
    Public WithEvents lblVersion As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblContactUsPhone = New System.Windows.Forms.Label()
        Me.lblContactUsEmail = New System.Windows.Forms.Label()
        Me.lblLastUpdate = New System.Windows.Forms.Label()
        Me.lblLastUpdateLabel = New System.Windows.Forms.Label()
        Me.lblSharedPath = New System.Windows.Forms.Label()
        Me.lblSharedPathLabel = New System.Windows.Forms.Label()
        Me.lblOffsiteBackupLabel = New System.Windows.Forms.Label()
        Me.lblNightlyBackupLabel = New System.Windows.Forms.Label()
        Me.lblOffsiteBackup = New System.Windows.Forms.Label()
        Me.lblNightlyBackup = New System.Windows.Forms.Label()
        Me.lblSupportLabel = New System.Windows.Forms.Label()
        Me.lblSchoolID = New System.Windows.Forms.Label()
        Me.lblSchoolName = New System.Windows.Forms.Label()
        Me.lblLicensedToLabel = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.pnlShape = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(418, 372)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(147, 32)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "&Close"
        Me.C1ThemeController1.SetTheme(Me.btnClose, "(default)")
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblContactUsPhone
        '
        Me.lblContactUsPhone.AutoSize = True
        Me.lblContactUsPhone.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactUsPhone.Location = New System.Drawing.Point(57, 383)
        Me.lblContactUsPhone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblContactUsPhone.Name = "lblContactUsPhone"
        Me.lblContactUsPhone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactUsPhone.Size = New System.Drawing.Size(172, 21)
        Me.lblContactUsPhone.TabIndex = 17
        Me.lblContactUsPhone.Text = "Or call (800) 555-0199."
        Me.C1ThemeController1.SetTheme(Me.lblContactUsPhone, "(default)")
        '
        'lblContactUsEmail
        '
        Me.lblContactUsEmail.AutoSize = True
        Me.lblContactUsEmail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactUsEmail.Location = New System.Drawing.Point(57, 354)
        Me.lblContactUsEmail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblContactUsEmail.Name = "lblContactUsEmail"
        Me.lblContactUsEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactUsEmail.Size = New System.Drawing.Size(238, 21)
        Me.lblContactUsEmail.TabIndex = 16
        Me.lblContactUsEmail.Text = "Email us at support@helpdesk.example"
        Me.C1ThemeController1.SetTheme(Me.lblContactUsEmail, "(default)")
        '
        'lblLastUpdate
        '
        Me.lblLastUpdate.AutoSize = True
        Me.lblLastUpdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastUpdate.Location = New System.Drawing.Point(158, 195)
        Me.lblLastUpdate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastUpdate.Name = "lblLastUpdate"
        Me.lblLastUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastUpdate.Size = New System.Drawing.Size(92, 21)
        Me.lblLastUpdate.TabIndex = 15
        Me.lblLastUpdate.Text = "Last Update"
        Me.C1ThemeController1.SetTheme(Me.lblLastUpdate, "(default)")
        '
        'lblLastUpdateLabel
        '
        Me.lblLastUpdateLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastUpdateLabel.Location = New System.Drawing.Point(27, 195)
        Me.lblLastUpdateLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastUpdateLabel.Name = "lblLastUpdateLabel"
        Me.lblLastUpdateLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastUpdateLabel.Size = New System.Drawing.Size(122, 22)
        Me.lblLastUpdateLabel.TabIndex = 14
        Me.lblLastUpdateLabel.Text = "Last Update:"
        Me.lblLastUpdateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.lblLastUpdateLabel, "(default)")
        '
        'lblSharedPath
        '
        Me.lblSharedPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSharedPath.Location = New System.Drawing.Point(158, 228)
        Me.lblSharedPath.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSharedPath.Name = "lblSharedPath"
        Me.lblSharedPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSharedPath.Size = New System.Drawing.Size(402, 43)
        Me.lblSharedPath.TabIndex = 13
        Me.lblSharedPath.Text = "Shared Path UNC or Local Shared Path UNC or Local Shared Path UNC or Local Share" &
    "d Path UNC or Local "
        Me.C1ThemeController1.SetTheme(Me.lblSharedPath, "(default)")
        '
        'lblSharedPathLabel
        '
        Me.lblSharedPathLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSharedPathLabel.Location = New System.Drawing.Point(27, 228)
        Me.lblSharedPathLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSharedPathLabel.Name = "lblSharedPathLabel"
        Me.lblSharedPathLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSharedPathLabel.Size = New System.Drawing.Size(122, 22)
        Me.lblSharedPathLabel.TabIndex = 12
        Me.lblSharedPathLabel.Text = "Shared Path:"
        Me.lblSharedPathLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.lblSharedPathLabel, "(default)")
        '
        'lblOffsiteBackupLabel
        '
        Me.lblOffsiteBackupLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOffsiteBackupLabel.Location = New System.Drawing.Point(3, 159)
        Me.lblOffsiteBackupLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOffsiteBackupLabel.Name = "lblOffsiteBackupLabel"
        Me.lblOffsiteBackupLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOffsiteBackupLabel.Size = New System.Drawing.Size(147, 22)
        Me.lblOffsiteBackupLabel.TabIndex = 11
        Me.lblOffsiteBackupLabel.Text = "Offsite Backup:"
        Me.lblOffsiteBackupLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.lblOffsiteBackupLabel, "(default)")
        '
        'lblNightlyBackupLabel
        '
        Me.lblNightlyBackupLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNightlyBackupLabel.Location = New System.Drawing.Point(3, 123)
        Me.lblNightlyBackupLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNightlyBackupLabel.Name = "lblNightlyBackupLabel"
        Me.lblNightlyBackupLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNightlyBackupLabel.Size = New System.Drawing.Size(147, 22)
        Me.lblNightlyBackupLabel.TabIndex = 10
        Me.lblNightlyBackupLabel.Text = "Nightly Backup:"
        Me.lblNightlyBackupLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.lblNightlyBackupLabel, "(default)")
        '
        'lblOffsiteBackup
        '
        Me.lblOffsiteBackup.AutoSize = True
        Me.lblOffsiteBackup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOffsiteBackup.Location = New System.Drawing.Point(158, 159)
        Me.lblOffsiteBackup.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOffsiteBackup.Name = "lblOffsiteBackup"
        Me.lblOffsiteBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOffsiteBackup.Size = New System.Drawing.Size(168, 21)
        Me.lblOffsiteBackup.TabIndex = 9
        Me.lblOffsiteBackup.Text = "Jan 27, 2020 13:18 PM"
        Me.C1ThemeController1.SetTheme(Me.lblOffsiteBackup, "(default)")
        '
        'lblNightlyBackup
        '
        Me.lblNightlyBackup.AutoSize = True
        Me.lblNightlyBackup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNightlyBackup.Location = New System.Drawing.Point(158, 123)
        Me.lblNightlyBackup.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNightlyBackup.Name = "lblNightlyBackup"
        Me.lblNightlyBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNightlyBackup.Size = New System.Drawing.Size(168, 21)
        Me.lblNightlyBackup.TabIndex = 8
        Me.lblNightlyBackup.Text = "Jan 27, 2020 13:18 PM"
        Me.C1ThemeController1.SetTheme(Me.lblNightlyBackup, "(default)")
        '
        'lblSupportLabel
        '
        Me.lblSupportLabel.AutoSize = True
        Me.lblSupportLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSupportLabel.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSupportLabel.Location = New System.Drawing.Point(42, 317)
        Me.lblSupportLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSupportLabel.Name = "lblSupportLabel"
        Me.lblSupportLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSupportLabel.Size = New System.Drawing.Size(139, 27)
        Me.lblSupportLabel.TabIndex = 7
        Me.lblSupportLabel.Text = "Need Help?"
        Me.C1ThemeController1.SetTheme(Me.lblSupportLabel, "(default)")
        '
        'lblSchoolID
        '
        Me.lblSchoolID.AutoSize = True
        Me.lblSchoolID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSchoolID.Location = New System.Drawing.Point(171, 44)
        Me.lblSchoolID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolID.Name = "lblSchoolID"
        Me.lblSchoolID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSchoolID.Size = New System.Drawing.Size(79, 21)
        Me.lblSchoolID.TabIndex = 6
        Me.lblSchoolID.Text = "School ID:"
        Me.C1ThemeController1.SetTheme(Me.lblSchoolID, "(default)")
        '
        'lblSchoolName
        '
        Me.lblSchoolName.AutoSize = True
        Me.lblSchoolName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSchoolName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSchoolName.Location = New System.Drawing.Point(159, 17)
        Me.lblSchoolName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolName.Name = "lblSchoolName"
        Me.lblSchoolName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSchoolName.Size = New System.Drawing.Size(115, 19)
        Me.lblSchoolName.TabIndex = 4
        Me.lblSchoolName.Text = "School name:"
        Me.C1ThemeController1.SetTheme(Me.lblSchoolName, "(default)")
        '
        'lblLicensedToLabel
        '
        Me.lblLicensedToLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicensedToLabel.Location = New System.Drawing.Point(57, 14)
        Me.lblLicensedToLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicensedToLabel.Name = "lblLicensedToLabel"
        Me.lblLicensedToLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLicensedToLabel.Size = New System.Drawing.Size(93, 21)
        Me.lblLicensedToLabel.TabIndex = 2
        Me.lblLicensedToLabel.Text = "Licensed to:"
        Me.lblLicensedToLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.lblLicensedToLabel, "(default)")
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.Location = New System.Drawing.Point(172, 71)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.Size = New System.Drawing.Size(65, 21)
        Me.lblVersion.TabIndex = 3
        Me.lblVersion.Text = "Version:"
        Me.C1ThemeController1.SetTheme(Me.lblVersion, "(default)")
        '
        'pnlShape
        '
        Me.pnlShape.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlShape.Location = New System.Drawing.Point(-2, 285)
        Me.pnlShape.Name = "pnlShape"
        Me.pnlShape.Size = New System.Drawing.Size(578, 2)
        Me.pnlShape.TabIndex = 18
        Me.C1ThemeController1.SetTheme(Me.pnlShape, "(default)")
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(-57, 432)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(681, 18)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Some of the icons in this application have been provided by https://icons8.com."
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.Label8, "(default)")
        '
        'AboutFrm
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(576, 459)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.pnlShape)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblContactUsPhone)
        Me.Controls.Add(Me.lblContactUsEmail)
        Me.Controls.Add(Me.lblLastUpdate)
        Me.Controls.Add(Me.lblLastUpdateLabel)
        Me.Controls.Add(Me.lblSharedPath)
        Me.Controls.Add(Me.lblSharedPathLabel)
        Me.Controls.Add(Me.lblOffsiteBackupLabel)
        Me.Controls.Add(Me.lblNightlyBackupLabel)
        Me.Controls.Add(Me.lblOffsiteBackup)
        Me.Controls.Add(Me.lblNightlyBackup)
        Me.Controls.Add(Me.lblSupportLabel)
        Me.Controls.Add(Me.lblSchoolID)
        Me.Controls.Add(Me.lblSchoolName)
        Me.Controls.Add(Me.lblLicensedToLabel)
        Me.Controls.Add(Me.lblVersion)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(130, 115)
        Me.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " About Trends"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents pnlShape As Panel
    Friend WithEvents Label8 As Label
End Class
