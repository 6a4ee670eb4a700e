' Stand-in for Trends.exe, the launcher. The program warns "You Have Bypassed The Auto-Update
' Feature!" unless the DB setting Trends/Settings/TrendsEXE is True when it starts, so this launcher
' sets it, then starts MainMenu.exe from its own folder with the arguments it was handed.
Imports CYBELIO.Trends.Data

Module Program
    Function Main(args As String()) As Integer
        ' Started as "folder\Trends.exe", Mono takes the folder above for this program's own, where
        ' its libraries and settings are not: it starts again from its real path.
        If Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory).TrimEnd("/"c) <> Folder Then
            Dim again = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(Folder, "Trends.exe")}"" {Quoted(args)}") With {.UseShellExecute = False})
            again.WaitForExit()
            Return again.ExitCode
        End If
        Return Launch(args)
    End Function

    Private Function Quoted(args As String()) As String
        Return String.Join(" ", args.Select(Function(a) If(a.Contains(" "), """" & a & """", a)))
    End Function

    Private Function Launch(args As String()) As Integer
        Report("Trends launcher started with: " & String.Join(" ", args))
        modSettings.SaveSettingDB("Trends", "Settings", "TrendsEXE", "True")
        Report("Setting TrendsEXE = True saved.")
        Dim mainMenu = Path.Combine(Folder, "MainMenu.exe")
        If Not File.Exists(mainMenu) Then
            Report($"Cannot start {mainMenu}: not found.")
            Return 1
        End If
        Process.Start(New ProcessStartInfo(mainMenu, Quoted(args)) With {.UseShellExecute = False})
        Report($"Started {mainMenu}.")
        Return 0
    End Function
End Module
