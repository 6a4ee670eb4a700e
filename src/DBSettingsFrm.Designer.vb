<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBSettingsFrm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents txtServerName As System.Windows.Forms.TextBox
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents lblNote As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DBSettingsFrm))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtServerName = New System.Windows.Forms.TextBox()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.lblNote = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
		CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txtServerName
		'
		Me.txtServerName.AcceptsReturn = True
		Me.txtServerName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtServerName.Location = New System.Drawing.Point(71, 64)
		Me.txtServerName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.txtServerName.MaxLength = 0
		Me.txtServerName.Name = "txtServerName"
		Me.txtServerName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtServerName.Size = New System.Drawing.Size(316, 29)
		Me.txtServerName.TabIndex = 0
		Me.C1ThemeController1.SetTheme(Me.txtServerName, "(default)")
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnOK.Location = New System.Drawing.Point(234, 103)
		Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnOK.Size = New System.Drawing.Size(153, 28)
		Me.btnOK.TabIndex = 3
		Me.btnOK.Text = "&OK"
		Me.C1ThemeController1.SetTheme(Me.btnOK, "(default)")
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.Location = New System.Drawing.Point(71, 103)
		Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnCancel.Size = New System.Drawing.Size(155, 28)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "&Cancel"
		Me.C1ThemeController1.SetTheme(Me.btnCancel, "(default)")
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'lblNote
		'
		Me.lblNote.BackColor = System.Drawing.Color.Transparent
		Me.lblNote.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNote.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblNote.Font = New System.Drawing.Font("Segoe UI Semibold", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNote.ForeColor = System.Drawing.SystemColors.GrayText
		Me.lblNote.Location = New System.Drawing.Point(0, 0)
		Me.lblNote.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblNote.Name = "lblNote"
		Me.lblNote.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
		Me.lblNote.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNote.Size = New System.Drawing.Size(465, 24)
		Me.lblNote.TabIndex = 7
		Me.lblNote.Text = "Note: Changing these settings may result in trends not working."
		Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.GrayText
		Me.Label3.Location = New System.Drawing.Point(13, 146)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(149, 21)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "Current Server Path:"
		Me.C1ThemeController1.SetTheme(Me.Label3, "(default)")
		'
		'Label2
		'
		Me.Label2.AutoEllipsis = True
		Me.Label2.AutoSize = True
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.GrayText
		Me.Label2.Location = New System.Drawing.Point(13, 167)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(84, 21)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Not Found"
		Me.C1ThemeController1.SetTheme(Me.Label2, "(default)")
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.GrayText
		Me.Label1.Location = New System.Drawing.Point(67, 38)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(159, 21)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Database Host Name:"
		Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
		'
		'DBSettingsFrm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.ClientSize = New System.Drawing.Size(465, 199)
		Me.Controls.Add(Me.txtServerName)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.lblNote)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DBSettingsFrm"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Tag = "99"
		Me.Text = "Database Settings"
		Me.C1ThemeController1.SetTheme(Me, "(default)")
		CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
#End Region
End Class
