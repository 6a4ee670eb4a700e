Partial Class MainMenuFrm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenuFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.NotificationCTXMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPendRev = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPendAppr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReqRej = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReqAppr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuArchiveNotify = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMsgStr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMsg = New System.Windows.Forms.ToolStripMenuItem()
        Me.timerLockout = New System.Windows.Forms.Timer(Me.components)
        Me.timerNotify = New System.Windows.Forms.Timer(Me.components)
        Me.Com1Open = New System.Windows.Forms.OpenFileDialog()
        Me.timerMisc = New System.Windows.Forms.Timer(Me.components)
        Me.Picture1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbrToolbar = New System.Windows.Forms.ToolStrip()
        Me._tbrToolbar_Button1 = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ApplicationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccountsPayableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChecksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BottomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenModulesFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnNotificationButton = New System.Windows.Forms.Button()
        Me.btnScrollLeft = New System.Windows.Forms.Button()
        Me.btnScrollRight = New System.Windows.Forms.Button()
        Me.OpenModulesFlpContainer = New System.Windows.Forms.Panel()
        Me.btnMain = New System.Windows.Forms.Button()
        Me.HideOrFadeContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuItemAutoHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemAutoFade = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxCYBELIO = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.tsTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.cboUsers = New System.Windows.Forms.ToolStripComboBox()
        Me.ctxLoginCYBELIO = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrHideOrFadeBar = New System.Windows.Forms.Timer(Me.components)
        Me.timerNotificationFlash = New System.Windows.Forms.Timer(Me.components)
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.NotificationCTXMnu.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.tbrToolbar.SuspendLayout()
        Me.MainContextMenuStrip.SuspendLayout()
        Me.OpenModulesFlpContainer.SuspendLayout()
        Me.HideOrFadeContextMenu.SuspendLayout()
        Me.ctxCYBELIO.SuspendLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotificationCTXMnu
        '
        Me.NotificationCTXMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPendRev, Me.mnuPendAppr, Me.mnuReqRej, Me.mnuReqAppr, Me.mnuArchiveNotify})
        Me.NotificationCTXMnu.Name = "SystemContextMenuStrip"
        Me.NotificationCTXMnu.Size = New System.Drawing.Size(375, 114)
        Me.C1ThemeController1.SetTheme(Me.NotificationCTXMnu, "(default)")
        '
        'mnuPendRev
        '
        Me.mnuPendRev.BackColor = System.Drawing.Color.Transparent
        Me.mnuPendRev.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuPendRev.Image = CType(resources.GetObject("mnuPendRev.Image"), System.Drawing.Image)
        Me.mnuPendRev.Name = "mnuPendRev"
        Me.mnuPendRev.Size = New System.Drawing.Size(374, 22)
        Me.mnuPendRev.Text = "You have requisition(s) pending review."
        Me.mnuPendRev.Visible = False
        '
        'mnuPendAppr
        '
        Me.mnuPendAppr.BackColor = System.Drawing.Color.Transparent
        Me.mnuPendAppr.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuPendAppr.Image = CType(resources.GetObject("mnuPendAppr.Image"), System.Drawing.Image)
        Me.mnuPendAppr.Name = "mnuPendAppr"
        Me.mnuPendAppr.Size = New System.Drawing.Size(374, 22)
        Me.mnuPendAppr.Text = "You have requisition(s) pending approval."
        Me.mnuPendAppr.Visible = False
        '
        'mnuReqRej
        '
        Me.mnuReqRej.BackColor = System.Drawing.Color.Transparent
        Me.mnuReqRej.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold)
        Me.mnuReqRej.Image = CType(resources.GetObject("mnuReqRej.Image"), System.Drawing.Image)
        Me.mnuReqRej.Name = "mnuReqRej"
        Me.mnuReqRej.Size = New System.Drawing.Size(374, 22)
        Me.mnuReqRej.Text = "You have requisition(s) that have been rejected."
        Me.mnuReqRej.Visible = False
        '
        'mnuReqAppr
        '
        Me.mnuReqAppr.BackColor = System.Drawing.Color.Transparent
        Me.mnuReqAppr.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold)
        Me.mnuReqAppr.Image = CType(resources.GetObject("mnuReqAppr.Image"), System.Drawing.Image)
        Me.mnuReqAppr.Name = "mnuReqAppr"
        Me.mnuReqAppr.Size = New System.Drawing.Size(374, 22)
        Me.mnuReqAppr.Text = "You have requisition(s) that have been approved."
        Me.mnuReqAppr.Visible = False
        '
        'mnuArchiveNotify
        '
        Me.mnuArchiveNotify.BackColor = System.Drawing.Color.Transparent
        Me.mnuArchiveNotify.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold)
        Me.mnuArchiveNotify.Image = CType(resources.GetObject("mnuArchiveNotify.Image"), System.Drawing.Image)
        Me.mnuArchiveNotify.Name = "mnuArchiveNotify"
        Me.mnuArchiveNotify.Size = New System.Drawing.Size(374, 22)
        Me.mnuArchiveNotify.Text = "Your system needs archived, please call CYBELIO."
        Me.mnuArchiveNotify.Visible = False
        '
        'mnuMsgStr
        '
        Me.mnuMsgStr.Name = "mnuMsgStr"
        Me.mnuMsgStr.Size = New System.Drawing.Size(294, 22)
        Me.mnuMsgStr.Text = "Message"
        '
        'mnu
        '
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(32, 19)
        '
        'mnuMsg
        '
        Me.mnuMsg.Name = "mnuMsg"
        Me.mnuMsg.Size = New System.Drawing.Size(32, 19)
        '
        'timerLockout
        '
        Me.timerLockout.Enabled = True
        Me.timerLockout.Interval = 2000
        '
        'timerNotify
        '
        Me.timerNotify.Interval = 2000
        '
        'timerMisc
        '
        Me.timerMisc.Interval = 10000
        '
        'Picture1
        '
        Me.Picture1.Controls.Add(Me.Label3)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Picture1.Location = New System.Drawing.Point(336, 83)
        Me.Picture1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(108, 69)
        Me.Picture1.TabIndex = 42
        Me.Picture1.TabStop = True
        Me.C1ThemeController1.SetTheme(Me.Picture1, "(default)")
        Me.Picture1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Location = New System.Drawing.Point(22, 7)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(56, 21)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Trends"
        Me.C1ThemeController1.SetTheme(Me.Label3, "(default)")
        '
        'tbrToolbar
        '
        Me.tbrToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._tbrToolbar_Button1})
        Me.tbrToolbar.Location = New System.Drawing.Point(0, 0)
        Me.tbrToolbar.Name = "tbrToolbar"
        Me.tbrToolbar.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tbrToolbar.Size = New System.Drawing.Size(1138, 25)
        Me.tbrToolbar.TabIndex = 35
        Me.C1ThemeController1.SetTheme(Me.tbrToolbar, "(default)")
        Me.tbrToolbar.Visible = False
        '
        '_tbrToolbar_Button1
        '
        Me._tbrToolbar_Button1.AutoSize = False
        Me._tbrToolbar_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._tbrToolbar_Button1.Name = "_tbrToolbar_Button1"
        Me._tbrToolbar_Button1.Size = New System.Drawing.Size(24, 22)
        Me._tbrToolbar_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(965, 135)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(39, 14)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Label2"
        Me.C1ThemeController1.SetTheme(Me.Label2, "(default)")
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(965, 108)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(39, 14)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Label1"
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        Me.Label1.Visible = False
        '
        'MainContextMenuStrip
        '
        Me.MainContextMenuStrip.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.MainContextMenuStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MainContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ApplicationsToolStripMenuItem, Me.SettingsToolStripMenuItem})
        Me.MainContextMenuStrip.Name = "MainContextMenuStrip"
        Me.MainContextMenuStrip.ShowCheckMargin = True
        Me.MainContextMenuStrip.Size = New System.Drawing.Size(188, 56)
        Me.C1ThemeController1.SetTheme(Me.MainContextMenuStrip, "(default)")
        '
        'ApplicationsToolStripMenuItem
        '
        Me.ApplicationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AccountsPayableToolStripMenuItem})
        Me.ApplicationsToolStripMenuItem.ForeColor = System.Drawing.Color.Snow
        Me.ApplicationsToolStripMenuItem.Name = "ApplicationsToolStripMenuItem"
        Me.ApplicationsToolStripMenuItem.Size = New System.Drawing.Size(187, 26)
        Me.ApplicationsToolStripMenuItem.Text = "Applications"
        '
        'AccountsPayableToolStripMenuItem
        '
        Me.AccountsPayableToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChecksToolStripMenuItem})
        Me.AccountsPayableToolStripMenuItem.Name = "AccountsPayableToolStripMenuItem"
        Me.AccountsPayableToolStripMenuItem.Size = New System.Drawing.Size(200, 26)
        Me.AccountsPayableToolStripMenuItem.Text = "Accounts Payable"
        '
        'ChecksToolStripMenuItem
        '
        Me.ChecksToolStripMenuItem.Name = "ChecksToolStripMenuItem"
        Me.ChecksToolStripMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.ChecksToolStripMenuItem.Text = "Checks"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOptionsToolStripMenuItem})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(187, 26)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'MenuOptionsToolStripMenuItem
        '
        Me.MenuOptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LocationToolStripMenuItem})
        Me.MenuOptionsToolStripMenuItem.Name = "MenuOptionsToolStripMenuItem"
        Me.MenuOptionsToolStripMenuItem.Size = New System.Drawing.Size(179, 26)
        Me.MenuOptionsToolStripMenuItem.Text = "Menu Options"
        '
        'LocationToolStripMenuItem
        '
        Me.LocationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopToolStripMenuItem, Me.BottomToolStripMenuItem})
        Me.LocationToolStripMenuItem.Name = "LocationToolStripMenuItem"
        Me.LocationToolStripMenuItem.Size = New System.Drawing.Size(139, 26)
        Me.LocationToolStripMenuItem.Text = "Location"
        '
        'TopToolStripMenuItem
        '
        Me.TopToolStripMenuItem.Name = "TopToolStripMenuItem"
        Me.TopToolStripMenuItem.Size = New System.Drawing.Size(131, 26)
        Me.TopToolStripMenuItem.Text = "Top"
        '
        'BottomToolStripMenuItem
        '
        Me.BottomToolStripMenuItem.Name = "BottomToolStripMenuItem"
        Me.BottomToolStripMenuItem.Size = New System.Drawing.Size(131, 26)
        Me.BottomToolStripMenuItem.Text = "Bottom"
        '
        'OpenModulesFlowLayoutPanel
        '
        Me.OpenModulesFlowLayoutPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenModulesFlowLayoutPanel.AutoScroll = True
        Me.OpenModulesFlowLayoutPanel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.OpenModulesFlowLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.OpenModulesFlowLayoutPanel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.OpenModulesFlowLayoutPanel.Name = "OpenModulesFlowLayoutPanel"
        Me.OpenModulesFlowLayoutPanel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.OpenModulesFlowLayoutPanel.Size = New System.Drawing.Size(920, 43)
        Me.OpenModulesFlowLayoutPanel.TabIndex = 74
        Me.C1ThemeController1.SetTheme(Me.OpenModulesFlowLayoutPanel, "(default)")
        Me.OpenModulesFlowLayoutPanel.WrapContents = False
        '
        'btnNotificationButton
        '
        Me.btnNotificationButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNotificationButton.Image = CType(resources.GetObject("btnNotificationButton.Image"), System.Drawing.Image)
        Me.btnNotificationButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNotificationButton.Location = New System.Drawing.Point(137, 0)
        Me.btnNotificationButton.Margin = New System.Windows.Forms.Padding(0)
        Me.btnNotificationButton.Name = "btnNotificationButton"
        Me.btnNotificationButton.Size = New System.Drawing.Size(45, 43)
        Me.btnNotificationButton.TabIndex = 37
        Me.C1ThemeController1.SetTheme(Me.btnNotificationButton, "(default)")
        Me.btnNotificationButton.UseVisualStyleBackColor = False
        Me.btnNotificationButton.Visible = False
        '
        'btnScrollLeft
        '
        Me.btnScrollLeft.Enabled = False
        Me.btnScrollLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnScrollLeft.Image = CType(resources.GetObject("btnScrollLeft.Image"), System.Drawing.Image)
        Me.btnScrollLeft.Location = New System.Drawing.Point(182, 0)
        Me.btnScrollLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.btnScrollLeft.Name = "btnScrollLeft"
        Me.btnScrollLeft.Size = New System.Drawing.Size(18, 43)
        Me.btnScrollLeft.TabIndex = 75
        Me.C1ThemeController1.SetTheme(Me.btnScrollLeft, "(default)")
        Me.btnScrollLeft.UseVisualStyleBackColor = False
        '
        'btnScrollRight
        '
        Me.btnScrollRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnScrollRight.Enabled = False
        Me.btnScrollRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnScrollRight.Image = CType(resources.GetObject("btnScrollRight.Image"), System.Drawing.Image)
        Me.btnScrollRight.Location = New System.Drawing.Point(1120, 0)
        Me.btnScrollRight.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.btnScrollRight.Name = "btnScrollRight"
        Me.btnScrollRight.Size = New System.Drawing.Size(18, 43)
        Me.btnScrollRight.TabIndex = 76
        Me.C1ThemeController1.SetTheme(Me.btnScrollRight, "(default)")
        Me.btnScrollRight.UseVisualStyleBackColor = False
        '
        'OpenModulesFlpContainer
        '
        Me.OpenModulesFlpContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenModulesFlpContainer.Controls.Add(Me.OpenModulesFlowLayoutPanel)
        Me.OpenModulesFlpContainer.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.OpenModulesFlpContainer.Location = New System.Drawing.Point(200, 0)
        Me.OpenModulesFlpContainer.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.OpenModulesFlpContainer.Name = "OpenModulesFlpContainer"
        Me.OpenModulesFlpContainer.Size = New System.Drawing.Size(920, 43)
        Me.OpenModulesFlpContainer.TabIndex = 77
        Me.C1ThemeController1.SetTheme(Me.OpenModulesFlpContainer, "(default)")
        '
        'btnMain
        '
        Me.btnMain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMain.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMain.Image = CType(resources.GetObject("btnMain.Image"), System.Drawing.Image)
        Me.btnMain.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMain.Location = New System.Drawing.Point(0, 0)
        Me.btnMain.Margin = New System.Windows.Forms.Padding(0)
        Me.btnMain.Name = "btnMain"
        Me.btnMain.Size = New System.Drawing.Size(137, 43)
        Me.btnMain.TabIndex = 79
        Me.btnMain.Text = "Trends"
        Me.btnMain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnMain.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.C1ThemeController1.SetTheme(Me.btnMain, "(default)")
        Me.btnMain.UseVisualStyleBackColor = False
        '
        'HideOrFadeContextMenu
        '
        Me.HideOrFadeContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemAutoHide, Me.mnuItemAutoFade})
        Me.HideOrFadeContextMenu.Name = "_mnuContextMenu"
        Me.HideOrFadeContextMenu.Size = New System.Drawing.Size(129, 48)
        Me.C1ThemeController1.SetTheme(Me.HideOrFadeContextMenu, "(default)")
        '
        'mnuItemAutoHide
        '
        Me.mnuItemAutoHide.CheckOnClick = True
        Me.mnuItemAutoHide.Name = "mnuItemAutoHide"
        Me.mnuItemAutoHide.Size = New System.Drawing.Size(128, 22)
        Me.mnuItemAutoHide.Text = "Auto Hide"
        '
        'mnuItemAutoFade
        '
        Me.mnuItemAutoFade.CheckOnClick = True
        Me.mnuItemAutoFade.Name = "mnuItemAutoFade"
        Me.mnuItemAutoFade.Size = New System.Drawing.Size(128, 22)
        Me.mnuItemAutoFade.Text = "Auto Fade"
        '
        'ctxCYBELIO
        '
        Me.ctxCYBELIO.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsTextBox2, Me.tsTextBox, Me.cboUsers, Me.ctxLoginCYBELIO})
        Me.ctxCYBELIO.Name = "ctxCYBELIO"
        Me.ctxCYBELIO.Size = New System.Drawing.Size(261, 91)
        Me.C1ThemeController1.SetTheme(Me.ctxCYBELIO, "(default)")
        '
        'tsTextBox2
        '
        Me.tsTextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tsTextBox2.Enabled = False
        Me.tsTextBox2.Font = New System.Drawing.Font("Segoe UI", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.tsTextBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.tsTextBox2.Name = "tsTextBox2"
        Me.tsTextBox2.ReadOnly = True
        Me.tsTextBox2.Size = New System.Drawing.Size(200, 15)
        Me.tsTextBox2.Text = "CYBELIO Admin"
        Me.tsTextBox2.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tsTextBox
        '
        Me.tsTextBox.BackColor = System.Drawing.SystemColors.HighlightText
        Me.tsTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tsTextBox.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.tsTextBox.Name = "tsTextBox"
        Me.tsTextBox.ReadOnly = True
        Me.tsTextBox.Size = New System.Drawing.Size(200, 18)
        Me.tsTextBox.Text = "Choose a user to login as:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.tsTextBox.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboUsers
        '
        Me.cboUsers.AutoToolTip = True
        Me.cboUsers.DropDownHeight = 500
        Me.cboUsers.DropDownWidth = 450
        Me.cboUsers.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboUsers.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUsers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboUsers.IntegralHeight = False
        Me.cboUsers.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.cboUsers.MaxDropDownItems = 20
        Me.cboUsers.Name = "cboUsers"
        Me.cboUsers.Size = New System.Drawing.Size(200, 28)
        '
        'ctxLoginCYBELIO
        '
        Me.ctxLoginCYBELIO.BackColor = System.Drawing.Color.Transparent
        Me.ctxLoginCYBELIO.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctxLoginCYBELIO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ctxLoginCYBELIO.Margin = New System.Windows.Forms.Padding(23, 0, 0, 0)
        Me.ctxLoginCYBELIO.Name = "ctxLoginCYBELIO"
        Me.ctxLoginCYBELIO.Size = New System.Drawing.Size(260, 22)
        Me.ctxLoginCYBELIO.Text = "Login With Selected User"
        Me.ctxLoginCYBELIO.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MainMenuFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1138, 42)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnScrollRight)
        Me.Controls.Add(Me.btnMain)
        Me.Controls.Add(Me.btnNotificationButton)
        Me.Controls.Add(Me.OpenModulesFlpContainer)
        Me.Controls.Add(Me.btnScrollLeft)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbrToolbar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(-2, 1)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainMenuFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Trends"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.NotificationCTXMnu.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.tbrToolbar.ResumeLayout(False)
        Me.tbrToolbar.PerformLayout()
        Me.MainContextMenuStrip.ResumeLayout(False)
        Me.OpenModulesFlpContainer.ResumeLayout(False)
        Me.HideOrFadeContextMenu.ResumeLayout(False)
        Me.ctxCYBELIO.ResumeLayout(False)
        Me.ctxCYBELIO.PerformLayout()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
