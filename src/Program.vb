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
                ' Application.Exit ends every message loop on Windows, then and later (a bar that a
                ' sign-in shows after the updater's exit closes at once), but under Mono only the
                ' innermost loop that runs next, and the others (the login form's, the bar's, the
                ' splash screen's) then wait for ever. The login form that Run shows stays open,
                ' hidden, until the program ends, and Application.Exit disposes it, so under Mono
                ' the program ends once that form is gone.
                Dim ui = Threading.Thread.CurrentThread, login As Form = Nothing
                If Type.GetType("Mono.Runtime") IsNot Nothing Then
                    AddHandler Application.Idle, Sub()
                                                     If Threading.Thread.CurrentThread Is ui AndAlso login Is Nothing Then login = Application.OpenForms("LogOnFrm")
                                                     If login IsNot Nothing AndAlso login.IsDisposed Then End
                                                 End Sub
                    ' Mono hands an exception from a form's Load to ThreadException, and with no
                    ' handler ends the program; on Windows it reaches the caller of Show, which logs it.
                    AddHandler Application.ThreadException, Sub(sender, e) logger.Here().Error(e.Exception, e.Exception.Message)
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
