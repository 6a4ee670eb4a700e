' Handles the main menu's support actions and shutdown: switching into another user's session,
' repairing general-ledger transactions whose account keys are wrong, polling for pending reviews
' and approvals, and closing the application. Signing in as another user fills a combo of users
' from the database, strips the display suffix from the chosen entry, and hands the name to a
' modal LogOnFrm. On close, FormClosing clears the user's status row and temp files. FormClosed
' then closes every other open form, one per pass, before exiting. Two timers share
' GlobalVars.NotificationSwitches: timerMisc sets entries 0 and 1, and timerNotify turns all five
' into menu visibility and button flashing.
Imports System.ComponentModel
Imports System.IO
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Utils
Imports CYBELIO.Trends.Common
Imports CYBELIO.Trends.Data.BLL
Imports CYBELIO.Trends.Data.Models
Imports Autofac
Imports Microsoft.VisualBasic.CompilerServices
Imports Serilog
Imports UpdaterApi.Dto.User
Imports UpdateClient.Services

Partial Friend Class MainMenuFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stops the notification timer before showing the button, so its tick cannot hide the button
    ''' again while the user list loads. Any failure is shown to the user rather than logged.
    ''' </summary>
    Private Sub CYBELIOSpecific()
        Try
            Me.timerNotify.Stop()
            Me.btnNotificationButton.Visible = True

            Me.LoadUsersListCYBELIOAdmin()
            Me.RefreshBar()
            Refresh()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each combo entry reads as login name, then employee name, then role suffixes. The PR and AP
    ''' suffixes appear when the user or the user's group has access to menu key 60 or 1. APRV and
    ''' REV appear when the user has an approver row of level A or R. The current user and archived
    ''' employees are left out. Rows sort by PermCount (direct plus group accesses) descending, so
    ''' users with the most access come first. The fixed union row has a count of 500.
    ''' </summary>
    Private Sub LoadUsersListCYBELIOAdmin()
        Try
            Dim sQuery As String
            Dim db_table As DataTable
            sQuery = String.Format("select 
                 upper(pass_name) 

                +  ' (Name: ' + EMPL_lname + ', ' + empl_fname + ')' + 

                +  case when (Select count(*) + (Select count(*)  FROM Group_Menus WHERE Grp_autoinc_key = PASS_grp_autoinc_key And gpmn_access > 0 And (gpmn_bmnu_autoinckey = 60)) FROM Menu_Access WHERE Pass_autoinc_key = passwrds.PASS_autoinc_key And mnac_access > 0 And (mnac_bmnu_autoinckey = 60)) > 0 then ' -PR' else '' end

                +  case when (Select count(*) + (Select count(*)  FROM Group_Menus WHERE Grp_autoinc_key = PASS_grp_autoinc_key And gpmn_access > 0 And (gpmn_bmnu_autoinckey = 1)) FROM Menu_Access WHERE Pass_autoinc_key = passwrds.PASS_autoinc_key And mnac_access > 0 And (mnac_bmnu_autoinckey = 1)) > 0 then ' -AP' else '' end

                +  case when (SELECT count(*) FROM APRV_Names WHERE  APRV_Names.PASS_autoinc_key = passwrds.PASS_autoinc_key and aprv_level = 'A' ) > 0 then ' -APRV' else '' end

                +  case when (SELECT count(*) FROM APRV_Names WHERE APRV_Names.PASS_autoinc_key  = passwrds.PASS_autoinc_key and aprv_level = 'R' ) > 0 then ' -REV' else '' end
                as Username, empl_lname, (select count(*) + (Select count(*)  FROM Group_Menus WHERE Grp_autoinc_key = PASS_grp_autoinc_key And gpmn_access > 0 )FROM Menu_Access WHERE Pass_autoinc_key = passwrds.PASS_autoinc_key And mnac_access > 0 ) as PermCount from passwrds,
                empl_recs e where e.empl_autoinc_key =PASSWRds.EMPL_autoinc_key and pass_autoinc_key <> {0}
                and e.EMPL_Archived =  0
                union all
                select 'CYBELIO Admin' as Username, '*' as empl_lname, 500 as permcount
                order by permcount desc, EMPL_lname
                ", TrendsGlobals.GlobalVars.UserID)
            ' The timeout of 600 is used for every query in this file.
            db_table = businessLogic.DataAccess.GetDataTable(sQuery, Nothing, 600)

            Me.cboUsers.Items.Clear()
            For Each db_row As DataRow In db_table.Rows
                Me.cboUsers.Items.Add(db_row("Username").ToString())
            Next
            ' The union row means the query returns at least one row, so index 0 exists whenever
            ' the query succeeds.
            Me.cboUsers.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Signs into another user's session. The proxy processes are gathered only from the current
    ''' Windows session, so other sessions on the same machine are untouched. They are killed only
    ''' when modules are open and the user confirms.
    ''' </summary>
    Private Sub ctxLoginCYBELIO_Click(sender As Object, e As EventArgs) Handles ctxLoginCYBELIO.Click
        Try
            Dim currentSessionId As Integer = Process.GetCurrentProcess.SessionId

            Dim processes As List(Of Process) = Process.GetProcessesByName(PROXY_PROCESS_NAME _
                                                                   ).Where(Function(p) p.SessionId = currentSessionId).ToList()



            If IsModuleRunning() = True Then
                If MsgBox("Are you sure you would like to log off? There are screens open.", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Exit") <> MsgBoxResult.Yes Then
                    Exit Sub
                Else

                    For Each p As Process In processes
                        p.Kill()
                    Next

                    'close all forms other than logon but make sure menubar isn't closed
                    Dim OpenedForms As New List(Of Form)
                    ' Copies OpenForms first, because closing a form removes it from that
                    ' collection and would break a loop running over it directly.
                    For Each appForm As Form In Application.OpenForms
                        OpenedForms.Add(appForm)
                    Next

                    For Each fm As Form In OpenedForms
                        If fm.Name <> "LogOnFrm" And fm.Name <> "MainMenuFrm" And fm.Name <> "MenuBarFrm" Then
                            fm.Close()
                        End If
                    Next
                End If
            End If

            'already logged on menu bar closed main remain open change user
            'they are logged off main menu form comes back to top.
            TrendsGlobals.GlobalVars.UserID = 0

            ' The combo text carries display suffixes, so only the login name before the first
            ' parenthesis is passed on. UserID has already been reset to 0 by this point.
            Dim LF As New LogOnFrm(businessLogic, ExtractStringBeforeParenthesis(Me.cboUsers.Text))
            ' Modal, as Log Off shows its login: Mono ties a modeless form's sign-in to this bar's
            ' loop, and the sign-in's disposal of this bar would end the new bar's loop with it.
            LF.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the trimmed text before the first "(" or the whole trimmed string when there is
    ''' none. For example, "JSMITH (Name: Smith, John) -PR" gives "JSMITH".
    ''' </summary>
    Public Function ExtractStringBeforeParenthesis(inputString As String) As String
        ' Find the position of the opening parenthesis
        Dim startPos As Integer = inputString.IndexOf("(")

        ' If the opening parenthesis is found, return the substring before it
        If startPos >= 0 Then
            Return inputString.Substring(0, startPos).Trim()
        Else
            ' If the opening parenthesis is not found, return the original string
            Return inputString.Trim()
        End If
    End Function
    ''' <summary>
    ''' First ensures a row exists for the year, inserting one with the switch at 0 and a fixed old
    ''' timestamp. It returns True only when the switch is 0, the year has account dimension
    ''' columns, and either the last update is more than 5 days old or earlier than FDateAttribs. If
    ''' the last update was 7 days ago, 7 &gt; 5 gives True. When no row qualifies, or an error is
    ''' logged, the function ends without a Return and yields False.
    ''' </summary>
    Private Function DoWeNeedDimUpdate(ByVal FDateAttribs As String, ByVal year As Int16) As Boolean
        Try
            Dim sCommand As String
            sCommand = "select * from BoldCodeGM_updates where BCGM_UPDT_Fisyr = " & CInt(year)
            Dim drCheck As System.Data.DataTableReader = Me.DataAccess.GetDataTable(sCommand, Nothing, 600).CreateDataReader
            ' A missing row is seeded here so that the second query below can find it on the same
            ' call.
            If Not drCheck.Read Then
                sCommand = "Insert BoldCodeGM_updates(BCGM_UPDT_Fisyr,BCGM_UPDT_Update_Sw, BCGM_updt_lastupdate, BCGM_UPDT_dimnum) values(" & CInt(year) & ",0,'2010-05-19 11:34',0)"
                Me.DataAccess.ExecuteCommand(sCommand, Nothing, 600)
            End If
            drCheck.Close()

            sCommand = "select BCGM_UPDT_Update_Sw,BCGM_UPDT_LastUpdate from BoldCodeGM_updates where BCGM_UPDT_Fisyr = " &
                CInt(year) & " and isnull((select count(adim_col_number) from acct_dims where adim_year = BoldCodeGM_Updates.BCGM_UPDT_Fisyr),0) > 0"
            Using dr As System.Data.DataTableReader = Me.DataAccess.GetDataTable(sCommand, Nothing, 600).CreateDataReader
                While dr.Read
                    If dr("BCGM_UPDT_Update_Sw") = 0 Then
                        If (DateTime.Now - DateTime.Parse(dr("BCGM_UPDT_LastUpdate").ToString)).Days > 5 Or dr("BCGM_UPDT_LastUpdate") < FDateAttribs Then 'or if there were items added to the fiscal year
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End While
            End Using
        Catch ex As Exception
            logger.Here.Error($"An error occurred doing an auto dim update in DoWeNeedDimUpdate main menu form. {vbCrLf & vbCrLf}Error:{ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Finds transactions whose account key points at an account from another fiscal year. Each one
    ''' is repointed to the account with the same last 25 characters of its id in the transaction's
    ''' own year. When no such account exists, a placeholder account is found or created and used
    ''' instead. Errors are logged per transaction, so one bad row does not stop the rest.
    ''' </summary>
    Public Sub CheckForAccountsUsedThatDontMatchFiscalYear()
        ' fix incorrect accounts used for a different fiscal year
        Dim sCommand As String
        sCommand = "select * from genl_trans, acct_trans a where GLTR_acct_key 
                    not in (select actr_autoinc_key from acct_trans where actr_year = GLTR_fisyr) 
                    and GLTR_acct_key <> 0 
                    and a.ACTR_autoinc_key = GLTR_acct_key"

        For Each r As DataRow In Me.DataAccess.GetDataTable(sCommand, Nothing, 600).Rows

            sCommand = "select * from acct_trans where right(actr_id_num, 25) = @ACCT and actr_year = @YEAR"
            Try
                Dim db_table As New DataTable
                db_table = Me.DataAccess.GetDataTable(sCommand, New String() {"@ACCT", CommonFunctions.Right(r("actr_id_num"), 25), "@YEAR", r("gltr_fisyr").ToString()}, 600)

                If db_table.Rows.Count > 0 Then
                    For Each db_row As DataRow In db_table.Rows
                        ' If several accounts match, each update overwrites the previous one, and
                        ' the last row returned wins.
                        sCommand = String.Format("update genl_trans set gltr_acct_key = '{0}' where gltr_autoinc_key = '{1}'", db_row("actr_autoinc_key"), r("gltr_autoinc_key"))
                        Me.DataAccess.ExecuteCommand(sCommand, Nothing, 600)
                    Next
                Else
                    ' The placeholder account number joins the last character of the fiscal year,
                    ' the fund, and a fixed run of sevens. For year 2024 and fund "10" it begins
                    ' "410".
                    Using bll = New AccountsBLL(Me.logger, Me.DataAccess)
                        ' check if the account exists
                        If bll.GetAccountId(Integer.Parse(r("gltr_fisyr")), CStr(CommonFunctions.Right(r("gltr_fisyr"), 1) + r("gltr_fund") + "77777777777777777777777")) = 0 Then
                            ' else create one for appropriating
                            Dim account = New AccountsModel
                            account.SYSI_id_num = TrendsGlobals.GlobalVars.SysIdNum
                            account.FiscalYear = Integer.Parse(r("gltr_fisyr"))
                            account.Account = CStr(CommonFunctions.Right(r("gltr_fisyr"), 1) + r("gltr_fund") + "77777777777777777777777")
                            account.ACTR_type = "E"
                            account.Archived = False
                            account.Description = "**Appropriated Only"
                            account.ACTR_est_rev_amt = 0
                            account.ACTR_last_user = ".Net"
                            bll.AddAccount(account)
                        End If

                        ' The id is read again after the possible insert, so a newly created
                        ' placeholder is picked up. A result of 0 leaves the transaction
                        ' unchanged.
                        Dim accountId = bll.GetAccountId(Integer.Parse(r("gltr_fisyr")), CStr(CommonFunctions.Right(r("gltr_fisyr"), 1) + r("gltr_fund") + "77777777777777777777777"))
                        If accountId <> 0 Then
                            sCommand = String.Format("update genl_trans set gltr_acct_key = '{0}' where gltr_autoinc_key = '{1}'", accountId, r("gltr_autoinc_key"))
                            Me.DataAccess.ExecuteCommand(sCommand, Nothing, 600)
                        End If
                    End Using
                End If
            Catch ex As Exception
                logger.Here.Error(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Handles transactions whose nonzero account key matches no account at all. Each one gets the
    ''' same find-or-create placeholder step and repointing used above.
    ''' </summary>
    Public Sub CheckForAccountsUsedThatDontExist()
        Dim sCommand As String
        sCommand = "select * from genl_trans where GLTR_acct_key 
                not in (select actr_autoinc_key from acct_trans) 
                and GLTR_acct_key <> 0 "

        For Each r As DataRow In Me.DataAccess.GetDataTable(sCommand, Nothing, 600).Rows
            Try
                Using bll = New AccountsBLL(Me.logger, Me.DataAccess)
                    If bll.GetAccountId(Integer.Parse(r("gltr_fisyr")), CStr(CommonFunctions.Right(r("gltr_fisyr"), 1) + r("gltr_fund") + "77777777777777777777777")) = 0 Then
                        Dim account = New AccountsModel
                        account.SYSI_id_num = TrendsGlobals.GlobalVars.SysIdNum
                        account.FiscalYear = Integer.Parse(r("gltr_fisyr"))
                        account.Account = CStr(CommonFunctions.Right(r("gltr_fisyr"), 1) + r("gltr_fund") + "77777777777777777777777")
                        account.ACTR_type = "E"
                        account.Archived = False
                        account.Description = "**Appropriated Only"
                        account.ACTR_est_rev_amt = 0
                        account.ACTR_last_user = ".Net"
                        bll.AddAccount(account)
                    End If

                    Dim accountId = bll.GetAccountId(Integer.Parse(r("gltr_fisyr")), CStr(CommonFunctions.Right(r("gltr_fisyr"), 1) + r("gltr_fund") + "77777777777777777777777"))
                    If accountId <> 0 Then
                        sCommand = String.Format("update genl_trans set gltr_acct_key = '{0}' where gltr_autoinc_key = '{1}'", accountId, r("gltr_autoinc_key"))
                        Me.DataAccess.ExecuteCommand(sCommand, Nothing, 600)
                    End If
                End Using
            Catch ex As Exception
                logger.Here.Error(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Saves e.Cancel at the start and writes it back at the end. When GlobalVars.AppExit is
    ''' already set, all cleanup is skipped. Otherwise, once the user agrees to close, it removes
    ''' this user's status row for this computer, closes the menu bar, and clears
    ''' Pass_Locked_ReqNum. Then it empties the temp folder. Errors from the running-module check
    ''' are logged and do not stop the cleanup that follows.
    ''' </summary>
    Private Sub MainMenuFrm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim cancel As Boolean = e.Cancel, CloseReason As CloseReason = e.CloseReason
        Try
            If TrendsGlobals.GlobalVars.AppExit = True Then Exit Sub
            Dim PK As Integer
            Try
                If IsModuleRunning() = True Then
                    If MsgBox("Are you sure you would like to exit? There are screens open.", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Exit") <> MsgBoxResult.Yes Then
                        ' Answering anything but Yes keeps the form open and skips all of the
                        ' cleanup below.
                        e.Cancel = True
                        Exit Sub
                    Else
                        logger.Here.Information("User decided to close trends despite open menu items. Pass_autoinc_key = " & TrendsGlobals.GlobalVars.UserID & " AND User_Computer_Name = '" & TrendsGlobals.GlobalVars.ComputerNM)
                    End If
                Else
                    System.Threading.Thread.Sleep(250)
                    Process.GetProcessById(PK).Kill()
                End If

            Catch ex As Exception
                logger.Here.Error(ex.Message)
            End Try

            Dim sCommand = "DELETE from User_Status where Pass_autoinc_key = " & TrendsGlobals.GlobalVars.UserID & " AND User_Computer_Name = @ComputerName"
            Me.DataAccess.ExecuteCommand(sCommand, New String() {"@ComputerName", TrendsGlobals.GlobalVars.ComputerNM}, 600)

            ' The menu bar is closed only if it is currently open, since Item returns Nothing for
            ' a form that is not open.
            If (DirectCast(Application.OpenForms.Item("MenuBarFrm"), MenuBarFrm) Is Nothing) = False Then
                DirectCast(Application.OpenForms.Item("MenuBarFrm"), MenuBarFrm).Close()
            End If

            If TrendsGlobals.GlobalVars.UserID > 0 Then
                sCommand = "UPDATE Passwrds Set Pass_Locked_ReqNum = 0 WHERE Pass_autoinc_Key = " & TrendsGlobals.GlobalVars.UserID
                Me.DataAccess.ExecuteCommand(sCommand, Nothing, 600)
            End If

            'delete temp docs
            If System.IO.Directory.Exists(TrendsGlobals.GlobalVars.WrkDir & "TrendsTemp") Then
                Module1.KillDirFiles(TrendsGlobals.GlobalVars.WrkDir & "TrendsTemp")
            End If
            e.Cancel = cancel
        Catch ex As Exception
            logger.Here.Error(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Calls CloseOtherForms repeatedly, letting DoEvents process each close, until it reports that
    ''' nothing more was closed. Only then does it end the application.
    ''' </summary>
    Private Sub MainMenuFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Do
                If Not CloseOtherForms() Then
                    Exit Do
                End If
                Application.DoEvents()
            Loop

            Application.Exit()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes at most one other form per call and returns True. It returns right after Close
    ''' because closing changes OpenForms while it is being enumerated. It returns False when InitSW
    ''' is set, when AppExit is set, or when only this form remains, and that False ends the
    ''' caller's loop.
    ''' </summary>
    Private Function CloseOtherForms() As Boolean
        If InitSW = True Then Exit Function
        If TrendsGlobals.GlobalVars.AppExit Then
            Return False
        End If
        For Each frm As Form In Application.OpenForms
            If frm.Name <> Me.Name Then
                ' Mono ignores Close on a disabled form, and the login dialog of a log-off leaves
                ' the first login form disabled.
                frm.Enabled = True
                frm.Close()
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Polls on each tick. A nonzero TrendsUpdate setting sets every other logged-in user's status
    ''' to 55, then resets the setting to "0" so this happens once per request. Notification checks
    ''' are skipped for user 32 and while signed in as another user.
    ''' </summary>
    Private Sub timerMisc_Tick(sender As Object, e As EventArgs) Handles timerMisc.Tick
        ' Pause the computer so we can allow other tasks to do their thing (such as the system tray events)
        System.Threading.Thread.Sleep(1)

        If CShort(Val(modSettings.GetSettingDB("Trends", "Settings", "TrendsUpdate", 0))) > 0 Then
            Dim sCommand As String
            sCommand = "UPDATE User_Status Set User_Logged_In = 55 WHERE User_Logged_In > 0 AND Pass_autoinc_key <> " & TrendsGlobals.GlobalVars.UserID
            Me.DataAccess.ExecuteCommand(sCommand, Nothing, 600)
            modSettings.SaveSettingDB("Trends", "Settings", "TrendsUpdate", "0")
        End If

        If TrendsGlobals.GlobalVars.UserID = 32 Or TrendsGlobals.GlobalVars.CYBELIOLoggedInAsUser Then
            Exit Sub
        End If
        Dim PendingReviews, PendingApprovals As Boolean
        If TrendsGlobals.GlobalVars.UserReviewer > 0 Then
            ' Entries 0 and 1 of NotificationSwitches are overwritten on each tick, but only a
            ' True value touches the timer. Turning the timer off is left to timerNotify_Tick.
            PendingReviews = ChkReqsStatus()
            TrendsGlobals.GlobalVars.NotificationSwitches(0) = PendingReviews
            If TrendsGlobals.GlobalVars.NotificationSwitches(0) Then
                'make the notification button start flashing
                timerNotify.Enabled = True
            End If
        End If
        If TrendsGlobals.GlobalVars.UserApprover > 0 Then
            PendingApprovals = ChkPOStatus()
            TrendsGlobals.GlobalVars.NotificationSwitches(1) = PendingApprovals
            If TrendsGlobals.GlobalVars.NotificationSwitches(1) Then
                timerNotify.Enabled = True
            End If
        End If

        If TrendsGlobals.GlobalVars.TreasurySw = 1 AndAlso TrendsGlobals.GlobalVars.UserProfile >= 3 Then
            Transmit_TreasuryFile()
        End If

    End Sub

    ''' <summary>
    ''' Shows the button and starts it flashing, then sets the five notification menu items from
    ''' switches 0 to 4. When no switch is True, flashing stops, the button is hidden, and this
    ''' timer is turned off. Its interval also goes back to 5000 and notificationPlayed is reset,
    ''' ready for the next time timerMisc enables it.
    ''' </summary>
    Private Sub timerNotify_Tick(sender As Object, e As EventArgs) Handles timerNotify.Tick
        ' Pause the computer so we can allow other tasks to do their thing (such as the system tray events)
        System.Threading.Thread.Sleep(1)

        If Not btnNotificationButton.Visible Then

            btnNotificationButton.Visible = True
        End If

        If btnNotificationButton.Visible Then

            timerNotificationFlash.Start()
        End If

        RefreshBar()
        Refresh()
        Application.DoEvents()

        mnuPendRev.Visible = TrendsGlobals.GlobalVars.NotificationSwitches(0)
        mnuPendAppr.Visible = TrendsGlobals.GlobalVars.NotificationSwitches(1)
        mnuReqRej.Visible = TrendsGlobals.GlobalVars.NotificationSwitches(2)
        mnuReqAppr.Visible = TrendsGlobals.GlobalVars.NotificationSwitches(3)
        mnuArchiveNotify.Visible = TrendsGlobals.GlobalVars.NotificationSwitches(4)

        Dim Count As Integer
        Dim notifyNeeded As Boolean

        For Count = 0 To UBound(TrendsGlobals.GlobalVars.NotificationSwitches)

            If TrendsGlobals.GlobalVars.NotificationSwitches(Count) = True Then
                notifyNeeded = True
            End If

        Next

        If notifyNeeded = False Then

            timerNotificationFlash.Stop()
            btnNotificationButton.Visible = False
            timerNotify.Enabled = False
            timerNotify.Interval = 5000
            notificationPlayed = False
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Returns True when this user's status row holds the value 45 and False otherwise, including
    ''' for user 32. It uses its own DataAccess instance, disposed at the end of the block, rather
    ''' than the form's.
    ''' </summary>
    Private Function userLogOff() As Boolean
        If TrendsGlobals.GlobalVars.UserID = "32" Then
            Return False
        End If
        Dim sSQL As String

        Using DataAccess As New DataAccess(Me.logger)
            sSQL = "SELECT USER_LOGGED_IN " &
                   "FROM USER_STATUS " &
                   "WHERE PASS_AUTOINC_KEY = @PK AND USER_LOGGED_IN = 45"

            Using dr = DataAccess.GetDataTable(sSQL, New String() {"@PK", TrendsGlobals.GlobalVars.UserID}, 120).CreateDataReader
                If dr.Read Then
                    Return True
                End If
            End Using
        End Using

        Return False

    End Function

End Class
