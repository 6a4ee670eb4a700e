' Shared by the program stand-ins: reads "-Name:value" switches and reports each line both on the
' console and in "<program>.log" beside the program.
Public Module StandIn
    ''' <summary>The switches of the command line, e.g. "-Host:SRV" gives Host = SRV (names case-insensitive).</summary>
    Public Function Switches(args As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each arg In args
            If Not arg.StartsWith("-") Then Continue For
            Dim colon = arg.IndexOf(":"c)
            If colon < 0 Then result(arg.Substring(1)) = "" Else result(arg.Substring(1, colon - 1)) = arg.Substring(colon + 1).Trim(""""c)
        Next
        Return result
    End Function

    ''' <summary>
    ''' This program's folder. The program starts it as "folder\name.exe" (its folders end in "\"),
    ''' which Mono takes for a file in the folder above, so the folder is read from that path.
    ''' </summary>
    Public ReadOnly Property Folder As String = Path.GetDirectoryName(Path.GetFullPath(Environment.GetCommandLineArgs()(0).Replace("\"c, "/"c)))

    Public Sub Report(line As String)
        Dim program = Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName)
        Console.WriteLine(line)
        File.AppendAllText(Path.Combine(Folder, program & ".log"), $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {line}{Environment.NewLine}")
    End Sub
End Module
