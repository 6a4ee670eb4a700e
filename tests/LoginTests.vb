Imports System.Runtime.CompilerServices
Imports System.Reflection

''' <summary>The login screen, started as the program starts it (Module1.NewMain).</summary>
Public Class LoginTests

    ''' <summary>
    ''' Starts the program (school 001), or runs the login form start makes, and hands the login form to
    ''' act; every other window and box goes to other. The login form is closed when act returns.
    ''' With no act the form is left to itself, and the run ends after the menu bar has been shown.
    ''' </summary>
    Friend Shared Function OnLogin(bl As IBusinessLogic, act As Action(Of LogOnFrm), Optional other As Action(Of Form) = Nothing, Optional start As Func(Of LogOnFrm) = Nothing) As List(Of String)
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        ' Mono keeps an exception of a BeginInvoke'd handler to itself, so it is carried out here.
        Dim failure As Exception = Nothing
        Dim shown = RunUi(Sub()
                              Try
                                  If start Is Nothing Then
                                      Module1.NewMain(bl)
                                  Else
                                      ' Mono fires no timer while the main form loads: the program's own login
                                      ' forms open from a main window that is up (the bar, here a stand-in).
                                      Dim main As New Form
                                      AddHandler main.Shown, Sub() main.BeginInvoke(New MethodInvoker(Sub() start().Show()))
                                      Application.Run(main)
                                  End If
                              Catch ex As Threading.ThreadAbortException
                                  Threading.Thread.ResetAbort()
                              End Try
                          End Sub,
                          Sub(f)
                              Dim logOn = TryCast(f, LogOnFrm)
                              If logOn Is Nothing OrElse act Is Nothing Then
                                  other?.Invoke(f)
                                  If act Is Nothing AndAlso TypeOf f Is MainMenuFrm Then EndRunLoop()
                                  Exit Sub
                              End If
                              Try
                                  act(logOn)
                              Catch ex As Exception
                                  failure = ex
                              Finally
                                  If Not logOn.IsDisposed Then logOn.Close()
                                  EndRunLoop()
                              End Try
                          End Sub)
        If failure IsNot Nothing Then Throw New Exception("The login form's action failed", failure)
        Return shown
    End Function

    ''' <summary>
    ''' Under Mono, Application.Run ends on the quit message that closing its form posts; a DoEvents
    ''' after the close (btnC1Login_Click) can take that message, and a later quit goes to the closed form's
    ''' window. A loop left so would take the next test's windows: it is ended a second after the login
    ''' form's action, and OnLogin's action then returns.
    ''' </summary>
    Private Shared Sub EndRunLoop()
        Dim ui = Threading.Thread.CurrentThread
        Dim last As New Timer With {.Interval = 1000, .Enabled = True}
        AddHandler last.Tick, Sub() ui.Abort()
    End Sub

    ''' <summary>
    ''' Starts the program and signs in on its login form; then the handler sees every other
    ''' window and box that opens. The login form is closed when the sign-in returns.
    ''' </summary>
    Public Shared Function SignIn(bl As IBusinessLogic, user As String, password As String, Optional handler As Action(Of Form) = Nothing) As List(Of String)
        Return OnLogin(bl, Sub(logOn) Login(logOn, user, password), handler)
    End Function

    Private Shared Sub Login(logOn As LogOnFrm, user As String, password As String)
        logOn.txtC1Username.Text = user
        logOn.txtC1Password.Text = password
        logOn.btnC1Login.PerformClick()
    End Sub

    ''' <summary>Lets the UI thread run until the condition holds (or the time is up).</summary>
    Public Shared Function Pump(cond As Func(Of Boolean), Optional seconds As Double = 5) As Boolean
        Dim limit = Now.AddSeconds(seconds)
        While Not cond() AndAlso Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return cond()
    End Function

    ''' <summary>Closes the bar when it shows, noting in shown that it did.</summary>
    Private Shared Function CloseBar(shown As StrongBox(Of Boolean)) As Action(Of Form)
        Return Sub(f)
                   If TypeOf f Is MainMenuFrm Then
                       shown.Value = True
                       f.Close()
                   End If
               End Sub
    End Function

    ''' <summary>Sets the user name and waits until the form has switched to that user's sign-in method.</summary>
    Private Shared Sub EnterUser(logOn As LogOnFrm, user As String, switched As Func(Of Boolean))
        logOn.txtC1Username.Text = user
        logOn.txtC1Password.Select()
        Assert.True(Pump(switched))
    End Sub

    Private Shared Function Attempts(bl As IBusinessLogic, user As String) As Integer
        Return CInt(Scalar(bl, $"SELECT Pass_UserBadLoginAttempts FROM passwrds WHERE Pass_Name = '{user}'"))
    End Function

    Private Shared Function AddUser(key As Integer, name As String, Optional attempts As Integer = 0, Optional locked As Integer = 0, Optional mfa As Integer = 0, Optional phone As String = "", Optional secret As String = "") As String
        Return "INSERT INTO passwrds (PASS_autoinc_key, PASS_name, PASS_password, EMPL_autoinc_key, PASS_grp_autoinc_key, PASS_acct_grp_autoinc_key, PASS_All_Acct_Codes, PASS_BackupConverter, PASS_UserBadLoginAttempts, PASS_UserLocked, MFA_Method, MFA_Phone, MFA_Secret) " &
               $"VALUES ({key}, '{name}', '{name}', 1, 0, 0, 0, 0, {attempts}, {locked}, {mfa}, '{phone}', '{secret}')"
    End Function

    ''' <summary>Keeps what the program logs, each event as "message exception".</summary>
    Friend Class LogRecorder
        Implements Serilog.Core.ILogEventSink
        Public ReadOnly Lines As New List(Of String)
        Public Sub Emit(e As Serilog.Events.LogEvent) Implements Serilog.Core.ILogEventSink.Emit
            SyncLock Lines
                Lines.Add(e.RenderMessage() & " " & e.Exception?.Message)
            End SyncLock
        End Sub
    End Class

    ''' <summary>The business layer of the catalog with a logger that writes to the recorder.</summary>
    Friend Shared Function Recorded(bl As IBusinessLogic, recorder As LogRecorder) As IBusinessLogic
        Return New BusinessLogic(New Serilog.LoggerConfiguration().WriteTo.Sink(recorder).CreateLogger(), bl.DataAccess)
    End Function

    <Fact>
    Public Sub SignInOpensTheMenuBar()
        Dim log As New LogRecorder
        Dim bl = Recorded(FreshCatalog(ExampleData()), log)
        ' Legacy slot-1 direct deposit, copied to the AchAccount table that the first sign-in makes.
        bl.DataAccess.ExecuteCommand("UPDATE EMPL_Private SET EMPV_birth_date = @Birth, EMPV_DD_transnum1 = '123456789', EMPV_DD_acctnum1 = '42', EMPV_DD_acctname1 = 'Bank', EMPV_DD_accttype1 = 'C'", {"@Birth", Today.AddYears(-40)})
        bl.DataAccess.ExecuteCommand("UPDATE passwrds SET Pass_UserBadLoginAttempts = 3")
        Dim barShown = False
        Dim statusRows As Object = Nothing
        Dim shown = SignIn(bl, "demo", "demo", Sub(f)
                                                   If TypeOf f Is MainMenuFrm Then
                                                       barShown = True
                                                       statusRows = Scalar(bl, "SELECT COUNT(*) FROM User_Status WHERE Pass_Autoinc_Key = 1")
                                                       f.Close()
                                                   End If
                                               End Sub)
        Assert.True(barShown)
        Assert.Contains(shown, Function(t) t.StartsWith("Happy Birthday"))
        Assert.Equal(1, CInt(statusRows))
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status")))
        Assert.Equal(0, Attempts(bl, "demo"))
        Assert.Equal("demo", GlobalVars.UserName)
        Assert.Equal(1, GlobalVars.UserID)
        ' The post-login licence check has no licence archive here: it fails and logs.
        Assert.Contains("An issue occurred checking license file. Schol001.cmp", String.Join(vbLf, log.Lines))
        ' With no SFTP host set, the download of the missing update client fails at once and is logged.
        Assert.Contains("No SFTP host is set", String.Join(vbLf, log.Lines))
        Assert.False(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UpdateClient.exe")))
        ' The next start remembers the user name; on a cloud install the server settings are not offered.
        modSettings.SaveSettingXml("Trends", "Settings", "IsOnCloud", "True")
        ' The user deletes the copied account; with no fiscal years (Acct_Info empty) the archive check prompts nothing.
        Assert.Equal(1, bl.DataAccess.ExecuteCommand("DELETE FROM AchAccount"))
        bl.DataAccess.ExecuteCommand("DELETE FROM acct_info")
        Dim secondBar As New StrongBox(Of Boolean)
        Dim remembered = "", settingsOffered = True
        shown = OnLogin(bl, Sub(logOn)
                                remembered = logOn.txtC1Username.Text
                                settingsOffered = logOn.btnSettings.Visible
                                Login(logOn, "demo", "demo")
                            End Sub, CloseBar(secondBar))
        Assert.True(secondBar.Value)
        Assert.Equal(0, CInt(Scalar(bl, "SELECT COUNT(*) FROM AchAccount")))
        Assert.Equal("demo", remembered)
        Assert.False(settingsOffered)
        Assert.DoesNotContain(shown, Function(t) t.Contains("Bypassed The Auto-Update"))
        ' The first sign-in created the program's functions and procedures; the second found them.
        Assert.Equal(14, CInt(Scalar(bl, "SELECT COUNT(*) FROM INFORMATION_SCHEMA.ROUTINES")))
        Assert.DoesNotContain("An error has occurred adding a CTE", String.Join(vbLf, log.Lines))
    End Sub

    <Fact>
    Public Sub WrongPasswordCountsABadAttempt()
        Dim bl = FreshCatalog(ExampleData())
        Dim shown = SignIn(bl, "demo", "wrong")
        Assert.Contains(shown, Function(t) t.Contains("Incorrect Password"))
        Assert.Equal(1, Attempts(bl, "demo"))
    End Sub

    <Fact>
    Public Sub LockedUnknownAndBlankUsersAndALockdownAreRefused()
        Dim log As New LogRecorder
        Dim bl = Recorded(FreshCatalog(ExampleData().Concat({AddUser(2, "tried", attempts:=10), AddUser(3, "barred", locked:=2)}).ToArray()), log)
        Dim barShown = False
        Dim shown = OnLogin(bl, Sub(logOn)
                                    Login(logOn, "tried", "tried")
                                    Login(logOn, "barred", "barred")
                                    Login(logOn, "nobody", "x")
                                    ' The login button stays off while the user name is blank; Enter in the password box still signs in.
                                    logOn.txtC1Username.Text = ""
                                    logOn.GetType().GetMethod("txtC1Password_KeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(logOn, {logOn.txtC1Password, New KeyPressEventArgs(ChrW(13))})
                                    ' Lockdown requested through SYS_INFO (e.g. a restore under way).
                                    bl.DataAccess.ExecuteCommand("UPDATE SYS_INFO SET SYSI_CmdMod_Update = 12")
                                    Login(logOn, "demo", "demo")
                                End Sub, Sub(f) barShown = barShown Or TypeOf f Is MainMenuFrm)
        Dim boxes = shown.Where(Function(t) t.StartsWith("Trends")).ToList()
        Assert.Contains("exceeding the number of allowed login attempts", boxes(boxes.Count - 5))
        Assert.Contains("locked out by your school user admin", boxes(boxes.Count - 4))
        Assert.Contains("The User Name nobody Cannot Be Found", boxes(boxes.Count - 3))
        Assert.Contains("A Valid User Name Must Be Entered", boxes(boxes.Count - 2))
        Assert.Contains("Access To Trends Has Been Denied", boxes(boxes.Count - 1))
        Assert.False(barShown)
        Assert.Equal(1, CInt(Scalar(bl, "SELECT Pass_UserLocked FROM passwrds WHERE Pass_Name = 'tried'")))
        Assert.Equal(2, CInt(Scalar(bl, "SELECT Pass_UserLocked FROM passwrds WHERE Pass_Name = 'barred'")))
    End Sub

    ''' <summary>RFC 6238 code of a base32 secret for now, as an authenticator app shows it.</summary>
    Private Shared Function AppCode(secret As String) As String
        Dim bits = String.Concat(secret.Select(Function(c) Convert.ToString("ABCDEFGHIJKLMNOPQRSTUVWXYZ234567".IndexOf(c), 2).PadLeft(5, "0"c)))
        Dim key = Enumerable.Range(0, bits.Length \ 8).Select(Function(i) Convert.ToByte(bits.Substring(i * 8, 8), 2)).ToArray()
        Dim counter = BitConverter.GetBytes(DateTimeOffset.UtcNow.ToUnixTimeSeconds() \ 30)
        Array.Reverse(counter)
        Dim hash = New Security.Cryptography.HMACSHA1(key).ComputeHash(counter)
        Dim at = hash(19) And 15
        Dim value = (CInt(hash(at) And &H7F) << 24) Or (CInt(hash(at + 1)) << 16) Or (CInt(hash(at + 2)) << 8) Or hash(at + 3)
        Return (value Mod 1000000).ToString("000000")
    End Function

    <Fact>
    Public Sub TextMessageUserSignsInWithTheCodeSent()
        Dim bl = FreshCatalog(ExampleData().Concat({AddUser(2, "texter", mfa:=1, phone:="5550100123")}).ToArray())
        Dim port = FreePort()
        Dim sms = Path.Combine(Path.GetTempPath(), $"sms-{port}.log")
        Dim gateway = StartStandIn("stubs/SmsGateway/bin/Debug/net48/SmsGateway.exe", $"{port} ""{sms}""")
        modSettings.SaveSettingXml("Trends", "Settings", "SMSGateway", $"http://127.0.0.1:{port}/")
        Dim barShown As New StrongBox(Of Boolean), countdown As New List(Of String)
        Try
            Dim shown = OnLogin(bl, Sub(logOn)
                                        EnterUser(logOn, "texter", Function() logOn.btnSendSMSVerification.Visible)
                                        Assert.Equal("Phone ending 0123", logOn.lblSMSInfo.Text)
                                        ' A code typed before one was sent is refused.
                                        logOn.txtC1Password.Text = "123456"
                                        logOn.btnSendSMSVerification.PerformClick()
                                        Assert.False(logOn.btnSendSMSVerification.Enabled)
                                        countdown.Add(logOn.lbltimer.Text)
                                        Pump(Function() logOn.lbltimer.Text <> "60")
                                        countdown.Add(logOn.lbltimer.Text)
                                        ' The rest of the minute, shortened: the button comes back when the count ends.
                                        GetType(LogOnFrm).GetField("smsButtonTimerCounter", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(logOn, 1)
                                        Assert.True(Pump(Function() logOn.btnSendSMSVerification.Enabled AndAlso Not logOn.lbltimer.Visible))
                                        logOn.txtC1Password.Text = ""
                                        Dim line = File.ReadAllLines(sms).Single()
                                        Assert.StartsWith("5550100123" & vbTab, line)
                                        logOn.txtC1Password.Text = line.Substring(line.Length - 6)
                                    End Sub, CloseBar(barShown))
            Assert.Contains(shown, Function(t) t.Contains("You need to send yourself a code"))
            Assert.Equal({"60", "59"}, countdown)
            Assert.True(barShown.Value)
            Assert.Equal("texter", GlobalVars.UserName)
        Finally
            gateway.Kill()
            File.Delete(sms)
        End Try
    End Sub

    <Fact>
    Public Sub SendCodeWithoutTheGatewaySaysSo()
        Dim bl = FreshCatalog(ExampleData().Concat({AddUser(2, "texter", mfa:=1, phone:="5550100123")}).ToArray())
        modSettings.SaveSettingXml("Trends", "Settings", "SMSGateway", $"http://127.0.0.1:{FreePort()}/")
        Dim states As New List(Of Boolean)
        Dim shown = OnLogin(bl, Sub(logOn)
                                    EnterUser(logOn, "texter", Function() logOn.btnSendSMSVerification.Visible)
                                    ' No gateway listens: the send fails, says so and keeps the button.
                                    logOn.btnSendSMSVerification.PerformClick()
                                    states.Add(logOn.btnSendSMSVerification.Enabled)
                                End Sub)
        Assert.Contains(shown, Function(t) t.Contains("The text message could not be sent"))
        Assert.Equal({True}, states)
    End Sub

    <Fact>
    Public Sub AppCodeUserSignsInWithTheCodeOfTheirSecret()
        Const Secret = "JBSWY3DPEHPK3PXP"
        Dim bl = FreshCatalog(ExampleData().Concat({AddUser(2, "appuser", mfa:=3, secret:=Secret)}).ToArray())
        Dim barShown As New StrongBox(Of Boolean), counted = 0
        Dim shown = OnLogin(bl, Sub(logOn)
                                    EnterUser(logOn, "appuser", Function() logOn.pbTOTPSecure.Visible)
                                    Assert.Equal(6, logOn.txtC1Password.MaxLength)
                                    ' The sixth digit signs in.
                                    Dim code = AppCode(Secret)
                                    logOn.txtC1Password.Text = ((CInt(code) + 500000) Mod 1000000).ToString("000000")
                                    counted = Attempts(bl, "appuser")
                                    logOn.txtC1Password.Text = code
                                End Sub, CloseBar(barShown))
        Assert.Contains(shown, Function(t) t.Contains("Incorrect TOTP APP Code"))
        Assert.Equal(1, counted)
        Assert.True(barShown.Value)
        Assert.Equal("appuser", GlobalVars.UserName)
    End Sub

    <Fact>
    Public Sub SupportLoginAsksForAnUnlockCodeAndRefusesAWrongOne()
        Dim bl = FreshCatalog(ExampleData())
        Dim challenges As New List(Of String), stillOpen = False, barShown = False
        Dim shown = OnLogin(bl, Sub(logOn)
                                    ' Six digits are taken for an authenticator code, and refused.
                                    Login(logOn, "CYBELIO", "123456")
                                    Login(logOn, "cybelio", "x")
                                End Sub, Sub(f)
                                             Dim reg = TryCast(f, FrmReg)
                                             If reg IsNot Nothing Then
                                                 challenges.Add(reg.txtOverride.Text)
                                                 ' The challenge follows the clock's seconds.
                                                 Threading.Thread.Sleep(1100)
                                                 reg.btnRefresh.PerformClick()
                                                 challenges.Add(reg.txtOverride.Text)
                                                 reg.txtUnlock.Text = "12345"
                                                 reg.btnOK.PerformClick()
                                                 stillOpen = reg.Visible
                                                 reg.btnCancel.PerformClick()
                                             End If
                                             barShown = barShown Or TypeOf f Is MainMenuFrm
                                         End Sub)
        Assert.Contains(shown, Function(t) t.Contains("You Have Entered An Incorrect Code"))
        Assert.Contains(shown, Function(t) t.Contains("You Have Entered An Invalid Override Code"))
        Assert.Equal(2, challenges.Distinct().Count())
        Assert.True(stillOpen)
        Assert.False(barShown)
        Assert.False(GlobalVars.GodMode)
    End Sub

    <Fact>
    Public Sub EscapeSignsInAgainAsThePreviousUserWhenReturningToTheLogin()
        Dim bl = FreshCatalog(ExampleData())
        Dim closeBar = Sub(f As Form) If TypeOf f Is MainMenuFrm Then f.Close()
        SignIn(bl, "demo", "demo", closeBar)
        Dim statusRows = 0
        Module1.InitSW = True
        OnLogin(bl, Sub(logOn)
                        logOn.txtC1Username.Text = "someone"
                        logOn.txtC1Password.Text = ""
                        logOn.CancelButton.PerformClick()
                    End Sub, Sub(f)
                                 If TypeOf f Is MainMenuFrm Then statusRows = CInt(Scalar(bl, "SELECT COUNT(*) FROM User_Status WHERE Pass_Autoinc_Key = 1"))
                                 closeBar(f)
                             End Sub, Function() New LogOnFrm(bl))
        Assert.Equal(1, statusRows)
        Assert.Equal("demo", GlobalVars.UserName)
        Assert.False(Module1.InitSW)
    End Sub

    <Fact>
    Public Sub SettingsSavesTheDatabaseHostAndExitEndsTheProgram()
        Dim bl = FreshCatalog(ExampleData())
        Dim host = ""
        Dim shown = OnLogin(bl, Sub(logOn)
                                    logOn.btnSettings.PerformClick()
                                    ' The login form takes a user's click again once the dialog has closed.
                                    XClick(logOn.btnExit)
                                    Assert.True(Pump(Function() logOn.IsDisposed), "Exit clicked after the dialog")
                                End Sub, Sub(f)
                                             Dim db = TryCast(f, DBSettingsFrm)
                                             If db Is Nothing Then Exit Sub
                                             host = db.txtServerName.Text
                                             db.txtServerName.Text = "127.0.0.2,1433"
                                             db.btnOK.PerformClick()
                                         End Sub)
        Assert.Equal("127.0.0.1," & ServerPort, host)
        Assert.Equal("127.0.0.2,1433", modSettings.GetSettingXml("Trends", "Settings", "ServerName"))
        Assert.Equal({"[LogOnFrm]", "[DBSettingsFrm]"}, shown.Skip(1))
    End Sub

    <Fact>
    Public Sub ChangeLoginPasswordChecksTheCurrentOneAndSavesTheNew()
        Dim bl = FreshCatalog(ExampleData())
        Dim shown = SignIn(bl, "demo", "demo", Sub(f)
                                                   Dim bar = TryCast(f, MainMenuFrm)
                                                   If bar IsNot Nothing Then
                                                       MenuItems(bar.MainContextMenuStrip.Items).First(Function(i) i.Text = "Change Login Password").PerformClick()
                                                       bar.Close()
                                                   End If
                                                   Dim change = TryCast(f, ChgLoginPassFrm)
                                                   If change IsNot Nothing Then
                                                       change.txtCurrentPassword.Text = "guess"
                                                       change.btnOkCurrent.PerformClick()
                                                       change.txtCurrentPassword.Text = "demo"
                                                       change.btnOkCurrent.PerformClick()
                                                       change.txtNewPassword.Text = "s3cret"
                                                       change.txtNewPassword2.Text = "s3cret"
                                                       change.btnSaveNew.PerformClick()
                                                   End If
                                               End Sub)
        Assert.Contains(shown, Function(t) t.Contains("The Password Entered Is Incorrect"))
        Assert.Contains(shown, Function(t) t.Contains("Password saved!"))
        Assert.Equal("s3cret", Scalar(bl, "SELECT Pass_Password FROM passwrds WHERE Pass_Name = 'demo'"))
    End Sub

    Private Shared Function MenuItems(items As ToolStripItemCollection) As IEnumerable(Of ToolStripMenuItem)
        Return items.OfType(Of ToolStripMenuItem).SelectMany(Function(i) {i}.Concat(MenuItems(i.DropDownItems)))
    End Function

    <Fact>
    Public Sub TheLoginFormTakesTheSavedTheme()
        Dim bl = FreshCatalog(ExampleData())
        modSettings.SaveSettingDB("Trends", "Settings", "ThemeName", "CybelioExpressionDark")
        Dim theme = "", back As Drawing.Color
        Try
            OnLogin(bl, Sub(logOn)
                            theme = C1.Win.C1Themes.C1ThemeController.ApplicationTheme
                            back = logOn.BackColor
                        End Sub)
        Finally
            GlobalVars.ThemeName = "CybelioMacBlue"
            C1.Win.C1Themes.C1ThemeController.ApplicationTheme = "CybelioMacBlue"
        End Try
        Assert.Equal("CybelioExpressionDark", theme)
        Assert.Equal(Drawing.Color.FromArgb(45, 45, 48), back)
    End Sub
End Class
