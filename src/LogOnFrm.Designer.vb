Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogOnFrm
    Inherits System.Windows.Forms.Form
#Region "Windows_Form_Designer_generated_code "
	'Form overrides dispose to clean up the component list.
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
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents lblAuth As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogOnFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblAuth = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.btnSendSMSVerification = New System.Windows.Forms.Button()
        Me.lblSMSInfo = New System.Windows.Forms.Label()
        Me.lbltimer = New System.Windows.Forms.Label()
        Me.txtC1Username = New C1.Win.C1Input.C1TextBox()
        Me.btnC1Login = New C1.Win.C1Input.C1Button()
        Me.txtC1Password = New C1.Win.C1Input.C1TextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.loginTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pbTOTPSecure = New System.Windows.Forms.PictureBox()
        Me.smsButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.C1PictureBox1 = New C1.Win.C1Input.C1PictureBox()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtC1Username, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnC1Login, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtC1Password, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTOTPSecure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.Location = New System.Drawing.Point(17, 467)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Text1.MaxLength = 0
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Text1.Size = New System.Drawing.Size(127, 59)
        Me.Text1.TabIndex = 8
        Me.C1ThemeController1.SetTheme(Me.Text1, "(default)")
        Me.Text1.Visible = False
        '
        'btnSettings
        '
        Me.btnSettings.BackColor = System.Drawing.Color.Transparent
        Me.btnSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSettings.FlatAppearance.BorderSize = 0
        Me.btnSettings.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnSettings.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSettings.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSettings.Location = New System.Drawing.Point(12, 288)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSettings.Size = New System.Drawing.Size(75, 31)
        Me.btnSettings.TabIndex = 6
        Me.btnSettings.Text = "Settings"
        Me.btnSettings.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnSettings.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Location = New System.Drawing.Point(151, 467)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(122, 38)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.C1ThemeController1.SetTheme(Me.btnCancel, "(default)")
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lblAuth
        '
        Me.lblAuth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuth.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuth.Location = New System.Drawing.Point(13, 233)
        Me.lblAuth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAuth.Name = "lblAuth"
        Me.lblAuth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuth.Size = New System.Drawing.Size(210, 19)
        Me.lblAuth.TabIndex = 5
        Me.lblAuth.Text = "Password:"
        Me.C1ThemeController1.SetTheme(Me.lblAuth, "(default)")
        '
        'Label1
        '
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 174)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(166, 19)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Username:"
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        '
        'lblCaption
        '
        Me.lblCaption.Font = New System.Drawing.Font("Times New Roman", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(0, 111)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(298, 30)
        Me.lblCaption.TabIndex = 15
        Me.lblCaption.Text = "Trends Login"
        Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.C1ThemeController1.SetTheme(Me.lblCaption, "(default)")
        '
        'btnSendSMSVerification
        '
        Me.btnSendSMSVerification.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendSMSVerification.Image = CType(resources.GetObject("btnSendSMSVerification.Image"), System.Drawing.Image)
        Me.btnSendSMSVerification.Location = New System.Drawing.Point(243, 230)
        Me.btnSendSMSVerification.Name = "btnSendSMSVerification"
        Me.btnSendSMSVerification.Size = New System.Drawing.Size(32, 23)
        Me.btnSendSMSVerification.TabIndex = 17
        Me.C1ThemeController1.SetTheme(Me.btnSendSMSVerification, "(default)")
        Me.btnSendSMSVerification.UseVisualStyleBackColor = True
        Me.btnSendSMSVerification.Visible = False
        '
        'lblSMSInfo
        '
        Me.lblSMSInfo.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSMSInfo.Location = New System.Drawing.Point(113, 233)
        Me.lblSMSInfo.Name = "lblSMSInfo"
        Me.lblSMSInfo.Size = New System.Drawing.Size(124, 20)
        Me.lblSMSInfo.TabIndex = 18
        Me.lblSMSInfo.Text = "Send Code:"
        Me.lblSMSInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.C1ThemeController1.SetTheme(Me.lblSMSInfo, "(default)")
        Me.lblSMSInfo.Visible = False
        '
        'lbltimer
        '
        Me.lbltimer.Font = New System.Drawing.Font("Segoe UI Semilight", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltimer.Location = New System.Drawing.Point(274, 229)
        Me.lbltimer.Name = "lbltimer"
        Me.lbltimer.Size = New System.Drawing.Size(24, 23)
        Me.lbltimer.TabIndex = 20
        Me.lbltimer.Text = "60"
        Me.lbltimer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.C1ThemeController1.SetTheme(Me.lbltimer, "(default)")
        Me.lbltimer.Visible = False
        '
        'txtC1Username
        '
        Me.txtC1Username.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtC1Username.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtC1Username.FloatingPlaceHolderEnabled = True
        Me.txtC1Username.Location = New System.Drawing.Point(17, 196)
        Me.txtC1Username.MaxLength = 20
        Me.txtC1Username.Name = "txtC1Username"
        Me.txtC1Username.Placeholder = "Please Enter your username"
        Me.txtC1Username.Size = New System.Drawing.Size(258, 27)
        Me.txtC1Username.TabIndex = 22
        Me.txtC1Username.Tag = Nothing
        Me.C1ThemeController1.SetTheme(Me.txtC1Username, "(default)")
        Me.txtC1Username.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.UXTheme
        '
        'btnC1Login
        '
        Me.btnC1Login.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnC1Login.Location = New System.Drawing.Point(17, 335)
        Me.btnC1Login.Name = "btnC1Login"
        Me.btnC1Login.Size = New System.Drawing.Size(258, 38)
        Me.btnC1Login.TabIndex = 21
        Me.btnC1Login.Text = "&Login"
        Me.C1ThemeController1.SetTheme(Me.btnC1Login, "(default)")
        Me.btnC1Login.UseVisualStyleBackColor = True
        Me.btnC1Login.UseVisualStyleForeColor = True
        Me.btnC1Login.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Black
        Me.btnC1Login.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.UXTheme
        '
        'txtC1Password
        '
        Me.txtC1Password.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtC1Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtC1Password.FloatingPlaceHolderEnabled = True
        Me.txtC1Password.Location = New System.Drawing.Point(17, 255)
        Me.txtC1Password.MaxLength = 20
        Me.txtC1Password.Name = "txtC1Password"
        Me.txtC1Password.Placeholder = "Please Enter your login key"
        Me.txtC1Password.Size = New System.Drawing.Size(258, 27)
        Me.txtC1Password.TabIndex = 23
        Me.txtC1Password.Tag = Nothing
        Me.C1ThemeController1.SetTheme(Me.txtC1Password, "(default)")
        Me.txtC1Password.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.UXTheme
        '
        'btnExit
        '
        Me.btnExit.FlatAppearance.BorderSize = 0
        Me.btnExit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.Location = New System.Drawing.Point(277, 1)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(19, 21)
        Me.btnExit.TabIndex = 16
        Me.btnExit.TabStop = False
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'loginTimer
        '
        Me.loginTimer.Enabled = True
        Me.loginTimer.Interval = 250
        '
        'pbTOTPSecure
        '
        Me.pbTOTPSecure.Image = CType(resources.GetObject("pbTOTPSecure.Image"), System.Drawing.Image)
        Me.pbTOTPSecure.Location = New System.Drawing.Point(17, 235)
        Me.pbTOTPSecure.Name = "pbTOTPSecure"
        Me.pbTOTPSecure.Size = New System.Drawing.Size(19, 18)
        Me.pbTOTPSecure.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbTOTPSecure.TabIndex = 19
        Me.pbTOTPSecure.TabStop = False
        Me.pbTOTPSecure.Visible = False
        '
        'smsButtonTimer
        '
        Me.smsButtonTimer.Interval = 1000
        '
        'C1PictureBox1
        '
        Me.C1PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.C1PictureBox1.Image = CType(resources.GetObject("C1PictureBox1.Image"), System.Drawing.Image)
        Me.C1PictureBox1.ImageLocation = ""
        Me.C1PictureBox1.Location = New System.Drawing.Point(0, 12)
        Me.C1PictureBox1.Name = "C1PictureBox1"
        Me.C1PictureBox1.Size = New System.Drawing.Size(298, 96)
        Me.C1PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.C1PictureBox1.TabIndex = 24
        Me.C1PictureBox1.TabStop = False
        Me.C1PictureBox1.WaitOnLoad = True
        '
        'LogOnFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(297, 395)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.C1PictureBox1)
        Me.Controls.Add(Me.txtC1Username)
        Me.Controls.Add(Me.txtC1Password)
        Me.Controls.Add(Me.btnC1Login)
        Me.Controls.Add(Me.lbltimer)
        Me.Controls.Add(Me.pbTOTPSecure)
        Me.Controls.Add(Me.btnSendSMSVerification)
        Me.Controls.Add(Me.lblSMSInfo)
        Me.Controls.Add(Me.lblAuth)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(29, 123)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LogOnFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trends Login"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.TopMost = True
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtC1Username, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnC1Login, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtC1Password, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTOTPSecure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    Public WithEvents btnSettings As System.Windows.Forms.Button
	Public WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblCaption As Label
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents btnExit As Button
    Friend WithEvents loginTimer As Timer
    Friend WithEvents btnSendSMSVerification As Button
    Friend WithEvents lblSMSInfo As Label
    Friend WithEvents pbTOTPSecure As PictureBox
    Friend WithEvents lbltimer As Label
    Friend WithEvents smsButtonTimer As Timer
    Friend WithEvents btnC1Login As C1.Win.C1Input.C1Button
    Friend WithEvents txtC1Username As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtC1Password As C1.Win.C1Input.C1TextBox
    Friend WithEvents C1PictureBox1 As C1.Win.C1Input.C1PictureBox

    Private CancelSW As Boolean
    Private _dataAccess As IDataAccess
    Private ReadOnly businessLogic As IBusinessLogic
    Private logger As Serilog.ILogger
End Class
