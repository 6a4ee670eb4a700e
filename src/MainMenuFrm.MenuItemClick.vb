' Routes every main-menu click from the `TrendsMenuItem` stored in the clicked item's `Tag`. Items
' keyed 998000–998999, and other items whose first action name contains ".dll", open as modules. A
' module uses a button in `OpenModulesFlowLayoutPanel`, named after it, as the record that it is
' open: a running module is restored, a stale button is removed, and otherwise the launch settings
' are written to the database before `DoAction` runs. Remaining items dispatch by reserved numeric
' key, by a code letter whose action comes from a menu table, or by the action name of a built-in
' form. Errors not caught inside a branch reach one outer handler that only logs.
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Utils.Captions
Imports CYBELIO.Trends.Utils.Constants
Imports CYBELIO.Trends.Utils.Extensions
Imports CYBELIO.Trends.Utils.Helpers
Imports CYBELIO.Trends.Utils.WinApi
Imports CYBELIO.Windows
Imports CYBELIO.Winforms
Imports CYBELIO.Winforms.Message
Imports C1.Win.C1Command
Imports Serilog
Imports UpdateClient.Services
Imports UpdaterApi.Dto

Partial Class MainMenuFrm
    Inherits Form

#Region "MainMenu--MenuItemClick"
    ''' <summary>
    ''' The sender must be a `ToolStripMenuItem`; a `Nothing` tag fails at the first `NumericKey`
    ''' range test and ends in the outer `Catch`, so the later `IsNot Nothing` check never sees it.
    ''' </summary>
    Private Async Sub MenuItemClick(s As Object, e As EventArgs)

        ' Anything thrown below and not caught by an inner `Try` is logged here without any
        ' message to the user.
        Try
            '******************************************************************************

            Dim x As Integer
            Dim SqlStr As String
            Dim sItemClickedTag As TrendsMenuItem

            ' `sSearchAction` and `sSearchActionCode` are filled only by the T, M and B table
            ' lookups and read together at the `DoAction` call near the end.
            Dim sSearchAction As String
            Dim sSearchActionCode As String

            Dim cHeader As String

            '******************************************************************************

            sItemClickedTag = CType(CType(s, ToolStripMenuItem).Tag, TrendsMenuItem)

            'Perform Action.

            '***********************FOR CASH ZOO MODULES*----*******************************'

            'Cash Zoo Module.
            If (sItemClickedTag.NumericKey >= 998000) AndAlso (sItemClickedTag.NumericKey < 999000) Then

                ' The version string is compared exactly, so only these four values block the
                ' screen; any other value, including an unrecognised one, passes.
                If GlobalVars.ActualSQLEngineVersion = "2000" Or GlobalVars.ActualSQLEngineVersion = "2005" Or GlobalVars.ActualSQLEngineVersion = "2008" Or GlobalVars.ActualSQLEngineVersion = "2008R2" Then
                    MsgBox("Your server needs upgraded before accessing new trends screens. Please call CYBELIO to schedule an upgrade at (555)555-0100", MsgBoxStyle.Information, "Trends Upgrade")
                    Exit Sub
                End If

                ' Both `Replace` calls are case-sensitive and remove every occurrence, e.g.
                ' "TrendsPayroll.dll" gives "Payroll", while ".DLL" would be kept.
                Dim ModuleDllName As String = sItemClickedTag.ActionNameOne.Replace("Trends", "").Replace(".dll", "") 'may want to just find out what they called the assembly
                ' A suffix is added only for a non-empty second action name, e.g. "Payroll" plus
                ' "Checks" gives "Payroll~Checks". In VB a `Nothing` string equals "", so
                ' `Nothing` also gives plain "Payroll".
                Dim ModuleName As String = $"{ModuleDllName}{If(sItemClickedTag.ActionNameTwo = "", "", $"~{sItemClickedTag.ActionNameTwo}")}"


                ' Button names in the panel act as the list of open modules, matched by exact,
                ' case-sensitive name.
                Dim isOpen = OpenModulesFlowLayoutPanel.Controls.OfType(Of Button)().Where(Function(control) control.Name = ModuleName).Count > 0
                If isOpen Then
                    If IsModuleRunning(sItemClickedTag) Then 'push to front if not hidden
                        ' Only `Action1` and `Action2` are rewritten when restoring; `Key` keeps
                        ' its last value, and `Action1` is stored here without the lowercasing
                        ' applied on a fresh launch.
                        SaveSettingDB("Trends", "Settings", "Action1", sItemClickedTag.ActionNameTwo)
                        SaveSettingDB("Trends", "Settings", "Action2", sItemClickedTag.ActionNameThree)
                        Dim moduleButton = OpenModulesFlowLayoutPanel.Controls.OfType(Of Button)().Where(Function(control) control.Name = ModuleName).First()
                        ' The button's text colour is set opposite to the theme's icon colour so
                        ' it stays readable on that theme.
                        If CurrentTheme.IconColor = ThemeIconColor.White Then
                            moduleButton.ForeColor = Color.Black
                        Else
                            moduleButton.ForeColor = Color.White
                        End If
                        ToggleModuleVisibility(sItemClickedTag, WinApi.ShowWindowCommands.SW_RESTORE)

                    Else ' remove it from the flowlayout
                        ' Removing the stale button does not relaunch the module; the next click
                        ' finds no button and starts it.
                        OpenModulesFlowLayoutPanel.Controls.RemoveByKey(ModuleName)
                    End If

                Else
                    ' The three settings are written before `DoAction`, so the database already
                    ' holds this item's values when the launch begins.
                    SaveSettingDB("Trends", "Settings", "Key", ModuleDllName)
                    SaveSettingDB("Trends", "Settings", "Action1", LCase(sItemClickedTag.ActionNameTwo))
                    SaveSettingDB("Trends", "Settings", "Action2", sItemClickedTag.ActionNameThree)


                    Try
                        DoAction(sItemClickedTag, sItemClickedTag.Code, sItemClickedTag.Text)

                    Catch ex As Exception
                        ' This branch shows the failure with its stack trace but does not log it,
                        ' unlike the general .dll branch.
                        MessageBox.Show(String.Format("Unable to load module. Please report this problem to CYBELIO.{0}{1}{2}", vbCrLf & vbCrLf, ex.Message, ex.StackTrace))

                    End Try


                End If

                '***********************END CASH ZOO MODULES*----*******************************'

                '*****************************************************************************
                '***********************Selected Module is a .dll ----*************************

            ElseIf sItemClickedTag IsNot Nothing _
                AndAlso sItemClickedTag.ActionNameOne IsNot Nothing _
                AndAlso TypeOf sItemClickedTag Is TrendsMenuItem _
                AndAlso sItemClickedTag.ActionNameOne.ToLower().Contains(".dll") _
                AndAlso Not (sItemClickedTag.ActionNameOne.Contains("TrendsOffSiteBackup.dll")) Then

                ' Reached for items outside 998000–998999 whose first action name contains ".dll"
                ' in any case, minus "TrendsOffSiteBackup.dll", which is matched case-sensitively
                ' and is handled by name further down. Apart from skipping the engine-version gate
                ' and logging launch failures, this repeats the module branch above.
                Dim ModuleDllName As String = sItemClickedTag.ActionNameOne.Replace("Trends", "").Replace(".dll", "") 'may want to just find out what they called the assembly
                Dim ModuleName As String = $"{ModuleDllName}{If(sItemClickedTag.ActionNameTwo = "", "", $"~{sItemClickedTag.ActionNameTwo}")}"

                If OpenModulesFlowLayoutPanel.Controls.OfType(Of Button)().Where(Function(control) control.Name = ModuleName).Count > 0 Then
                    If IsModuleRunning(sItemClickedTag) Then 'push to front if not hidden
                        SaveSettingDB("Trends", "Settings", "Action1", sItemClickedTag.ActionNameTwo)
                        SaveSettingDB("Trends", "Settings", "Action2", sItemClickedTag.ActionNameThree)
                        Dim moduleButton = OpenModulesFlowLayoutPanel.Controls.OfType(Of Button)().Where(Function(control) control.Name = ModuleName).First()
                        If CurrentTheme.IconColor = ThemeIconColor.White Then
                            moduleButton.ForeColor = Color.Black
                        Else
                            moduleButton.ForeColor = Color.White
                        End If
                        ToggleModuleVisibility(sItemClickedTag, WinApi.ShowWindowCommands.SW_RESTORE)

                    Else ' remove it from the flowlayout
                        OpenModulesFlowLayoutPanel.Controls.RemoveByKey(ModuleName)
                    End If
                Else
                    SaveSettingDB("Trends", "Settings", "Key", ModuleDllName)
                    SaveSettingDB("Trends", "Settings", "Action1", LCase(sItemClickedTag.ActionNameTwo))
                    SaveSettingDB("Trends", "Settings", "Action2", sItemClickedTag.ActionNameThree)


                    Try

                        DoAction(sItemClickedTag, sItemClickedTag.Code, sItemClickedTag.Text)


                    Catch ex As Exception
                        logger.Here().Error(ex, $"Unable to load module ({ModuleDllName}).")
                        MessageBox.Show(String.Format("Unable to load module ({0}). Please report this problem to CYBELIO.{1}{2}{3}", ModuleDllName, vbCrLf & vbCrLf, ex.Message, ex.StackTrace))

                    End Try

                End If
                '***********************END .dll Modules--------*************************
                '*****************************************************************************
            Else


                ' `ActionNameOne` equal to "" (or `Nothing`) selects dispatch by key or code
                ' letter; any other value is matched by name at the final `Select Case`.
                If sItemClickedTag.ActionNameOne = "" Then

                    'NumericKeys correspondence to Buttons on the Main Menu.

                    If sItemClickedTag.NumericKey > 0 And Not Regex.IsMatch(sItemClickedTag.Code.ToString, "^(?:T|M|B|S)\d+$", RegexOptions.IgnoreCase Or RegexOptions.Multiline) Then

                        ' Reached when `NumericKey` is positive and `Code` is not one letter T, M,
                        ' B or S followed by digits; e.g. code "X" with key 999010 opens the
                        ' exports folder, while code "T12" goes to the button branch.
                        x = sItemClickedTag.NumericKey

                        ' Only the reserved 999xxx keys listed here do anything; any other key
                        ' returns at once.
                        Select Case x
                            Case 999001     'Load All Modules Button.
                                Dim allOtherToolStripMenuItems As List(Of ToolStripMenuItem)
                                Using allToolStripMenuItemsControls As New MenuStripHelper()
                                    Dim allToolStripMenuItems = allToolStripMenuItemsControls.GetAllToolStripMenuItems(MainContextMenuStrip)

                                    ' "Void Payroll Check" sorts first because its key is
                                    ' `Chr(0)`; all others sort by text with a leading "&"
                                    ' removed, so "&Log Off" sorts as "Log Off".
                                    allOtherToolStripMenuItems = allToolStripMenuItems.OrderBy(Function(menuItem) If(EqualsAny(menuItem.Text, "Void Payroll Check"), Chr(0).ToString(), Regex.Replace(menuItem.Text, "^&", ""))).ToList()
                                End Using

                                If allOtherToolStripMenuItems Is Nothing Then Exit Sub

                                ' The splash is shown and forced to the foreground before each
                                ' item and closed after it, so it sits above whatever that item
                                ' opens.
                                For Each item In allOtherToolStripMenuItems
                                    SplashFrm.ShowSplash(False)

                                    WinApi.SetForegroundWindow(CType(SplashFrm.Handle, Integer)) 'keeps splash screen in the foreground

                                    If Not EqualsAny(item.Text, "&Log Off", "Exit Trends", "Load All Trends Modules", "Load MainMenu Forms", "&Change Login Password", "&Display Current Users", "&Superintendent Screen", "&Perform Workstation Backup", "&Always on Top", "Display &High-Color Screens", "CYBELIO SQL Query Analyzer", "FTP Database to CYBELIO", "Get Database From CYBELIO", "Get File From CYBELIO", "Database Repair", "Trends Update", "Trends Help", "About Trends") Then
                                        ' Only items whose tag's first action name ends in ".dll",
                                        ' ignoring case, are clicked. `PerformClick` raises that
                                        ' item's `Click` event on this thread before the loop
                                        ' moves on.
                                        If item.Tag IsNot Nothing AndAlso TypeOf item.Tag Is TrendsMenuItem AndAlso CType(item.Tag, TrendsMenuItem).ActionNameOne IsNot Nothing AndAlso CType(item.Tag, TrendsMenuItem).ActionNameOne.ToLower().EndsWith(".dll") Then item.PerformClick()
                                    End If

                                    SplashFrm.CloseSplash()

                                Next

                            Case 999002     'Load Other MainMenu Forms.
                                Dim otherMainMenuToolStripMenuItems As List(Of ToolStripMenuItem)
                                Using otherMainMenuToolStripMenuItemsControls As New MenuStripHelper()
                                    otherMainMenuToolStripMenuItems = otherMainMenuToolStripMenuItemsControls.GetAllToolStripMenuItems(MainContextMenuStrip)
                                End Using

                                If otherMainMenuToolStripMenuItems Is Nothing Then Exit Sub

                                For Each tsmi As ToolStripMenuItem In otherMainMenuToolStripMenuItems
                                    SplashFrm.ShowSplash(False)

                                    WinApi.SetForegroundWindow(CType(SplashFrm.Handle, Integer)) 'keeps splash screen in the foreground

                                    ' The texts clicked here are exactly the ones the 999001 loop
                                    ' skips, minus its first four entries, and there is no .dll
                                    ' filter.
                                    If EqualsAny(tsmi.Text, "&Change Login Password", "&Display Current Users", "&Superintendent Screen", "&Perform Workstation Backup", "&Always on Top", "Display &High-Color Screens", "CYBELIO SQL Query Analyzer", "FTP Database to CYBELIO", "Get Database From CYBELIO", "Get File From CYBELIO", "Database Repair", "Trends Update", "Trends Help", "About Trends") Then tsmi.PerformClick()

                                    SplashFrm.CloseSplash()
                                Next

                            ' Keys 999010, 999011 and 999015 open the save location for CSV, PDF
                            ' and text exports respectively.
                            Case 999010     'Exports Folder
                                FileHelper.OpenTrendsSaveLocation(ExportFileType.CSV)

                            Case 999011     'Reports Folder
                                FileHelper.OpenTrendsSaveLocation(ExportFileType.PDF)

                            Case 999015     'Payroll Interfaces
                                FileHelper.OpenTrendsSaveLocation(ExportFileType.Text)

                            Case 999030     'Settings
                                Dim settingsDialog As New SettingsForm(businessLogic)
                                ' Cancelling leaves the settings unchanged. On OK the new settings
                                ' replace `MainMenuSettings`, and `AlwaysOnTop` takes effect at
                                ' once.
                                If settingsDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
                                Module1.MainMenuSettings = settingsDialog.MenuSettings
                                Me.TopMost = Module1.MainMenuSettings.AlwaysOnTop


                            Case Else

                                Exit Sub

                        End Select

                    Else

                        ' `Action1` is cleared so no earlier module's action stays stored for a
                        ' button launch.
                        SaveSettingDB("Trends", "Settings", "Action1", "")

                        ' The permission key is the code's first letter plus `NumericKey`, e.g.
                        ' code "T5" with key 42 checks "T42". An empty code makes `Substring`
                        ' throw, which ends in the outer `Catch`.
                        If CanUserRunMod(sItemClickedTag.Code.Substring(0, 1) & sItemClickedTag.NumericKey) = False Then
                            ' Only the user with ID 32 sees this message; for everyone else a
                            ' denied click silently does nothing.
                            If GlobalVars.UserID = 32 Then
                                MessageBox.Show("User cannot run this module.")
                            End If
                            Exit Sub
                        End If

                        ' A first letter with no case here leaves `sSearchAction` as `Nothing`,
                        ' and `Trim` of `Nothing` returns "", so nothing launches.
                        Select Case sItemClickedTag.Code.Substring(0, 1)
                            Case "T"      'Work/Top Buttons
                                Select Case sItemClickedTag.NumericKey
                                    Case 100000     'Help Manual
                                        ' The path is built by plain concatenation, so `WrkDir`
                                        ' must end with a path separator.
                                        If (File.Exists(GlobalVars.WrkDir & "Trends2000.chm")) Then
                                            System.Diagnostics.Process.Start(GlobalVars.WrkDir & "Trends2000.chm")
                                        Else
                                            MsgBox("File does not exist in directory.", MsgBoxStyle.Information, "Trends")
                                        End If
                                        Exit Sub

                                    Case 200000     'About Button
                                        AboutFrm.Show()
                                        Exit Sub

                                    Case 300000     'Exit System Button
                                        ' `BadShutdown` is written as `False` to the database only
                                        ' when the global flag is already `False`.
                                        If GlobalVars.BadShutDown = False Then
                                            SaveSettingDB("Trends", "Settings", "BadShutdown", False)
                                        End If

                                        'This is somewhat hardcoded and only checks sys ID.  If need be this should/could be set within the initial texting setup and then fed back to a global var at some point.
                                        If GlobalVars.SysIdNum <> 830 And (GlobalVars.DBName.IndexOf("TRNDS2") = 0) Then SaveSettingXml("Trends", "Settings", "workingdb", "TrendsSQL")

                                        OnMainMnuExitClicked()
                                        Exit Sub

                                    Case Else

                                        ' Only the first matching row is read. Action type 2 ends
                                        ' the click without launching, and a missing row shows a
                                        ' message and returns.
                                        SqlStr = "SELECT * FROM dba_Menu_Top WHERE TMNU_autoinc_key = " & sItemClickedTag.NumericKey
                                        Using dt = DataAccess.GetMenuDataTable(SqlStr, Nothing, 30)
                                            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                                If CInt(dt.Rows(0)("TMNU_Action_Type").ToString()) = 2 Then
                                                    Exit Sub
                                                Else
                                                    sSearchAction = dt.Rows(0)("TMNU_Action_Name_One").ToString
                                                End If
                                            Else
                                                MsgBox("No Action Found For " & sItemClickedTag.Text, MsgBoxStyle.Exclamation, "Trends")
                                                Exit Sub
                                            End If

                                        End Using

                                        ' `DoAction` receives this rebuilt code, e.g. key 42 gives
                                        ' "T42", not the item's own `Code`.
                                        sSearchActionCode = "T" & sItemClickedTag.NumericKey

                                End Select

                            Case "M"

                                Select Case sItemClickedTag.NumericKey

                                    Case 500000     'System/Mid Buttons
                                        ' This case returns before the timers are switched back on
                                        ' at the end, so both timers stay off after the SQL tool
                                        ' opens.
                                        timerMisc.Enabled = False
                                        timerLockout.Enabled = False

                                        Cursor.Current = Cursors.WaitCursor

                                        ShowSqlTool()

                                        Cursor.Current = Cursors.Default
                                        Exit Sub

                                    Case Else

                                        ' Same lookup as the top-button table, but on the
                                        ' mid-button columns.
                                        SqlStr = "SELECT * FROM dba_Menu_Mid WHERE MMNU_autoinc_key = " & sItemClickedTag.NumericKey
                                        Using dt = DataAccess.GetMenuDataTable(SqlStr, Nothing, 30)
                                            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                                If CInt(dt.Rows(0)("MMNU_Action_Type").ToString()) = 2 Then
                                                    Exit Sub
                                                Else
                                                    sSearchAction = dt.Rows(0)("MMNU_Action_Name_One").ToString
                                                End If
                                            Else
                                                MsgBox("No Action Found For " & sItemClickedTag.Text, MsgBoxStyle.Exclamation, "Trends")
                                                Exit Sub
                                            End If
                                        End Using
                                        sSearchActionCode = "M" & sItemClickedTag.NumericKey

                                End Select

                            ' Bottom buttons have no action-type check: any found row supplies an
                            ' action.
                            Case "B"      'Bottom Buttons
                                SqlStr = "SELECT * FROM dba_Menu_Btm WHERE BMNU_autoinc_key = " & sItemClickedTag.NumericKey
                                Using dt = DataAccess.GetMenuDataTable(SqlStr, Nothing, 30)
                                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                        sSearchAction = dt.Rows(0)("BMNU_Action_Name_One").ToString
                                    Else
                                        MsgBox("No Action Found For " & sItemClickedTag.Text, MsgBoxStyle.Exclamation, "Trends")
                                        Exit Sub
                                    End If
                                    sSearchActionCode = "B" & sItemClickedTag.NumericKey
                                End Using


                            Case "S"      'Sub Buttons.
                                SqlStr = "SELECT * FROM dba_Menu_Sub WHERE SMNU_autoinc_key = " & sItemClickedTag.NumericKey

                        End Select


                        ' An empty action launches nothing, but the timers below are still
                        ' switched on.
                        If Trim(sSearchAction) = "" Then
                        Else
                            cHeader = sItemClickedTag.Text
                            Cursor.Current = Cursors.WaitCursor
                            ' The item's display text is passed as the header for the launched
                            ' screen.
                            DoAction(sItemClickedTag, sSearchActionCode, cHeader)
                            Cursor.Current = Cursors.Default
                        End If

                        'Turn On TimerMisc
                        timerMisc.Enabled = True
                        timerLockout.Enabled = True

                    End If

                Else

                    ' Names are matched exactly; an unmatched name does nothing.
                    Select Case sItemClickedTag.ActionNameOne

                        Case "TrendsOffSiteBackup.dll"

                            ' The off-site backup runs only when `ServiceCatalog` is positive;
                            ' otherwise the click does nothing.
                            If GlobalVars.ServiceCatalog > 0 Then
                                Dim backupForm As New CYBELIOBackupfrm(businessLogic)
                                backupForm.Backup(1, 0)
                            End If

                        Case "TrendsUpdatesNew"
                            'Open the updater
                            Dim updater As New UpdateClass(businessLogic, False)


                        Case "RestoreDB"
                            Dim backupFrm2 As New CYBELIOBackupfrm()
                            backupFrm2.shellServiceClientInterface(False, False)


                        Case "SetupMFA"
                            Dim mfaFrm As New CYBELIO.Trends.Winforms.Forms.frmMFASetup(businessLogic)
                            mfaFrm.Show()


                        Case "GiveFeedback"
                            Dim feedbackFrm As New CYBELIO.Trends.Winforms.Forms.FrmFeedback(businessLogic)
                            feedbackFrm.Show()


                        Case "ExportScreen"
                            Dim exportForm As New Trends_Export.frmMain(businessLogic)
                            exportForm.Show()

                        Case "ChgLoginPassFrm" 'Change Password.
                            ' The form is disposed by `Using` as soon as `ChngUserNM` returns.
                            Using objLoginPassFrm As New ChgLoginPassFrm(businessLogic)
                                objLoginPassFrm.ChngUserNM()
                                objLoginPassFrm.Close()
                            End Using


                        Case "CYBELIOBackupfrm" 'Backup.
                            Dim cybelioBackup As New CYBELIOBackupfrm(businessLogic)
                            cybelioBackup.Backup(0, 0)

                        Case "LogOnFrm" 'Log Off.

                            ' Proxy processes are filtered to this process's session, so copies
                            ' run by other sessions on the same machine are left alone.
                            Dim thisID = Process.GetCurrentProcess().SessionId
                            Dim proxyProcs = System.Diagnostics.Process.GetProcessesByName(PROXY_PROCESS_NAME).Where(Function(proc) proc.SessionId = thisID).ToList()


                            ' The prompt, proxy kill and form closing happen only when a module is
                            ' running; otherwise log-off goes straight to the logon dialog.
                            If IsModuleRunning() = True Then  'figure out how to tell if tabled form is open

                                Select Case MsgBox("Are you sure you would like to log off? There are screens open.", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Exit")
                                    Case MsgBoxResult.Yes
                                        logger.Here().Information($"User decided to log out of trends despite open menu items. Pass_autoinc_key = { GlobalVars.UserID} AND User_Computer_Name = '{GlobalVars.ComputerNM}")

                                        For Each p In proxyProcs
                                            logger.Here().Information("Stopping running MainMenuProxy.")
                                            p.Kill()
                                        Next

                                        ' Open forms are copied to a list first, because closing a
                                        ' form while enumerating `Application.OpenForms` changes
                                        ' that collection and makes the loop throw.
                                        Dim openForms = New List(Of Form)()
                                        For Each frmItem As Form In Application.OpenForms
                                            openForms.Add(frmItem)
                                        Next
                                        For Each frmItem As Form In openForms
                                            ' Forms are kept by their `Name` property, so the
                                            ' logon, main-menu and menu-bar forms survive the
                                            ' log-off.
                                            If frmItem.Name <> "LogOnFrm" And frmItem.Name <> "MainMenuFrm" And frmItem.Name <> "MenuBarFrm" Then
                                                frmItem.Close()
                                            End If
                                        Next

                                    Case Else

                                        Exit Sub
                                End Select


                            End If

                            ' `UserID` is reset before the modal logon dialog so the next login
                            ' sets it afresh.
                            GlobalVars.UserID = 0 'new login so make sure it gets updated.
                            Dim logOnForm As New LogOnFrm(businessLogic)
                            logOnForm.ShowDialog()

                        Case "SuperFrm"
                            Dim superForm As New SuperFrm(businessLogic)
                            superForm.Show()

                        Case "FrmUserStatus"
                            Dim userStatusForm As New FrmUserStatus(businessLogic)
                            userStatusForm.Show()

                    End Select

                End If

            End If

        Catch ext As Exception
            ' Only the message text is logged, not the exception object or its stack trace.
            logger.Here().Error(String.Format("An error occurred. {0}Error:{1}", vbCrLf & vbCrLf, ext.Message))

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Opens the SQL tool. Kept out of MenuItemClick, so the menu still runs where the tool's WPF
    ''' host cannot load.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub ShowSqlTool()
        ' `Show(Me)` makes the main menu the owner, so the SQL form stays above it and is
        ' minimised and closed with it.
        Dim sqlForm As New SQLFrm(businessLogic)
        sqlForm.Show(Me)
    End Sub

End Class
