Imports Autofac
Imports MainMenu.Configuration
Imports Serilog

Module Program
    Private logger As ILogger

    <STAThread>
    Public Sub Main()
        ' Disposing the scope at the end of Main disposes the components it resolved.
        Using scope As ILifetimeScope = ContainerConfig.Configure().BeginLifetimeScope()
            Dim app As IApp = scope.Resolve(Of IApp)
            logger = app.BusinessLogic.Logger
            Try
                Application.EnableVisualStyles()
                ' Set before Run because UserPermission builds its logger from this global.
                TrendsGlobals.GlobalVars.Logger = logger
                ' Set process-wide before Run so connections the app opens use TLS 1.2.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                ' Application.Exit ends every message loop on Windows, but only the innermost under
                ' Mono, whose other loops (the login form's, the bar's, the splash screen's) then wait
                ' for ever with their windows gone. So under Mono the program ends once the login
                ' form has been up and every window is gone.
                Dim ui = Threading.Thread.CurrentThread, loginShown = False
                If Type.GetType("Mono.Runtime") IsNot Nothing Then
                    AddHandler Application.Idle, Sub()
                                                     If Threading.Thread.CurrentThread Is ui Then loginShown = loginShown OrElse Application.OpenForms("LogOnFrm") IsNot Nothing
                                                     If loginShown AndAlso Application.OpenForms.Count = 0 Then End
                                                 End Sub
                End If
                app.Run()
            Catch ex As Exception
                logger.Here().Information(ex, $"Closing abnormally. {ex.Message}")
                MessageBox.Show(ex.Message, "Trends Error connecting")
                Log.CloseAndFlush()
                Application.Exit()
            End Try
        End Using
    End Sub
End Module
