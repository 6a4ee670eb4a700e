' Stand-in for Windows Explorer (explorer.exe), which the program starts to show a folder
' (FileHelper.OpenTrendsSaveLocation passes "/e," and the folder). This program reports the folder
' it was asked to show and what it holds, and exits.
Module Program
    Function Main(args As String()) As Integer
        Report("Explorer started with: " & String.Join(" ", args))
        Dim folder = String.Join(" ", args.Where(Function(a) a <> "/e,")).Trim(""""c)
        If Not Directory.Exists(folder) Then
            Report($"Cannot show '{folder}': no such folder.")
            Return 1
        End If
        Report($"Showing folder '{folder}' ({Directory.GetFileSystemEntries(folder).Length} entries).")
        Return 0
    End Function
End Module
