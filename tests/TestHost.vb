Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Autofac
Imports CYBELIO.Trends.Business
Imports MainMenu.Configuration

''' <summary>
''' Starts the SQL Server stand-in once for the run, gives each test a fresh catalog holding the
''' schema and the test's own rows, and runs the program's forms on a UI thread of their own.
''' </summary>
Public Module TestHost
    Private server As Process
    Private catalogs As Integer
    Public Property ServerPort As Integer
    ''' <summary>The version the server reports (its --version), when a test sets it before its first catalog.</summary>
    Public Property ServerVersion As String

    ''' <summary>The checkout: TRENDS_REPO, else the folder above the test assembly that holds src/.</summary>
    Public ReadOnly Property RepoRoot As String
        Get
            If Environment.GetEnvironmentVariable("TRENDS_REPO") <> "" Then Return Environment.GetEnvironmentVariable("TRENDS_REPO")
            Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not File.Exists(Path.Combine(dir.FullName, "src", "Database", "Trends.sql"))
                dir = dir.Parent
            End While
            Return dir.FullName
        End Get
    End Property

    Public Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>Starts a program of the repository's build under Mono and waits for its first output line.</summary>
    Public Function StartStandIn(exe As String, args As String) As Process
        Dim info As New ProcessStartInfo("mono", $"""{Path.Combine(RepoRoot, exe)}"" {args}") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Dim p = Process.Start(info)
        p.StandardOutput.ReadLine()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not p.HasExited Then p.Kill()
        Return p
    End Function

    Private Sub EnsureServer()
        If server IsNot Nothing Then Exit Sub
        ServerPort = FreePort()
        Dim data = Path.Combine(Path.GetTempPath(), "trends-tests-" & Process.GetCurrentProcess().Id)
        ' A folder left by an earlier process of the same id holds that run's catalogs.
        If Directory.Exists(data) Then Directory.Delete(data, True)
        Directory.CreateDirectory(data)
        ' With the backup service's catalog, in which the example data lists the test's catalog.
        server = StartStandIn("stubs/SqlServer/bin/Debug/net48/SqlServer.exe", $"--port {ServerPort} --data ""{data}"" --load CYBELIOService=""{Path.Combine(RepoRoot, "stubs", "SqlServer", "CYBELIOService.sql")}""" &
                              If(ServerVersion Is Nothing, "", " --version " & ServerVersion))
        ' The first line says the catalog is loaded, the second that the server listens.
        server.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' Points the program's settings at a new catalog with the schema and the given rows, and
    ''' returns the business layer as the program's container makes it.
    ''' </summary>
    Public Function FreshCatalog(ParamArray rows As String()) As IBusinessLogic
        EnsureServer()
        catalogs += 1
        If File.Exists(modSettings.SettingsFile) Then File.Delete(modSettings.SettingsFile)
        modSettings.SaveSettingXml("Trends", "Settings", "ServerName", "127.0.0.1," & ServerPort)
        modSettings.SaveSettingXml("Trends", "Settings", "WorkingDB", $"T{catalogs}")
        Dim bl = ContainerConfig.Configure().BeginLifetimeScope().Resolve(Of IApp)().BusinessLogic
        modSettings.DataAccess = bl.DataAccess
        modSettings.Logger = bl.Logger
        GlobalVars.Logger = bl.Logger
        GlobalVars.WrkDir = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "\"
        Dim schema = File.ReadAllText(Path.Combine(RepoRoot, "src", "Database", "Trends.sql"))
        For Each statement In Text.RegularExpressions.Regex.Split(schema, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline).Concat(rows)
            If statement.Trim <> "" Then bl.DataAccess.ExecuteCommand(statement)
        Next
        Return bl
    End Function

    ''' <summary>The example data that ships with the program: one system, the user demo/demo, the backup service on.</summary>
    Public Function ExampleData() As String()
        Return Text.RegularExpressions.Regex.Split(File.ReadAllText(Path.Combine(RepoRoot, "src", "Database", "Example.sql")), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
    End Function

    Public Function Scalar(bl As IBusinessLogic, sql As String) As Object
        Return bl.DataAccess.DBLookupValue(sql)
    End Function

    ''' <summary>The text a message box shows (Mono keeps it in a private field).</summary>
    Public Function DialogText(f As Form) As String
        Dim texts = From fi In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                    Where fi.FieldType Is GetType(String) Select CStr(fi.GetValue(f))
        Return f.Text & " | " & String.Join(" | ", texts.Where(Function(t) t <> ""))
    End Function

    Public Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>
    ''' Runs the action on a UI thread of its own. Every form that becomes visible meanwhile (the
    ''' forms the program opens, its message boxes and input boxes) is handed once to the handler,
    ''' which answers or closes it. Message boxes the handler leaves open are closed with OK.
    ''' Returns the texts of the message boxes that were shown.
    ''' </summary>
    Public Function RunUi(action As Action, Optional handler As Action(Of Form) = Nothing, Optional seconds As Integer = 60) As List(Of String)
        Dim shown As New List(Of String)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        Dim t As New Thread(
            Sub()
                Dim seen As New HashSet(Of Form)
                Dim watch As New System.Windows.Forms.Timer With {.Interval = 100}
                Dim idleTicks = 0
                AddHandler watch.Tick,
                    Sub()
                        ' Once this run is over its leftover loop must not answer later runs' windows.
                        If done.WaitOne(0) Then
                            watch.Stop()
                            Exit Sub
                        End If
                        ' A program that has closed all its windows but still runs a loop is done.
                        idleTicks = If(Application.OpenForms.Cast(Of Form).Any(Function(x) x.Visible), 0, idleTicks + 1)
                        If idleTicks >= 30 Then done.Set()
                        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not seen.Contains(x)).ToList()
                            seen.Add(f)
                            shown.Add(If(IsMessageBox(f), DialogText(f), "[" & f.Name & "]"))
                            ' Posted, so the timer is free to tick in the loops the handler starts.
                            f.BeginInvoke(New MethodInvoker(
                                Sub()
                                    handler?.Invoke(f)
                                    If IsMessageBox(f) AndAlso f.Visible Then f.DialogResult = DialogResult.OK
                                End Sub))
                        Next
                    End Sub
                watch.Start()
                AddHandler Application.ThreadException, Sub(sender, e)
                                                            failure = If(failure, e.Exception)
                                                            Application.ExitThread()
                                                        End Sub
                Try
                    action()
                Catch ex As Exception
                    failure = If(failure, ex)
                Finally
                    watch.Stop()
                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                        f.Dispose()
                    Next
                    done.Set()
                End Try
            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not done.WaitOne(seconds * 1000) Then Throw New TimeoutException("The UI did not finish: " & String.Join(" / ", shown))
        ' Mono's runner shows no stack of an inner exception: the message carries it.
        If failure IsNot Nothing Then Throw New Exception("UI action failed: " & failure.ToString(), failure)
        Return shown
    End Function

    ''' <summary>
    ''' A left click in the middle of a control, sent through the X server as a user's click; the
    ''' caller pumps until it has had its effect.
    ''' </summary>
    Public Sub XClick(c As Control)
        Dim p = c.PointToScreen(New Drawing.Point(c.Width \ 2, c.Height \ 2))
        Process.Start("xdotool", $"mousemove {p.X} {p.Y} click 1")
    End Sub

    ''' <summary>The same on a menu item that is shown.</summary>
    Public Sub XClick(item As ToolStripItem)
        Dim p = item.Owner.PointToScreen(New Drawing.Point(item.Bounds.X + item.Width \ 2, item.Bounds.Y + item.Height \ 2))
        Process.Start("xdotool", $"mousemove {p.X} {p.Y} click 1")
    End Sub

    ''' <summary>Finds a control by name anywhere on a form.</summary>
    Public Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).First(), T)
    End Function
End Module
