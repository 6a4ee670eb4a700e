Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports CYBELIO.Trends.Utils
Imports Serilog

Namespace CYBELIO.Trends.Data
    ''' <summary>
    ''' One connection to the working database (XML settings ServerName and WorkingDB), opened on
    ''' first use and kept until Dispose, so a USE statement lasts for the life of the object.
    ''' Queries that fail are logged and return Nothing; commands that fail are logged and rethrown.
    ''' </summary>
    Public Class DataAccess
        Implements IDataAccess

        Private ReadOnly logger As ILogger
        Private connection As SqlConnection
        ' One statement at a time on the connection: the bar's timers and tasks share one instance.
        Private ReadOnly gate As New Object

        Public Sub New(logger As ILogger)
            Me.logger = If(logger, Log.Logger).ForContext(Of DataAccess)()
        End Sub

        Public ReadOnly Property ConnectionString As String Implements IDataAccess.ConnectionString
            Get
                Dim serverName As String = modSettings.GetSettingXml("Trends", "Settings", "ServerName", "None")
                TrendsGlobals.GlobalVars.DBName = modSettings.GetSettingXml("Trends", "Settings", "WorkingDB", "TrendsSQL")
                Return String.Format("Server={0}; Database={1}; User ID=sa; Password=YOUR_PASSWORD; Application Name=Trends; Connect Timeout=30",
                                     serverName, TrendsGlobals.GlobalVars.DBName)
            End Get
        End Property

        Private Function OpenCommand(sql As String, sqlParameters As Object(), timeout As Integer) As SqlCommand
            If connection Is Nothing OrElse connection.State <> ConnectionState.Open Then
                connection?.Dispose()
                connection = New SqlConnection(ConnectionString)
                connection.Open()
            End If
            Dim cmd As New SqlCommand(sql, connection) With {.CommandType = CommandType.Text, .CommandTimeout = timeout}
            If sqlParameters IsNot Nothing Then
                If sqlParameters.Length Mod 2 <> 0 Then Throw New ArgumentException("Parameters must come in name/value pairs.", NameOf(sqlParameters))
                For i As Integer = 0 To sqlParameters.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(sqlParameters(i)), If(sqlParameters(i + 1), DBNull.Value))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>Runs a query and returns its first result set, or Nothing when it fails.</summary>
        Public Function GetDataTable(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As DataTable Implements IDataAccess.GetDataTable
            Try
                SyncLock gate
                    Using cmd = OpenCommand(sql, sqlParameters, timeout), reader = cmd.ExecuteReader()
                        Dim dt As New DataTable()
                        dt.Load(reader)
                        Return dt
                    End Using
                End SyncLock
            Catch ex As Exception
                logger.Here().Error(ex, "GetDataTable failed: {Sql}", sql)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Runs a query over the dba_Menu tables. Those queries join text and numbers with the
        ''' Access operator &amp; ('T' &amp; TMNU_autoinc_key), which becomes a SQL Server text join.
        ''' </summary>
        Public Function GetMenuDataTable(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As DataTable Implements IDataAccess.GetMenuDataTable
            Dim converted = Regex.Replace(sql, "('[^']*')\s*&\s*(\w+)", "$1 + CAST($2 AS varchar(20))")
            Return GetDataTable(converted, sqlParameters, timeout)
        End Function

        ''' <summary>Runs a statement and returns the rows it affected. Failures are logged and rethrown.</summary>
        Public Function ExecuteCommand(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As Integer Implements IDataAccess.ExecuteCommand
            Try
                SyncLock gate
                    Using cmd = OpenCommand(sql, sqlParameters, timeout)
                        Return cmd.ExecuteNonQuery()
                    End Using
                End SyncLock
            Catch ex As Exception
                logger.Here().Error(ex, "ExecuteCommand failed: {Sql}", sql)
                Throw
            End Try
        End Function

        ''' <summary>The first column of the first row, or Nothing when there is no row or the query fails.</summary>
        Public Function DBLookupValue(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As Object Implements IDataAccess.DBLookupValue
            Dim dt = GetDataTable(sql, sqlParameters, timeout)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        ''' <summary>Doubles apostrophes so the text can sit inside a SQL string literal.</summary>
        Public Function ApostTest(value As String) As String Implements IDataAccess.ApostTest
            Return If(value, "").Replace("'", "''")
        End Function

        ''' <summary>
        ''' Loads the system's globals from the first SYS_INFO row: SysIdName, SysIdNum,
        ''' SysFiscalYear, SysFriendlyName (and so the bar's caption) and the data key ADPCGUID,
        ''' which is made and stored in SYSI_Guid the first time.
        ''' </summary>
        Public Sub FillSystemVariablesADO() Implements IDataAccess.FillSystemVariablesADO
            Dim dt = GetDataTable("SELECT * FROM SYS_INFO", Nothing, 120)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                logger.Here().Warning("SYS_INFO has no row; system variables left as they were.")
                Return
            End If
            Dim row = dt.Rows(0)
            Dim text = Function(column As String) If(dt.Columns.Contains(column) AndAlso Not IsDBNull(row(column)), row(column).ToString().Trim(), "")

            TrendsGlobals.GlobalVars.SysIdName = text("SYSI_name")
            Integer.TryParse(text("SYSI_id_num"), TrendsGlobals.GlobalVars.SysIdNum)
            Short.TryParse(text("SYSI_fisyr"), TrendsGlobals.GlobalVars.SysFiscalYear)
            TrendsGlobals.GlobalVars.SysFriendlyName = text("SYSI_FriendlyName")

            Dim key = text("SYSI_Guid")
            If key = "" AndAlso dt.Columns.Contains("SYSI_Guid") Then
                key = Guid.NewGuid().ToString()
                Try
                    ExecuteCommand("UPDATE SYS_INFO SET SYSI_Guid = @Guid WHERE SYSI_Guid IS NULL OR SYSI_Guid = ''", {"@Guid", key}, 120)
                Catch ex As Exception
                    key = ""
                End Try
            End If
            TrendsGlobals.GlobalVars.ADPCGUID = key
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock gate
                connection?.Dispose()
                connection = Nothing
            End SyncLock
        End Sub
    End Class
End Namespace
