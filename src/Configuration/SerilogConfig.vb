' Builds the Serilog logger that ContainerConfig registers as the shared ILogger.
Imports Serilog
Imports Serilog.Events

Namespace Configuration
    Module SerilogConfig

        Friend Function GetLogger() As Core.Logger
            Const fileOutputTemplate As String = "{Timestamp:yyyy-MM-dd HH:mm:ss.fff zzz} [{Level:u3}]" & vbTab &
                "{SourceContext}.{MemberName}:{LineNumber}" & vbTab & "{Message:lj}{NewLine}{Exception}"
            ' MinimumLevel.Information filters events before any sink sees them, so the Debug sink
            ' still only gets Information and above, while the file sink keeps Error and above in
            ' a file named after the running process.
            Dim config = New LoggerConfiguration().
                MinimumLevel.Information() _
                .WriteTo.Debug(LogEventLevel.Debug, "[{Timestamp:HH:mm:ss} {Level:u3}] {Message:lj}{NewLine}{Exception}") _
                .WriteTo.File($"{System.Diagnostics.Process.GetCurrentProcess().ProcessName}_.log",
                             LogEventLevel.Error, fileOutputTemplate)
            Return config.CreateLogger()
        End Function

    End Module
End Namespace
