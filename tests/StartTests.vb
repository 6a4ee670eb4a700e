''' <summary>The program's start (jobs 1-4): Module1.NewMain as App.Run calls it.</summary>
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
        ' Any program does as the new launcher: this one reports its start in Trends.log beside it.
        File.Copy(Path.Combine(RepoRoot, "stubs", "Programs", "ServerClient", "bin", "Debug", "net48", "CYBELIO Server Client.exe"), Path.Combine(exes, "Trends.exe"))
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
            ' Mono reads the "\" that WrkDir ends with as part of the file name, so the started
            ' program takes the folder above as its own.
            Dim limit = Now.AddSeconds(10)
            While Not StartLogs(bin).Any(AddressOf File.Exists) AndAlso Now < limit
                Threading.Thread.Sleep(100)
            End While
            Assert.Contains(StartLogs(bin), AddressOf File.Exists)
            Assert.Equal("new client", File.ReadAllText(Path.Combine(bin, "CYBELIO Server Client.exe")))
            Assert.False(File.Exists(Path.Combine(bin, "CYBELIO Server Client.exe.cybelio")))
        Finally
            For Each leftover In StartLogs(bin).Concat({Path.Combine(bin, "Trends.exe"), Path.Combine(bin, "CYBELIO Server Client.exe")})
                File.Delete(leftover)
            Next
            Directory.Delete(server, True)
        End Try
    End Sub

    Friend Shared Function StartLogs(bin As String, Optional program As String = "Trends") As String()
        Return {Path.Combine(bin, program & ".log"), Path.Combine(Path.GetDirectoryName(bin.TrimEnd("/"c)), program & ".log")}
    End Function

    ''' <summary>Starts the program with school 001 set; the login form, if it comes, is closed.</summary>
    Private Shared Function SignInOrNot(bl As IBusinessLogic) As List(Of String)
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "001")
        Return RunUi(Sub() Module1.NewMain(bl), Sub(f) If TypeOf f Is LogOnFrm Then f.Close())
    End Function
End Class
