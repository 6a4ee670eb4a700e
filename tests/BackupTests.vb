Imports System.Data.SqlClient

''' <summary>Backups, restore and updates: CYBELIOBackupfrm, CybelioBackupService and UpdateClass with their stand-ins.</summary>
Public Class BackupTests
    Friend Const Support As String = "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key) VALUES (32, 'support', 'support', 1)"

    Private Shared ReadOnly Property DataDir As String
        Get
            Return Path.Combine(Path.GetTempPath(), "trends-tests-" & Process.GetCurrentProcess().Id)
        End Get
    End Property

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
    ''' Signs in as support with the backup service running, clicks the menu item, starts the
    ''' backup and returns the progress and label the form showed until it closed.
    ''' </summary>
    Private Shared Function BackupFromMenu(bl As IBusinessLogic, item As String, backupDir As String) As List(Of String)
        Dim progress As New List(Of String)
        WithService(backupDir, Sub()
                                   ToolsTests.FromMenu(bl, "support", item,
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
        Return progress
    End Function

    Private Shared Function LastRequestType(bl As IBusinessLogic) As Integer
        Return CInt(ServiceScalar(bl, "SELECT rqid_type FROM Requests WHERE req_autoinc_key = (SELECT MAX(req_autoinc_key) FROM Requests)"))
    End Function

    ''' <summary>
    ''' Perform Local Backup sends a workstation request to the running service, shows its
    ''' progress, says "Backup Completed!" and a copy of the catalog's file is in the backup folder.
    ''' </summary>
    <Fact>
    Public Sub LocalBackupFromTheMenu()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        Dim backupDir = Path.Combine(DataDir, "backup-local")
        Dim progress = BackupFromMenu(bl, "Perform Local Backup", backupDir)
        Assert.Contains("100 Request Finished.", progress)
        Assert.True(progress.Count >= 2, String.Join(" / ", progress))
        Dim catalog = modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "")
        Assert.Single(Directory.GetFiles(backupDir, catalog & "_*.db"))
        Assert.Equal(1003, LastRequestType(bl))
    End Sub

    ''' <summary>
    ''' Send Offsite Backup sends an offsite request, the service's copy goes to its offsite
    ''' folder and the system's last offsite time (shown by About) is stamped.
    ''' </summary>
    <Fact>
    Public Sub OffsiteBackupFromTheMenu()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        Dim backupDir = Path.Combine(DataDir, "backup-offsite")
        Assert.Contains("100 Request Finished.", BackupFromMenu(bl, "Send Offsite Backup", backupDir))
        Assert.Single(Directory.GetFiles(Path.Combine(backupDir, "offsite")))
        Assert.Equal(1002, LastRequestType(bl))
        Assert.Equal(Today, CDate(Scalar(bl, "SELECT SYSI_last_offsite FROM SYS_INFO")).Date)
    End Sub

    ''' <summary>
    ''' Exit Trends while the backup window is open closes that window too and ends the
    ''' program, with no error box.
    ''' </summary>
    <Fact>
    Public Sub ExitWithTheBackupWindowOpenClosesIt()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        Dim backupClosed = False
        Dim shown As List(Of String) = Nothing
        WithService(Path.Combine(DataDir, "backup-exit"), Sub() shown = ToolsTests.FromMenu(bl, "support", "Perform Local Backup",
                                                                                            Sub(f)
                                                                                                ToolsTests.ClickMenu(CType(Application.OpenForms("MainMenuFrm"), MainMenuFrm), "Exit Trends")
                                                                                                backupClosed = f.IsDisposed
                                                                                            End Sub))
        Assert.True(backupClosed)
        Assert.DoesNotContain(shown, Function(t) t.Contains("Object reference"))
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")))
    End Sub

    ''' <summary>
    ''' The service check: without a heartbeat the form says the service is not running and sends
    ''' no request, from the menu or for the support unlock code's backup; with the service's
    ''' database failing it says the service is offline.
    ''' </summary>
    <Fact>
    Public Sub ServiceNotRunningIsReported()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        Dim shown = ToolsTests.FromMenu(bl, "support", "Perform Local Backup", Sub(f) Return, "is not running")
        ' The form closed during its own Load: Mono finalizes it only while the display is still open.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Assert.Contains(shown, Function(t) t.Contains("CYBELIO Backup service is not running."))
        Assert.Equal(0, CInt(ServiceScalar(bl, "SELECT COUNT(*) FROM Requests r JOIN CATALOGS c ON c.CAT_AUTOINC_KEY = r.cat_autoinc_key WHERE c.CAT_NAME = '" & modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "") & "'")))
        ' With the service's database failing, the backup that an accepted support unlock code asks
        ' for at sign-in (set here as FrmReg sets it) says the service is offline and sends no
        ' request: the form closes after its message and the login form comes back.
        ServiceScalar(bl, "DROP TABLE ADPCSYSTEM")
        Dim logOns = 0
        shown = RunUi(Sub() Module1.NewMain(bl), Sub(f)
                                                    Dim logOn = TryCast(f, LogOnFrm)
                                                    If logOn Is Nothing Then Exit Sub
                                                    logOns += 1
                                                    If logOns > 1 Then logOn.Close() : Exit Sub
                                                    GlobalVars.ImmediateAction = TrendsAction.INTENTIONALBACKUP
                                                    logOn.txtC1Username.Text = "demo"
                                                    logOn.txtC1Password.Text = "demo"
                                                    logOn.btnC1Login.PerformClick()
                                                End Sub, 90)
        Assert.Contains(shown, Function(t) t.Contains("CYBELIO Backup service is offline."))
        Assert.Equal(0, CInt(ServiceScalar(bl, "SELECT COUNT(*) FROM Requests r JOIN CATALOGS c ON c.CAT_AUTOINC_KEY = r.cat_autoinc_key WHERE c.CAT_NAME = '" & modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "") & "'")))
    End Sub

    ''' <summary>
    ''' Runs the action with a program stand-in in the program's folder, then takes it away; returns
    ''' the log the stand-in wrote when the program started it.
    ''' </summary>
    Friend Shared Function WithStandIn(project As String, program As String, action As Action) As String
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim exe = Path.Combine(Application.StartupPath, program & ".exe")
        File.Copy(Path.Combine(RepoRoot, "stubs", "Programs", project, "bin", "Debug", "net48", program & ".exe"), exe, True)
        Dim log = Path.Combine(bin, program & ".log")
        Try
            File.Delete(log)
            action()
            Dim limit = Now.AddSeconds(15)
            While Not File.Exists(log) AndAlso Now < limit
                Threading.Thread.Sleep(100)
            End While
            Return If(File.Exists(log), File.ReadAllText(log), "")
        Finally
            File.Delete(exe)
        End Try
    End Function

    ''' <summary>
    ''' Restore Database starts the service client with the server, the catalog and the
    ''' system left locked, and the program ends. As the program ends its process, the menu is
    ''' clicked in a child run of this test.
    ''' </summary>
    <Fact>
    Public Sub RestoreDatabaseStartsTheServerClient()
        If Environment.GetEnvironmentVariable("TRENDS_RESTORE_CHILD") = "" Then
            Dim info As New ProcessStartInfo("mono", $"""{Environment.GetCommandLineArgs()(0)}"" ""{GetType(BackupTests).Assembly.Location}"" -parallel none -noshadow -method MainMenu.Tests.BackupTests.RestoreDatabaseStartsTheServerClient") With {.UseShellExecute = False}
            info.EnvironmentVariables("TRENDS_RESTORE_CHILD") = "1"
            Dim log = WithStandIn("ServerClient", "CYBELIO Server Client", Sub()
                                                                              Using child = Process.Start(info)
                                                                                  Assert.True(child.WaitForExit(180000))
                                                                                  Assert.Equal(0, child.ExitCode)
                                                                              End Using
                                                                          End Sub)
            Assert.Matches("Asked to restore database 'T1' on '127\.0\.0\.1,\d+' for product 3; system stays locked; local install\.", log)
            Return
        End If
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        ToolsTests.FromMenu(bl, "support", "Restore Database", Sub(f) Return)
        Throw New Exception("The program did not end after starting the service client.")
    End Sub

    ''' <summary>
    ''' The restore request of the support unlock code (ImmediateAction 6, set here as FrmReg sets it
    ''' for an accepted code): the sign-in locks the system down, counts down to the lockdown, sends
    ''' an offsite backup and ends the program when it is done.
    ''' </summary>
    <Fact>
    Public Sub RestoreRequestCountsDownToLockdownThenBacksUp()
        Dim bl = FreshCatalog(ExampleData())
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        Dim backupDir = Path.Combine(DataDir, "backup-lockout")
        Dim countdown As New List(Of String)
        Dim shown As List(Of String) = Nothing
        WithService(backupDir, Sub() shown = RunUi(Sub() Module1.NewMain(bl),
                                                   Sub(f)
                                                       Dim logOn = TryCast(f, LogOnFrm)
                                                       If logOn IsNot Nothing Then
                                                           GlobalVars.ImmediateAction = TrendsAction.INTENTIONALRESTORE
                                                           logOn.txtC1Username.Text = "demo"
                                                           logOn.txtC1Password.Text = "demo"
                                                           logOn.btnC1Login.PerformClick()
                                                       ElseIf TypeOf f Is CYBELIOBackupfrm Then
                                                           Dim sample As New Timer With {.Interval = 200, .Enabled = True}
                                                           AddHandler sample.Tick, Sub() If Not f.IsDisposed Then countdown.Add($"{Find(Of Label)(f, "lblLockoutTimer").Text} {Scalar(bl, "SELECT SYSI_CmdMod_Update FROM SYS_INFO")}")
                                                       End If
                                                   End Sub, 150))
        Assert.Contains("30 seconds until Lockdown 10", countdown)
        Assert.Contains(shown, Function(t) t.Contains("Backup Completed!"))
        Assert.Single(Directory.GetFiles(Path.Combine(backupDir, "offsite")))
        Assert.True(CBool(modSettings.GetSettingDB("Trends", "Settings", "SystemLockDown", "False")))
    End Sub

    ''' <summary>
    ''' Trends Update starts the update client beside the program with the product and the
    ''' school, stamps the last update time and closes the program.
    ''' </summary>
    <Fact>
    Public Sub TrendsUpdateStartsTheUpdateClient()
        Dim bl = FreshCatalog(ExampleData().Concat({Support}).ToArray())
        ' Updated yesterday: the sign-in itself starts no update.
        bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_Last_FTP_Update = @Yesterday", {"@Yesterday", Today.AddDays(-1)})
        Dim log = WithStandIn("UpdateClient", "UpdateClient", Sub() ToolsTests.FromMenu(bl, "support", "Trends Update", Sub(f) Return))
        Assert.Contains("Asked to update product 3 for institution 1, shared folder", log)
        Assert.Equal(Today, CDate(Scalar(bl, "SELECT SYSI_Last_FTP_Update FROM SYS_INFO")).Date)
    End Sub

    ''' <summary>
    ''' A query script for this product and school left in the program's folder is applied
    ''' at the next sign-in, then deleted.
    ''' </summary>
    <Fact>
    Public Sub QueryScriptIsAppliedAtSignIn()
        Dim bl = FreshCatalog(ExampleData())
        ' An earlier script that fails is reported although the last one succeeds.
        Dim failing = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Query_Prod-3_Inst-1_0000.txt")
        File.WriteAllText(failing, "UPDATE No_Such_Table SET x = 1")
        Threading.Thread.Sleep(1100)
        Dim script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Query_Prod-3_Inst-1_0001.txt")
        File.WriteAllText(script, "UPDATE SYS_INFO SET SYSI_city = 'Scripted'")
        Dim shown = LoginTests.SignIn(bl, "demo", "demo", Sub(f) If TypeOf f Is MainMenuFrm Then f.Close())
        Assert.Equal("Scripted", Scalar(bl, "SELECT SYSI_city FROM SYS_INFO"))
        Assert.False(File.Exists(script))
        Assert.Contains(shown, Function(t) t.Contains("An issue occurred applying a database script"))
    End Sub
End Class
