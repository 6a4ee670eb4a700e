Imports C1.Win.C1Themes
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Command

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SQLFrm
    Inherits System.Windows.Forms.Form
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SQLFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblTotalRecords = New System.Windows.Forms.Label()
        Me.dgvQuery = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSaveResultsToFile = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.flxTables = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.flxResults = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1RadialMenu1 = New C1.Win.C1Command.C1RadialMenu()
        Me.RadialMenuItem1 = New C1.Win.C1Command.RadialMenuItem()
        Me.RadialMenuItem2 = New C1.Win.C1Command.RadialMenuItem()
        Me.RadialMenuItem3 = New C1.Win.C1Command.RadialMenuItem()
        Me.RadialMenuItem4 = New C1.Win.C1Command.RadialMenuItem()
        Me.RadialMenuItem5 = New C1.Win.C1Command.RadialMenuItem()
        Me.c1SplitExecute = New C1.Win.C1Input.C1SplitButton()
        Me.ddScramble = New C1.Win.C1Input.DropDownItem()
        Me.ddCheckFrag = New C1.Win.C1Input.DropDownItem()
        Me.ddReindex = New C1.Win.C1Input.DropDownItem()
        Me.TRSDup = New C1.Win.C1Input.DropDownItem()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flxTables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.flxResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1SplitExecute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(890, 292)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(146, 30)
        Me.btnClear.TabIndex = 25
        Me.btnClear.Text = "&Clear"
        Me.C1ThemeController1.SetTheme(Me.btnClear, "(default)")
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(218, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1002, 254)
        Me.Panel1.TabIndex = 24
        Me.C1ThemeController1.SetTheme(Me.Panel1, "(default)")
        '
        'lblTotalRecords
        '
        Me.lblTotalRecords.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalRecords.AutoSize = True
        Me.lblTotalRecords.Location = New System.Drawing.Point(9, 637)
        Me.lblTotalRecords.Name = "lblTotalRecords"
        Me.lblTotalRecords.Size = New System.Drawing.Size(118, 21)
        Me.lblTotalRecords.TabIndex = 23
        Me.lblTotalRecords.Text = "Total Records: 0"
        Me.C1ThemeController1.SetTheme(Me.lblTotalRecords, "(default)")
        '
        'dgvQuery
        '
        Me.dgvQuery.AllowUserToResizeRows = False
        Me.dgvQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvQuery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvQuery.Location = New System.Drawing.Point(218, 331)
        Me.dgvQuery.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvQuery.Name = "dgvQuery"
        Me.dgvQuery.ReadOnly = True
        Me.dgvQuery.RowHeadersVisible = False
        Me.dgvQuery.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.dgvQuery.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.White
        Me.dgvQuery.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        Me.dgvQuery.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvQuery.Size = New System.Drawing.Size(1002, 301)
        Me.dgvQuery.TabIndex = 22
        Me.C1ThemeController1.SetTheme(Me.dgvQuery, "(default)")
        Me.dgvQuery.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(214, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 21)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "SQL Query:"
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        '
        'btnSaveResultsToFile
        '
        Me.btnSaveResultsToFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveResultsToFile.Location = New System.Drawing.Point(717, 291)
        Me.btnSaveResultsToFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSaveResultsToFile.Name = "btnSaveResultsToFile"
        Me.btnSaveResultsToFile.Size = New System.Drawing.Size(165, 30)
        Me.btnSaveResultsToFile.TabIndex = 21
        Me.btnSaveResultsToFile.Text = "Create Export(Tab)"
        Me.C1ThemeController1.SetTheme(Me.btnSaveResultsToFile, "(default)")
        Me.btnSaveResultsToFile.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(214, 305)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 21)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "&Results:"
        Me.C1ThemeController1.SetTheme(Me.Label5, "(default)")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 21)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Schema:"
        Me.C1ThemeController1.SetTheme(Me.Label2, "(default)")
        '
        'flxTables
        '
        Me.flxTables.AllowEditing = False
        Me.flxTables.ColumnInfo = resources.GetString("flxTables.ColumnInfo")
        Me.flxTables.Location = New System.Drawing.Point(8, 29)
        Me.flxTables.Name = "flxTables"
        Me.flxTables.Size = New System.Drawing.Size(206, 605)
        Me.flxTables.TabIndex = 27
        Me.C1ThemeController1.SetTheme(Me.flxTables, "(default)")
        '
        'flxResults
        '
        Me.flxResults.AllowEditing = False
        Me.flxResults.AllowFiltering = True
        Me.flxResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flxResults.AutoClipboard = True
        Me.flxResults.AutoResize = True
        Me.flxResults.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flxResults.ColumnContextMenuEnabled = True
        Me.flxResults.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me.flxResults.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.flxResults.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.flxResults.HoverMode = CType(2, C1.Win.C1FlexGrid.HoverMode)
        Me.flxResults.IconsStyle = CType(1, C1.Win.C1FlexGrid.IconsStyle)
        Me.flxResults.Location = New System.Drawing.Point(218, 330)
        Me.flxResults.Name = "flxResults"
        Me.flxResults.Rows.Count = 1
        Me.flxResults.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flxResults.ShowCellLabels = True
        Me.flxResults.Size = New System.Drawing.Size(1002, 302)
        Me.flxResults.TabIndex = 28
        Me.C1ThemeController1.SetTheme(Me.flxResults, "(default)")
        '
        'C1RadialMenu1
        '
        Me.C1RadialMenu1.Items.Add(Me.RadialMenuItem1)
        Me.C1RadialMenu1.Items.Add(Me.RadialMenuItem2)
        Me.C1RadialMenu1.Items.Add(Me.RadialMenuItem3)
        Me.C1RadialMenu1.Items.Add(Me.RadialMenuItem4)
        Me.C1RadialMenu1.Items.Add(Me.RadialMenuItem5)
        Me.C1ThemeController1.SetTheme(Me.C1RadialMenu1, "(default)")
        '
        'RadialMenuItem1
        '
        Me.RadialMenuItem1.Name = "RadialMenuItem1"
        '
        'RadialMenuItem2
        '
        Me.RadialMenuItem2.Name = "RadialMenuItem2"
        '
        'RadialMenuItem3
        '
        Me.RadialMenuItem3.Name = "RadialMenuItem3"
        '
        'RadialMenuItem4
        '
        Me.RadialMenuItem4.Name = "RadialMenuItem4"
        '
        'RadialMenuItem5
        '
        Me.RadialMenuItem5.Name = "RadialMenuItem5"
        '
        'c1SplitExecute
        '
        Me.c1SplitExecute.Items.Add(Me.ddScramble)
        Me.c1SplitExecute.Items.Add(Me.ddCheckFrag)
        Me.c1SplitExecute.Items.Add(Me.ddReindex)
        Me.c1SplitExecute.Items.Add(Me.TRSDup)
        Me.c1SplitExecute.Location = New System.Drawing.Point(1043, 292)
        Me.c1SplitExecute.Name = "c1SplitExecute"
        Me.c1SplitExecute.Size = New System.Drawing.Size(177, 30)
        Me.c1SplitExecute.TabIndex = 31
        Me.c1SplitExecute.Text = "Execute Query"
        Me.C1ThemeController1.SetTheme(Me.c1SplitExecute, "(default)")
        Me.c1SplitExecute.UseVisualStyleBackColor = True
        Me.c1SplitExecute.UseVisualStyleForeColor = True
        Me.c1SplitExecute.VisualStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.c1SplitExecute.VisualStyleBaseStyle = CType(5, C1.Win.C1Input.VisualStyle)
        '
        'ddScramble
        '
        Me.ddScramble.Text = "Scramble DB(Workshop)"
        '
        'ddCheckFrag
        '
        Me.ddCheckFrag.Text = "Fragmentation Check"
        '
        'ddReindex
        '
        Me.ddReindex.Text = "Reindex All"
        '
        'TRSDup
        '
        Me.TRSDup.Text = "TRS Duplicate Remove"
        '
        'SQLFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 660)
        Me.Controls.Add(Me.c1SplitExecute)
        Me.Controls.Add(Me.flxResults)
        Me.Controls.Add(Me.flxTables)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblTotalRecords)
        Me.Controls.Add(Me.dgvQuery)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSaveResultsToFile)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "SQLFrm"
        Me.Padding = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CYBELIO SQL Tool"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvQuery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flxTables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.flxResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1SplitExecute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Private WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents lblTotalRecords As System.Windows.Forms.Label
    Private WithEvents dgvQuery As System.Windows.Forms.DataGridView
    Private WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents btnSaveResultsToFile As System.Windows.Forms.Button
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents flxTables As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flxResults As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1RadialMenu1 As C1.Win.C1Command.C1RadialMenu
    Friend WithEvents RadialMenuItem1 As C1.Win.C1Command.RadialMenuItem
    Friend WithEvents RadialMenuItem2 As C1.Win.C1Command.RadialMenuItem
    Friend WithEvents RadialMenuItem3 As C1.Win.C1Command.RadialMenuItem
    Friend WithEvents RadialMenuItem4 As C1.Win.C1Command.RadialMenuItem
    Friend WithEvents RadialMenuItem5 As C1.Win.C1Command.RadialMenuItem
    Private WithEvents c1SplitExecute As C1.Win.C1Input.C1SplitButton
    Private WithEvents ddScramble As C1.Win.C1Input.DropDownItem
    Private WithEvents ddCheckFrag As C1.Win.C1Input.DropDownItem
    Private WithEvents ddReindex As C1.Win.C1Input.DropDownItem
    Friend WithEvents TRSDup As C1.Win.C1Input.DropDownItem
#End Region

End Class
