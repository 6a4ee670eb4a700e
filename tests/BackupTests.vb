Imports System.Data.SqlClient

''' <summary>Backups (job 32): CYBELIOBackupfrm and CybelioBackupService with the backup service stand-in.</summary>
Public Class BackupTests
    Private Const Support As String = "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key) VALUES (32, 'support', 'support', 1)"

    Private Shared ReadOnly Property DataDir As String
        Get
            Return Path.Combine(Path.GetTempPath(), "trends-tests-" & Process.GetCurrentProcess().Id)
        End Get
    End Property

    ''' <summary>
    ''' Gives the test's catalog a row in the backup service's CYBELIOService catalog (made on the
    ''' SQL Server stand-in from the stand-in's schema when missing) and points SYS_INFO at it.
    ''' </summary>
    Private Shared Sub RegisterWithService(bl As IBusinessLogic)
        Using cn As New SqlConnection(New SqlConnectionStringBuilder(bl.DataAccess.ConnectionString) With {.InitialCatalog = "CYBELIOService"}.ConnectionString)
            cn.Open()
            Dim run = Function(sql As String) New SqlCommand(sql, cn).ExecuteScalar()
            If CInt(run("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'CATALOGS'")) = 0 Then
                For Each statement In Text.RegularExpressions.Regex.Split(File.ReadAllText(Path.Combine(RepoRoot, "stubs", "SqlServer", "CYBELIOService.sql")), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
                    If statement.Trim <> "" Then run(statement)
                Next
            End If
            run("DELETE FROM ADPCSYSTEM")
            Using insert As New SqlCommand("INSERT INTO CATALOGS (CAT_NAME) VALUES (@Name)", cn)
                insert.Parameters.AddWithValue("@Name", modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", ""))
                insert.ExecuteNonQuery()
            End Using
            bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_SERVICE_SW = @Key", {"@Key", CInt(run("SELECT MAX(CAT_AUTOINC_KEY) FROM CATALOGS"))})
        End Using
    End Sub

    Private Shared Function ServiceScalar(bl As IBusinessLogic, sql As String) As Object
        Using cn As New SqlConnection(New SqlConnectionStringBuilder(bl.DataAccess.ConnectionString) With {.InitialCatalog = "CYBELIOService"}.ConnectionString), cmd As New SqlCommand(sql, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs the action with the backup service stand-in serving into a fresh backup folder.</summary>
    Private Shared Sub WithService(backupDir As String, action As Action)
        Dim service = StartStandIn("stubs/BackupService/bin/Debug/net48/BackupService.exe", $"--server 127.0.0.1,{ServerPort} --data ""{DataDir}"" --backup ""{backupDir}""")
        Try
            action()
        Finally
            service.Kill()
        End Try
    End Sub

    ''' <summary>Waits on the UI thread, letting it run, until the form has closed.</summary>
    Private Shared Sub UntilClosed(f As Form, Optional watch As Action = Nothing)
        Dim limit = Now.AddSeconds(90)
        While Not f.IsDisposed AndAlso Now < limit
            watch?.Invoke()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Job 32: Perform Local Backup sends a workstation request to the running service, shows its
    ''' progress, says "Backup Completed!" and a copy of the catalog's file is in the backup folder.
    ''' </summary>
    <Fact>
    Public Sub LocalBackupFromTheMenu()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        RegisterWithService(bl)
        Dim backupDir = Path.Combine(DataDir, "backup-local")
        Dim progress As New List(Of String)
        Dim shown As List(Of String) = Nothing
        WithService(backupDir, Sub()
                                   shown = ToolsTests.FromMenu(bl, "support", "Perform Local Backup",
                                       Sub(f)
                                           Dim backup = CType(f, CYBELIOBackupfrm)
                                           Dim label = Find(Of Label)(backup, "lblProgress")
                                           backup.btnBackup.PerformClick()
                                           UntilClosed(backup, Sub()
                                                                   Dim now = $"{backup.pbBackupProgress.Value} {label.Text}"
                                                                   If Not backup.IsDisposed AndAlso progress.LastOrDefault() <> now Then progress.Add(now)
                                                               End Sub)
                                       End Sub)
                               End Sub)
        Assert.Contains("100 Request Finished.", progress)
        Assert.True(progress.Count >= 2, String.Join(" / ", progress))
        Dim catalog = modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "")
        Assert.Single(Directory.GetFiles(backupDir, catalog & "_*.db"))
        Assert.Equal(1003, CInt(ServiceScalar(bl, "SELECT rqid_type FROM Requests WHERE req_autoinc_key = (SELECT MAX(req_autoinc_key) FROM Requests)")))
    End Sub

    ''' <summary>
    ''' The service check: without a heartbeat the form says the service is not running and sends
    ''' no request.
    ''' </summary>
    <Fact>
    Public Sub ServiceNotRunningIsReported()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        RegisterWithService(bl)
        Dim shown = ToolsTests.FromMenu(bl, "support", "Perform Local Backup", Sub(f) Return, "is not running")
        ' The form closed during its own Load: Mono finalizes it only while the display is still open.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Assert.Contains(shown, Function(t) t.Contains("CYBELIO Backup service is not running."))
        Assert.Equal(0, CInt(ServiceScalar(bl, "SELECT COUNT(*) FROM Requests r JOIN CATALOGS c ON c.CAT_AUTOINC_KEY = r.cat_autoinc_key WHERE c.CAT_NAME = '" & modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "") & "'")))
    End Sub
End Class
