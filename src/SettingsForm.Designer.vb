<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.cboTheme = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AutoHidePanel = New System.Windows.Forms.Panel()
        Me.HideSpeedUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HideDelayUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.AutoFadePanel = New System.Windows.Forms.Panel()
        Me.FadeMinOpacity = New System.Windows.Forms.NumericUpDown()
        Me.FadeSpeedUpDown = New System.Windows.Forms.NumericUpDown()
        Me.FadeDelayUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CaptionMinOpacityLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CaptionFadeSpeedLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CaptionFadeDelayLabel = New System.Windows.Forms.Label()
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox()
        Me.chkAutoHide = New System.Windows.Forms.CheckBox()
        Me.chkAutoFade = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.grpMenuButtonText = New System.Windows.Forms.GroupBox()
        Me.btnSetFriendlyName = New System.Windows.Forms.Button()
        Me.txtMenuButtonText = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.captionBellFlashSpeedLabel = New System.Windows.Forms.Label()
        Me.FlashSpeedUpDown = New System.Windows.Forms.NumericUpDown()
        Me.CaptionSecondsFlashSpeedLabel = New System.Windows.Forms.Label()
        Me.chkNotifySound = New System.Windows.Forms.CheckBox()
        Me.cboBellColor = New System.Windows.Forms.ComboBox()
        Me.chkNotifyFlash = New System.Windows.Forms.CheckBox()
        Me.captionBellFlashColorLabel = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.udFont = New System.Windows.Forms.NumericUpDown()
        Me.chkUseReportFont = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenuSettingsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.AutoHidePanel.SuspendLayout()
        CType(Me.HideSpeedUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HideDelayUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AutoFadePanel.SuspendLayout()
        CType(Me.FadeMinOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FadeSpeedUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FadeDelayUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.grpMenuButtonText.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.FlashSpeedUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.udFont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainMenuSettingsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboTheme
        '
        Me.cboTheme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTheme.CausesValidation = False
        Me.cboTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTheme.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboTheme.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTheme.FormattingEnabled = True
        Me.cboTheme.Location = New System.Drawing.Point(11, 48)
        Me.cboTheme.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.cboTheme.Name = "cboTheme"
        Me.cboTheme.Size = New System.Drawing.Size(283, 29)
        Me.cboTheme.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.cboTheme, "(default)")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 23)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select Trends Theme"
        Me.C1ThemeController1.SetTheme(Me.Label1, "(default)")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AutoHidePanel)
        Me.GroupBox1.Controls.Add(Me.AutoFadePanel)
        Me.GroupBox1.Controls.Add(Me.chkAlwaysOnTop)
        Me.GroupBox1.Controls.Add(Me.chkAutoHide)
        Me.GroupBox1.Controls.Add(Me.chkAutoFade)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox1.Size = New System.Drawing.Size(304, 219)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Trends Bar Behavior(User-Specific)"
        Me.C1ThemeController1.SetTheme(Me.GroupBox1, "(default)")
        '
        'AutoHidePanel
        '
        Me.AutoHidePanel.Controls.Add(Me.HideDelayUpDown)
        Me.AutoHidePanel.Controls.Add(Me.HideSpeedUpDown)
        Me.AutoHidePanel.Controls.Add(Me.Label8)
        Me.AutoHidePanel.Controls.Add(Me.Label6)
        Me.AutoHidePanel.Controls.Add(Me.Label9)
        Me.AutoHidePanel.Controls.Add(Me.Label10)
        Me.AutoHidePanel.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.AutoHidePanel.Location = New System.Drawing.Point(183, 46)
        Me.AutoHidePanel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.AutoHidePanel.Name = "AutoHidePanel"
        Me.AutoHidePanel.Size = New System.Drawing.Size(120, 110)
        Me.AutoHidePanel.TabIndex = 4
        Me.C1ThemeController1.SetTheme(Me.AutoHidePanel, "(default)")
        '
        'HideSpeedUpDown
        '
        Me.HideSpeedUpDown.CausesValidation = False
        Me.HideSpeedUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.MainMenuSettingsBindingSource, "HideIncrement", True))
        Me.HideSpeedUpDown.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.HideSpeedUpDown.Location = New System.Drawing.Point(2, 79)
        Me.HideSpeedUpDown.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.HideSpeedUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HideSpeedUpDown.Name = "HideSpeedUpDown"
        Me.HideSpeedUpDown.Size = New System.Drawing.Size(50, 29)
        Me.HideSpeedUpDown.TabIndex = 2
        Me.C1ThemeController1.SetTheme(Me.HideSpeedUpDown, "(default)")
        Me.ToolTip1.SetToolTip(Me.HideSpeedUpDown, "This determines the speed of the hide animation.  Set this to 100% for no animati" &
        "on.  Note: Animations may be disabled on the cloud.")
        Me.HideSpeedUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'HideDelayUpDown
        '
        Me.HideDelayUpDown.CausesValidation = False
        Me.HideDelayUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.MainMenuSettingsBindingSource, "HideDelay", True))
        Me.HideDelayUpDown.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.HideDelayUpDown.Location = New System.Drawing.Point(2, 20)
        Me.HideDelayUpDown.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.HideDelayUpDown.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.HideDelayUpDown.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.HideDelayUpDown.Name = "HideDelayUpDown"
        Me.HideDelayUpDown.Size = New System.Drawing.Size(50, 29)
        Me.HideDelayUpDown.TabIndex = 2
        Me.C1ThemeController1.SetTheme(Me.HideDelayUpDown, "(default)")
        Me.ToolTip1.SetToolTip(Me.HideDelayUpDown, "How many seconds must elapse since the last mouse movement over the bar before the" &
        " bar hides.")
        Me.HideDelayUpDown.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label8.Location = New System.Drawing.Point(50, 22)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 21)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Seconds"
        Me.C1ThemeController1.SetTheme(Me.Label8, "(default)")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label6.Location = New System.Drawing.Point(51, 81)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 21)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "%"
        Me.C1ThemeController1.SetTheme(Me.Label6, "(default)")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(-2, 57)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 20)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Hide Speed"
        Me.C1ThemeController1.SetTheme(Me.Label9, "(default)")
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(-2, -1)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(83, 20)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Hide Delay"
        Me.C1ThemeController1.SetTheme(Me.Label10, "(default)")
        '
        'AutoFadePanel
        '
        Me.AutoFadePanel.Controls.Add(Me.FadeDelayUpDown)
        Me.AutoFadePanel.Controls.Add(Me.FadeMinOpacity)
        Me.AutoFadePanel.Controls.Add(Me.FadeSpeedUpDown)
        Me.AutoFadePanel.Controls.Add(Me.Label5)
        Me.AutoFadePanel.Controls.Add(Me.CaptionMinOpacityLabel)
        Me.AutoFadePanel.Controls.Add(Me.Label7)
        Me.AutoFadePanel.Controls.Add(Me.CaptionFadeSpeedLabel)
        Me.AutoFadePanel.Controls.Add(Me.Label3)
        Me.AutoFadePanel.Controls.Add(Me.CaptionFadeDelayLabel)
        Me.AutoFadePanel.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.AutoFadePanel.Location = New System.Drawing.Point(34, 45)
        Me.AutoFadePanel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.AutoFadePanel.Name = "AutoFadePanel"
        Me.AutoFadePanel.Size = New System.Drawing.Size(120, 168)
        Me.AutoFadePanel.TabIndex = 4
        Me.C1ThemeController1.SetTheme(Me.AutoFadePanel, "(default)")
        '
        'FadeMinOpacity
        '
        Me.FadeMinOpacity.CausesValidation = False
        Me.FadeMinOpacity.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.MainMenuSettingsBindingSource, "FadedOpacity", True))
        Me.FadeMinOpacity.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FadeMinOpacity.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.FadeMinOpacity.Location = New System.Drawing.Point(0, 138)
        Me.FadeMinOpacity.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.FadeMinOpacity.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.FadeMinOpacity.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.FadeMinOpacity.Name = "FadeMinOpacity"
        Me.FadeMinOpacity.Size = New System.Drawing.Size(50, 29)
        Me.FadeMinOpacity.TabIndex = 2
        Me.C1ThemeController1.SetTheme(Me.FadeMinOpacity, "(default)")
        Me.ToolTip1.SetToolTip(Me.FadeMinOpacity, "This determines how visible the bar remains after fading.")
        Me.FadeMinOpacity.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'FadeSpeedUpDown
        '
        Me.FadeSpeedUpDown.CausesValidation = False
        Me.FadeSpeedUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.MainMenuSettingsBindingSource, "FadeIncrement", True))
        Me.FadeSpeedUpDown.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FadeSpeedUpDown.Location = New System.Drawing.Point(1, 80)
        Me.FadeSpeedUpDown.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.FadeSpeedUpDown.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.FadeSpeedUpDown.Name = "FadeSpeedUpDown"
        Me.FadeSpeedUpDown.Size = New System.Drawing.Size(50, 29)
        Me.FadeSpeedUpDown.TabIndex = 2
        Me.C1ThemeController1.SetTheme(Me.FadeSpeedUpDown, "(default)")
        Me.ToolTip1.SetToolTip(Me.FadeSpeedUpDown, "This determines the speed of the fade animation.  Set this to 100% for no animatio" &
        "n.  " & "Note: Animations disabled on cloud.")
        Me.FadeSpeedUpDown.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'FadeDelayUpDown
        '
        Me.FadeDelayUpDown.CausesValidation = False
        Me.FadeDelayUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.MainMenuSettingsBindingSource, "FadeDelay", True))
        Me.FadeDelayUpDown.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FadeDelayUpDown.Location = New System.Drawing.Point(0, 21)
        Me.FadeDelayUpDown.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.FadeDelayUpDown.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.FadeDelayUpDown.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.FadeDelayUpDown.Name = "FadeDelayUpDown"
        Me.FadeDelayUpDown.Size = New System.Drawing.Size(50, 29)
        Me.FadeDelayUpDown.TabIndex = 2
        Me.C1ThemeController1.SetTheme(Me.FadeDelayUpDown, "(default)")
        Me.ToolTip1.SetToolTip(Me.FadeDelayUpDown, "How many seconds must elapse since the last mouse movement over the bar before the" &
        " bar fades.")
        Me.FadeDelayUpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(50, 23)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 21)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Seconds"
        Me.C1ThemeController1.SetTheme(Me.Label5, "(default)")
        '
        'CaptionMinOpacityLabel
        '
        Me.CaptionMinOpacityLabel.AutoSize = True
        Me.CaptionMinOpacityLabel.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionMinOpacityLabel.Location = New System.Drawing.Point(-4, 116)
        Me.CaptionMinOpacityLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CaptionMinOpacityLabel.Name = "CaptionMinOpacityLabel"
        Me.CaptionMinOpacityLabel.Size = New System.Drawing.Size(95, 20)
        Me.CaptionMinOpacityLabel.TabIndex = 5
        Me.CaptionMinOpacityLabel.Text = "Fade Opacity"
        Me.C1ThemeController1.SetTheme(Me.CaptionMinOpacityLabel, "(default)")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(50, 82)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(23, 21)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "%"
        Me.C1ThemeController1.SetTheme(Me.Label7, "(default)")
        '
        'CaptionFadeSpeedLabel
        '
        Me.CaptionFadeSpeedLabel.AutoSize = True
        Me.CaptionFadeSpeedLabel.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionFadeSpeedLabel.Location = New System.Drawing.Point(-3, 58)
        Me.CaptionFadeSpeedLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CaptionFadeSpeedLabel.Name = "CaptionFadeSpeedLabel"
        Me.CaptionFadeSpeedLabel.Size = New System.Drawing.Size(86, 20)
        Me.CaptionFadeSpeedLabel.TabIndex = 3
        Me.CaptionFadeSpeedLabel.Text = "Fade Speed"
        Me.C1ThemeController1.SetTheme(Me.CaptionFadeSpeedLabel, "(default)")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(50, 141)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(23, 21)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "%"
        Me.C1ThemeController1.SetTheme(Me.Label3, "(default)")
        '
        'CaptionFadeDelayLabel
        '
        Me.CaptionFadeDelayLabel.AutoSize = True
        Me.CaptionFadeDelayLabel.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionFadeDelayLabel.Location = New System.Drawing.Point(-3, 0)
        Me.CaptionFadeDelayLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CaptionFadeDelayLabel.Name = "CaptionFadeDelayLabel"
        Me.CaptionFadeDelayLabel.Size = New System.Drawing.Size(82, 20)
        Me.CaptionFadeDelayLabel.TabIndex = 3
        Me.CaptionFadeDelayLabel.Text = "Fade Delay"
        Me.C1ThemeController1.SetTheme(Me.CaptionFadeDelayLabel, "(default)")
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.AutoSize = True
        Me.chkAlwaysOnTop.CausesValidation = False
        Me.chkAlwaysOnTop.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.MainMenuSettingsBindingSource, "AlwaysOnTop", True))
        Me.chkAlwaysOnTop.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(161, 159)
        Me.chkAlwaysOnTop.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(131, 25)
        Me.chkAlwaysOnTop.TabIndex = 1
        Me.chkAlwaysOnTop.Text = "Always On Top"
        Me.C1ThemeController1.SetTheme(Me.chkAlwaysOnTop, "(default)")
        Me.ToolTip1.SetToolTip(Me.chkAlwaysOnTop, "This option keeps the Trends Bar on top of all other open windows.")
        Me.chkAlwaysOnTop.UseVisualStyleBackColor = False
        '
        'chkAutoHide
        '
        Me.chkAutoHide.AutoSize = True
        Me.chkAutoHide.CausesValidation = False
        Me.chkAutoHide.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.MainMenuSettingsBindingSource, "DoHide", True))
        Me.chkAutoHide.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoHide.Location = New System.Drawing.Point(161, 22)
        Me.chkAutoHide.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkAutoHide.Name = "chkAutoHide"
        Me.chkAutoHide.Size = New System.Drawing.Size(100, 25)
        Me.chkAutoHide.TabIndex = 1
        Me.chkAutoHide.Text = "Auto-Hide"
        Me.C1ThemeController1.SetTheme(Me.chkAutoHide, "(default)")
        Me.ToolTip1.SetToolTip(Me.chkAutoHide, "This option will make the bar nearly disappear.  When bar is hidden, you can move" &
        " your mouse over the bar that remains visible, or click the Trends icon on the t" &
        "askbar to make it visible again.")
        Me.chkAutoHide.UseVisualStyleBackColor = False
        '
        'chkAutoFade
        '
        Me.chkAutoFade.AutoSize = True
        Me.chkAutoFade.CausesValidation = False
        Me.chkAutoFade.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.MainMenuSettingsBindingSource, "DoFade", True))
        Me.chkAutoFade.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoFade.Location = New System.Drawing.Point(10, 22)
        Me.chkAutoFade.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkAutoFade.Name = "chkAutoFade"
        Me.chkAutoFade.Size = New System.Drawing.Size(100, 25)
        Me.chkAutoFade.TabIndex = 0
        Me.chkAutoFade.Text = "Auto-Fade"
        Me.C1ThemeController1.SetTheme(Me.chkAutoFade, "(default)")
        Me.ToolTip1.SetToolTip(Me.chkAutoFade, "This option will make the bar transparent after the specified delay.")
        Me.chkAutoFade.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboTheme)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(321, 7)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox2.Size = New System.Drawing.Size(299, 86)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Theme(User-Specific)"
        Me.C1ThemeController1.SetTheme(Me.GroupBox2, "(default)")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(494, 329)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 32)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.C1ThemeController1.SetTheme(Me.btnCancel, "(default)")
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.CausesValidation = False
        Me.btnOk.Location = New System.Drawing.Point(377, 330)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(110, 31)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "&OK"
        Me.C1ThemeController1.SetTheme(Me.btnOk, "(default)")
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'grpMenuButtonText
        '
        Me.grpMenuButtonText.Controls.Add(Me.btnSetFriendlyName)
        Me.grpMenuButtonText.Controls.Add(Me.txtMenuButtonText)
        Me.grpMenuButtonText.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMenuButtonText.Location = New System.Drawing.Point(321, 96)
        Me.grpMenuButtonText.Margin = New System.Windows.Forms.Padding(2)
        Me.grpMenuButtonText.Name = "grpMenuButtonText"
        Me.grpMenuButtonText.Padding = New System.Windows.Forms.Padding(2)
        Me.grpMenuButtonText.Size = New System.Drawing.Size(299, 73)
        Me.grpMenuButtonText.TabIndex = 5
        Me.grpMenuButtonText.TabStop = False
        Me.grpMenuButtonText.Text = "Custom Trends Menu Text(User-Wide)"
        Me.C1ThemeController1.SetTheme(Me.grpMenuButtonText, "(default)")
        Me.grpMenuButtonText.Visible = False
        '
        'btnSetFriendlyName
        '
        Me.btnSetFriendlyName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetFriendlyName.Location = New System.Drawing.Point(221, 28)
        Me.btnSetFriendlyName.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSetFriendlyName.Name = "btnSetFriendlyName"
        Me.btnSetFriendlyName.Size = New System.Drawing.Size(62, 29)
        Me.btnSetFriendlyName.TabIndex = 1
        Me.btnSetFriendlyName.Text = "Set"
        Me.C1ThemeController1.SetTheme(Me.btnSetFriendlyName, "(default)")
        Me.btnSetFriendlyName.UseVisualStyleBackColor = False
        '
        'txtMenuButtonText
        '
        Me.txtMenuButtonText.CausesValidation = False
        Me.txtMenuButtonText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMenuButtonText.Location = New System.Drawing.Point(11, 28)
        Me.txtMenuButtonText.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMenuButtonText.MaxLength = MAX_BUTTON_TEXT_LENGTH
        Me.txtMenuButtonText.Name = "txtMenuButtonText"
        Me.txtMenuButtonText.Size = New System.Drawing.Size(205, 29)
        Me.txtMenuButtonText.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.txtMenuButtonText, "(default)")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.FlashSpeedUpDown)
        Me.GroupBox3.Controls.Add(Me.cboBellColor)
        Me.GroupBox3.Controls.Add(Me.captionBellFlashSpeedLabel)
        Me.GroupBox3.Controls.Add(Me.CaptionSecondsFlashSpeedLabel)
        Me.GroupBox3.Controls.Add(Me.chkNotifySound)
        Me.GroupBox3.Controls.Add(Me.chkNotifyFlash)
        Me.GroupBox3.Controls.Add(Me.captionBellFlashColorLabel)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 229)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(304, 137)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Notification Settings(User-Specific)"
        Me.C1ThemeController1.SetTheme(Me.GroupBox3, "(default)")
        '
        'captionBellFlashSpeedLabel
        '
        Me.captionBellFlashSpeedLabel.AutoSize = True
        Me.captionBellFlashSpeedLabel.Location = New System.Drawing.Point(57, 100)
        Me.captionBellFlashSpeedLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.captionBellFlashSpeedLabel.Name = "captionBellFlashSpeedLabel"
        Me.captionBellFlashSpeedLabel.Size = New System.Drawing.Size(97, 21)
        Me.captionBellFlashSpeedLabel.TabIndex = 11
        Me.captionBellFlashSpeedLabel.Text = "Flash Speed"
        Me.C1ThemeController1.SetTheme(Me.captionBellFlashSpeedLabel, "(default)")
        '
        'FlashSpeedUpDown
        '
        Me.FlashSpeedUpDown.CausesValidation = False
        Me.FlashSpeedUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.MainMenuSettingsBindingSource, "FlashIncrement", True))
        Me.FlashSpeedUpDown.Location = New System.Drawing.Point(158, 98)
        Me.FlashSpeedUpDown.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.FlashSpeedUpDown.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.FlashSpeedUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FlashSpeedUpDown.Name = "FlashSpeedUpDown"
        Me.FlashSpeedUpDown.Size = New System.Drawing.Size(50, 29)
        Me.FlashSpeedUpDown.TabIndex = 9
        Me.C1ThemeController1.SetTheme(Me.FlashSpeedUpDown, "(default)")
        Me.ToolTip1.SetToolTip(Me.FlashSpeedUpDown, "This is how many seconds elapse between the notification icon flashing.")
        Me.FlashSpeedUpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'CaptionSecondsFlashSpeedLabel
        '
        Me.CaptionSecondsFlashSpeedLabel.AutoSize = True
        Me.CaptionSecondsFlashSpeedLabel.Location = New System.Drawing.Point(212, 100)
        Me.CaptionSecondsFlashSpeedLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CaptionSecondsFlashSpeedLabel.Name = "CaptionSecondsFlashSpeedLabel"
        Me.CaptionSecondsFlashSpeedLabel.Size = New System.Drawing.Size(72, 21)
        Me.CaptionSecondsFlashSpeedLabel.TabIndex = 10
        Me.CaptionSecondsFlashSpeedLabel.Text = "Seconds"
        Me.C1ThemeController1.SetTheme(Me.CaptionSecondsFlashSpeedLabel, "(default)")
        '
        'chkNotifySound
        '
        Me.chkNotifySound.AutoSize = True
        Me.chkNotifySound.CausesValidation = False
        Me.chkNotifySound.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.MainMenuSettingsBindingSource, "NotificationSound", True))
        Me.chkNotifySound.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNotifySound.Location = New System.Drawing.Point(14, 25)
        Me.chkNotifySound.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkNotifySound.Name = "chkNotifySound"
        Me.chkNotifySound.Size = New System.Drawing.Size(159, 25)
        Me.chkNotifySound.TabIndex = 9
        Me.chkNotifySound.Text = "Notification Sound"
        Me.C1ThemeController1.SetTheme(Me.chkNotifySound, "(default)")
        Me.ToolTip1.SetToolTip(Me.chkNotifySound, "This option will play windows default notification sound when a notification appea" &
        "rs.")
        Me.chkNotifySound.UseVisualStyleBackColor = False
        '
        'cboBellColor
        '
        Me.cboBellColor.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.MainMenuSettingsBindingSource, "NotificationIconColor", True))
        Me.cboBellColor.FormattingEnabled = True
        Me.cboBellColor.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Red", "Violet", "Yellow"})
        Me.cboBellColor.Location = New System.Drawing.Point(158, 60)
        Me.cboBellColor.Margin = New System.Windows.Forms.Padding(2)
        Me.cboBellColor.Name = "cboBellColor"
        Me.cboBellColor.Size = New System.Drawing.Size(89, 29)
        Me.cboBellColor.TabIndex = 7
        Me.C1ThemeController1.SetTheme(Me.cboBellColor, "(default)")
        Me.ToolTip1.SetToolTip(Me.cboBellColor, "This is the collection of notification colors.")
        '
        'chkNotifyFlash
        '
        Me.chkNotifyFlash.AutoSize = True
        Me.chkNotifyFlash.CausesValidation = False
        Me.chkNotifyFlash.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.MainMenuSettingsBindingSource, "NotificationFlash", True))
        Me.chkNotifyFlash.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNotifyFlash.Location = New System.Drawing.Point(177, 25)
        Me.chkNotifyFlash.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkNotifyFlash.Name = "chkNotifyFlash"
        Me.chkNotifyFlash.Size = New System.Drawing.Size(112, 25)
        Me.chkNotifyFlash.TabIndex = 8
        Me.chkNotifyFlash.Text = "Notify Flash"
        Me.C1ThemeController1.SetTheme(Me.chkNotifyFlash, "(default)")
        Me.ToolTip1.SetToolTip(Me.chkNotifyFlash, "This option will make the notification bell flash.")
        Me.chkNotifyFlash.UseVisualStyleBackColor = False
        '
        'captionBellFlashColorLabel
        '
        Me.captionBellFlashColorLabel.AutoSize = True
        Me.captionBellFlashColorLabel.Location = New System.Drawing.Point(33, 63)
        Me.captionBellFlashColorLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.captionBellFlashColorLabel.Name = "captionBellFlashColorLabel"
        Me.captionBellFlashColorLabel.Size = New System.Drawing.Size(121, 21)
        Me.captionBellFlashColorLabel.TabIndex = 8
        Me.captionBellFlashColorLabel.Text = "Bell Flash Color"
        Me.C1ThemeController1.SetTheme(Me.captionBellFlashColorLabel, "(default)")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.udFont)
        Me.GroupBox4.Controls.Add(Me.chkUseReportFont)
        Me.GroupBox4.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.GroupBox4.Location = New System.Drawing.Point(18, 369)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox4.Size = New System.Drawing.Size(325, 82)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Reports Font Size (Limited to New Features)"
        Me.C1ThemeController1.SetTheme(Me.GroupBox4, "(default)")
        Me.GroupBox4.Visible = False
        '
        'udFont
        '
        Me.udFont.CausesValidation = False
        Me.udFont.Enabled = False
        Me.udFont.Location = New System.Drawing.Point(254, 30)
        Me.udFont.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.udFont.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.udFont.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.udFont.Name = "udFont"
        Me.udFont.Size = New System.Drawing.Size(50, 32)
        Me.udFont.TabIndex = 10
        Me.C1ThemeController1.SetTheme(Me.udFont, "(default)")
        Me.ToolTip1.SetToolTip(Me.udFont, "This is how many seconds elapse between the notification icon flashing.")
        Me.udFont.Value = New Decimal(New Integer() {11, 0, 0, 0})
        '
        'chkUseReportFont
        '
        Me.chkUseReportFont.AutoSize = True
        Me.chkUseReportFont.CausesValidation = False
        Me.chkUseReportFont.Location = New System.Drawing.Point(60, 31)
        Me.chkUseReportFont.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkUseReportFont.Name = "chkUseReportFont"
        Me.chkUseReportFont.Size = New System.Drawing.Size(170, 29)
        Me.chkUseReportFont.TabIndex = 9
        Me.chkUseReportFont.Text = "Use Font Scaling"
        Me.C1ThemeController1.SetTheme(Me.chkUseReportFont, "(default)")
        Me.ToolTip1.SetToolTip(Me.chkUseReportFont, "This option when set will scale reporting fonts to value set.")
        Me.chkUseReportFont.UseVisualStyleBackColor = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 200
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 40
        Me.ToolTip1.UseAnimation = False
        Me.ToolTip1.UseFading = False
        '
        'MainMenuSettingsBindingSource
        '
        Me.MainMenuSettingsBindingSource.DataSource = GetType(MainMenuSettings)
        '
        'SettingsForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(625, 374)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.grpMenuButtonText)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trends Appearance Settings"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.AutoHidePanel.ResumeLayout(False)
        Me.AutoHidePanel.PerformLayout()
        CType(Me.HideSpeedUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HideDelayUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AutoFadePanel.ResumeLayout(False)
        Me.AutoFadePanel.PerformLayout()
        CType(Me.FadeMinOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FadeSpeedUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FadeDelayUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpMenuButtonText.ResumeLayout(False)
        Me.grpMenuButtonText.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.FlashSpeedUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.udFont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainMenuSettingsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents cboTheme As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents AutoHidePanel As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents HideSpeedUpDown As NumericUpDown
    Friend WithEvents HideDelayUpDown As NumericUpDown
    Friend WithEvents AutoFadePanel As Panel
    Friend WithEvents Label5 As Label
    Friend WithEvents CaptionMinOpacityLabel As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents CaptionFadeSpeedLabel As Label
    Friend WithEvents CaptionFadeDelayLabel As Label
    Friend WithEvents FadeSpeedUpDown As NumericUpDown
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents FadeDelayUpDown As NumericUpDown
    Friend WithEvents FadeMinOpacity As NumericUpDown
    Friend WithEvents chkAlwaysOnTop As CheckBox
    Friend WithEvents chkAutoHide As CheckBox
    Friend WithEvents chkAutoFade As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents MainMenuSettingsBindingSource As BindingSource
    Friend WithEvents grpMenuButtonText As GroupBox
    Friend WithEvents txtMenuButtonText As TextBox
    Friend WithEvents btnSetFriendlyName As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents chkNotifySound As CheckBox
    Friend WithEvents chkNotifyFlash As CheckBox
    Friend WithEvents captionBellFlashSpeedLabel As Label
    Friend WithEvents CaptionSecondsFlashSpeedLabel As Label
    Friend WithEvents FlashSpeedUpDown As NumericUpDown
    Friend WithEvents captionBellFlashColorLabel As Label
    Friend WithEvents cboBellColor As ComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents udFont As NumericUpDown
    Friend WithEvents chkUseReportFont As CheckBox
End Class
