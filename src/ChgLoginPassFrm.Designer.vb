<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChgLoginPassFrm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents btnOkCurrent As System.Windows.Forms.Button
    Public WithEvents txtCurrentPassword As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents btnSaveNew As System.Windows.Forms.Button
    Public WithEvents txtNewPassword2 As System.Windows.Forms.TextBox
    Public WithEvents txtUsername As System.Windows.Forms.TextBox
    Public WithEvents txtNewPassword As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChgLoginPassFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.btnOkCurrent = New System.Windows.Forms.Button()
        Me.txtCurrentPassword = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnSaveNew = New System.Windows.Forms.Button()
        Me.txtNewPassword2 = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtNewPassword = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CurrentPassPanel = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.NewCredsPanel = New System.Windows.Forms.Panel()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.CurrentPassPanel.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NewCredsPanel.SuspendLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOkCurrent
        '
        Me.btnOkCurrent.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOkCurrent.Enabled = False
        Me.btnOkCurrent.Location = New System.Drawing.Point(52, 188)
        Me.btnOkCurrent.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOkCurrent.Name = "btnOkCurrent"
        Me.btnOkCurrent.Size = New System.Drawing.Size(186, 38)
        Me.btnOkCurrent.TabIndex = 1
        Me.btnOkCurrent.Text = "&OK"
        Me.C1ThemeController1.SetTheme(Me.btnOkCurrent, "(default)")
        Me.btnOkCurrent.UseVisualStyleBackColor = True
        '
        'txtCurrentPassword
        '
        Me.txtCurrentPassword.AcceptsReturn = True
        Me.txtCurrentPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCurrentPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCurrentPassword.Location = New System.Drawing.Point(27, 139)
        Me.txtCurrentPassword.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtCurrentPassword.MaxLength = 0
        Me.txtCurrentPassword.Name = "txtCurrentPassword"
        Me.txtCurrentPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCurrentPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCurrentPassword.Size = New System.Drawing.Size(250, 29)
        Me.txtCurrentPassword.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.txtCurrentPassword, "(default)")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Location = New System.Drawing.Point(23, 113)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(174, 21)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Enter current password:"
        Me.C1ThemeController1.SetTheme(Me.Label5, "(default)")
        '
        'btnSaveNew
        '
        Me.btnSaveNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSaveNew.Enabled = False
        Me.btnSaveNew.Location = New System.Drawing.Point(65, 236)
        Me.btnSaveNew.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSaveNew.Name = "btnSaveNew"
        Me.btnSaveNew.Size = New System.Drawing.Size(186, 38)
        Me.btnSaveNew.TabIndex = 6
        Me.btnSaveNew.Text = "&Save"
        Me.C1ThemeController1.SetTheme(Me.btnSaveNew, "(default)")
        Me.btnSaveNew.UseVisualStyleBackColor = True
        '
        'txtNewPassword2
        '
        Me.txtNewPassword2.AcceptsReturn = True
        Me.txtNewPassword2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewPassword2.Enabled = False
        Me.txtNewPassword2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtNewPassword2.Location = New System.Drawing.Point(4, 197)
        Me.txtNewPassword2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtNewPassword2.MaxLength = 20
        Me.txtNewPassword2.Name = "txtNewPassword2"
        Me.txtNewPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewPassword2.Size = New System.Drawing.Size(287, 29)
        Me.txtNewPassword2.TabIndex = 5
        Me.C1ThemeController1.SetTheme(Me.txtNewPassword2, "(default)")
        '
        'txtUsername
        '
        Me.txtUsername.AcceptsReturn = True
        Me.txtUsername.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUsername.Enabled = False
        Me.txtUsername.Location = New System.Drawing.Point(4, 60)
        Me.txtUsername.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUsername.MaxLength = 20
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.ReadOnly = True
        Me.txtUsername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUsername.Size = New System.Drawing.Size(287, 29)
        Me.txtUsername.TabIndex = 3
        Me.C1ThemeController1.SetTheme(Me.txtUsername, "(default)")
        '
        'txtNewPassword
        '
        Me.txtNewPassword.AcceptsReturn = True
        Me.txtNewPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewPassword.Enabled = False
        Me.txtNewPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtNewPassword.Location = New System.Drawing.Point(4, 127)
        Me.txtNewPassword.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtNewPassword.MaxLength = 20
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewPassword.Size = New System.Drawing.Size(287, 29)
        Me.txtNewPassword.TabIndex = 4
        Me.C1ThemeController1.SetTheme(Me.txtNewPassword, "(default)")
        '
        'Label3
        '
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Location = New System.Drawing.Point(4, 173)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(197, 20)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Verify New Password:"
        Me.C1ThemeController1.SetTheme(Me.Label3, "(default)")
        '
        'Label1
        '
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Location = New System.Drawing.Point(1, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(290, 49)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Trends Login Name can only be changed by the system administrator"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        '
        'Label2
        '
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Location = New System.Drawing.Point(4, 102)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(141, 20)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "New Password:"
        Me.C1ThemeController1.SetTheme(Me.Label2, "(default)")
        '
        'CurrentPassPanel
        '
        Me.CurrentPassPanel.Controls.Add(Me.PictureBox2)
        Me.CurrentPassPanel.Controls.Add(Me.btnOkCurrent)
        Me.CurrentPassPanel.Controls.Add(Me.txtCurrentPassword)
        Me.CurrentPassPanel.Controls.Add(Me.Label5)
        Me.CurrentPassPanel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.CurrentPassPanel.Location = New System.Drawing.Point(12, 14)
        Me.CurrentPassPanel.Name = "CurrentPassPanel"
        Me.CurrentPassPanel.Size = New System.Drawing.Size(304, 286)
        Me.CurrentPassPanel.TabIndex = 14
        Me.C1ThemeController1.SetTheme(Me.CurrentPassPanel, "(default)")
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox2.Image = Global.MainMenu.My.Resources.Resources.Lock_32
        Me.PictureBox2.Location = New System.Drawing.Point(126, 40)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 17
        Me.PictureBox2.TabStop = False
        '
        'NewCredsPanel
        '
        Me.NewCredsPanel.Controls.Add(Me.Label1)
        Me.NewCredsPanel.Controls.Add(Me.Label2)
        Me.NewCredsPanel.Controls.Add(Me.btnSaveNew)
        Me.NewCredsPanel.Controls.Add(Me.Label3)
        Me.NewCredsPanel.Controls.Add(Me.txtNewPassword)
        Me.NewCredsPanel.Controls.Add(Me.txtNewPassword2)
        Me.NewCredsPanel.Controls.Add(Me.txtUsername)
        Me.NewCredsPanel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.NewCredsPanel.Location = New System.Drawing.Point(331, 16)
        Me.NewCredsPanel.Name = "NewCredsPanel"
        Me.NewCredsPanel.Size = New System.Drawing.Size(304, 286)
        Me.NewCredsPanel.TabIndex = 15
        Me.C1ThemeController1.SetTheme(Me.NewCredsPanel, "(default)")
        '
        'ChgLoginPassFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(322, 314)
        Me.Controls.Add(Me.CurrentPassPanel)
        Me.Controls.Add(Me.NewCredsPanel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChgLoginPassFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Login Password"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.CurrentPassPanel.ResumeLayout(False)
        Me.CurrentPassPanel.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NewCredsPanel.ResumeLayout(False)
        Me.NewCredsPanel.PerformLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CurrentPassPanel As Panel
    Friend WithEvents NewCredsPanel As Panel
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Public WithEvents PictureBox2 As PictureBox
#End Region
End Class
