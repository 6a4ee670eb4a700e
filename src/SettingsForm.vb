Imports System.Windows.Forms
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.TrendsGlobals
Public Class SettingsForm
    ''' <summary>
    ''' Assigned once in the constructor from Module1.MainMenuSettings; LoadSettings binds the form
    ''' to it, and btnOk_Click writes the control values back into it before persisting them.
    ''' </summary>
    Public ReadOnly Property MenuSettings As IMainMenuSettings

    ''' <summary>
    ''' Stays True from the constructor until the end of SettingsForm_Load, so that filling and
    ''' preselecting cboTheme does not trigger a live theme change in cboTheme_SelectedIndexChanged.
    ''' </summary>
    Private IsLoading As Boolean = False
    ''' <summary>
    ''' Holds the theme that was active when the form was created. cboTheme_SelectedIndexChanged
    ''' changes the application theme as soon as a new one is picked, and btnCancel_Click uses this
    ''' value to undo that.
    ''' </summary>
    Private currentTheme As String = GlobalVars.ThemeName

    Private Themes As New List(Of Theme)

    Private Const MAX_BUTTON_TEXT_LENGTH As Integer = 15
    Private ReadOnly businessLogic As IBusinessLogic

    ''' <summary>
    ''' IsLoading must be set before LoadSettings, because assigning cboTheme's DataSource and
    ''' SelectedItem raises SelectedIndexChanged.
    ''' </summary>
    Sub New(ByVal businessLogic As IBusinessLogic)
        ' This call is required by the designer.
        InitializeComponent()
        Me.businessLogic = businessLogic
        _MenuSettings = Module1.MainMenuSettings
        IsLoading = True
        ' Only the checkbox is hidden here; btnOk_Click still saves whatever
        ' chkAlwaysOnTop.Checked holds.
        If IsOnCloud Then
            chkAlwaysOnTop.Visible = False
        End If
        LoadSettings()
    End Sub

    ''' <summary>
    ''' Copies every control value into MenuSettings and saves each one with SaveSettingDB. Menu
    ''' values go under "MenuSettings" and theme and font values under "Settings", all in "Trends".
    ''' It then applies TopMost to the main menu right away.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        MenuSettings.DoFade = chkAutoFade.Checked
        MenuSettings.FadedOpacity = CDbl(FadeMinOpacity.Value)
        MenuSettings.FadeDelay = CInt(FadeDelayUpDown.Value)
        MenuSettings.FadeIncrement = CDbl(FadeSpeedUpDown.Value)

        MenuSettings.DoHide = chkAutoHide.Checked

        MenuSettings.HideDelay = CInt(HideDelayUpDown.Value)
        MenuSettings.HideIncrement = CInt(HideSpeedUpDown.Value)

        MenuSettings.AlwaysOnTop = chkAlwaysOnTop.Checked
        MenuSettings.NotificationFlash = chkNotifyFlash.Checked
        MenuSettings.NotificationIconColor = cboBellColor.Text
        MenuSettings.NotificationSound = chkNotifySound.Checked
        MenuSettings.FlashIncrement = CInt(FlashSpeedUpDown.Value)

        ' Values are stored as their ToString text, so booleans are saved as "True" or "False".
        SaveSettingDB("Trends", "MenuSettings", "DoFade", MenuSettings.DoFade.ToString)
        SaveSettingDB("Trends", "MenuSettings", "FadedOpacity", MenuSettings.FadedOpacity.ToString)
        SaveSettingDB("Trends", "MenuSettings", "FadeDelay", MenuSettings.FadeDelay.ToString)
        SaveSettingDB("Trends", "MenuSettings", "FadeIncrement", MenuSettings.FadeIncrement.ToString)

        SaveSettingDB("Trends", "MenuSettings", "DoHide", MenuSettings.DoHide.ToString)
        SaveSettingDB("Trends", "MenuSettings", "HideDelay", MenuSettings.HideDelay.ToString)
        SaveSettingDB("Trends", "MenuSettings", "HideIncrement", MenuSettings.HideIncrement.ToString)

        SaveSettingDB("Trends", "MenuSettings", "AlwaysOnTop", MenuSettings.AlwaysOnTop.ToString)

        ' The theme is already on screen from the combo's live preview; this step commits it to
        ' GlobalVars and the settings store.
        Me.currentTheme = DirectCast(cboTheme.SelectedItem, Theme).ThemeName
        GlobalVars.ThemeName = DirectCast(cboTheme.SelectedItem, Theme).ThemeName
        SaveSettingDB("Trends", "Settings", "ThemeName", GlobalVars.ThemeName)

        SaveSettingDB("Trends", "MenuSettings", "NotificationFlash", MenuSettings.NotificationFlash.ToString)
        SaveSettingDB("Trends", "MenuSettings", "NotificationIconColor", MenuSettings.NotificationIconColor.ToString)
        SaveSettingDB("Trends", "MenuSettings", "FlashIncrement", MenuSettings.FlashIncrement.ToString)
        SaveSettingDB("Trends", "MenuSettings", "NotificationSound", MenuSettings.NotificationSound.ToString)

        ' These two settings are passed without ToString. LoadSettings reads them back with the
        ' defaults "False" and "11", and converts the font value with CInt.
        SaveSettingDB("Trends", "Settings", "FontScalingNewReports", chkUseReportFont.Checked)
        SaveSettingDB("Trends", "Settings", "FontScalingValue", udFont.Value)

        ' btnSetFriendlyName_Click sets SysFriendlyName. An empty name is never written as the
        ' menu button text.
        If GlobalVars.SysFriendlyName <> "" Then
            SaveSettingDB("Trends", "MenuSettings", "MenuButtonText", GlobalVars.SysFriendlyName)
        End If

        Application.OpenForms("MainMenuFrm").TopMost = MenuSettings.AlwaysOnTop
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub chkAutoFade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoFade.CheckedChanged
        AutoFadePanel.Enabled = chkAutoFade.Checked
    End Sub

    Private Sub chkAutoHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoHide.CheckedChanged
        AutoHidePanel.Enabled = chkAutoHide.Checked
    End Sub

    ''' <summary>
    ''' Panel enablement is taken from the stored settings here, and the CheckedChanged handlers
    ''' keep it in step afterwards. The friendly-name group is shown only when UserProfile is 3.
    ''' Clearing IsLoading last turns on live theme preview.
    ''' </summary>
    Private Sub SettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AutoFadePanel.Enabled = MenuSettings.DoFade
        AutoHidePanel.Enabled = MenuSettings.DoHide

        If GlobalVars.UserProfile = 3 Then
            grpMenuButtonText.Visible = True
            txtMenuButtonText.Text = GlobalVars.SysFriendlyName
        End If

        IsLoading = False

    End Sub

    ''' <summary>
    ''' If applying the selected theme throws, "CybelioMacBlue" is applied instead and
    ''' GlobalVars.ThemeName is left unchanged.
    ''' </summary>
    Private Sub cboTheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTheme.SelectedIndexChanged
        If Not IsLoading Then
            Try
                C1.Win.C1Themes.C1ThemeController.ApplicationTheme = DirectCast(cboTheme.SelectedItem, Theme).ThemeName
                GlobalVars.ThemeName = DirectCast(cboTheme.SelectedItem, Theme).ThemeName
            Catch ex As Exception
                C1.Win.C1Themes.C1ThemeController.ApplicationTheme = "CybelioMacBlue"

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Clearing the DataSource first forces the combo to rebind to a fresh list.
    ''' </summary>
    Private Sub LoadSettings()
        MainMenuSettingsBindingSource.DataSource = MenuSettings
        chkUseReportFont.Checked = GetSettingDB("Trends", "Settings", "FontScalingNewReports", "False")
        udFont.Value = CInt(GetSettingDB("Trends", "Settings", "FontScalingValue", "11"))


        Dim th As List(Of Theme) = AvailableThemes

        cboTheme.DataSource = Nothing
        cboTheme.DataSource = th
        cboTheme.DisplayMember = "DisplayName"
        cboTheme.ValueMember = "ThemeName"

        ' The active theme is matched against either ThemeName or OldThemeName, so a theme still
        ' stored under its older name selects the right entry. First requires at least one match.
        cboTheme.SelectedItem = th.Where(Function(x) x.ThemeName = C1.Win.C1Themes.C1ThemeController.ApplicationTheme Or
                                              x.OldThemeName = C1.Win.C1Themes.C1ThemeController.ApplicationTheme).First()


    End Sub

    ''' <summary>
    ''' Restores the theme captured at construction and writes no settings. This discards any
    ''' preview made in the combo.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        C1.Win.C1Themes.C1ThemeController.ApplicationTheme = currentTheme
        GlobalVars.ThemeName = currentTheme
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the name to SYS_INFO at once, separately from OK or Cancel, using a parameter rather
    ''' than string concatenation. GlobalVars.SysFriendlyName changes only after the command
    ''' succeeds. On failure a message is shown and the previous name is kept.
    ''' </summary>
    Private Sub btnSetFriendlyName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFriendlyName.Click
        Try
            Dim strUpdate As String =
                            "UPDATE SYS_INFO SET " &
                                "SYSI_FriendlyName = @friendlyName"

            businessLogic.DataAccess.ExecuteCommand(strUpdate, New String() {"@friendlyName", txtMenuButtonText.Text}, 600)
            GlobalVars.SysFriendlyName = txtMenuButtonText.Text
        Catch ex As Exception
            MsgBox("The friendly name could not be saved." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Trends")
        End Try

    End Sub

    ''' <summary>
    ''' The font size box is editable only while report font scaling is enabled.
    ''' </summary>
    Private Sub chkUseReportFont_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseReportFont.CheckedChanged
        udFont.Enabled = chkUseReportFont.Checked
    End Sub


End Class
