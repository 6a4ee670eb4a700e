' Stands in for the backup service: keeps the ADPCSYSTEM heartbeat current and serves the rows that
' CybelioBackupService writes to Requests in the CYBELIOService catalog, copying the catalog's database
' file (the SQL Server stand-in's DIR/<catalog>.db) into the backup folder.
' Usage: BackupService --server 127.0.0.1,N --data DIR --backup BACKUPDIR
Module Program
    ' The request types of CybelioBackupService.RequestIds.
    Const Offsite As Integer = 1002
    Const Workstation As Integer = 1003

    Private ConnectionString As String
    Private DataDir As String
    Private BackupDir As String

    Function Main(args As String()) As Integer
        Dim server As String = Nothing
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--server" : server = args(i + 1)
                Case "--data" : DataDir = args(i + 1)
                Case "--backup" : BackupDir = args(i + 1)
            End Select
        Next
        If server Is Nothing OrElse DataDir Is Nothing OrElse BackupDir Is Nothing Then
            Console.Error.WriteLine("usage: BackupService --server HOST,PORT --data DIR --backup BACKUPDIR")
            Return 2
        End If
        ' The same login as CybelioBackupService.GetConnectionString.
        ConnectionString = String.Format("Server={0}; Database=CYBELIOService; User ID=sa; Password=YOUR_PASSWORD; Application Name=CYBELIOBackupService; Connect Timeout=30", server)
        Directory.CreateDirectory(BackupDir)
        Beat()
        Console.WriteLine("backup service running")
        Do
            Try
                Beat()
                For Each row As DataRow In Query("SELECT r.req_autoinc_key, r.rqid_type, c.CAT_NAME FROM Requests r LEFT JOIN CATALOGS c ON c.CAT_AUTOINC_KEY = r.cat_autoinc_key WHERE r.req_complete = 0 ORDER BY r.req_autoinc_key").Rows
                    Serve(CInt(row("req_autoinc_key")), CInt(row("rqid_type")), If(IsDBNull(row("CAT_NAME")), "", CStr(row("CAT_NAME"))))
                Next
            Catch ex As Exception
                Console.Error.WriteLine("backup service: " & ex.Message)
            End Try
            Threading.Thread.Sleep(1000)
        Loop
    End Function

    ''' <summary>
    ''' Writes the service's local time to ADPCSYSTEM.CYBELIO_DATETIME, which CYBELIOBackupfrm
    ''' compares with its own clock (stale after 6 minutes); adds the single row if it is missing.
    ''' </summary>
    Private Sub Beat()
        If Execute("UPDATE ADPCSYSTEM SET CYBELIO_DATETIME = @Now", "@Now", Now) = 0 Then
            Execute("INSERT INTO ADPCSYSTEM (CYBELIO_DATETIME) VALUES (@Now)", "@Now", Now)
        End If
    End Sub

    ''' <summary>
    ''' Answers one request the way CybelioBackupService.TrackProgress reads it: percent 10 while
    ''' working, 100 with complete 1 when the copy is made, 10 with complete 1 when it cannot be.
    ''' </summary>
    Private Sub Serve(key As Integer, type As Integer, catalog As String)
        Execute("UPDATE Requests SET req_percent = 10 WHERE req_autoinc_key = @Key", "@Key", key)
        Dim done As Boolean = False
        Try
            Dim source As String = Path.Combine(DataDir, catalog & ".db")
            If (type = Workstation OrElse type = Offsite) AndAlso catalog <> "" AndAlso File.Exists(source) Then
                ' An offsite backup goes to the "offsite" sub-folder, standing in for the remote server.
                Dim folder As String = If(type = Offsite, Path.Combine(BackupDir, "offsite"), BackupDir)
                Directory.CreateDirectory(folder)
                Dim target As String = Path.Combine(folder, String.Format("{0}_{1:yyyyMMdd_HHmmss}_{2}.db", catalog, Now, key))
                File.Copy(source, target)
                Console.WriteLine("request {0}: {1} backed up to {2}", key, catalog, target)
                done = True
            Else
                Console.WriteLine("request {0}: type {1} for catalog '{2}' cannot be served", key, type, catalog)
            End If
        Catch ex As Exception
            Console.Error.WriteLine("request {0}: {1}", key, ex.Message)
        End Try
        Execute("UPDATE Requests SET req_percent = @Percent, req_complete = 1 WHERE req_autoinc_key = @Key", "@Percent", If(done, 100, 10), "@Key", key)
    End Sub

    ''' <summary>Runs a statement with name/value parameter pairs; returns the rows affected.</summary>
    Private Function Execute(sql As String, ParamArray parameters As Object()) As Integer
        Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To parameters.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(parameters(i)), parameters(i + 1))
            Next
            cn.Open()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function Query(sql As String) As DataTable
        Dim table As New DataTable
        Using da As New SqlDataAdapter(sql, ConnectionString)
            da.Fill(table)
        End Using
        Return table
    End Function
End Module
