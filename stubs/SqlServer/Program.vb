' Stands in for Microsoft SQL Server: the command line, catalog loading and the loopback listener.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program

    ''' <summary>Folder that holds one SQLite file per catalog.</summary>
    Public DataDir As String

    ''' <summary>mono SqlServer.exe --port N --data DIR [--version 15.0.2000.5] [--load CATALOG=file.sql]...</summary>
    Public Function Main(args As String()) As Integer
        Dim port = 14330
        DataDir = "."
        Dim loads As New List(Of KeyValuePair(Of String, String))
        Dim i = 0
        While i < args.Length
            Select Case args(i)
                Case "--port" : i += 1 : port = CInt(args(i))
                Case "--data" : i += 1 : DataDir = args(i)
                Case "--version"
                    i += 1
                    Dim v As Version = Nothing
                    If Not Version.TryParse(args(i), v) OrElse v.Revision < 0 Then Console.Error.WriteLine("--version takes major.minor.build.revision") : Return 2
                    Session.ProductVersion = v
                Case "--load"
                    i += 1
                    Dim eq = args(i).IndexOf("="c)
                    If eq <= 0 Then Console.Error.WriteLine("--load takes CATALOG=file.sql") : Return 2
                    loads.Add(New KeyValuePair(Of String, String)(args(i).Substring(0, eq), args(i).Substring(eq + 1)))
                Case Else
                    Console.Error.WriteLine("usage: SqlServer.exe --port N --data DIR [--version 15.0.2000.5] [--load CATALOG=file.sql]...")
                    Return 2
            End Select
            i += 1
        End While
        Directory.CreateDirectory(DataDir)
        SqlFunctions.RegisterAll()

        ' A catalog is loaded only when its file did not exist at start; several files may go into one catalog.
        Dim fresh = loads.Select(Function(l) l.Key).Distinct(StringComparer.OrdinalIgnoreCase).Where(Function(c) Not File.Exists(Catalog.FileOf(c))).ToList()
        For Each load In loads
            Dim dbFile = Catalog.FileOf(load.Key)
            If Not fresh.Contains(load.Key, StringComparer.OrdinalIgnoreCase) Then Continue For
            Try
                LoadScript(load.Key, File.ReadAllText(load.Value))
                Console.WriteLine($"loaded {load.Value} into {load.Key}")
            Catch ex As Exception
                Console.Error.WriteLine($"loading {load.Value} into {load.Key} failed: {ex.Message}")
                SqliteConnection.ClearAllPools()
                File.Delete(dbFile)
                Return 1
            End Try
        Next

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"listening on 127.0.0.1:{port}")
        Console.Out.Flush()
        Dim spid = 50
        While True
            Dim client = listener.AcceptTcpClient()
            spid += 1
            Dim conn As New TdsConnection(client, spid)
            Dim t As New Thread(AddressOf conn.Run) With {.IsBackground = True}
            t.Start()
        End While
        Return 0
    End Function

    ''' <summary>Runs a T-SQL file into a fresh catalog: batches split on GO lines, statements on ';' or by keyword.</summary>
    Private Sub LoadScript(catalogName As String, text As String)
        Dim batches = System.Text.RegularExpressions.Regex.Split(text, "^[ \t]*GO[ \t]*\r?$", System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Using session As New Session(catalogName, "loader", "loader")
            For Each batch In batches
                If batch.Trim() = "" Then Continue For
                session.ExecuteBatch(batch, Nothing, New TokenWriter(), False)
            Next
        End Using
    End Sub

    ''' <summary>Console log of what the stand-in accepts without effect.</summary>
    Public Sub Log(message As String)
        SyncLock GetType(Program)
            Console.WriteLine(message)
            Console.Out.Flush()
        End SyncLock
    End Sub

End Module
