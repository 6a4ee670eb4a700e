' Handles the log-on form's profile and setup work. It syncs license rows in the database from a
' packaged license file, loads system settings into shared globals, decides whether an update
' check runs, and works out the signed-in user's profile and approver and reviewer roles. State
' passes through GlobalVars. GetProfile sets UserProfile and TreasurySw, then calls IsApprover,
' IsReviewer and IsApprvRev in that order. IsReviewer and IsApprvRev each reset isMando and may
' set it again, so IsApprvRev, which runs last, decides the final value.
' CheckTimeBetweenLastUpdate reads UserProfile, so its outcome depends on GetProfile having run
' first.
#Region "Option Statements"

Option Explicit On

#End Region

Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.BLL
Imports CYBELIO.Trends.Data.TrendsGlobals
Imports CYBELIO.Winforms
Imports C1.Win.C1Input
Imports Serilog
Imports UpdateClient.Services

Partial Friend Class LogOnFrm
    Inherits Form

#Region "Control Events"

#Region "Form Level Variables"

#End Region

#Region "General Events"

    ''' <summary>
    ''' Copies the server license archive into a temp subfolder, unzips it, and reads the text file
    ''' named after the archive. For each "name,value" line it updates the license_info rows that
    ''' match and hold a different flag, or inserts a row when none match. Example: School_ID "7"
    ''' gives archive "Schol007.cmp" and text file "Schol007.txt".
    ''' </summary>
    Private Sub checkLicense()

        Dim serverLicensePath = GlobalVars.ServerLicensePath
        Dim tempFolder = Path.Combine(Path.GetTempPath(), "LicenseCheck")
        ' PadLeft only widens the ID, so "7" becomes "007", while an ID of three or more
        ' characters is kept whole.
        Dim liceneseFileName = $"Schol{GlobalVars.School_ID.PadLeft(3, "0"c)}.cmp"
        Dim licensFilePath = ""
        Dim ds As New DataTable
        Dim Query As String

        Try
            Directory.CreateDirectory(tempFolder)

            ' Overwrite is on so a copy left behind by an earlier run does not make the copy fail.
            File.Copy(serverLicensePath, Path.Combine(tempFolder, liceneseFileName), True)
            GeneralLookupsBLL.UnzipFile(Path.Combine(tempFolder, liceneseFileName), tempFolder, "<LICENSE_ARCHIVE_PASSWORD>")

            Dim files As String() = Directory.GetFiles(tempFolder,
                                                       liceneseFileName.Replace(".cmp", ".txt"),
                                                       SearchOption.AllDirectories)

            ' If several files match, the last one returned is used. If none match, the path stays
            ' empty, File.Exists is false, and nothing is synced.
            For Each filePath As String In files
                licensFilePath = filePath
            Next

            Query = "Select dll_name, case when Licensed = -1 then 'TRUE' else 'FALSE' end as Licensed from license_info"

            ' Loaded once before reading the file; rows changed inside the loop are not reread, so
            ' each comparison uses this snapshot.
            ds = dataAccess.GetDataTable(Query, Nothing, 600)

            If File.Exists(licensFilePath) Then
                Using sr As New StreamReader(licensFilePath)
                    Dim strDLLName As String = ""
                    Dim StrLicensed As String = ""

                    While sr.Peek() >= 0
                        Dim arrModules As String() =
                                Split(
                                    Regex.Replace(sr.ReadLine(), "[""#]", _
                                                  "").Replace(",0", ""), ",")

                        strDLLName = arrModules(0)
                        StrLicensed = arrModules(1)

                        Dim newDllEntry As Boolean = False

                        ' The filter wraps the name in % wildcards, so "Pay" matches both
                        ' "Payroll.dll" and "PayExt.dll". The flag is set as soon as any row
                        ' matches, which rules out an insert.
                        For Each motorow As DataRow In ds.Select($"DLL_Name like '%{strDLLName}%'")
                            newDllEntry = True

                            ' The match ignores case; a row whose flag already equals the file's
                            ' value is left alone.
                            If motorow("licensed").ToString().ToLower() = StrLicensed.ToLower() Then Continue For


                            If StrLicensed.ToLower() = "false" Then
                                Query = $"update license_info set licensed = {0} where dll_name Like @dllName"
                            Else
                                Query = $"update license_info set licensed = {-1} where dll_name like @dllName"
                            End If

                            ' The update uses the same %name% pattern, so it changes every
                            ' matching row, not only the current one.
                            dataAccess.ExecuteCommand(Query, New String(1) {"@dllName", $"%{strDLLName}%"}, 600)
                        Next

                        ' No existing row contained the name, so a new row is added with licensed
                        ' 0 or -1 and mandatory '0'.
                        If newDllEntry = False Then

                            If StrLicensed.ToLower() = "false" Then
                                Query = $"insert into license_info(dll_name, licensed, mandatory) values (@dllName, '{0}', '0')"
                            Else
                                Query = $"insert into license_info(dll_name, licensed, mandatory) values (@dllName, '{-1}', '0')"
                            End If

                            dataAccess.ExecuteCommand(Query, New String(1) {"@dllName", strDLLName}, 600)
                        End If

                    End While
                End Using
            End If
        Catch ex As Exception
            ' A missing server file, a failed unzip or a short line all land here, are logged with
            ' the archive name, and stop processing the remaining lines.
            logger _
                .Here() _
                .Error(ex, $" An issue occurred checking license file. {liceneseFileName}")
        Finally
            ' Runs on success and on failure, so the extracted text file does not stay in the temp
            ' folder.
            Directory.Delete(tempFolder, True)
        End Try

    End Sub

    ''' <summary>
    ''' The log-on form is hidden while SetDBSettings runs and shown again once it returns.
    ''' </summary>
    Private Sub btnSettings_Click(eventSender As Object, eventArgs As EventArgs) Handles btnSettings.Click
        Hide()
        Call New DBSettingsFrm(businessLogic).SetDBSettings(True)
        Show()

    End Sub

    Private Sub LogOnFrm_Activated(eventSender As Object, eventArgs As EventArgs) Handles Me.Activated

        ' With Tag "FrmMain" the cursor starts in the username box. Otherwise, if a username is
        ' already filled in, focus goes to the password so only the password needs typing.
        If Me.Tag = "FrmMain" Then
            txtC1Username.Focus()
        ElseIf Trim(txtC1Username.Text) <> "" Then
            Me.Show()
            Me.Refresh()
            txtC1Password.Focus()

        End If


    End Sub

    Private Sub LogOnFrm_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        InitSW = False
    End Sub

#End Region

#Region "C1TextBox(s) Events"

    Private Sub txtC1Username_TextChanged(sender As Object, e As EventArgs) Handles txtC1Username.TextChanged

        CheckForBlankText()

    End Sub

    Private Sub txtC1Username_Enter(sender As Object, e As EventArgs) Handles txtC1Username.Enter

        txtC1Username.SelectionStart = 0
        txtC1Username.SelectionLength = Len(txtC1Username.Text)

    End Sub

    Private Sub txtC1Username_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtC1Username.KeyPress

        ' Enter (13) moves focus to the password box; a null character (0) is swallowed.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If (KeyAscii = 13) Then
            txtC1Password.Focus()

        End If

        If (KeyAscii = 0) Then
            e.Handled = True

        End If


    End Sub

    Private Sub txtC1Password_TextChanged(sender As Object, e As EventArgs) Handles txtC1Password.TextChanged

        CheckForBlankText()

        ' Signs in automatically only when MaxLength is exactly 6 and the sixth character is
        ' typed. With any other MaxLength the user must press Enter or click. CheckForBlankText
        ' runs first, so the button's Enabled state is current before PerformClick.
        If txtC1Password.Text.Length = txtC1Password.MaxLength And txtC1Password.MaxLength = 6 Then
            btnC1Login.PerformClick()
        End If

    End Sub

    Private Sub txtC1Password_Enter(sender As Object, e As EventArgs) Handles txtC1Password.Enter

        txtC1Password.SelectionStart = 0
        txtC1Password.SelectionLength = Len(txtC1Password.Text)

    End Sub

    Private Sub txtC1Password_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtC1Password.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If (KeyAscii = 13) Then
            ' Calls the handler directly, so Enter submits even while the button is disabled.
            btnC1Login_Click(btnC1Login, New EventArgs())

        End If

        If (KeyAscii = 0) Then
            e.Handled = True

        End If


    End Sub

    ''' <summary>
    ''' Keeps the login button enabled only while both fields hold text; whitespace counts as text.
    ''' </summary>
    Private Sub CheckForBlankText()

        If txtC1Username.Text <> "" And txtC1Password.Text <> "" Then
            btnC1Login.Enabled = True
        Else
            btnC1Login.Enabled = False
        End If

    End Sub


#End Region

#Region "Form Methods"

    ''' <summary>
    ''' Reads the first SYS_INFO row into globals and saves three of the values through
    ''' SaveSettingDB. Numeric columns go through TryParse, which writes 0 for text that will not
    ''' parse. If no row exists, it closes the splash, shows an error, and End stops the process at
    ''' once.
    ''' </summary>
    Private Sub FillRegSettings()

        Dim strQuery As String
        Dim reader As DataTableReader

        Using dbAccess = New DataAccess(logger)

            strQuery = "Select * from SYS_INFO"
            reader = dbAccess.GetDataTable(strQuery, Nothing, 120).CreateDataReader()

            If reader.Read Then

                GlobalVars.SysIdName = reader.Item("sysi_name").ToString()
                ' The SMTP sender is set to the system name.
                GlobalVars.SystemSMTPFrom = GlobalVars.SysIdName

                Dim sysIdNum As String = reader("SYSI_id_num")
                Dim intSysId = 0
                Int32.TryParse(sysIdNum, intSysId)
                GlobalVars.SysIdNum = intSysId

                Dim sysFiscalYear As String = reader("SYSI_fisyr")
                Dim shortSysFiscalYear As Short = 0
                Int16.TryParse(sysFiscalYear, shortSysFiscalYear)
                GlobalVars.SysFiscalYear = shortSysFiscalYear

                Dim sqlEngine As String = reader("sysi_engine_type")
                Dim sqlEngineType As Short = 0
                Int16.TryParse(sqlEngine, sqlEngineType)
                GlobalVars.SqlEngineType = sqlEngineType


                modSettings.SaveSettingDB("Trends", "Settings", "g_str_SysIdName", GlobalVars.SysIdName)
                modSettings.SaveSettingDB("Trends", "Settings", "g_lng_SysIdNum", GlobalVars.SysIdNum.ToString())
                modSettings.SaveSettingDB("Trends", "Settings", "g_int_SysFiscalYear",
                                          GlobalVars.SysFiscalYear.ToString())
            Else
                SplashFrm.CloseSplash()
                MsgBox("Database Error!  Could Not Open Table SYS_INFO!", MsgBoxStyle.Critical, "Trends")
                End

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Works out the days since the last FTP update. DateDiff with DateInterval.Day counts
    ''' calendar-day boundaries, so an update at 23:00 and a check at 01:00 eight calendar days
    ''' later gives 8, even though fewer than eight full days have passed.
    ''' </summary>
    Private Sub CheckTimeBetweenLastUpdate()

        Dim LastUpdate As Date
        Dim query As String
        Dim reader As DataTableReader


        Using dbAccess = New DataAccess(logger)

            query = "Select * from SYS_INFO"
            reader = dbAccess.GetDataTable(query, Nothing, 120).CreateDataReader()

            If reader.Read Then

                LastUpdate = Date.Parse(reader.Item("Sysi_Last_FTP_Update").ToString())
                GlobalVars.TotFTPDays = DateDiff(DateInterval.Day, LastUpdate, Date.Now)

                ' Runs only off-cloud, on a machine not named "DEVMACHINE", and for a profile of 1
                ' or more, which GetProfile must already have set.
                If Not IsOnCloud And Not Environment.MachineName = "DEVMACHINE" And GlobalVars.UserProfile >= 1 Then

                    If GlobalVars.TotFTPDays > 7 Then
                        ' Constructing UpdateClass is the whole action; the instance is not kept.
                        Dim updates = New UpdateClass(businessLogic, False)
                    End If
                End If


            End If

        End Using


    End Sub

    Private Sub GetProfile()

        Dim Query As String
        Dim UsrAdapt As DataTableReader
        Dim grpAdapt As DataTableReader = Nothing
        Dim grpTable As DataTable
        Dim grpPickup As Short


        Using dbAccess = New DataAccess(logger)

            ' The profile and treasury switch are reset first, so a user with no Sys_Info row or
            ' no menu rows ends up with 0.
            GlobalVars.UserProfile = 0
            GlobalVars.TreasurySw = 0
            Query = "Select Sysi_Treasury_Sw FROM Sys_Info"
            UsrAdapt = dbAccess.GetDataTable(Query, Nothing, 120).CreateDataReader()

            If UsrAdapt.Read Then
                Dim transmittalAccess As String = UsrAdapt("Sysi_Treasury_Sw")
                ' TryParse overwrites this seed with 0 on failure, so non-numeric text yields 0,
                ' not the earlier value.
                Dim tmpTransmittalAccess As Short = GlobalVars.TreasurySw
                Int16.TryParse(transmittalAccess, tmpTransmittalAccess)
                GlobalVars.TreasurySw = tmpTransmittalAccess
            End If


            ' User ID 32 gets profile 3 and leaves here, so the group lookup, the log entry and
            ' the approver and reviewer lookups below are skipped; the roles a user signed in
            ' before in this session held are cleared.
            If GlobalVars.UserID = 32 Then
                GlobalVars.UserProfile = 3
                GlobalVars.UserApprover = 0
                GlobalVars.UserReviewer = 0
                GlobalVars.IsUserRevApprv = ""
                GlobalVars.isMando = 0
                Exit Sub
            End If


            Query = "Select * FROM Passwrds WHERE Pass_autoinc_key = " & GlobalVars.UserID
            UsrAdapt = dbAccess.GetDataTable(Query, Nothing, 120).CreateDataReader

            If UsrAdapt.Read Then
                Dim grpId As String = UsrAdapt("Pass_grp_autoinc_key")
                ' When no Passwrds row exists, Read is false and UserGrpID keeps whatever value it
                ' already held.
                Dim tmpGrpId As Integer = GlobalVars.UserGrpID
                Int32.TryParse(grpId, tmpGrpId)
                GlobalVars.UserGrpID = tmpGrpId
            End If

            ' Users with no group are checked against their own Menu_Access keys 1, 60 and 61.
            ' Grouped users are checked against Group_Menus keys 15, 16 and 21, counting only rows
            ' with access greater than 0.
            If GlobalVars.UserGrpID = 0 Then
                Query = "Select * FROM Menu_Access WHERE Pass_autoinc_key = " & GlobalVars.UserID _
                    & " And mnac_access > 0 And (mnac_bmnu_autoinckey = 1 Or mnac_bmnu_autoinckey = 60 Or mnac_bmnu_autoinckey = 61)"
            Else
                Query = "Select * FROM Group_Menus WHERE Grp_autoinc_key = " & GlobalVars.UserGrpID _
                    & " And gpmn_access > 0 And (gpmn_bmnu_autoinckey = 15 Or gpmn_bmnu_autoinckey = 16 Or gpmn_bmnu_autoinckey = 21)"
            End If

            grpTable = dbAccess.GetDataTable(Query, Nothing, 120)
            grpAdapt = grpTable.CreateDataReader

            If grpAdapt.Read Then
                grpPickup = CType(grpTable.Rows.Count, Short)
            End If

            ' The count of matching rows sets the profile. Example: one row gives 1, two or more
            ' give 3, and none leaves grpPickup at 0, which gives 0.
            Select Case grpPickup
                Case 1

                    GlobalVars.UserProfile = 1

                Case Is >= 2

                    GlobalVars.UserProfile = 3

                Case Else

                    GlobalVars.UserProfile = 0

            End Select


            logger _
                .Here() _
                .Information("[Profile access = " & GlobalVars.UserProfile & "] " &
                             "[Transmittal access = " & GlobalVars.TreasurySw & "]")
        End Using

        ' The order matters because IsApprvRev runs last and its value of isMando is the one that
        ' stays.
        GlobalVars.UserApprover = IsApprover()
        GlobalVars.UserReviewer = IsReviewer()
        GlobalVars.IsUserRevApprv = IsApprvRev()

    End Sub

    ''' <summary>
    ''' A backup approver takes precedence. If PassBackupApprover is nonzero and its APRV_Names row
    ''' exists, that row's level is returned. Otherwise the user's own row is used, and "" is
    ''' returned when neither exists. isMando is copied only for level "R".
    ''' </summary>
    Private Function IsApprvRev() As String

        Dim strReturn As String = ""
        Dim query As String

        GlobalVars.isMando = 0

        If GlobalVars.PassBackupApprover <> 0 Then

            query =
                    "SELECT APRV_Mando_Rev, APRV_Level FROM APRV_Names WHERE aprv_autoinc_key = @key"

            Using reader = dataAccess.GetDataTable(query, New String(1) {"@key",
                                                                                GlobalVars.PassBackupApprover
                                                                               }, 600).CreateDataReader()

                If reader.Read() Then
                    If (CStr(reader("APRV_Level")) = "R") Then
                        GlobalVars.isMando = CType(reader("APRV_Mando_Rev"), Short)
                    End If

                    strReturn = CStr(reader("APRV_Level"))
                    Return strReturn
                End If
            End Using
        End If

        query =
                "SELECT APRV_Mando_Rev, APRV_Level FROM APRV_Names WHERE Pass_autoinc_key = @UserId"

        Using userReader =
              dataAccess.GetDataTable(query, New String(1) {"@UserId",
                                                                    GlobalVars.UserID
                                                                   }, 600).CreateDataReader()

            If userReader.Read() Then

                If (CStr(userReader("APRV_Level")) = "R") Then

                    GlobalVars.isMando = CType(userReader("APRV_Mando_Rev"), Short)

                End If

                strReturn = CStr(userReader("APRV_Level"))

            End If

        End Using

        Return strReturn

    End Function

    ''' <summary>
    ''' Returns 25000 in GodMode. Otherwise it returns the backup approver key when one is set, then
    ''' the user's APRV key when their level is "A", and 0 in all other cases.
    ''' </summary>
    Private Function IsApprover() As Integer

        Dim result As Integer
        ' Cleared here, but GetProfile assigns this function's return value to UserApprover right
        ' afterward.
        GlobalVars.UserApprover = 0

        If GlobalVars.GodMode Then
            result = 25000
        ElseIf (GlobalVars.PassBackupApprover <> 0) Then
            result = GlobalVars.PassBackupApprover
        Else

            Dim query =
                    "SELECT APRV_Level, APRV_AutoInc_Key FROM APRV_Names WHERE Pass_autoinc_key = @UserId"

            Using reader =
                  dataAccess.GetDataTable(query, New String(1) {"@UserId",
                                                                        GlobalVars.UserID
                                                                       }, 600).CreateDataReader()

                ' If approver then get Approver's ID else get 0
                If reader.Read() AndAlso CStr(reader("APRV_Level")) = "A" Then

                    result = CInt(reader("APRV_AutoInc_Key"))

                End If

            End Using
        End If
        Return result
    End Function


    ''' <summary>
    ''' Resets isMando, UserRevLevel and UserRevFrm, then fills them from the user's APRV_Names row
    ''' when its level is "R". The return is 25000 in GodMode; otherwise it is the reviewer key, or
    ''' 0.
    ''' </summary>
    Private Function IsReviewer() As Integer

        Dim result As Integer
        Dim intApp = 0
        GlobalVars.isMando = 0
        GlobalVars.UserRevLevel = 0
        GlobalVars.UserRevFrm = 0

        Dim strQuery = "SELECT APRV_AutoInc_Key, APRV_Level, APRV_Mando_Rev, APRV_Mando_Type,"
        strQuery += " APRV_Mando_From FROM APRV_Names WHERE Pass_autoinc_key = @UserId"

        Using reader =
              dataAccess.GetDataTable(strQuery, New String(1) {"@UserId",
                                                                       GlobalVars.UserID
                                                                      }, 600).CreateDataReader()

            If reader.Read AndAlso CStr(reader("APRV_Level")) = "R" Then

                intApp = CInt(reader("APRV_AutoInc_Key"))
                GlobalVars.isMando = CType(reader("APRV_Mando_Rev"), Short)
                GlobalVars.UserRevLevel = CType(reader("APRV_Mando_Type"), Short)
                GlobalVars.UserRevFrm = CType(reader("APRV_Mando_From"), Short)

            End If

            ' GodMode changes only the return value; the reviewer fields loaded above are kept
            ' either way.
            If GlobalVars.GodMode Then
                result = 25000
            Else
                result = intApp
            End If

        End Using

        Return result

    End Function

    ''' <summary>
    ''' Cuts a string at its first Chr(0). Example: "abc" &amp; Chr(0) &amp; "xyz" gives "abc", and
    ''' a leading Chr(0) gives "". CShort throws if the null character lies past position 32767.
    ''' </summary>
    Private Function TrimNull(ByVal Item As String) As String

        Dim Pos As Short

        Pos = CShort(InStr(Item, Chr(0)))

        If Pos > 0 Then
            TrimNull = Mid(Item, 1, Pos - 1)
        Else
            TrimNull = Item
        End If

    End Function

#End Region

#Region "Button Events"

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click

        ' AppExit is flagged only while a MainMenuFrm is open; the application exits in both
        ' cases.
        If Not CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm) Is Nothing Then
            GlobalVars.AppExit = True
        End If

        Application.Exit()


    End Sub


#End Region


#End Region

End Class
