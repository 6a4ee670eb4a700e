' Starts the desktop application. NewMain takes the logger and data access from the business logic
' and makes sure a server name exists. It then replaces a pending server client copy, clears the
' temp folder and loads the school number and server path. Finally it either copies a newer
' Trends.exe from the server and relaunches it, or shows the login form. The order matters:
' GetSchoolInfo must fill the shared ServerPath before the update check builds paths from it. A
' separate helper fills the shared fund arrays through the DataAccess that NewMain stores.
Imports System.IO
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data
Imports CYBELIO.Trends.Data.TrendsGlobals.GlobalVars
Imports Autofac
Imports Serilog

Imports UpdaterApi.Dto
Imports UpdateClient

Public NotInheritable Class Module1
    Public Shared DoExitAtLogin As Boolean
    Public Shared MainMenuDir As String
    Public Shared InitSW As Boolean


    ''' <summary>
    ''' A missing file returns 0, so a missing file and an empty one give the same result.
    ''' </summary>
    Public Shared Function GetFileSize(ByRef eFileName As String) As Long
        Dim eFileInfo As New System.IO.FileInfo(eFileName)
        If Not eFileInfo.Exists Then Return 0
        Return eFileInfo.Length
    End Function

    ''' <summary>
    ''' A stored "000" has Val 0 and forces the prompt. A cancelled prompt also returns a value with
    ''' Val 0 and ends the program. "12" has Val 12 but length 2, so it warns and asks again. "012"
    ''' is saved.
    ''' </summary>
    Private Shared Sub GetSchoolInfo()
        School_ID = modSettings.GetSettingDB("Trends", "Settings", "School_ID", "000")
        If Val(School_ID) = 0 Then
            Do
                School_ID = InputBox(
                    "You MUST Enter A 3 Digit School Number." & Chr(13) &
                    "If You Do Not Know Your School Number You Cannot Continue.",
                    "Enter School Number", "000")
                If Val(School_ID) = 0 Then
                    End
                ElseIf Len(School_ID) = 3 Then
                    modSettings.SaveSettingDB("Trends", "Settings", "School_ID", School_ID)
                    Exit Do
                Else
                    MsgBox("The School Number MUST Be A 3 Digit Number (Ex. 012, 123, 003)", MsgBoxStyle.Exclamation, "Trends")
                End If
            Loop
        End If

        Dim rsSAIS As System.Data.DataTableReader
        Dim da As New DataAccess(Logger)

        Dim myQry As String = "Select * from SYS_INFO"

        Try
            rsSAIS = da.GetDataTable(myQry, Nothing, 120).CreateDataReader

            ' Only the first SYS_INFO row is read. With no rows, ServerPath and ServerName keep
            ' their previous values.
            If rsSAIS.Read Then
                ServerPath = rsSAIS("Sysi_Database_Path").ToString
                ServerName = rsSAIS("SYSI_Server_Name").ToString
            End If

        Finally
            ' The connection is disposed even when the query throws, and the exception still
            ' reaches NewMain.
            da?.Dispose()
        End Try

        ' A path of "None" ends the program after the warning.
        If ServerPath = "None" Then
            If ServerPath = "None" Then
                MessageBox.Show("Server Path Not Found!" & vbCrLf & vbCrLf &
                                "Contact System Administrator!", "Trends",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End
            End If
            If Right(ServerPath, 1) <> "\" Then
                ServerPath = ServerPath & "\"
            End If
            modSettings.SaveSettingDB("Trends", "Settings", "ServerPath", ServerPath)
        End If

        ' Adds the trailing backslash so later joins such as "AUTOUPDATE\..." form valid paths:
        ' "\\srv\share" becomes "\\srv\share\".
        If Right(ServerPath, 1) <> "\" Then
            ServerPath = ServerPath & "\"
        End If

    End Sub
    ''' <summary>
    ''' DelPath is ByRef, so the caller's string also gets the backslash. Any error, such as no
    ''' files matching the pattern, is swallowed.
    ''' </summary>
    Public Shared Sub KillDirFiles(ByRef DelPath As String)
        Try
            If Right(DelPath, 1) <> "\" Then DelPath = DelPath & "\"
            Kill(DelPath & "*.*")

        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub checkrunningServerClient()
        ' The pending update sits beside the executable under the same name with ".cybelio"
        ' appended.
        Dim updatedeClient As String = WrkDir & "\CYBELIO Server Client.exe.cybelio"
        Dim runningClient As String = WrkDir & "\CYBELIO Server Client.exe"
        ' Only instances in the current Windows session are killed, so other sessions keep theirs.
        ' Kill failures are ignored. Each killed instance is waited for, so its file is free to go.
        For Each proc In (From p In Process.GetProcessesByName("CYBELIO Server Client") Where p.SessionId = Process.GetCurrentProcess().SessionId)
            Try
                proc.Kill()
                proc.WaitForExit()
            Catch ex As Exception
                'dont do anything.
            End Try
        Next

        ' The pending .cybelio copy is deleted only after the copy succeeds. A failure leaves it
        ' in place for the next start.
        If File.Exists(updatedeClient) Then
            ' The old file is deleted first because File.Copy without the overwrite flag fails
            ' when the target exists.
            File.Delete(runningClient)
            File.Copy(updatedeClient, runningClient)
            Logger.Here().Information("CYBELIO Server Client has been updated.")
            File.Delete(updatedeClient)
        End If
    End Sub

    Public Shared Sub NewMain(businessLogic As BusinessLogic)

        ' Setting the logger here keeps the Logger property from falling back to the global
        ' logger.
        If _Logger Is Nothing Then
            _Logger = businessLogic.Logger.ForContext(Of Module1)()
        End If

        ' Stored for g_sub_FillAvailableFundsBasedOnSecurityADO, which fails if called before
        ' NewMain.
        DataAccess = businessLogic.DataAccess

        ' Must come before anything that reaches the database, since it blocks until a server name
        ' is saved.
        EnsureServerSet()

        WrkDir = My.Application.Info.DirectoryPath

        If Not IsOnCloud Then
            checkrunningServerClient()
        End If

        Dim cmdString As String()
        Dim FoundSW As Integer
        ' Arguments are split on single spaces and compared case-insensitively, so
        ' "-ExitAtMainLogin" also sets the flag.
        cmdString = Split(Command(), " ")
        For FoundSW = 0 To UBound(cmdString)
            Select Case LCase(cmdString(FoundSW))
                Case "-exitatmainlogin"
                    DoExitAtLogin = True
            End Select
        Next
        If Right(WrkDir, 1) <> "\" Then WrkDir = WrkDir & "\"
        modSettings.SaveSettingDB("Trends", "Settings", "MainMenuPath", WrkDir)

        Dim strTemp As String
        ' Files in TrendsTemp are deleted on every start; subfolders are left alone.
        If Directory.Exists(WrkDir & "TrendsTemp") Then
            strTemp = WrkDir & "TrendsTemp"
            KillDirFiles(strTemp)
        End If

        Cursor.Current = Cursors.Default
        Dim TrendsEXE As Boolean
        Dim TrendsUpdate As Boolean
        Dim files_done As Boolean
        Dim CopyTries As Integer

        ' The value is reset to False right after reading, so a True lasts one start only. A False
        ' outside cloud mode shows the bypass warning.
        TrendsEXE = modSettings.GetSettingDB("Trends", "Settings", "TrendsEXE", "False")
        If TrendsEXE = False And Not IsOnCloud Then
            MsgBox("You Have Bypassed The Auto-Update Feature!", vbExclamation + vbOKOnly, "Trends")
        End If
        modSettings.SaveSettingDB("Trends", "Settings", "TrendsEXE", "False")

        ' Must run before the update check, which builds the server path from ServerPath.
        Call GetSchoolInfo()

        SysIdNum = modSettings.GetSettingDB("Trends", "Settings", "g_lng_SysIdNum", "351")

        TrendsUpdate = modSettings.GetSettingDB("Trends", "Settings", "TrendsUpdate", "False")

        Dim networkTrends = ServerPath & "AUTOUPDATE\EXECUTABLES\Trends.exe"
        Dim localTrends = WrkDir & "Trends.exe"

        ' GetLastWriteTime returns a 1601 date for a missing file. A missing server copy therefore
        ' never looks newer, while a missing local copy always does.
        Dim networkTrendsModifiedDate = System.IO.File.GetLastWriteTime(networkTrends)
        Dim localTrendsModifiedDate = System.IO.File.GetLastWriteTime(localTrends)

        ' A working folder whose path contains "repos" never updates by date, though the saved
        ' TrendsUpdate flag can still trigger a copy.
        If networkTrendsModifiedDate > localTrendsModifiedDate And Not CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.WrkDir.Contains("repos") Then
            TrendsUpdate = True
        End If

        ' In cloud mode no copy is made and the saved flag stays untouched.
        If TrendsUpdate = True And Not IsOnCloud() Then
            modSettings.SaveSettingDB("Trends", "Settings", "TrendsUpdate", "False")
        Else
            GoTo EndTrend
        End If
NextCopyTry:
        ' A failed copy jumps to MainErr, which either retries from NextCopyTry or falls through
        ' to the login form.
        On Error GoTo MainErr
        FileCopy(ServerPath & "AUTOUPDATE\EXECUTABLES\" & "Trends.exe", WrkDir & "Trends.exe")
        Application.DoEvents()
        On Error GoTo 0
        Do Until files_done
            Application.DoEvents()
            files_done = File.Exists(WrkDir & "Trends.exe")
        Loop

        MsgBox("The Trends Startup Module Has Been Updated. To Ensure Proper Operation, Trends Will Now Restart Itself!", vbExclamation + vbOKOnly, "Trends")
        Application.DoEvents()
        ' After relaunching, NewMain returns without showing the login form.
        Shell(WrkDir & "Trends.exe", vbNormalFocus)
        Application.DoEvents()
        Exit Sub
EndTrend:
        ' Both branches show the same form; only with -exitatmainlogin is On Error Resume Next in
        ' force around it.
        If DoExitAtLogin = True Then
            On Error Resume Next
            Application.Run(New LogOnFrm(businessLogic))
        Else
            Application.Run(New LogOnFrm(businessLogic))
        End If
        Exit Sub
MainErr:
        Logger.Here().Information(Err.Number & " > " & Err.Description)
        ' Only error 75 (the file still locked) retries the copy, a second apart, ten times at
        ' most. Any other error, or the last try, is logged and the login screen runs on the
        ' Trends.exe already in place.
        CopyTries += 1
        If Err.Number = 75 And CopyTries < 10 Then
            Threading.Thread.Sleep(1000)
            Resume NextCopyTry
        End If
        On Error GoTo 0
        Resume EndTrend
    End Sub

    Private Shared Sub EnsureServerSet()
        ' Reads the XML store, unlike the database-backed settings used elsewhere in this class.
        Dim myServerName = modSettings.GetSettingXml("Trends", "Settings", "ServerName", "None")

        ' Entering "None" repeats the form, and a blank or whitespace-only entry exits the process
        ' with code 0.
        While myServerName = "None"
            Dim myDbSettingsFrm As New DBSettingsFrm
            Cursor.Current = Cursors.Default
            Dim myDBName = ""
            myServerName = myDbSettingsFrm.GetDBConnectSettings(myDBName)
            myDbSettingsFrm.Close()
            If String.IsNullOrEmpty(Trim(myServerName)) Then
                Environment.Exit(0)
            End If
            modSettings.SaveSettingXml("Trends", "Settings", "ServerName", myServerName)
        End While
    End Sub

    Private Shared _Logger As ILogger
    Private Shared Property DataAccess As IDataAccess
    ''' <summary>
    ''' Falls back to the global logger when NewMain has not yet supplied one.
    ''' </summary>
    Private Shared ReadOnly Property Logger As ILogger
        Get
            If _Logger Is Nothing Then
                _Logger = CYBELIO.Trends.Data.TrendsGlobals.GlobalVars.Logger.ForContext(Of Module1)()
            End If
            Return _Logger
        End Get
    End Property

    ''' <summary>
    ''' One shared instance, created when the class is first used.
    ''' </summary>
    Public Shared Property MainMenuSettings As New MainMenuSettings

    ''' <summary>
    ''' Picks one of three queries: every fund when HasAllFunds is set, otherwise the group's funds
    ''' when GrpAcctKey is positive, otherwise the current user's funds. Each query keeps only
    ''' distinct 'E' type transactions, ordered by account number.
    ''' </summary>
    Public Shared Sub g_sub_FillAvailableFundsBasedOnSecurityADO()
        Dim sb As New Text.StringBuilder

        If HasAllFunds Then
            sb.Append("Select distinct Acct_IDS.Acid_ID_Number, Acct_IDS.ACID_Descr ")
            sb.Append(" from  ACCT_TRANS,  ACCT_IDS")
            sb.Append(" where ACCT_IDS.ACID_ID_Number = ACCT_TRANS.DMV2_Number ")
            sb.Append(" AND ACTR_Type = 'E' order by ACID_id_number")

        ElseIf GrpAcctKey > 0 Then
            sb.Append("Select distinct Acct_IDS.Acid_ID_Number, Acct_IDS.ACID_Descr ")
            sb.Append(" from  ACCT_TRANS,  ACCT_IDS,  ATSC_Keys ")
            sb.Append(" where ACCT_IDS.ACID_ID_Number = ACCT_TRANS.DMV2_Number ")
            sb.Append(" and ACCT_TRANS.ACTR_Autoinc_key = ATSC_Keys.ACTR_Autoinc_key ")
            sb.Append($" and ATSC_Keys.Grp_autoinc_key = {GrpAcctKey}")
            sb.Append(" AND ACTR_Type = 'E' order by ACID_id_number")
        Else
            sb.Append("Select distinct Acct_IDS.Acid_ID_Number, Acct_IDS.ACID_Descr ")
            sb.Append(" from  ACCT_TRANS,  ACCT_IDS,  ATSC_Keys ")
            sb.Append(" where ACCT_IDS.ACID_ID_Number = ACCT_TRANS.DMV2_Number ")
            sb.Append(" and ACCT_TRANS.ACTR_Autoinc_key = ATSC_Keys.ACTR_Autoinc_key ")
            sb.Append($" and ATSC_Keys.PASS_autoinc_key = {UserID}")
            sb.Append(" AND ACTR_Type = 'E' order by ACID_id_number")
        End If


        ' TotFunds resets but AvailFunds does not, so an empty result leaves old entries in the
        ' array with a count of 0.
        TotFunds = 0

        Dim dt As System.Data.DataTable = DataAccess.GetDataTable(sb.ToString, Nothing, 600)

        sb.Clear()

        If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
            Exit Sub
        End If

        Using rs As System.Data.DataTableReader = dt.CreateDataReader
            While rs.Read
                TotFunds = TotFunds + 1
                ' Grows the last dimension by one per row. Index 0 is unused. Slot 1 holds the
                ' display text and slot 2 the trimmed number: "101 " with "General" gives "101
                ' General" and "101".
                ReDim Preserve AvailFunds(2, TotFunds)
                AvailFunds(1, TotFunds) = rs("ACID_id_number").ToString & " " & rs("ACID_Descr").ToString
                AvailFunds(2, TotFunds) = rs("ACID_id_number").ToString.Trim
            End While

            If TotFunds <= 0 Then
                Exit Sub
            End If

        End Using
    End Sub

End Class
