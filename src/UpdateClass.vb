Imports System.IO
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports Serilog
Imports CYBELIO.Trends.Data

''' <summary>
''' All work runs from the constructor, so creating an instance performs either the script run or
''' the update.
''' </summary>
Public Class UpdateClass
    Private logger As ILogger

    Public Sub New(ByVal businessLogic As IBusinessLogic, ByVal scripts As Boolean)
        ' The logger is tagged with UpdateClass so entries from this class can be told apart.
        logger = businessLogic.Logger.ForContext(Of UpdateClass)

        If scripts Then
            GetScripts()
        Else
            ' Application update via the external update client.
            InitiateUpdate()
            ' Update System Table with last ftp update time.
            UpdateSystemFTPTime()
        End If

    End Sub

    Private ReadOnly Property SchoolNumber As Integer
        Get
            ' CInt throws if Dist_Id_Num is not numeric, which affects both the updater arguments
            ' and the script file pattern.
            Return CInt(TrendsGlobals.GlobalVars.Dist_Id_Num)
        End Get
    End Property
    Private ReadOnly Property SchoolNumberStr As String
        Get
            Return TrendsGlobals.GlobalVars.Dist_Id_Num
        End Get
    End Property

    Private ReadOnly Property UpdaterPath As String
        Get
            Dim startup = Application.StartupPath
            If Not startup.EndsWith("\") Then
                startup += "\"
            End If
            Return Path.Combine(startup, "UpdateClient.exe")
        End Get
    End Property

    Private Sub InitiateUpdate()
        ' The leading space separates the arguments from the executable path when the two are
        ' joined. A backslash is added after ServerPath inside the quotes.
        Dim args As String = $" -ProductId:3 -InstitutionCode:{SchoolNumber} -TrendsSharedPath:""{TrendsGlobals.GlobalVars.ServerPath}\"""

        Try
            ' Shell starts the updater without waiting for it. Application.Exit then asks the
            ' forms to close and returns, so the constructor still goes on to UpdateSystemFTPTime.
            Shell(UpdaterPath & args, vbNormalFocus)

            Application.Exit()
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Trends Update")
        End Try
    End Sub

    ''' <summary>
    ''' Stamps sys_info with the database server's current time. Failures are only logged and are
    ''' not shown to the user.
    ''' </summary>
    Private Sub UpdateSystemFTPTime()
        Try
            Dim sSql As String
            Using Data As New DataAccess(logger)
                sSql = "update sys_info set sysi_last_ftp_update = GetDate()"
                Data.ExecuteCommand(sSql, Nothing, 120)
            End Using
        Catch ex As Exception
            logger.Here.Error(ex, "UpdateSystemFTPTime.")
        End Try
    End Sub

    Private Sub GetScripts()
        Dim d As DirectoryInfo = New DirectoryInfo(TrendsGlobals.GlobalVars.WrkDir)
        Dim lstFiles As New List(Of String)
        Dim bResult As Boolean = True
        ' For school number 42, the pattern is Query_Prod-3_Inst-42_*.txt.
        Dim srcFilePattern As String = $"Query_Prod-3_Inst-{SchoolNumber}_*.txt"
        Try
            ' Sorting by creation time applies the oldest script first.
            Dim foundFiles = d.EnumerateFiles(srcFilePattern).OrderBy(Function(f) f.CreationTime).Select(Function(f) f.Name)
            For Each fs As String In foundFiles
                lstFiles.Add(Path.Combine(d.FullName, fs))

            Next

            ' bResult stays False once any script fails, so an early failure is still reported.
            For Each filePath As String In lstFiles
                Dim applied As Boolean = ApplySQLScript(filePath)
                bResult = bResult And applied
                ' The file is deleted whether or not it applied, so a failed script is not
                ' retried. An exception from Delete jumps to the outer Catch and skips the
                ' remaining files.
                File.Delete(filePath)
                logger.Here.Information($"Script applied({applied}): " & filePath)
            Next

            If Not bResult Then
                MsgBox("An issue occurred applying a database script. Please contact CYBELIO.")
            End If

        Catch ex As Exception
            logger.Here.Error(ex, "GetScripts.")
        End Try

    End Sub

    Private Function ApplySQLScript(ByVal scriptPath As String) As Boolean
        Dim fileDate As Date = File.GetCreationTime(scriptPath)
        Try
            Dim query As String
            Using sr As StreamReader = New StreamReader(scriptPath)
                query = sr.ReadToEnd
            End Using
            ' Every exception, including those that ApplyQuery rethrows, is logged here and turned
            ' into False, so GetScripts moves on to the next file.
            Return ApplyQuery(query)
        Catch ex As Exception
            logger.Here.Error(ex, "ApplySQLScript.")
        End Try
        Return False
    End Function

    Private Function ApplyQuery(ByVal queryString As String) As Boolean
        Try
            ' An empty script counts as a failure.
            If queryString.Length < 1 Then Return False
            Using d As DataAccess = New DataAccess(logger)
                d.ExecuteCommand(queryString, Nothing, 240)
            End Using

            Return True

        Catch sqlex As SqlClient.SqlException
            ' The SQL message and error number are wrapped in an ArgumentException, and other
            ' errors are rethrown unchanged. ApplySQLScript catches both.
            Dim Message As String = ("MESSAGE: " & sqlex.Message & " ERROR NUMBER: " & sqlex.Number)

            logger.Here.Error(sqlex, $"ApplyQuery-Query:{queryString}")
            Throw New ArgumentException(Message)
        Catch ex As Exception
            logger.Here.Error(ex, $"ApplyQuery(c) - {ex.Message}")
            Throw
        End Try

    End Function
End Class
