<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SuperFrm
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
	Public WithEvents btnExit As System.Windows.Forms.Button
	Public WithEvents cboFund As System.Windows.Forms.ComboBox
	Public WithEvents chkIncludePayroll As System.Windows.Forms.CheckBox
	Public WithEvents chkIncludeAP As System.Windows.Forms.CheckBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cboBudgetYear As System.Windows.Forms.ComboBox
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SuperFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnExit = New System.Windows.Forms.Button()
        Me.cboFund = New System.Windows.Forms.ComboBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.chkIncludePayroll = New System.Windows.Forms.CheckBox()
        Me.chkIncludeAP = New System.Windows.Forms.CheckBox()
        Me.cboBudgetYear = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BarsPanel = New System.Windows.Forms.Panel()
        Me.RedProgress = New CYBELIO.Winforms.Controls.PrirodorSimpleProgressBar()
        Me.GreenProgress = New CYBELIO.Winforms.Controls.PrirodorSimpleProgressBar()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.Frame1.SuspendLayout()
        Me.BarsPanel.SuspendLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnExit.Location = New System.Drawing.Point(599, 253)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnExit.Size = New System.Drawing.Size(136, 27)
        Me.btnExit.TabIndex = 20
        Me.btnExit.Text = "E&xit"
        Me.C1ThemeController1.SetTheme(Me.btnExit, "(default)")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'cboFund
        '
        Me.cboFund.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFund.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFund.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboFund.Location = New System.Drawing.Point(396, 22)
        Me.cboFund.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboFund.Name = "cboFund"
        Me.cboFund.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFund.Size = New System.Drawing.Size(77, 29)
        Me.cboFund.TabIndex = 18
        Me.C1ThemeController1.SetTheme(Me.cboFund, "(default)")
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.chkIncludePayroll)
        Me.Frame1.Controls.Add(Me.chkIncludeAP)
        Me.Frame1.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Frame1.Location = New System.Drawing.Point(438, 62)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(297, 103)
        Me.Frame1.TabIndex = 14
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Display Options"
        Me.C1ThemeController1.SetTheme(Me.Frame1, "(default)")
        '
        'chkIncludePayroll
        '
        Me.chkIncludePayroll.AutoSize = True
        Me.chkIncludePayroll.Checked = True
        Me.chkIncludePayroll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayroll.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludePayroll.Location = New System.Drawing.Point(15, 64)
        Me.chkIncludePayroll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkIncludePayroll.Name = "chkIncludePayroll"
        Me.chkIncludePayroll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludePayroll.Size = New System.Drawing.Size(183, 25)
        Me.chkIncludePayroll.TabIndex = 16
        Me.chkIncludePayroll.Text = "Include Payroll Budget"
        Me.C1ThemeController1.SetTheme(Me.chkIncludePayroll, "(default)")
        Me.chkIncludePayroll.UseVisualStyleBackColor = False
        '
        'chkIncludeAP
        '
        Me.chkIncludeAP.AutoSize = True
        Me.chkIncludeAP.Checked = True
        Me.chkIncludeAP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludeAP.Location = New System.Drawing.Point(15, 27)
        Me.chkIncludeAP.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkIncludeAP.Name = "chkIncludeAP"
        Me.chkIncludeAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludeAP.Size = New System.Drawing.Size(256, 25)
        Me.chkIncludeAP.TabIndex = 15
        Me.chkIncludeAP.Text = "Include Accounts Payable Budget"
        Me.C1ThemeController1.SetTheme(Me.chkIncludeAP, "(default)")
        Me.chkIncludeAP.UseVisualStyleBackColor = False
        '
        'cboBudgetYear
        '
        Me.cboBudgetYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboBudgetYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBudgetYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboBudgetYear.Location = New System.Drawing.Point(235, 22)
        Me.cboBudgetYear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboBudgetYear.Name = "cboBudgetYear"
        Me.cboBudgetYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboBudgetYear.Size = New System.Drawing.Size(97, 29)
        Me.cboBudgetYear.TabIndex = 5
        Me.C1ThemeController1.SetTheme(Me.cboBudgetYear, "(default)")
        '
        'Label12
        '
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Location = New System.Drawing.Point(340, 26)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(48, 20)
        Me.Label12.TabIndex = 19
        Me.Label12.Text = "Fund:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label12, "(default)")
        '
        'Label2
        '
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Location = New System.Drawing.Point(9, 26)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(218, 28)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Fiscal Year:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label2, "(default)")
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Location = New System.Drawing.Point(235, 247)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(152, 28)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "0.00"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label11, "(default)")
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Location = New System.Drawing.Point(235, 203)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(152, 28)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "0.00"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label10, "(default)")
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Location = New System.Drawing.Point(235, 157)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(152, 28)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "0.00"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label9, "(default)")
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Location = New System.Drawing.Point(235, 112)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(152, 28)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "0.00"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label8, "(default)")
        '
        'Label7
        '
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Location = New System.Drawing.Point(9, 159)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(218, 28)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Total Pending Encumbered:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label7, "(default)")
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Location = New System.Drawing.Point(235, 68)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(152, 28)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "0.00"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label6, "(default)")
        '
        'Label5
        '
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Location = New System.Drawing.Point(9, 113)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(218, 28)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Total Requisitions:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label5, "(default)")
        '
        'Label4
        '
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Location = New System.Drawing.Point(9, 245)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(218, 28)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Balance:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label4, "(default)")
        '
        'Label3
        '
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Location = New System.Drawing.Point(9, 204)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(218, 28)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Total Issued Warrants:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label3, "(default)")
        '
        'Label1
        '
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Location = New System.Drawing.Point(9, 69)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(218, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Total Budgeted:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        '
        'BarsPanel
        '
        Me.BarsPanel.Controls.Add(Me.RedProgress)
        Me.BarsPanel.Controls.Add(Me.GreenProgress)
        Me.BarsPanel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.BarsPanel.Location = New System.Drawing.Point(396, 68)
        Me.BarsPanel.Name = "BarsPanel"
        Me.BarsPanel.Size = New System.Drawing.Size(14, 164)
        Me.BarsPanel.TabIndex = 22
        Me.C1ThemeController1.SetTheme(Me.BarsPanel, "(default)")
        '
        'RedProgress
        '
        Me.RedProgress.BackColor = System.Drawing.Color.Maroon
        Me.RedProgress.FloodColor = System.Drawing.Color.Red
        Me.RedProgress.FloodPercent = CType(0S, Short)
        Me.RedProgress.Location = New System.Drawing.Point(0, 82)
        Me.RedProgress.Margin = New System.Windows.Forms.Padding(6, 7, 6, 7)
        Me.RedProgress.Maximum = CType(100, Long)
        Me.RedProgress.Name = "RedProgress"
        Me.RedProgress.Size = New System.Drawing.Size(15, 80)
        Me.RedProgress.StartPosition = CYBELIO.Winforms.Controls.PrirodorSimpleProgressBar.LayoutPosition.Bottom
        Me.RedProgress.TabIndex = 23
        Me.RedProgress.Value = CType(50, Long)
        '
        'GreenProgress
        '
        Me.GreenProgress.BackColor = System.Drawing.Color.Green
        Me.GreenProgress.FloodColor = System.Drawing.Color.Lime
        Me.GreenProgress.FloodPercent = CType(0S, Short)
        Me.GreenProgress.Location = New System.Drawing.Point(0, 0)
        Me.GreenProgress.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GreenProgress.Maximum = CType(100, Long)
        Me.GreenProgress.Name = "GreenProgress"
        Me.GreenProgress.Size = New System.Drawing.Size(15, 80)
        Me.GreenProgress.StartPosition = CYBELIO.Winforms.Controls.PrirodorSimpleProgressBar.LayoutPosition.Bottom
        Me.GreenProgress.TabIndex = 23
        Me.GreenProgress.Value = CType(50, Long)
        '
        'C1ThemeController1
        '
        '
        'SuperFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(748, 294)
        Me.Controls.Add(Me.BarsPanel)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.cboFund)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cboBudgetYear)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SuperFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Superintendents Screen"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.BarsPanel.ResumeLayout(False)
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarsPanel As Panel
    Friend WithEvents GreenProgress As CYBELIO.Winforms.Controls.PrirodorSimpleProgressBar
    Friend WithEvents RedProgress As CYBELIO.Winforms.Controls.PrirodorSimpleProgressBar
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
#End Region
End Class
