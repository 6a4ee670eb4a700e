''' <summary>The program's start: Module1.NewMain as App.Run calls it.</summary>
Public Class StartTests

    ''' <summary>Mono's InputBox is a plain Form holding one TextBox; this answers it.</summary>
    Private Shared Function AnswerInputBox(f As Form, answer As String) As Boolean
        If f.GetType() IsNot GetType(Form) OrElse f.Controls.OfType(Of TextBox).Count <> 1 Then Return False
        f.Controls.OfType(Of TextBox).Single().Text = answer
        CType(f.AcceptButton, Button).PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub FirstStartAsksForTheServerAndTheSchoolNumber()
        Dim bl = FreshCatalog(ExampleData())
        modSettings.SaveSettingXml("Trends", "Settings", "ServerName", "None")
        Dim temp = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TrendsTemp")
        Directory.CreateDirectory(temp)
        File.WriteAllText(Path.Combine(temp, "left.tmp"), "x")
        Dim answers As New Queue(Of String)({"12", "001"})
        Dim shown = RunUi(Sub() Module1.NewMain(bl),
                          Sub(f)
                              Dim db = TryCast(f, DBSettingsFrm)
                              If db IsNot Nothing Then
                                  db.txtServerName.Text = "127.0.0.1," & ServerPort
                                  db.btnOK.PerformClick()
                              ElseIf f.Text = "Enter School Number" Then
                                  AnswerInputBox(f, answers.Dequeue())
                              ElseIf TypeOf f Is LogOnFrm Then
                                  f.Close()
                              End If
                          End Sub)
        Assert.Equal("127.0.0.1," & ServerPort, modSettings.GetSettingXml("Trends", "Settings", "ServerName"))
        Assert.Contains(shown, Function(t) t.Contains("The School Number MUST Be A 3 Digit Number"))
        Assert.Equal(0, answers.Count)
        Assert.Equal("001", modSettings.GetSettingDB("Trends", "Settings", "School_ID"))
        Assert.Equal(".\", GlobalVars.ServerPath)
        Assert.Equal("localhost", GlobalVars.ServerName)
        Assert.Empty(Directory.GetFiles(temp))
        Assert.Equal("[LogOnFrm]", shown.Last())
    End Sub

    <Fact>
    Public Sub NewerTrendsExeIsCopiedAndStartedInsteadOfTheLogin()
        Dim server = Path.Combine(Path.GetTempPath(), "trends-server-" & Guid.NewGuid().ToString("N"))
        Dim exes = Path.Combine(server, "AUTOUPDATE", "EXECUTABLES")
        Directory.CreateDirectory(exes)
        ' The launcher stand-in reports its start in Trends.log beside it, then starts MainMenu.exe.
        File.Copy(Path.Combine(RepoRoot, "stubs", "Programs", "Trends", "bin", "Debug", "net48", "Trends.exe"), Path.Combine(exes, "Trends.exe"))
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim bl = FreshCatalog(ExampleData())
        bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_Database_Path = @Path", {"@Path", server})
        ' A pending update of the service client is put in place on the same start.
        File.WriteAllText(Path.Combine(bin, "CYBELIO Server Client.exe.cybelio"), "new client")
        Try
            Dim shown = SignInOrNot(bl)
            Assert.Contains(shown, Function(t) t.Contains("Trends Will Now Restart Itself"))
            Assert.DoesNotContain("[LogOnFrm]", shown)
            Assert.Equal(File.ReadAllBytes(Path.Combine(exes, "Trends.exe")), File.ReadAllBytes(Path.Combine(bin, "Trends.exe")))
            Dim launcherLog = Path.Combine(bin, "Trends.log")
            Dim limit = Now.AddSeconds(30)
            While Not (File.Exists(launcherLog) AndAlso File.ReadAllText(launcherLog).Contains("Started")) AndAlso Now < limit
                Threading.Thread.Sleep(100)
            End While
            Assert.Contains($"Started {Path.Combine(bin, "MainMenu.exe")}.", File.ReadAllText(launcherLog))
            Assert.True(CBool(modSettings.GetSettingDB("Trends", "Settings", "TrendsEXE", "False")))
            Assert.Equal("new client", File.ReadAllText(Path.Combine(bin, "CYBELIO Server Client.exe")))
            Assert.False(File.Exists(Path.Combine(bin, "CYBELIO Server Client.exe.cybelio")))
        Finally
            ' The program that the launcher started again is not part of this test.
            Process.Start("pkill", $"-f ""{Path.Combine(bin, "MainMenu.exe")}""").WaitForExit()
            For Each leftover In {Path.Combine(bin, "Trends.log"), Path.Combine(bin, "Trends.exe"), Path.Combine(bin, "CYBELIO Server Client.exe")}
                File.Delete(leftover)
            Next
            Directory.Delete(server, True)
        End Try
    End Sub

    ''' <summary>A copy of the newer Trends.exe that fails (here not on a locked file) goes on to the login.</summary>
    <Fact>
    Public Sub AFailedCopyOfTrendsExeGoesOnToTheLogin()
        Dim server = Path.Combine(Path.GetTempPath(), "trends-server-" & Guid.NewGuid().ToString("N"))
        ' A folder where the new Trends.exe should be cannot be copied.
        Directory.CreateDirectory(Path.Combine(server, "AUTOUPDATE", "EXECUTABLES", "Trends.exe"))
        Dim bl = FreshCatalog(ExampleData())
        bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_Database_Path = @Path", {"@Path", server})
        Try
            Assert.Contains("[LogOnFrm]", SignInOrNot(bl))
        Finally
            Directory.Delete(server, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the splash screen returns when an exit has already taken it away (the update
    ''' at sign-in exits while the splash is up) instead of waiting for it for ever.
    ''' </summary>
    <Fact>
    Public Sub SplashCloseReturnsAfterAnExitTookTheSplash()
        RunUi(Sub()
                  SplashFrm.ShowSplash()
                  LoginTests.Pump(Function() Application.OpenForms.OfType(Of SplashFrm).Any(Function(f) f.IsHandleCreated))
                  Application.Exit()
                  SplashFrm.CloseSplash()
              End Sub, seconds:=20)
    End Sub

    ''' <summary>
    ''' Starts the program as a user does and signs in as the user (whose name it remembers, whose
    ''' password, the same, is typed through the X server), runs afterSignIn once the session is
    ''' recorded and tells whether the program's process then ends within a minute.
    ''' </summary>
    Private Shared Function ProgramEndsAfterSignIn(bl As IBusinessLogic, user As String, Optional afterSignIn As Action = Nothing) As Boolean
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        modSettings.SaveSettingDB("Trends", "Settings", "TrendsEXE", "True")
        modSettings.SaveSettingDB("MainMenu", "StartUp", "UserName", user)
        Dim exe = GetType(MainMenuFrm).Assembly.Location
        Using program = Process.Start(New ProcessStartInfo("mono", $"""{exe}""") With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(exe)})
            Try
                ' The login form opens with the password box focused.
                Process.Start("xdotool", $"search --sync --name ""^Trends Login$"" sleep 2 windowfocus --sync key --delay 100 {String.Join(" ", user.Select(Function(c) c.ToString()))} Return").WaitForExit()
                Dim limit = Now.AddSeconds(60)
                While CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")) = 0 AndAlso Not program.HasExited AndAlso Now < limit
                    Threading.Thread.Sleep(200)
                End While
                afterSignIn?.Invoke()
                Return program.WaitForExit(60000)
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Function

    ''' <summary>A shutdown from the bar (a lockdown, set in the database) ends the program's process.</summary>
    <Fact>
    Public Sub ProgramEndsWhenTheBarShutsDown()
        Dim bl = FreshCatalog(ExampleData())
        Assert.True(ProgramEndsAfterSignIn(bl, "demo", Sub() bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_CmdMod_Update = 12")))
    End Sub

    ''' <summary>
    ''' With the last update more than 7 days old, the sign-in starts the update client and
    ''' the program ends, instead of waiting for the splash screen that its exit took away.
    ''' </summary>
    <Fact>
    Public Sub SignInWithTheUpdateDueStartsTheUpdaterAndEnds()
        Dim bl = FreshCatalog(ExampleData().Concat({BackupTests.Support}).ToArray())
        bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_Last_FTP_Update = @Old", {"@Old", Today.AddDays(-10)})
        Dim ended = False
        Dim log = BackupTests.WithStandIn("UpdateClient", "UpdateClient", Sub() ended = ProgramEndsAfterSignIn(bl, "support"))
        Assert.True(ended)
        Assert.Contains("Asked to update product 3 for institution 1", log)
    End Sub

    ''' <summary>
    ''' The Superintendent Screen's Load fails with no budget rows; the error is logged and
    ''' the program goes on, its session kept, until the bar's Exit Trends ends it.
    ''' </summary>
    <Fact>
    Public Sub AnErrorInAScreensLoadIsLoggedAndTheProgramGoesOn()
        Dim bl = FreshCatalog(ExampleData().Concat({BackupTests.Support}).ToArray())
        bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_Last_FTP_Update = @Now", {"@Now", Now})
        Dim logFile = Path.Combine(Path.GetDirectoryName(GetType(MainMenuFrm).Assembly.Location), "MainMenu_.log")
        Dim logged = If(File.Exists(logFile), New FileInfo(logFile).Length, 0)
        Dim sessionKept = False
        Dim x = Function(args As String)
                    Using p = Process.Start("xdotool", args)
                        p.WaitForExit()
                        Return p.ExitCode
                    End Using
                End Function
        ' The bar's main menu opens on a click on its button (named after the school); keys walk it.
        Dim openMenu = "search --sync --onlyvisible --name ""Example Schools"" windowfocus --sync %1 mousemove --window %1 20 20 click 1 sleep 3 key --delay 300 "
        Assert.True(ProgramEndsAfterSignIn(bl, "support",
                                           Sub()
                                               ' The bar's start-up (menu, sync, account checks) runs first.
                                               Threading.Thread.Sleep(10000)
                                               ' Utilities > Superintendent Screen, whose Load shows a box (Mono may drop the first Return).
                                               x(openMenu & "Down Down Down Right Down")
                                               For i = 1 To 5
                                                   x("key Return sleep 2")
                                                   If x("search --onlyvisible --name ""^OK$""") = 0 Then Exit For
                                               Next
                                               x("key Return sleep 3")
                                               sessionKept = CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")) = 1
                                               ' Exit Trends, the menu's last item.
                                               x(openMenu & "Up Return")
                                           End Sub))
        Assert.True(sessionKept)
        Using reader As New StreamReader(New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            reader.BaseStream.Seek(logged, SeekOrigin.Begin)
            Assert.Contains("MainMenu.SuperFrm.FillCboFunds", reader.ReadToEnd())
        End Using
    End Sub

    ''' <summary>Starts the program with school 001 set; the login form, if it comes, is closed.</summary>
    Private Shared Function SignInOrNot(bl As IBusinessLogic) As List(Of String)
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        Return RunUi(Sub() Module1.NewMain(bl), Sub(f) If TypeOf f Is LogOnFrm Then f.Close())
    End Function
End Class
