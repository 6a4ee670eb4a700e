Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Winforms.CommonFormRoutines

Partial Friend Class LogOnFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole sign-in. It checks the inputs, then decides who is signing in: the CYBELIO
    ''' support name with an app code, the registration form, or an ordinary user name. It checks
    ''' the lockout flags and authenticates by MFA_Method (0 password, 1 texted code, 3 app code).
    ''' It then loads the profile and saves session values with SaveSettingDB, and records the
    ''' workstation in User_Status. Finally it either carries out a pending ImmediateAction and
    ''' returns, or runs the startup checks and opens MenuBarFrm modally.
    ''' </summary>
    Private Sub btnC1Login_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnC1Login.Click
        ' Stays empty unless a birth date is read later, and an empty value suppresses the
        ' birthday greeting.
        Dim myBirthdayCheck As String = ""
        ' The local instance is disposed on every Exit Sub as well as at the end; a few steps
        ' below go through dataAccess instead of this instance.
        Using daDataAccess As New DataAccess(logger)

            ' Set True only when the registration form succeeds; it then skips the user-row checks
            ' and the unknown-user rejection further down.
            Dim NewlyRegistered As Boolean

            'Set Global User Access Security Variables

            GlobalVars.PayrollProcessingAccess = False
            ' These flags are cleared on every click, so values from an earlier failed attempt
            ' cannot carry into this one.
            GlobalVars.APChecksAccess = False
            GlobalVars.UserMFASetup = False
            'Verify User Provided Password

            If Me.txtC1Username.Text = "" Then
                ' An empty user name returns the user to the name box before any database work or
                ' global user state is touched.
                Me.txtC1Username.Focus()
                MsgBox("A Valid User Name Must Be Entered!", MsgBoxStyle.Exclamation, "Trends")
                Exit Sub
            End If
            ' MFA_Method 1 needs a code that was sent first; an empty MFA_Code means none is
            ' pending, so the attempt stops here.
            If MFA_Method = 1 And MFA_Code = "" Then
                Me.txtC1Password.Focus()
                MsgBox("You need to send yourself a code by hitting the send code button before trying to login.", MsgBoxStyle.Exclamation, "Trends")
                Exit Sub
            End If

            ' One reader variable is reused for each query in turn, and each assignment replaces
            ' the previous result.
            Dim DR As DataTableReader


            Dim selectSQL As String

            ' Check for CYBELIO Login
            If UCase(Me.txtC1Username.Text.Trim) = "CYBELIO" And VerifyTOTP(MFA_Secret, Me.txtC1Password.Text, 40) = False Then
                ' Reached when the support name is entered and the app code fails. A six-digit
                ' number (for example "123456") is treated as a mistyped code and rejected, while
                ' any other entry (for example "abc") falls through to the registration form.
                If IsNumeric(Me.txtC1Password.Text) And Me.txtC1Password.TextLength = 6 Then
                    Me.Show()
                    Me.txtC1Password.Text = ""
                    MsgBox("You Have Entered An Incorrect Code." & vbCrLf & vbCrLf & "Please try again, you will be locked out after too many failed attempts.", MsgBoxStyle.Exclamation, "Trends Login")
                    Me.txtC1Password.Focus()
                    Exit Sub
                End If
                ' Rewrites the box to the exact support name; this is the text later saved under
                ' the StartUp settings.
                Me.txtC1Username.Text = "CYBELIO"
                ' EnterRegCode reports whether registration succeeded, and the form is disposed as
                ' soon as it returns.
                Using regForm As New FrmReg(businessLogic)
                    NewlyRegistered = regForm.EnterRegCode(Me, False)
                End Using
                If NewlyRegistered = True Then
                    ' A successful registration makes this session the support admin with user ID
                    ' 32, the same ID that later forces full fund access.
                    GlobalVars.GodMode = True
                    GlobalVars.UserGrpID = 0
                    GlobalVars.UserID = 32
                    GlobalVars.UserName = "SUPPORTADMIN"
                    GlobalVars.UserPassword = "ADMIN_PASSWORD_PLACEHOLDER"
                    GlobalVars.UserMFASetup = True
                Else
                    ' A cancelled or failed registration re-shows the form and ends the attempt
                    ' without touching the database.
                    Me.Show()
                    Me.txtC1Username.Focus()
                    Exit Sub
                End If
            ElseIf UCase(Me.txtC1Username.Text.Trim) = "CYBELIO" And VerifyTOTP(MFA_Secret, Me.txtC1Password.Text, 40) Then
                ' A valid app code grants support admin rights without registration; UserID is not
                ' set here, so it comes from the SUPPORTADMIN row read below.
                GlobalVars.GodMode = True
                GlobalVars.UserGrpID = 0
                GlobalVars.UserName = "SUPPORTADMIN"
                GlobalVars.UserPassword = "ADMIN_PASSWORD_PLACEHOLDER"
                GlobalVars.UserMFASetup = True
            Else
                ' An ordinary user's name is trimmed but the password is kept exactly as typed.
                GlobalVars.UserGrpID = 0
                GlobalVars.UserName = Me.txtC1Username.Text.Trim
                GlobalVars.UserPassword = Me.txtC1Password.Text
            End If

            'Show Hourglass

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' The form is hidden and DoEvents lets it repaint before the blocking database work;
            ' every failure branch below calls Show again.
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()

            ' Check and configure trends.ini file 

            CancelSW = False
            ' FillRegSettings may set CancelSW. A cancel ends the program unless the session
            ' already has GodMode, in which case the flag is cleared and sign-in continues.
            FillRegSettings()

            If CancelSW Then
                If GlobalVars.GodMode Then
                    MsgBox("Administrator Mode Access!", MsgBoxStyle.Exclamation)
                    CancelSW = False
                Else
                    ' The form is closed and End then stops the process at once.
                    Me.Close()
                    End
                End If
            End If

            'See if User Name Is In the List Of Authorized Users

            selectSQL = "SELECT * FROM passwrds WHERE Pass_Name = @Pass_name"
            ' The first lookup is by name only and is used for the lockout checks; the parameter
            ' array alternates parameter names and values.
            DR = daDataAccess.GetDataTable(selectSQL, {"@Pass_Name", GlobalVars.UserName}, 120).CreateDataReader
            ' And evaluates both sides, so Read always runs. A just-registered session skips
            ' straight to the profile load whether or not the row exists.
            If DR.Read() And (NewlyRegistered = False) Then 'User Found Name
                ' Locks the account at 10 or more recorded bad attempts or a stored "1". For
                ' example, 9 failures still allow a try, and the next failure makes 10, which
                ' blocks the try after it. The UPDATE keeps the lock even after the counter is
                ' reset.
                If Integer.Parse(DR("Pass_UserBadLoginAttempts")) >= 10 Or DR("Pass_UserLocked") = "1" Then
                    MsgBox("This user has been locked out from exceeding the number of allowed login attempts, please contact either and CYBELIO admin at (555)010-0199 or your school user admin.", MsgBoxStyle.Exclamation, "Trends Login")
                    selectSQL = "UPDATE Passwrds Set Pass_UserLocked = 1 WHERE Pass_Autoinc_Key = @UserId"
                    daDataAccess.ExecuteCommand(selectSQL, {"@UserId", Integer.Parse(DR("Pass_Autoinc_Key"))}, 120)
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    Me.Show()
                    Me.txtC1Password.Focus()
                    Exit Sub
                ElseIf DR("Pass_UserLocked") = "2" Then
                    MsgBox("This user has been locked out by your school user admin.", MsgBoxStyle.Exclamation, "Trends Login")
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    Me.Show()
                    Me.txtC1Password.Focus()
                    Exit Sub
                End If

                ' The second query confirms the credentials, and its form depends on the
                ' configured MFA_Method.
                If MFA_Method = 0 Then ' Native authentication
                    'Valid User Name - Check for a valid password
                    GlobalVars.UserPassword = Me.txtC1Password.Text
                    ' Native login succeeds only if name and password match in the same row.
                    selectSQL = "SELECT * FROM passwrds WHERE Pass_Name = @Pass_Name AND Pass_Password = @Pass_Password"
                    DR = daDataAccess.GetDataTable(selectSQL, {"@Pass_Name", GlobalVars.UserName, "@Pass_Password", GlobalVars.UserPassword}, 120).CreateDataReader
                Else ' MFA authentication
                    ' For MFA the row must match both the name and MFA_Pass_Autoinc_key, so the
                    ' code belongs to the account it was sent for.
                    selectSQL = "SELECT * FROM passwrds WHERE Pass_Name = @Pass_Name AND pass_autoinc_key = @key"
                    DR = daDataAccess.GetDataTable(selectSQL, {"@Pass_Name", GlobalVars.UserName, "@key", MFA_Pass_Autoinc_key.ToString}, 120).CreateDataReader
                End If
                ' The result of Read is not used; HasRows picks the branch, and with no row the
                ' attempt falls to the final Else.
                DR.Read()
                If MFA_Method = 0 And DR.HasRows Then
                    ' Integer.TryParse writes 0 into the global when a column cannot be parsed.
                    ' The PASS_LstMsg test has empty branches and changes nothing.
                    Integer.TryParse(CStr(DR("Pass_grp_autoinc_key")), GlobalVars.UserGrpID)
                    Integer.TryParse(CStr(DR("Pass_Autoinc_Key")), GlobalVars.UserID)
                    Integer.TryParse(CStr(DR("PASS_acct_grp_autoinc_key")), GlobalVars.GrpAcctKey)
                    Integer.TryParse(CStr(DR("pass_BackupConverter")), GlobalVars.PassBackupApprover)
                    If DR("PASS_LstMsg").ToString = "" Then
                    Else
                    End If
                ElseIf MFA_Method = 1 And DR.HasRows Then
                    ' The texted code must equal the typed text exactly as strings.
                    If MFA_Code = Me.txtC1Password.Text Then
                        ' The stored password is copied from the row because the user typed a code
                        ' rather than a password.
                        GlobalVars.UserPassword = DR("pass_password")
                        Integer.TryParse(CStr(DR("Pass_grp_autoinc_key")), GlobalVars.UserGrpID)
                        Integer.TryParse(CStr(DR("Pass_Autoinc_Key")), GlobalVars.UserID)
                        Integer.TryParse(CStr(DR("PASS_acct_grp_autoinc_key")), GlobalVars.GrpAcctKey)
                        Integer.TryParse(CStr(DR("pass_BackupConverter")), GlobalVars.PassBackupApprover)
                        If DR("PASS_LstMsg").ToString = "" Then
                        Else
                        End If
                        GlobalVars.UserMFASetup = True
                    Else
                        ' Counts consecutive wrong codes for the same typed name, and a different
                        ' name restarts the count at 1.
                        If LastUserNameLoginAttemptName = Me.txtC1Username.Text Then
                            FailedLoginCounterPhone += 1
                        Else
                            FailedLoginCounterPhone = 1
                        End If
                        ' Each wrong code also raises the database counter that drives the
                        ' 10-attempt lock above.
                        selectSQL = "UPDATE Passwrds Set Pass_UserBadLoginAttempts = Pass_UserBadLoginAttempts + 1 WHERE Pass_Autoinc_Key = @UserId"
                        daDataAccess.ExecuteCommand(selectSQL, {"@UserId", Integer.Parse(DR("Pass_Autoinc_Key"))}, 120)
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        ' On the second consecutive miss, MFA_Code is cleared, so the check near
                        ' the top blocks any further try until a new code is sent.
                        If FailedLoginCounterPhone = 2 Then
                            MsgBox($"You Have Entered An Incorrect Text Verification Code {FailedLoginCounterPhone} times, you will need to generate a new code.", MsgBoxStyle.Exclamation, "Trends Login")
                            MFA_Code = ""
                        Else
                            MsgBox("You Have Entered An Incorrect Text Verification Code." & vbCrLf & vbCrLf & "Please try again, you will be locked out after too many failed attempts.", MsgBoxStyle.Exclamation, "Trends Login")
                        End If
                        Me.Show()
                        Me.txtC1Password.Focus()
                        ' The name is remembered so the next attempt can tell whether it is a
                        ' repeat for the same user.
                        LastUserNameLoginAttemptName = Me.txtC1Username.Text
                        Exit Sub
                    End If
                ElseIf MFA_Method = 3 And DR.HasRows Then
                    ' App codes for users are checked with 20 as the third VerifyTOTP argument,
                    ' against 40 for the support name.
                    If VerifyTOTP(MFA_Secret, Me.txtC1Password.Text, 20) = True Then
                        GlobalVars.UserPassword = DR("pass_password")
                        Integer.TryParse(CStr(DR("Pass_grp_autoinc_key")), GlobalVars.UserGrpID)
                        Integer.TryParse(CStr(DR("Pass_Autoinc_Key")), GlobalVars.UserID)
                        Integer.TryParse(CStr(DR("PASS_acct_grp_autoinc_key")), GlobalVars.GrpAcctKey)
                        Integer.TryParse(CStr(DR("pass_BackupConverter")), GlobalVars.PassBackupApprover)
                        If DR("PASS_LstMsg").ToString = "" Then
                        Else
                        End If
                        GlobalVars.UserMFASetup = True
                    Else
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        ' Wrong app codes raise the same database counter as wrong texted codes.
                        selectSQL = "UPDATE Passwrds Set Pass_UserBadLoginAttempts = Pass_UserBadLoginAttempts + 1 WHERE Pass_Autoinc_Key = @UserId"
                        daDataAccess.ExecuteCommand(selectSQL, {"@UserId", Integer.Parse(DR("Pass_Autoinc_Key"))}, 120)
                        MsgBox("You Have Entered An Incorrect TOTP APP Code." & vbCrLf & vbCrLf & "Please try again, you will be locked out after too many failed attempts.", MsgBoxStyle.Exclamation, "Trends Login")
                        Me.Show()
                        Me.txtC1Password.Focus()
                        LastUserNameLoginAttemptName = Me.txtC1Username.Text
                        Exit Sub
                    End If
                Else
                    ' Reached when the password query found no row, when the MFA row is missing,
                    ' or when MFA_Method has any other value. The counter is raised by name here
                    ' rather than by key.
                    selectSQL = "UPDATE Passwrds Set Pass_UserBadLoginAttempts = Pass_UserBadLoginAttempts + 1 WHERE Pass_Name = @Pass_Name"
                    daDataAccess.ExecuteCommand(selectSQL, {"@Pass_Name", GlobalVars.UserName}, 120)
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox("You Have Entered An Incorrect Password." & vbCrLf & vbCrLf & "Please try again, you will be locked out after too many failed attempts.", MsgBoxStyle.Exclamation, "Trends Login")
                    Me.txtC1Password.Text = ""
                    Me.Show()
                    Me.txtC1Password.Focus()
                    LastUserNameLoginAttemptName = Me.txtC1Username.Text
                    Exit Sub
                End If
            Else  'User Not Found

                ' An unknown name is rejected unless the session came from the registration form,
                ' which continues without a user row.
                If NewlyRegistered = False Then
                    Cursor.Current = System.Windows.Forms.Cursors.Default

                    MsgBox("The User Name " & GlobalVars.UserName & " Cannot Be Found In The List Of Authorized Users." & vbCr & vbCr & "Please Try Again...", MsgBoxStyle.Exclamation, "Trends Login")
                    Me.txtC1Username.Text = ""
                    Me.Show()
                    Me.txtC1Username.Focus()
                    Exit Sub
                End If

            End If

            ' User Has Been Authenticated. Save Login Name And Current Month To Registry For Future Login
            Dim birthDate As Date
            ' Reset before the profile query, so a user without a matching profile row keeps
            ' False.
            GlobalVars.HasAllFunds = False

            ' Inner-joins the login, employee and private employee tables. A login with no
            ' matching employee or private row returns nothing, which leaves the IDs from the
            ' earlier steps unchanged.
            selectSQL = "Select PASS_All_Acct_Codes, PASS_autoinc_key, PASS_Grp_Autoinc_key, pass_backupconverter, EMPL_LName, EMPL_FName, EMPV_Birth_Date from EMPL_Recs, passwrds, EMPL_Private where EMPL_Recs.EMPL_autoinc_key = Passwrds.EMPL_autoinc_key and EMPL_Recs.EMPL_autoinc_key = EMPL_Private.EMPL_autoinc_key AND Pass_Name = @Pass_Name"

            DR = daDataAccess.GetDataTable(selectSQL, {"@Pass_Name", GlobalVars.UserName}, 120).CreateDataReader

            If DR.Read Then
                GlobalVars.UserFullName = DR("empl_fname").ToString & " " & DR("empl_lname").ToString
                Integer.TryParse(CStr(DR("Pass_grp_autoinc_key")), GlobalVars.UserGrpID)
                Integer.TryParse(CStr(DR("Pass_Autoinc_Key")), GlobalVars.UserID)
                Integer.TryParse(CStr(DR("pass_BackupConverter")), GlobalVars.PassBackupApprover)
                ' The column is converted to Boolean and back to text so that TryParse receives
                ' "True" or "False".
                Boolean.TryParse(CStr(CBool(DR("PASS_All_Acct_Codes"))), GlobalVars.HasAllFunds)
                If Not IsDBNull(DR("empv_birth_date")) Then

                    ' The "M" format gives month and day only, so the year is ignored; a birth
                    ' date of 14 March matches every 14 March.
                    Date.TryParse(CStr(CDate(DR("empv_birth_date"))), birthDate)
                    myBirthdayCheck = birthDate.ToString("M")
                End If
                If myBirthdayCheck <> "" Then
                    If Now.ToString("M") = myBirthdayCheck Then
                        MsgBox("The Trends Development Staff And All Of Us At CYBELIO Would Like To Wish You a " & "Very Happy Happy Birthday!", MsgBoxStyle.Information, "Happy Birthday")
                    End If
                End If
            End If

            ' User ID 32 always gets GodMode, all funds and a fixed display name, whichever path
            ' led here.
            If GlobalVars.UserID = 32 Then
                GlobalVars.GodMode = True
                GlobalVars.HasAllFunds = True 'CYBELIO Admin has access to all accounts
                GlobalVars.UserFullName = "CYBELIO Administrator"
            End If
            'Don't use settings to store grp var.  Bad, Bad, Bad...
            SaveSettingDB("Trends", "Settings", "g_int_UserID", GlobalVars.UserID)
            ' These settings carry the session identity to code that reads them back through
            ' GetSettingDB.
            SaveSettingDB("Trends", "Settings", "g_int_UserAcctGrpID", GlobalVars.GrpAcctKey)
            SaveSettingDB("Trends", "Settings", "g_int_UserGrpID", GlobalVars.UserGrpID)
            SaveSettingDB("Trends", "Settings", "g_bol_HasAllFunds", GlobalVars.HasAllFunds)
            SaveSettingDB("Trends", "Settings", "g_int_UserAcctGrpID", GlobalVars.GrpAcctKey)
            SaveSettingDB("Trends", "Settings", "g_int_UserFullName", GlobalVars.UserFullName)
            SaveSettingDB("Trends", "Settings", "UserName", GlobalVars.UserName)
            ' Lockdown is reset to False first; the sys_info check below may set it to True, and
            ' the value is read back before the menu opens.
            SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(False))

            ' IF NOT EXISTS lets the column add run on every sign-in without failing once the
            ' column exists.
            dataAccess.ExecuteCommand("IF NOT EXISTS (SELECT * From INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = 'sys_info' AND COLUMN_NAME = 'SYSI_TableCheckVersion') ALTER TABLE [DBO].sys_info ADD SYSI_TableCheckVersion int NOT NULL default 0", Nothing, 600)

            ' Clears the locked PO and requisition numbers for users who have not signed in for
            ' more than 30 days. It runs before this user's last-login stamp is updated below.
            selectSQL = "update passwrds set Pass_Locked_PONum = 0, Pass_Locked_ReqNum = 0 where datediff(day, pass_userlastlogin, getdate()) > 30"
            dataAccess.ExecuteCommand(selectSQL, Nothing, 600)
            'Get Some System Variables from SYS_INFO Table

            selectSQL = "SELECT SYSI_CmdMod_Running, SYSI_FTP_Log, SYSI_CmdMod_Update, sysi_district, sysi_id_num, SYSI_SERVICE_SW, SYSI_WRKSTATION_BACKUP_PATH, isnull(sysi_dist_letter, 'V') as sysi_dist_letter, sysi_notaschool, sysi_smtp_from, sysi_mfa_mandatory  FROM sys_info"

            ' Only the first sys_info row is read.
            DR = daDataAccess.GetDataTable(selectSQL, Nothing, 120).CreateDataReader

            If DR.Read Then
                SaveSettingDB("Trends", "Settings", "UseFTPIstMsg", DR("SYSI_FTP_Log").ToString)

                ' Any of these four SYSI_CmdMod_Update values turns the lockdown setting on. The
                ' non-admin check further down then denies access.
                If CInt(DR("SYSI_CmdMod_Update")) = 12 Or CInt(DR("SYSI_CmdMod_Update")) = 18 Or CInt(DR("SYSI_CmdMod_Update")) = 15 Or CInt(DR("SYSI_CmdMod_Update")) = 10 Then SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(True))            'This causes a problem with reports being scheduled when the Service Hasn't had time to process commands before Trends Bar gets control 
                ' The running flag is cleared unless an ImmediateAction from 1 to 98 is pending.
                If GlobalVars.ImmediateAction = 0 Or GlobalVars.ImmediateAction >= 99 Then  'Causes a problem if user answers the "did trends crash?" msg with "yes" and the service doesn't have time to switch SYSI_Cmdmod_running back to 0.
                    selectSQL = "UPDATE SYS_Info SET SYSI_CmdMod_Running=0"
                    daDataAccess.ExecuteCommand(selectSQL, Nothing, 120)
                End If

                ' The district ID is SYSI_id_num, except when that value is 1, in which case the
                ' sysi_district text is used.
                GlobalVars.Dist_Id_Num = DR("SYSI_id_num").ToString
                If CInt(DR("SYSI_id_num")) = 1 Then GlobalVars.Dist_Id_Num = DR("sysi_district").ToString
                GlobalVars.ServiceCatalog = DR("SYSI_SERVICE_SW")
                If Not IsDBNull(DR("SYSI_WRKSTATION_BACKUP_PATH")) Then GlobalVars.cmdModWrkstationPath = DR("SYSI_WRKSTATION_BACKUP_PATH")
                If Not IsDBNull(DR("sysi_dist_letter")) Then
                    ' The query's isnull defaults a missing letter to 'V', so a NULL letter also
                    ' sets CareerTech.
                    If DR("sysi_dist_letter") = "V" Then
                        GlobalVars.CareerTech = True
                    End If
                End If
                If Not IsDBNull(DR("sysi_notaschool")) Then
                    ' These flags are only ever set to True here and are never cleared on this
                    ' path.
                    If DR("sysi_notaschool") = "1" Then
                        GlobalVars.NotASchool = True
                    End If
                End If

                If Not IsDBNull(DR("sysi_smtp_from")) Then GlobalVars.SystemSMTPFrom = DR("sysi_smtp_from")

                If Not IsDBNull(DR("sysi_mfa_mandatory")) Then
                    ' MFA becomes mandatory for the institution only when the stored value is "1".
                    If DR("sysi_mfa_mandatory") = "1" Then
                        GlobalVars.InstMFAMandatory = True
                    End If
                End If
            End If

            ' Saves the typed name under the assembly's StartUp key; for the support path this is
            ' "CYBELIO", while UserName above holds SUPPORTADMIN.
            SaveSettingDB(My.Application.Info.AssemblyName, "StartUp", "UserName", txtC1Username.Text)

            Me.Hide()
            System.Windows.Forms.Application.DoEvents()

            ' The value returned by ApostTest for the machine name becomes the workstation key for
            ' the settings and User_Status.
            GlobalVars.ComputerNM = dataAccess.ApostTest(System.Environment.MachineName)
            SaveSettingDB("Trends", "Settings", "ComputerName", GlobalVars.ComputerNM)

            'Set Status In User_Status Table and update the last used DB and Company

            selectSQL = "DELETE FROM User_Status WHERE USER_Computer_Name = @Computer"
            ' The delete runs before the insert so each computer keeps a single status row, even
            ' after an unclean exit.
            daDataAccess.ExecuteCommand(selectSQL, {"@Computer", GlobalVars.ComputerNM}, 120)
            selectSQL = "INSERT INTO User_Status (Pass_Autoinc_Key, User_Logged_In, USER_Computer_Name, TMNU_Autoinc_Key, MMNU_Autoinc_Key, BMNU_Autoinc_Key, SMNU_Autoinc_Key) VALUES (@UserId, 1, @Computer, 0, 0, 0, 0)"

            daDataAccess.ExecuteCommand(selectSQL, {"@Computer", GlobalVars.ComputerNM, "@UserId", GlobalVars.UserID}, 120)
            ' A successful sign-in zeroes the bad-attempt counter and stamps the last login, but
            ' Pass_UserLocked is left as it is.
            selectSQL = "UPDATE Passwrds Set Pass_Locked_ReqNum = 0, pass_userlastlogin = getdate(), Pass_UserBadLoginAttempts = 0  WHERE Pass_Autoinc_Key = @UserId"
            daDataAccess.ExecuteCommand(selectSQL, {"@UserId", GlobalVars.UserID}, 120)

            'Immediate Check - Originally meant for use with Services  config  was moved to service settings form
            'Check immediate action variable and take action.
            If GlobalVars.ImmediateAction > 0 And GlobalVars.ImmediateAction < 99 Then
                ' Values from 1 to 98 mean an action is carried out instead of opening the menu.
                logger.Here.Information("ImmediateAction= " & GlobalVars.ImmediateAction)

                SplashFrm.ShowSplash(False)

                ' System variables and the fund list are loaded before any action runs, because
                ' the actions run without the normal startup checks.
                dataAccess.FillSystemVariablesADO()

                g_sub_FillAvailableFundsBasedOnSecurityADO()     'This function should be executed whenever GlobalVars.HasAllFunds or GlobalVars.defaultAccountString are changed.

                ' If we lost power in the middle of a payroll we need to reset payr_info.prin_in_progress to 0 and reset GlobalVars.PayInProgress to 0
                If Val(GetSettingDB("Trends", "Settings", "PayInProgress", "0")) = 1 Then
                    ' A PayInProgress setting of 1 left from an earlier session clears the payroll
                    ' in-progress flag for this system ID, and then the setting itself is cleared.
                    selectSQL = "UPDATE Payr_info Set Prin_in_progress = 0 where sysi_id_num = @SysIdNum"
                    daDataAccess.ExecuteCommand(selectSQL, {"@SysIdNum", GlobalVars.SysIdNum}, 120)

                    SaveSettingDB("Trends", "Settings", "PayInProgress", "0")
                End If

                SplashFrm.CloseSplash()

                Cursor.Current = System.Windows.Forms.Cursors.Default

                ' Every case resets ImmediateAction, and the reset after the Select covers the
                ' cases that do not.
                Select Case GlobalVars.ImmediateAction
                    Case TrendsAction.NIGHTLYUPDATE
                        If GlobalVars.BadShutDown = False Then SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))            'Just in case they never see the message.
                        ' Nightly update writes a lockdown locally and the value 50 to sys_info.
                        ' Application.Exit then ends the message loops once this handler returns.
                        SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(True))                   'Can no longer depend on SYSI_CmdMod_Running - Service13 sets it to False when Service20 sets it true.

                        selectSQL = "UPDATE Sys_Info SET SYSI_CmdMod_Update = 50"
                        daDataAccess.ExecuteCommand(selectSQL, Nothing, 120)
                        MsgBox("A trends lockdown has been been put into affect.", MsgBoxStyle.Information, "Trends")
                        System.Windows.Forms.Application.Exit()
                        GlobalVars.ImmediateAction = TrendsAction.NONE
                    Case TrendsAction.INTENTIONALBACKUP
                        GlobalVars.ImmediateAction = TrendsAction.NONE
                        If GlobalVars.BadShutDown = False Then SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))            'Just in case they never see the message.
                        If GlobalVars.ServiceCatalog > 0 Then
                            Dim call_tbf As New CYBELIOBackupfrm(businessLogic)
                            ' The backup form runs only when the service catalog value is
                            ' positive; the restore case below uses the same call with a second
                            ' argument of 2.
                            call_tbf.Backup(1, 1)
                        End If
                        GlobalVars.ImmediateAction = TrendsAction.NONE
                    Case TrendsAction.INTENTIONALRESTORE
                        If GlobalVars.BadShutDown = False Then SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))            'Just in case they never see the message.
                        SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(True))                   'Can no longer depend on SYSI_CmdMod_Running - Service13 sets it to False when Service20 sets it true.
                        If GlobalVars.ServiceCatalog > 0 Then
                            Dim call_tbf As New CYBELIOBackupfrm(businessLogic)
                            call_tbf.Backup(1, 2)
                        End If
                        GlobalVars.ImmediateAction = TrendsAction.NONE
                    Case TrendsAction.SYSTEMUNLOCK
                        If GlobalVars.BadShutDown = False Then SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))            'Just in case they never see the message.
                        ' Unlock clears both the local lockdown setting and the sys_info command
                        ' value.
                        SaveSettingDB("Trends", "Settings", "SystemLockDown", CStr(False))                   'Can no longer depend on SYSI_CmdMod_Running - Service13 sets it to False when Service20 sets it true.
                        selectSQL = "UPDATE Sys_Info SET SYSI_CmdMod_Update = 0"
                        daDataAccess.ExecuteCommand(selectSQL, Nothing, 120)

                        MsgBox("Trends lockdown has been released.", MsgBoxStyle.Information, "Trends")
                        ' A fresh logon form is shown so the user can sign in normally after the
                        ' unlock.
                        Dim Log_On_Form As New LogOnFrm(businessLogic)
                        Log_On_Form.Show()
                        GlobalVars.ImmediateAction = TrendsAction.NONE
                    Case TrendsAction.PROCESSINSTEADOFSERVICE
                        GlobalVars.ImmediateAction = TrendsAction.NONE
                        If GlobalVars.BadShutDown = False Then SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))            'Just in case they never see the message.
                        If GlobalVars.ServiceCatalog > 0 Then
                            Dim call_tbf As New CYBELIOBackupfrm(businessLogic)
                            ' Runs the service client interface here only when ServiceCatalog is
                            ' positive.
                            call_tbf.shellServiceClientInterface(True, True)
                        End If
                    Case TrendsAction.SPLITTERRESULT
                        'Do nothing - continue coding below
                    Case Else 'this is where I could put the processing for actions 3,4 and 5 if Services ever makes a comeback to Trends Bar
                End Select

                GlobalVars.ImmediateAction = TrendsAction.NONE
                ' After an immediate action the handler returns without opening the menu.
                Exit Sub
            Else

                ' Reads back the lockdown value written earlier in this same handler, either False
                ' or the True set from sys_info.
                GlobalVars.SystemLockDown = CBool(GetSettingDB("Trends", "Settings", "SystemLockDown", CStr(False)))

                ' User ID 32 is let through during a lockdown; every other user is denied and the
                ' form closes.
                If GlobalVars.UserID <> 32 And GlobalVars.SystemLockDown = True Then
                    logger.Here.Information("Preparing To Unload Form. SystemLockdown= " & GlobalVars.SystemLockDown)

                    SplashFrm.CloseSplash()
                    MsgBox("A Trends System Lockdown Is Currently In Effect." & vbCrLf & vbCrLf & "Access To Trends Has Been Denied!", MsgBoxStyle.Exclamation, "Trends System Lockdown")
                    If GlobalVars.BadShutDown = False Then SaveSettingDB("Trends", "Settings", "BadShutdown", CStr(False))            'Just in case they never see the message.
                    Me.Close()
                    Exit Sub
                Else
                    If GlobalVars.ImmediateAction = TrendsAction.DBINTEGRITYCHECK Then
                        logger.Here.Information("ImmediateAction=" & GlobalVars.ImmediateAction)
                    End If

                    ' The splash stays up while the long chain of checks and updates below runs.
                    SplashFrm.ShowSplash(False)

                    selectSQL = "SELECT SYSI_FriendlyName FROM sys_info"
                    DR = daDataAccess.GetDataTable(selectSQL, Nothing, 120).CreateDataReader
                    If DR.Read Then
                        ' Only the first sys_info row supplies the friendly name.
                        GlobalVars.SysFriendlyName = DR("SYSI_FriendlyName")
                    End If

                    ' All these functions and subs use dataAccess which use sys_info for as "Scope Identity" for connection and command timeout.
                    Events1033_Check()
                    ' The schema and profile checks run before FillSystemVariablesADO, so the
                    ' variables are filled from the updated tables.
                    GetProfile()
                    RaceCode_ConfigCheck()
                    Alter_PayrInfo_Supplemental()
                    Add_AchAccount_Table()
                    dataAccess.FillSystemVariablesADO()

                    addPCMPPayees()                                                                            'Do this check before updates in anticipation of PCMP addition to database update.

                    ' The update checks come after addPCMPPayees, as its own comment requires.
                    CheckForMandatoryUpdate()
                    CheckTimeBetweenLastUpdate()

                    'I think this is probably not needed anymore
                    Dim oneTimeUpdater As New UpdateClass(businessLogic, True)

                    Dim dbIntegrityCheck As New CheckDatabases(dataAccess, logger)

                    ' Any of the three conditions marks the session as an archive database and
                    ' runs the archive table checks first.
                    If GlobalVars.SysIdCaption = "Archive DB" Or GlobalVars.SysIdNum = 1 Or GlobalVars.DBName.Contains("TRNDS") Then
                        ArchiveTableChecks()
                        GlobalVars.ArchiveDB = True
                    End If

                    g_sub_FillAvailableFundsBasedOnSecurityADO()     'This function should be executed whenever GlobalVars.HasAllFunds or GlobalVars.defaultAccountString are changed.

                    ' Same payroll recovery as in the immediate-action branch, for normal
                    ' sign-ins.
                    If Val(GetSettingDB("Trends", "Settings", "PayInProgress", "0")) = 1 Then
                        selectSQL = "UPDATE Payr_info Set Prin_in_progress = 0 where sysi_id_num = @SysIdNum"
                        daDataAccess.ExecuteCommand(selectSQL, {"@SysIdNum", GlobalVars.SysIdNum}, 120)

                        SaveSettingDB("Trends", "Settings", "PayInProgress", "0")
                    End If
                    GlobalVars.ImmediateAction = TrendsAction.NONE
                    ' FileClose with no arguments closes every file opened through the Visual
                    ' Basic file functions.
                    FileClose()
                    checkSQLVersion()
                    checkProgrammabilitySQL()
                    checkTriggers()
                    CheckForArchive()
                    Check_AutoFTPTreasury()
                    UpdateTaxTables()
                    checkLicense()
                    OneTimeUpdate()

                    SplashFrm.CloseSplash()

                    ' Any menu forms still open from an earlier session are disposed, so only the
                    ' new one exists.
                    If Application.OpenForms.Item("MainMenuFrm") IsNot Nothing Then
                        Application.OpenForms("MainMenuFrm").Dispose()
                    End If

                    If Application.OpenForms.Item("MenuBarFrm") IsNot Nothing Then
                        Application.OpenForms("MenuBarFrm").Dispose()
                    End If

                    ' The login timer is stopped before the modal menu, so it cannot fire during
                    ' the session.
                    loginTimer.Enabled = False

                    ' ShowDialog blocks this handler until the menu closes, and the Using block
                    ' then disposes it.
                    Using Trends = New MenuBarFrm(businessLogic)
                        Trends.ShowDialog()

                    End Using

                    'Code never gets down here......  You have to exit the above form which kills the prog (end).  Better to make use of unload event of above form for cleanup
                    Me.Close()
                    FileClose()
                    System.Windows.Forms.Application.DoEvents()

                    'Change cursor back to Arrow from hourglass
                    Cursor.Current = System.Windows.Forms.Cursors.Default

                    SplashFrm.CloseSplash()
                End If
            End If
        End Using

    End Sub

End Class
