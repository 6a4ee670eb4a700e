Imports System.Reflection
Imports System.Drawing

''' <summary>The menu bar and the main menu, reached by signing in as the program starts.</summary>
Public Class MenuBarTests

    Private Const Support As String = "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key, PASS_grp_autoinc_key, PASS_acct_grp_autoinc_key, PASS_All_Acct_Codes, PASS_BackupConverter, PASS_UserBadLoginAttempts, PASS_UserLocked, MFA_Method) VALUES (32, 'support', 'support', 1, 0, 0, 0, 0, 0, 0, 0)"

    ''' <summary>Signs in; when the bar shows, runs act on it, then closes it (Exit Trends). Other windows go to other.</summary>
    Private Shared Function OnBar(bl As IBusinessLogic, user As String, act As Action(Of MainMenuFrm), Optional other As Action(Of Form) = Nothing) As List(Of String)
        ' The callbacks run inside LoginTests.OnLogin, so failure carries an exception from act
        ' back out to this method. signedIn marks that the first logon form has already been
        ' filled in.
        Dim failure As Exception = Nothing, signedIn = False
        Dim shown = LoginTests.OnLogin(bl, Sub(logOn)
                                               ' Any later logon form (after Log Off, or a sign-in
                                               ' as another user from the crown) goes to other
                                               ' instead of being signed in again. Without this
                                               ' check, each new logon form would sign in as user
                                               ' again, and a test that logs off could never end
                                               ' its session.
                                               If signedIn Then
                                                   other?.Invoke(logOn)
                                                   Exit Sub
                                               End If
                                               signedIn = True
                                               ' The user name doubles as the password, which is
                                               ' why every sign-in row these tests insert keeps the
                                               ' two the same.
                                               logOn.txtC1Username.Text = user
                                               logOn.txtC1Password.Text = user
                                               logOn.btnC1Login.PerformClick()
                                           End Sub,
                                       Sub(f)
                                           ' Message boxes, the settings form and every other
                                           ' window that is not the bar go to other. When other is
                                           ' Nothing they are left alone.
                                           Dim bar = TryCast(f, MainMenuFrm)
                                           If bar Is Nothing Then
                                               other?.Invoke(f)
                                               Exit Sub
                                           End If
                                           Try
                                               act(bar)
                                           Catch ex As Exception
                                               failure = ex
                                           End Try
                                           ' Closing the bar ends the session. act may already
                                           ' have closed or disposed it (exit, log off, a sign-in
                                           ' as another user), hence the check.
                                           If Not bar.IsDisposed Then bar.Close()
                                       End Sub)
        If failure IsNot Nothing Then Throw New Exception("On the bar", failure)
        ' The tests search these strings for message texts and for entries such as "[SplashFrm]".
        Return shown
    End Function

    ''' <summary>
    ''' Reads an instance member by name, whether public or not: a field if one exists, otherwise a
    ''' property. It reaches controls the form does not expose. If neither exists, GetProperty
    ''' returns Nothing and the call fails with a NullReferenceException. A value of another type
    ''' fails in CType.
    ''' </summary>
    Private Shared Function Member(Of T)(o As Object, name As String) As T
        Dim f = o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If f IsNot Nothing Then Return CType(f.GetValue(o), T)
        Return CType(o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), T)
    End Function

    ''' <summary>
    ''' Flattens the bar's main context menu depth first, with each item before its own drop-down
    ''' items. Separators and other non-menu items are skipped, together with anything below them.
    ''' </summary>
    Private Shared Function Menu(bar As MainMenuFrm) As IEnumerable(Of ToolStripMenuItem)
        Dim all As New List(Of ToolStripMenuItem)
        ' walk is declared before the lambda that uses it. By the time the lambda runs, the
        ' variable holds the lambda itself, so it can recurse into each DropDownItems collection.
        Dim walk As Action(Of ToolStripItemCollection) = Sub(items)
                                                              For Each i In items.OfType(Of ToolStripMenuItem)
                                                                  all.Add(i)
                                                                  walk(i.DropDownItems)
                                                              Next
                                                          End Sub
        walk(bar.MainContextMenuStrip.Items)
        Return all
    End Function

    ''' <summary>The program's folder (WrkDir) as Module1 finds it: where its assembly runs from.</summary>
    Private Shared ReadOnly Property ProgramDir As String = Path.GetDirectoryName(GetType(MainMenuFrm).Assembly.Location)

    ''' <summary>
    ''' Takes the first item in Menu's order whose text, with its ampersands removed, equals text.
    ''' "&amp;Log Off" therefore matches "Log Off". When no item matches it returns Nothing, and the
    ''' caller's PerformClick then throws.
    ''' </summary>
    Private Shared Function Item(bar As MainMenuFrm, text As String) As ToolStripMenuItem
        Return Menu(bar).FirstOrDefault(Function(m) m.Text.Replace("&", "") = text)
    End Function

    ''' <summary>
    ''' One button per open module window, named by the module and listed in panel order. It is
    ''' empty once every module window has closed.
    ''' </summary>
    Private Shared Function ModuleButtons(bar As MainMenuFrm) As List(Of String)
        Return bar.OpenModulesFlowLayoutPanel.Controls.OfType(Of Button).Select(Function(b) b.Name).ToList()
    End Function

    ''' <summary>
    ''' Matches the caption exactly and only among visible forms. It returns Nothing while the
    ''' window is still being shown, which is why callers pump until it is found.
    ''' </summary>
    Private Shared Function OpenForm(text As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = text AndAlso f.Visible)
    End Function

    <Fact>
    Public Sub BarShowsAtTheTopAndDropsTheMainMenu()
        Dim bl = FreshCatalog(ExampleData())
        ' These flags start false and the lists Nothing, so a bar that never showed fails the
        ' assertions instead of passing them.
        Dim menuShown = False, restoredMenu = False, items As List(Of String) = Nothing, bounds As Rectangle
        OnBar(bl, "demo", Sub(bar)
                              Dim btnMain = Member(Of Button)(bar, "btnMain")
                              ' The bounds and the item texts are taken before any click, as the
                              ' bar was laid out at start-up.
                              bounds = bar.Bounds
                              items = Menu(bar).Select(Function(m) m.Text).ToList()
                              XClick(btnMain)
                              ' Pump's result records whether the condition became true while the
                              ' message loop ran.
                              menuShown = LoginTests.Pump(Function() bar.MainContextMenuStrip.Visible)
                              ' The menu is closed first, so that the restore below has to show it
                              ' again for the check to pass.
                              bar.MainContextMenuStrip.Close()
                              ' The taskbar entry is the minimised MenuBarFrm: restoring it drops the menu again.
                              Dim helper = Application.OpenForms.OfType(Of MenuBarFrm).Single()
                              ' Only one MenuBarFrm may be open; Single throws otherwise.
                              helper.WindowState = FormWindowState.Normal
                              ' Windows sends the restored window a resize; X without a window manager does not.
                              GetType(Form).GetMethod("OnResize", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(helper, {EventArgs.Empty})
                              ' After the restore the menu is checked through btnMain's
                              ' ContextMenuStrip, which may still be Nothing when the restore did
                              ' not attach one.
                              restoredMenu = LoginTests.Pump(Function() btnMain.ContextMenuStrip IsNot Nothing AndAlso btnMain.ContextMenuStrip.Visible)
                              btnMain.ContextMenuStrip?.Close()
                          End Sub)
        ' Worked example: with a working area 1920 wide, the bar is CInt(1344.0) = 1344 wide and
        ' sits at (1920 − 1344) \ 2 = 288 from the left, flush with the top of the working area.
        Dim area = Screen.PrimaryScreen.WorkingArea
        Assert.Equal(area.Top, bounds.Top)
        Assert.Equal(CInt(area.Width * 0.7), bounds.Width)
        Assert.Equal((area.Width - bounds.Width) \ 2, bounds.Left)
        Assert.True(menuShown, "left click on the Trends button")
        Assert.True(restoredMenu, "taskbar restore")
        ' No rights and nothing licensed: the modules stay out of the menu, the utilities stay in.
        Assert.DoesNotContain("Applications", items)
        Assert.DoesNotContain("Budgeting Setup", items)
        Assert.Contains("Log Off", items)
        Assert.Contains("About Trends", items)
    End Sub

    <Fact>
    Public Sub SupportAdminOpensTogglesAndClosesADotNetModule()
        ' The menu row of Budgeting Setup (B18) asks for no funds.
        Dim bl = FreshCatalog(ExampleData().Concat({Support, MenuParents, "INSERT INTO dba_Menu_Btm (MMNU_autoinc_key, BMNU_autoinc_key, BMNU_descr, BMNU_action_name_one, BMNU_FundsReq) VALUES (7, 18, 'Budgeting Setup', 'TrendsBudget.dll', 0)"}).ToArray())
        Dim buttons As List(Of String) = Nothing, statusRows = 0, toggles As New List(Of Boolean), after As List(Of String) = Nothing
        Dim shown = OnBar(bl, "support", Sub(bar)
                                             ' The menu item and the module's window share the
                                             ' caption, so OpenForm finds the window by the item's
                                             ' text.
                                             Item(bar, "Budgeting Setup").PerformClick()
                                             LoginTests.Pump(Function() OpenForm("Budgeting Setup") IsNot Nothing)
                                             Dim window = OpenForm("Budgeting Setup")
                                             buttons = ModuleButtons(bar)
                                             statusRows = CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status WHERE BMNU_autoinc_key = 18"))
                                             ' Single expects exactly one module button and throws
                                             ' if there are more or none.
                                             Dim button = bar.OpenModulesFlowLayoutPanel.Controls.OfType(Of Button).Single()
                                             ' The bar keeps the shown module as its AcceptButton (X without a window manager keeps no minimised state).
                                             button.PerformClick()
                                             ' The first click must make the button the bar's
                                             ' AcceptButton and leave the window in Normal state.
                                             toggles.Add(bar.AcceptButton Is button AndAlso window.WindowState = FormWindowState.Normal)
                                             button.PerformClick()
                                             ' The second click on the same button clears
                                             ' AcceptButton, so the button toggles.
                                             toggles.Add(bar.AcceptButton Is Nothing)
                                             window.Close()
                                             ' The button disappears only after the window's close
                                             ' has been processed, so the test pumps until the
                                             ' panel is empty.
                                             LoginTests.Pump(Function() ModuleButtons(bar).Count = 0)
                                             after = ModuleButtons(bar)
                                         End Sub)
        Assert.Equal({"Budget"}, buttons)
        Assert.Equal(1, statusRows)
        Assert.Equal({True, True}, toggles)
        Assert.Empty(after)
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status WHERE BMNU_autoinc_key = 18")))
        ' DoAction hands the module the support administrator's access level.
        Assert.Equal("10", modSettings.GetSettingDB("Trends", "Settings", "AccessLvl", ""))
        Assert.Contains("[SplashFrm]", shown)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Name = "SplashFrm")
    End Sub

    ''' <summary>A top and a middle menu row, so that the start-up clean-up of rights has keys of every level.</summary>
    Private Const MenuParents As String = "INSERT INTO dba_Menu_Top (TMNU_autoinc_key) VALUES (4); INSERT INTO dba_Menu_Mid (TMNU_autoinc_key, MMNU_autoinc_key) VALUES (4, 1)"

    ''' <summary>
    ''' Builds a bottom menu row with no description. The arguments come key first and then the
    ''' middle row, while the columns list the middle row first. For example, BtmRow(60, 2, "x.dll",
    ''' 0) gives VALUES (2, 60, 'x.dll', 0). dll goes into the SQL between single quotes as given,
    ''' so it must not contain one.
    ''' </summary>
    Private Shared Function BtmRow(key As Integer, mid As Integer, dll As String, funds As Integer) As String
        Return $"INSERT INTO dba_Menu_Btm (MMNU_autoinc_key, BMNU_autoinc_key, BMNU_action_name_one, BMNU_FundsReq) VALUES ({mid}, {key}, '{dll}', {funds})"
    End Function

    <Fact>
    Public Sub LegacyModuleOpensThroughTheProxyAndItsClosingDropsTheButton()
        ' Bottom row 1 under middle row 1, which MenuParents supplies, linked to a module file
        ' that no setup row names.
        Dim bl = FreshCatalog(ExampleData().Concat({Support, MenuParents, BtmRow(1, 1, "TrendsChecks.dll", 0)}).ToArray())
        Dim buttons As List(Of String) = Nothing, after As List(Of String) = Nothing
        OnBar(bl, "support", Sub(bar)
                                 Item(bar, "Checks").PerformClick()
                                 ' This module's window caption differs from the item's text, so
                                 ' the pump waits for its own caption.
                                 LoginTests.Pump(Function() OpenForm("Trends Checks") IsNot Nothing)
                                 buttons = ModuleButtons(bar)
                                 OpenForm("Trends Checks").Close()
                                 ' Here Pump also gets a second argument, 2, as well as the
                                 ' condition. The button disappears only after the legacy window's
                                 ' closing has been processed.
                                 LoginTests.Pump(Function() ModuleButtons(bar).Count = 0, 2)
                                 after = ModuleButtons(bar)
                             End Sub)
        Assert.Equal({"Checks"}, buttons)
        Assert.Empty(after)
        ' Closing the legacy module also removes its User_Status row for key 1.
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status WHERE BMNU_autoinc_key = 1")))
    End Sub

    <Fact>
    Public Sub ModulesAreRefusedWithoutFundsDuringPayrollAndOnOldServers()
        ' The server reports SQL Server 2008 (10.0), which the sign-in reads: the first click is refused for it.
        ServerVersion = "10.0.1600.22"
        ' Budgeting Setup has no menu row, so it asks for funds; the support administrator has none here.
        Dim bl = FreshCatalog(ExampleData().Concat({Support, MenuParents, BtmRow(60, 2, "TrendsNewPayrollAuth.dll", 0), "UPDATE Payr_info SET PRIN_in_progress = 1"}).ToArray())
        Dim buttons As List(Of String) = Nothing
        Dim shown = OnBar(bl, "support", Sub(bar)
                                             ' The first click is refused for the server version
                                             ' alone. Changing ActualSQLEngineVersion before the
                                             ' second click gets past that check, so the second
                                             ' refusal is the funds one.
                                             Item(bar, "Budgeting Setup").PerformClick()
                                             GlobalVars.ActualSQLEngineVersion = "2019"
                                             Item(bar, "Budgeting Setup").PerformClick()
                                             ' Payroll shows once MFA is set up; a theme change rebuilds the menu.
                                             GlobalVars.UserMFASetup = True
                                             ' Picks the first theme whose name differs from the
                                             ' current one, so the rebuild really happens. With
                                             ' only one theme available, First throws.
                                             GlobalVars.ThemeName = Themes.AvailableThemes.First(Function(t) t.ThemeName <> GlobalVars.ThemeName).ThemeName
                                             Item(bar, "Payroll Authorization").PerformClick()
                                             buttons = ModuleButtons(bar)
                                         End Sub)
        ' Each refusal is found by the text of its message, and the full list of shown texts
        ' becomes the failure message.
        Assert.True(shown.Any(Function(t) t.Contains("You Currently Have No Funds Assigned")), String.Join(" / ", shown))
        Assert.True(shown.Any(Function(t) t.Contains("A user is in payroll processing")), String.Join(" / ", shown))
        Assert.True(shown.Any(Function(t) t.Contains("Your server needs upgraded")), String.Join(" / ", shown))
        ' None of the three clicks opened a module.
        Assert.Empty(buttons)
    End Sub

    ''' <summary>
    ''' The bar's start-up sync (doSyncRoutines) links each account transaction without a budget
    ''' to the budget row of its year whose code is its budgeted dimensions' values (a new row when none
    ''' has it), drops the budget rows it made that no account uses (a user's budget row stays), fills the
    ''' system year's empty job rows from the year before, drops the duplicate job details, and logs no error.
    ''' </summary>
    <Fact>
    Public Sub StartUpSyncLinksAccountsToBudgets()
        ' Three dimension columns for the year. In VB, −1 is True, so columns 1 and 2 are budgeted
        ' and column 3 is not. Example: account A, with values 1, 11 and 9, gets budget code "1" &
        ' "11" = "111", and the 9 of column 3 is left out.
        Dim dims = {"1, -1", "2, -1", "3, 0"}.Select(Function(d) $"INSERT INTO acct_dims (SYSI_id_num, ADIM_year, ADIM_col_number, ADIM_bused_YN, ADIM_acct_type) VALUES (1, 2027, {d}, 'E')")
        ' Each account takes id, dim1 and dim2 for dimension columns 1 and 2. Column 3 is always
        ' '9', which the budget code leaves out.
        Dim account = Function(id As String, dim1 As String, dim2 As String) $"INSERT INTO acct_trans (SYSI_id_num, ACTR_year, ACTR_id_num, DMV1_number, DMV2_number, DMV3_number) VALUES (1, 2027, '{id}', '{dim1}', '{dim2}', '9')"
        Dim detail = "INSERT INTO Trtmt_Job_Detl (TRJD_Fisyr, EMPL_autoinc_key) VALUES (2027, 1)"
        Dim job = Function(year As Integer, hours As Integer) $"INSERT INTO Trtmt_Job_Info (EMPL_autoinc_key, TRJOB_FisYR, TRJOB_Hrs_pw) VALUES (1, {year}, {hours})"
        Dim log As New LoginTests.LogRecorder
        ' The wrapper returned by LoginTests.Recorded passes log messages to log. Budget rows get
        ' keys 1 to 3 in insert order. Account A matches '111' (key 1). The 'stale' row carries
        ' PMLV and SCLV codes and no account uses it, so it is gone afterwards, while 'unused',
        ' with neither code, stays.
        Dim bl = LoginTests.Recorded(FreshCatalog(ExampleData().Concat(dims).Concat({
            "INSERT INTO budg_info (SYSI_id_num, BUDG_year, BUDG_id_num) VALUES (1, 2027, '111')",
            "INSERT INTO budg_info (SYSI_id_num, BUDG_year, BUDG_id_num) VALUES (1, 2027, 'unused')",
            "INSERT INTO budg_info (SYSI_id_num, BUDG_year, BUDG_id_num, PMLV_code, SCLV_code) VALUES (1, 2027, 'stale', '??', '??')",
            account("A", "1", "11"), account("B", "2", "21"), detail, detail, job(2026, 40), job(2027, 0)}).ToArray()), log)
        ' The duplicate detail row going away is the sign that the sync has finished, so the bar
        ' closes only after that.
        OnBar(bl, "demo", Sub(bar) LoginTests.Pump(Function() CInt(Scalar(bl, "SELECT COUNT(*) FROM Trtmt_Job_Detl")) = 1, 30))
        Dim links = bl.DataAccess.GetDataTable("SELECT a.ACTR_id_num + ' ' + b.BUDG_id_num + ' ' + CAST(b.BUDG_autoinc_key AS varchar) FROM acct_trans a JOIN budg_info b ON b.BUDG_autoinc_key = a.BUDG_autoinc_key ORDER BY 1")
        ' A links to the existing row '111', key 1. B needs '221', which does not exist, so a new
        ' row is made. It takes key 4, after the three inserted rows.
        Assert.Equal({"A 111 1", "B 221 4"}, links.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        Assert.Equal({"111", "221", "unused"}, bl.DataAccess.GetDataTable("SELECT BUDG_id_num FROM budg_info ORDER BY 1").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        Assert.Equal(40, CInt(Scalar(bl, "SELECT TRJOB_Hrs_pw FROM Trtmt_Job_Info WHERE TRJOB_FisYR = 2027")))
        ' No log line names the sync routine, meaning none of its steps logged an error.
        Assert.DoesNotContain("doSyncRoutines", String.Join(vbLf, log.Lines))
    End Sub

    <Fact>
    Public Sub CustomizedBarFadesHidesAndStaysBelowOtherWindows()
        Dim bl = FreshCatalog(ExampleData())
        ' Each starts opposite to its expected value, so a settings callback that never ran fails
        ' the assertions.
        Dim topMost = True, faded = 1.0, height = 0, themeSaved = ""
        OnBar(bl, "demo", Sub(bar)
                              ' The settings form this opens is handled by the second callback,
                              ' and the click returns after its OK has been applied.
                              Item(bar, "Customize Trends Bar").PerformClick()
                              topMost = bar.TopMost
                              ' The pointer left the bar long ago: the fade and hide timer takes the bar down.
                              Module1.MainMenuSettings.MouseLastSeen = Date.Now.AddMinutes(-1)
                              ' Waits for both the fade (down to the chosen minimum) and the hide
                              ' (down to a strip 3 pixels high).
                              LoginTests.Pump(Function() bar.Opacity <= 0.5 AndAlso bar.Height <= 3)
                              faded = bar.Opacity
                              height = bar.Height
                          End Sub,
                          Sub(f)
                              Dim settings = TryCast(f, SettingsForm)
                              If settings Is Nothing Then Exit Sub
                              settings.chkAutoFade.Checked = True
                              settings.FadeMinOpacity.Value = 50
                              ' The shortest delay and the fastest fade and hide speeds make the
                              ' bar go down within the pump's wait.
                              settings.FadeDelayUpDown.Value = settings.FadeDelayUpDown.Minimum
                              settings.FadeSpeedUpDown.Value = settings.FadeSpeedUpDown.Maximum
                              settings.chkAutoHide.Checked = True
                              settings.HideSpeedUpDown.Value = settings.HideSpeedUpDown.Maximum
                              settings.chkAlwaysOnTop.Checked = False
                              ' Moves to the next theme, wrapping to index 0 after the last one,
                              ' so the theme always changes when more than one exists.
                              settings.cboTheme.SelectedIndex = (settings.cboTheme.SelectedIndex + 1) Mod settings.cboTheme.Items.Count
                              ' The chosen theme's name is kept, to compare with what the OK
                              ' button stores.
                              themeSaved = CType(settings.cboTheme.SelectedItem, Themes.Theme).ThemeName
                              settings.btnOk.PerformClick()
                          End Sub)
        Assert.False(topMost)
        Assert.Equal(0.5, faded, 2)
        Assert.Equal(3, height)
        ' After OK, the choices are read back as stored settings strings.
        Assert.Equal("True", modSettings.GetSettingDB("Trends", "MenuSettings", "DoFade", ""))
        Assert.Equal("True", modSettings.GetSettingDB("Trends", "MenuSettings", "DoHide", ""))
        Assert.Equal("False", modSettings.GetSettingDB("Trends", "MenuSettings", "AlwaysOnTop", ""))
        Assert.Equal(themeSaved, modSettings.GetSettingDB("Trends", "Settings", "ThemeName", ""))
    End Sub

    ''' <summary>
    ''' A theme change rebuilds the main menu from the same rights. The menu tables hold only the
    ''' reviewer module's row, so the start-up clean-up of rights fails on its empty key lists, as
    ''' on SQL Server, and removes none.
    ''' </summary>
    <Fact>
    Public Sub ThemeChangeKeepsTheReviewersMenu()
        ' demo reviews requisitions and holds rights on Checks and Payroll Authorization (profile 3).
        Dim bl = FreshCatalog(ExampleData().Concat({"INSERT INTO APRV_Names (PASS_autoinc_key, APRV_Level) VALUES (1, 'R')", BtmRow(22, 1, "TrendsReqReviewer.dll", 0),
            "INSERT INTO Menu_Access (PASS_autoinc_key, MNAC_tmnu_autoinckey, MNAC_mmnu_autoinckey, MNAC_bmnu_autoinckey, MNAC_access) VALUES (1, 4, 1, 1, 6)",
            "INSERT INTO Menu_Access (PASS_autoinc_key, MNAC_tmnu_autoinckey, MNAC_mmnu_autoinckey, MNAC_bmnu_autoinckey, MNAC_access) VALUES (1, 4, 2, 60, 6)"}).ToArray())
        Dim before As List(Of String) = Nothing, after As List(Of String) = Nothing
        OnBar(bl, "demo", Sub(bar)
                              ' Texts lists the whole tree, nested items included, in menu order.
                              ' Ampersands are kept, since both lists come from the same source.
                              before = Texts(bar.MainContextMenuStrip.Items)
                              Item(bar, "Customize Trends Bar").PerformClick()
                              after = Texts(bar.MainContextMenuStrip.Items)
                          End Sub,
                          Sub(f)
                              Dim settings = TryCast(f, SettingsForm)
                              If settings Is Nothing Then Exit Sub
                              ' Only the theme changes, which is enough to trigger the menu
                              ' rebuild.
                              settings.cboTheme.SelectedIndex = (settings.cboTheme.SelectedIndex + 1) Mod settings.cboTheme.Items.Count
                              settings.btnOk.PerformClick()
                          End Sub)
        Assert.Contains("Review Requisitions", before)
        ' The lists must match item for item and in order, so the rebuild neither adds nor removes
        ' any right.
        Assert.Equal(before, after)
    End Sub

    <Fact>
    Public Sub PendingRequisitionReviewLightsTheBell()
        ' demo reviews requisition 1 of school 1, which nobody has approved yet.
        Dim bl = FreshCatalog(ExampleData().Concat({
            "INSERT INTO APRV_Names (PASS_autoinc_key, APRV_Level) VALUES (1, 'R')",
            "INSERT INTO req_info (SYSI_id_num, APRQ_reqnum, APRQ_status) VALUES (1, 1, 'O')",
            "INSERT INTO Req_Aprv (APRQ_autoinc_key, APRV_autoinc_key, RQAP_approved) VALUES (1, 1, 0)"}).ToArray())
        Dim lit = False, pending = False
        OnBar(bl, "demo", Sub(bar)
                              ' A bell colour typed into the Customize box that has no icon: the bell flashes without it.
                              Module1.MainMenuSettings.NotificationIconColor = "Orange"
                              ' A short interval makes the bar's periodic check for pending
                              ' reviews run at once.
                              bar.timerMisc.Interval = 100
                              ' Lit means the bell button is visible and its flash timer is
                              ' running.
                              lit = LoginTests.Pump(Function() bar.btnNotificationButton.Visible AndAlso bar.timerNotificationFlash.Enabled)
                              ' This condition is never true, so Pump simply keeps the message
                              ' loop running for a while before the menu item is read.
                              LoginTests.Pump(Function() False, 1)
                              ' Available, unlike Visible, does not depend on the menu being open,
                              ' so the pending-review item can be checked while the menu is
                              ' closed.
                              pending = bar.mnuPendRev.Available
                          End Sub)
        Assert.True(lit)
        Assert.True(pending)
    End Sub

    <Fact>
    Public Sub RemoteLogOffWarnsOnceThenEndsTheProgram()
        Dim bl = FreshCatalog(ExampleData())
        Dim ended = False
        Dim shown = OnBar(bl, "demo", Sub(bar)
                                          ' The administrator logs demo off (User_Status 45); no lockdown code is set.
                                          bl.DataAccess.ExecuteCommand("UPDATE User_Status SET USER_Logged_In = 45")
                                          ' Shortened so the lockout check notices the log-off
                                          ' straight away.
                                          bar.timerLockout.Interval = 100
                                          ' After the warning the next tick comes in 25 s; the test makes it short.
                                          LoginTests.Pump(Function() bar.IsDisposed OrElse bar.timerLockout.Interval = 25000)
                                          ' Shortened again so the final tick, which ends the
                                          ' program, comes without the 25 s wait.
                                          If Not bar.IsDisposed Then bar.timerLockout.Interval = 100
                                          ended = LoginTests.Pump(Function() bar.IsDisposed OrElse Not bar.Visible, 10)
                                      End Sub)
        ' The warning must appear exactly once, not on every tick.
        Assert.Equal(1, shown.Where(Function(t) t.Contains("is logging you off")).Count())
        Assert.True(shown.Any(Function(t) t.Contains("Trends will now shut down")), String.Join(" / ", shown))
        Assert.True(ended)
    End Sub

    ''' <summary>
    ''' The bar applies a dimension file that changed since the last update, here at
    ''' 21:15 after an update at 13:00 the same day. System 1 counts as an archive, which gets none.
    ''' </summary>
    <Fact>
    Public Sub DimensionFileChangedAfterNoonIsApplied()
        ' The update and the file's time fall on the same day. day.AddHours(21.25) is 21 h 15 min
        ' after that day's midnight, 8 h 15 min after the 13:00 update, so the file counts as
        ' changed since then.
        Dim day = Date.Today.AddDays(-1)
        ' The system number is moved to 2, because system 1 is treated as an archive and gets no
        ' dimension update. The dimension column row and the update row use system 2 and the year
        ' to match.
        Dim bl = FreshCatalog(ExampleData().Concat({"UPDATE SYS_INFO SET SYSI_id_num = 2",
            "INSERT INTO Menu_Access (PASS_autoinc_key, MNAC_tmnu_autoinckey, MNAC_mmnu_autoinckey, MNAC_bmnu_autoinckey, MNAC_access) VALUES (1, 4, 1, 1, 6)",
            "INSERT INTO acct_dims (SYSI_id_num, ADIM_year, ADIM_col_number) VALUES (2, 2027, 1)",
            $"INSERT INTO BoldCodeGM_updates (BCGM_UPDT_Fisyr, BCGM_UPDT_Update_Sw, BCGM_UPDT_LastUpdate) VALUES (2027, 0, '{day:yyyy-MM-dd} 13:00')"}).ToArray())
        ' The file sits in the program's folder under the year-prefixed name.
        Dim file = Path.Combine(ProgramDir, "2027Dim_Verify.txt")
        ' One pipe-separated line whose second field, 100, is the value expected in dim1_vals
        ' afterwards.
        IO.File.WriteAllText(file, "1|100|GENERAL FUND")
        IO.File.SetLastWriteTime(file, day.AddHours(21.25))
        Dim applied = False
        Try
            OnBar(bl, "demo", Sub(bar) applied = LoginTests.Pump(Function() CInt(Scalar(bl, "SELECT COUNT(*) FROM dim1_vals WHERE DMV1_number = '100'")) = 1))
        Finally
            IO.File.Delete(file)
        End Try
        Assert.True(applied)
    End Sub

    ''' <summary>
    ''' On every third tick of the bar's timer, the oldest unsent check register is written to
    ''' the warrant file, uploaded by SFTP (the local sshd, as the account .ci/run makes) and flagged
    ''' sent.
    ''' </summary>
    <Fact>
    Public Sub TreasuryWarrantFileIsUploadedBySftp()
        ' A unique temporary folder receives the upload, so runs do not see each other's files.
        Dim remote = Path.Combine(Path.GetTempPath(), "trends-sftp-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(remote)
        ' The folder is opened to everyone so that the SFTP account, a different system user, can
        ' write into it.
        Process.Start("chmod", $"777 ""{remote}""").WaitForExit()
        Dim port = FreePort()
        ' sshd runs in the foreground (-D) and logs to standard error (-e), listens only on the
        ' loopback address and on a free port, writes no PID file and accepts password logins.
        Dim sshd = Process.Start(New ProcessStartInfo("/usr/sbin/sshd", $"-D -e -p {port} -o ListenAddress=127.0.0.1 -o PidFile=none -o PasswordAuthentication=yes") With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            ' Treasury mode is on, and a user 'treas' has rights on menu keys 1 and 60. Register
            ' 122 is older than 123, and its check has no date, which makes its file unsendable.
            Dim bl = FreshCatalog(ExampleData().Concat({
                "UPDATE SYS_INFO SET SYSI_Treasury_Sw = 1",
                "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key) VALUES (5, 'treas', 'treas', 1)",
                "INSERT INTO Menu_Access (PASS_autoinc_key, MNAC_bmnu_autoinckey, MNAC_access) VALUES (5, 1, 1)",
                "INSERT INTO Menu_Access (PASS_autoinc_key, MNAC_bmnu_autoinckey, MNAC_access) VALUES (5, 60, 1)",
                "INSERT INTO acct_trans (SYSI_id_num, ACTR_year, ACTR_id_num) VALUES (1, 2027, '11-1000')",
                "INSERT INTO Chk_Reg (CKRG_Common, CKRG_fund, CKRG_datetime) VALUES (122, '11', '2026-12-09')",
                "INSERT INTO Chk_Reg (CKRG_Common, CKRG_fund, CKRG_datetime) VALUES (123, '11', '2026-12-10')",
                "INSERT INTO Checks (CHKS_fisyr, CHKS_fund, CHKS_number, CHKS_date, CHKS_amount, CHKS_payee_name, CHKS_printed_on_rpt) VALUES (2027, '11', 5001, '2026-12-10', 250, 'ACME SUPPLY', 123)",
                "INSERT INTO Chks_DETL (CHKS_autoinc_key, CKDT_encnum, CKDT_amount, CKDT_acct_classification) VALUES (1, '42', 250, 1)",
                "INSERT INTO Checks (CHKS_fisyr, CHKS_fund, CHKS_number, CHKS_amount, CHKS_payee_name, CHKS_printed_on_rpt) VALUES (2027, '11', 5000, 100, 'UNDATED', 122)",
                "INSERT INTO Chks_DETL (CHKS_autoinc_key, CKDT_encnum, CKDT_amount, CKDT_acct_classification) VALUES (2, '43', 100, 1)"}).ToArray())
            ' The SFTP connection settings are saved to the XML settings under "SFTP", where the
            ' bar reads them.
            Dim settings As New Dictionary(Of String, String) From {{"Host", "127.0.0.1"}, {"Port", CStr(port)}, {"BatchWarrantsUser", "trends-sftp"}, {"BatchWarrantsPassword", "trends-sftp"}, {"TestDir", remote}}
            For Each setting In settings
                modSettings.SaveSettingXml("Trends", "SFTP", setting.Key, setting.Value)
            Next
            Dim flag As Object = Nothing
            OnBar(bl, "treas", Sub(bar)
                                   bar.timerMisc.Interval = 100
                                   ' flag is refreshed on every poll, so the assertion after the
                                   ' session sees the last value read.
                                   LoginTests.Pump(Function()
                                                       flag = Scalar(bl, "SELECT CKRG_Treas_Ftp_Sw FROM Chk_Reg WHERE CKRG_Common = 123")
                                                       ' Register 123 reaching 2 is taken as flagged sent.
                                                       Return CInt(flag) = 2
                                                   End Function, 30)
                               End Sub)
            Assert.Equal(2, CInt(flag))
            ' The uploaded file for register 123 must hold exactly one line, the check's record
            ' starting with "3ACME SUPPLY".
            Assert.StartsWith("3ACME SUPPLY", File.ReadAllLines(Path.Combine(remote, "warrfle_001_00123.txt")).Single())
            ' Register 122, taken first, has a check without a date: its file is not sent, nor the register marked sent.
            Assert.False(File.Exists(Path.Combine(remote, "warrfle_001_00122.txt")))
            Assert.Equal(1, CInt(Scalar(bl, "SELECT CKRG_Treas_Ftp_Sw FROM Chk_Reg WHERE CKRG_Common = 122")))
        Finally
            ' The SSH server is stopped and the remote folder deleted even when the test fails.
            sshd.Kill()
            Directory.Delete(remote, True)
        End Try
    End Sub

    ''' <summary>
    ''' File Locations shows the Trends, CYBELIO and treasury folders in Explorer (the
    ''' stand-in, found as on Windows in the folder the program starts in), making them if missing.
    ''' </summary>
    <Fact>
    Public Sub FileLocationsShowTheFoldersInExplorer()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        ' The program starts in its own folder, which is where the explorer program is looked for.
        Environment.CurrentDirectory = ProgramDir
        Dim log = Path.Combine(ProgramDir, "explorer.log")
        ' Reads the folder paths from the log's "Showing folder '...'" lines. When the log does
        ' not exist yet, the list is empty.
        Dim shown = Function() If(File.Exists(log), System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(log), "Showing folder '([^']*)'").Cast(Of System.Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToList(), New List(Of String))
        ' BackupTests.WithStandIn wraps the whole session.
        BackupTests.WithStandIn("Explorer", "explorer", Sub() OnBar(bl, "support", Sub(bar)
                                                                                        ' One at a time: the stand-ins all append to one log.
                                                                                        For Each entry In {"Trends Files", "CYBELIO Files", "Warrant (Treasury Files)"}
                                                                                            ' The count is taken before each click, and the wait
                                                                                            ' ends when that click's line appears. This keeps
                                                                                            ' the three entries from racing each other into the
                                                                                            ' log.
                                                                                            Dim before = shown().Count
                                                                                            Item(bar, entry).PerformClick()
                                                                                            LoginTests.Pump(Function() shown().Count > before, 15)
                                                                                        Next
                                                                                    End Sub))
        ' The three entries opened three different folders.
        Assert.Equal(3, shown().Distinct().Count())
    End Sub

    <Fact>
    Public Sub AboutUpdateHelpAndUtilityScreens()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        Dim chm = Path.Combine(ProgramDir, "Trends2000.chm")
        ' An empty help file exists while the menu is built, so the help item is there to click.
        File.WriteAllText(chm, "")
        Dim about As New List(Of String), forms As New List(Of String)
        Dim shown As List(Of String)
        Try
            shown = OnBar(bl, "support", Sub(bar)
                                          ' The help file went missing after the menu was built.
                                          File.Delete(chm)
                                          Item(bar, "Trends Help").PerformClick()
                                          Item(bar, "About Trends").PerformClick()
                                          ' No offsite backup recorded yet: the screen still opens, showing the last update.
                                          LoginTests.Pump(Function() Not Application.OpenForms.OfType(Of AboutFrm).Any())
                                          ' The offsite backup time is cleared before the About
                                          ' screen opens a second time.
                                          bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_last_offsite = NULL")
                                          Item(bar, "About Trends").PerformClick()
                                          Item(bar, "Trends Update").PerformClick()
                                          Item(bar, "Setup Multi Factor Authentication").PerformClick()
                                          Item(bar, "Trends Feedback").PerformClick()
                                          Item(bar, "Export Screen").PerformClick()
                                      End Sub,
                              Sub(f)
                                  forms.Add(f.GetType().Name)
                                  Dim a = TryCast(f, AboutFrm)
                                  ' Records the labels of each About screen. The final field is
                                  ' True when the last-update label was filled in rather than left
                                  ' at its default text.
                                  If a IsNot Nothing Then about.Add(String.Join("|", a.lblSchoolName.Text, a.lblSchoolID.Text, a.lblNightlyBackup.Text, a.lblOffsiteBackup.Text, a.lblLastUpdate.Text <> "Last Update"))
                                  ' Message boxes are left open. Every other window is closed as
                                  ' soon as it shows.
                                  If Not IsMessageBox(f) Then f.Close()
                              End Sub)
        Finally
            File.Delete(chm)
        End Try
        ' The missing help file is reported by message, not by an exception.
        Assert.True(shown.Any(Function(t) t.Contains("File does not exist in directory")), String.Join(" / ", shown))
        ' Two About screens: the same school, nightly backup and update state, but after the clear
        ' the offsite line shows other text instead of the recorded backup time.
        Assert.Equal({"EXAMPLE PUBLIC SCHOOLS|School Number: 1|Dec 13, 2026 11:00 PM|Dec 06, 2026 10:00 PM|True",
                      "EXAMPLE PUBLIC SCHOOLS|School Number: 1|Dec 13, 2026 11:00 PM|Jan 27, 2020 13:18 PM|True"}, about)
        ' UpdateClient.exe is not beside the program: the update says so, and the update time is stamped.
        Assert.True(shown.Where(Function(t) t.StartsWith("Trends Update | ")).Count() >= 2, String.Join(" / ", shown))
        ' The update stamped its time within the last five minutes, even though it could not run.
        Assert.True(CDate(Scalar(bl, "SELECT SYSI_Last_FTP_Update FROM SYS_INFO")) > Now.AddMinutes(-5))
        ' The MFA item opened its setup form, recorded by type name.
        Assert.Contains("frmMFASetup", forms)
    End Sub

    ''' <summary>
    ''' The support administrator's crown lists the other users with their roles, after the
    ''' CYBELIO Admin row, for "Login With Selected User".
    ''' </summary>
    <Fact>
    Public Sub CrownListsTheUsersWithTheirRoles()
        Dim bl = FreshCatalog(ExampleData().Concat({Support,
            "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key) VALUES (2, 'clerk', 'clerk', 1)",
            "INSERT INTO APRV_Names (PASS_autoinc_key, APRV_Level) VALUES (2, 'A')"}).ToArray())
        Dim users As List(Of String) = Nothing, crownShown = False
        OnBar(bl, "support", Sub(bar)
                                 ' For the support administrator, this button opens the crown menu
                                 ' and not the bell.
                                 XClick(bar.btnNotificationButton)
                                 crownShown = LoginTests.Pump(Function() Member(Of ContextMenuStrip)(bar, "ctxCYBELIO").Visible)
                                 ' cboUsers is not public, so Member reads it by name. Its items
                                 ' are the display strings shown in the crown.
                                 users = Member(Of ToolStripComboBox)(bar, "cboUsers").Items.Cast(Of String).ToList()
                             End Sub)
        Assert.True(crownShown)
        Assert.Equal("CYBELIO Admin", users(0))
        ' The rows after the first are sorted, so the check does not depend on the order the users
        ' are listed in. A user with an approver level gets the "-APRV" suffix.
        Assert.Equal({"CLERK (Name: USER, DEMO) -APRV", "DEMO (Name: USER, DEMO)"}, users.Skip(1).OrderBy(Function(u) u))
    End Sub

    ''' <summary>
    ''' "Login With Selected User" on the crown signs in as that user; the new bar
    ''' comes up, its menu opens on a click, and its Exit Trends ends the session.
    ''' </summary>
    <Fact>
    Public Sub LoginWithSelectedUserOpensTheBarOfThatUser()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        Dim users As New List(Of String), menuShown = False
        ' act runs once for each bar: first for support, then for the bar that the sign-in as DEMO
        ' opens.
        OnBar(bl, "support", Sub(bar)
                                 users.Add(GlobalVars.UserName)
                                 ' Only the first bar starts the switch. The second goes down the
                                 ' other branch.
                                 If users.Count = 1 Then
                                     XClick(bar.btnNotificationButton)
                                     Assert.True(LoginTests.Pump(Function() Member(Of ContextMenuStrip)(bar, "ctxCYBELIO").Visible))
                                     ' The entry for demo must be selected before the login item
                                     ' is clicked.
                                     Member(Of ToolStripComboBox)(bar, "cboUsers").SelectedItem = "DEMO (Name: USER, DEMO)"
                                     XClick(Member(Of ToolStripMenuItem)(bar, "ctxLoginCYBELIO"))
                                     ' The new sign-in and its bar run inside this click.
                                     LoginTests.Pump(Function() bar.IsDisposed, 60)
                                 Else
                                     ' The new user's bar still opens its menu on a click, and its
                                     ' exit item ends the session.
                                     XClick(Member(Of Button)(bar, "btnMain"))
                                     menuShown = LoginTests.Pump(Function() bar.MainContextMenuStrip.Visible)
                                     XClick(Item(bar, "Exit Trends"))
                                     LoginTests.Pump(Function() bar.IsDisposed)
                                 End If
                             End Sub)
        ' GlobalVars.UserName reads as typed for the support sign-in and in capitals for the user
        ' chosen from the list.
        Assert.Equal({"support", "DEMO"}, users)
        Assert.True(menuShown)
        ' Both sessions have gone from User_Status.
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")))
    End Sub

    <Fact>
    Public Sub ExitRemovesTheSessionAndEmptiesTrendsTemp()
        Dim bl = FreshCatalog(ExampleData())
        ' The temp folder sits in the program's folder and holds one file before the session.
        Dim temp = Path.Combine(ProgramDir, "TrendsTemp")
        Directory.CreateDirectory(temp)
        File.WriteAllText(Path.Combine(temp, "report.tmp"), "x")
        Dim rows = 0
        Dim shown = OnBar(bl, "demo", Sub(bar)
                                          ' Counted while signed in: exactly one session row.
                                          rows = CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status"))
                                          Item(bar, "Exit Trends").PerformClick()
                                      End Sub)
        Assert.Equal(1, rows)
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")))
        ' Exit empties the folder of files but may leave the folder itself.
        Assert.Empty(Directory.GetFiles(temp))
    End Sub

    <Fact>
    Public Sub LogOffReturnsToTheLoginFormAndTheNextSessionExits()
        Dim bl = FreshCatalog(ExampleData())
        ' A school ID saved in the settings database before Module1.NewMain starts the program.
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        Dim userAtLogin As New List(Of Integer), bars = 0
        ' The first bar logs off; the bar of the second sign-in exits, and the program's windows close.
        RunUi(Sub() Module1.NewMain(bl),
              Sub(f)
                  ' Each logon form records the user ID it found and signs in as demo again.
                  Dim logOn = TryCast(f, LogOnFrm)
                  If logOn IsNot Nothing Then
                      userAtLogin.Add(GlobalVars.UserID)
                      logOn.txtC1Username.Text = "demo"
                      logOn.txtC1Password.Text = "demo"
                      logOn.btnC1Login.PerformClick()
                  ElseIf TypeOf f Is MainMenuFrm Then
                      bars += 1
                      ' The first bar logs off and the second exits, so the run ends after two
                      ' sessions.
                      Item(CType(f, MainMenuFrm), If(bars = 1, "Log Off", "Exit Trends")).PerformClick()
                  End If
              End Sub)
        ' The logon form that follows Log Off sees user ID 0.
        Assert.Equal(0, userAtLogin.Last())
        Assert.Equal(2, bars)
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")))
        ' No logon form is left open after the exit.
        Assert.Empty(Application.OpenForms.OfType(Of LogOnFrm))
    End Sub

    ''' <summary>
    ''' Unlike Menu, this walks any item collection, and it keeps the raw texts, ampersands
    ''' included, in the same depth-first order.
    ''' </summary>
    Private Shared Function Texts(items As ToolStripItemCollection) As List(Of String)
        Return items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) {m.Text}.Concat(Texts(m.DropDownItems))).ToList()
    End Function

    <Fact>
    Public Sub MenuFollowsRightsLicencesAndTheMfaGate()
        ' demo holds rights on Accounts Payable > Checks only; Checks is not licensed.
        FreshCatalog(ExampleData().Concat({"INSERT INTO Menu_Access (PASS_autoinc_key, MNAC_tmnu_autoinckey, MNAC_mmnu_autoinckey, MNAC_bmnu_autoinckey, MNAC_access) VALUES (1, 4, 1, 1, 6)"}).ToArray())
        ' The menu is built directly from GlobalVars, without signing in. User 1 is demo, and
        ' group 0 adds no group rights.
        GlobalVars.UserID = 1
        GlobalVars.UserGrpID = 0
        Dim rights = Texts(MenuBuilder.GetTrendsMenu(Nothing).Items)
        ' With MFA required but not set up, the rebuilt menu keeps only the utilities.
        GlobalVars.InstMFAMandatory = True
        Dim mfaMissing = Texts(MenuBuilder.GetTrendsMenu(Nothing).Items)
        ' The gate is reset before the next build, so the support menu is not affected by it.
        GlobalVars.InstMFAMandatory = False
        ' 32 is the support administrator's key, the same one the Support row uses.
        GlobalVars.UserID = 32
        Dim support = Texts(MenuBuilder.GetTrendsMenu(Nothing).Items)
        Assert.Contains("Accounts Payable", rights)
        ' The right exists but Checks is not licensed, so the item is missing while its parent
        ' stays.
        Assert.DoesNotContain("Checks", rights)
        Assert.DoesNotContain("Reports", rights)
        Assert.DoesNotContain("Applications", mfaMissing)
        Assert.Contains("Log Off", mfaMissing)
        ' The support administrator's menu includes Checks and Budgeting Setup without any
        ' Menu_Access rows of its own.
        Assert.Contains("Checks", support)
        Assert.Contains("Budgeting Setup", support)
    End Sub

End Class
