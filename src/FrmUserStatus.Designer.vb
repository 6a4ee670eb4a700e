<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUserStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUserStatus))
        Me.btnLogOff = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.dgUserStatus = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnCleanStat = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        CType(Me.dgUserStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnLogOff
        '
        Me.btnLogOff.Enabled = False
        Me.btnLogOff.Location = New System.Drawing.Point(12, 404)
        Me.btnLogOff.Name = "btnLogOff"
        Me.btnLogOff.Size = New System.Drawing.Size(141, 30)
        Me.btnLogOff.TabIndex = 1
        Me.btnLogOff.Text = "Log off User"
        Me.C1ThemeController1.SetTheme(Me.btnLogOff, "(default)")
        Me.ToolTip1.SetToolTip(Me.btnLogOff, "Send request to users trends client to logoff if they are logged in.")
        Me.btnLogOff.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(486, 404)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(141, 30)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Exit"
        Me.C1ThemeController1.SetTheme(Me.btnExit, "(default)")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(339, 404)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(141, 30)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "Refresh List"
        Me.C1ThemeController1.SetTheme(Me.btnRefresh, "(default)")
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 378)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(616, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 4
        '
        'dgUserStatus
        '
        Me.dgUserStatus.AutoResize = True
        Me.dgUserStatus.ColumnInfo = "10,1,0,0,0,-1,Columns:0{Style:""DataType:System.Boolean;TextAlign:LeftCenter;Imag" &
    "eAlign:CenterCenter;"";}" & vbTab & "1{AllowEditing:False;}" & vbTab & "2{AllowEditing:False;}" & vbTab & "3{AllowEditi" &
    "ng:False;}" & vbTab & "4{AllowEditing:False;}" & vbTab
        Me.dgUserStatus.Location = New System.Drawing.Point(12, 3)
        Me.dgUserStatus.Name = "dgUserStatus"
        Me.dgUserStatus.Rows.Count = 1
        Me.dgUserStatus.Rows.DefaultSize = 25
        Me.dgUserStatus.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.dgUserStatus.Size = New System.Drawing.Size(616, 378)
        Me.dgUserStatus.TabIndex = 21
        Me.C1ThemeController1.SetTheme(Me.dgUserStatus, "(default)")
        Me.dgUserStatus.Tree.LineColor = System.Drawing.Color.FromArgb(CType(CType(86, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'btnCleanStat
        '
        Me.btnCleanStat.Enabled = False
        Me.btnCleanStat.Location = New System.Drawing.Point(159, 404)
        Me.btnCleanStat.Name = "btnCleanStat"
        Me.btnCleanStat.Size = New System.Drawing.Size(141, 30)
        Me.btnCleanStat.TabIndex = 22
        Me.btnCleanStat.Text = "Clean old records"
        Me.C1ThemeController1.SetTheme(Me.btnCleanStat, "(default)")
        Me.ToolTip1.SetToolTip(Me.btnCleanStat, "Cleans any user login records older than a day.")
        Me.btnCleanStat.UseVisualStyleBackColor = True
        '
        'FrmUserStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 443)
        Me.Controls.Add(Me.btnCleanStat)
        Me.Controls.Add(Me.dgUserStatus)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnLogOff)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmUserStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Users active in system"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        CType(Me.dgUserStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnLogOff As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents dgUserStatus As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnCleanStat As Button
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents ToolTip1 As ToolTip
End Class
