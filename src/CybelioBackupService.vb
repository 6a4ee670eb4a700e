' Submits backup requests to a service database and follows them by polling.
' SendServiceBackupRequest inserts a Requests row and reads back the catalog's highest request
' key. TrackServiceRequest then queries that row in a loop and feeds each percent/complete pair
' through the private Requestprogress event to TrackProgress, which turns it into the public
' ReportProgress, RequestIssue or RequestFinished events. Internal handlers of the last two set
' the flags that end the loop. Every query shares one cached connection string, the sql field and
' the ServiceConnected flag, which any failed command clears and nothing here sets back to true.
Option Explicit On
Imports System.Data.SqlClient
Imports Serilog
Imports CYBELIO.Trends.Business

Public Class CybelioBackupService
	Private l_ConnectionString As String ''holds the connection string for CYBELIO_
	Private l_ServiceConnected As Boolean ' True / False
	''' <summary>
	''' Set only by the RequestFinished handler and never cleared, so once a request finishes, a
	''' later TrackServiceRequest on the same instance exits without polling.
	''' </summary>
	Private l_RequestComplete As Boolean
	''' <summary>
	''' Set by the RequestIssue handler, including for the timeout raised in TrackProgress; like the
	''' completion flag it is never cleared.
	''' </summary>
	Private l_RequestError As Boolean
	''' <summary>
	''' Command text reused by every method; each overwrites it before running, and a successful
	''' ServiceExecuteCommand empties it through its ByRef parameter.
	''' </summary>
	Private sql As String
	Private logger As ILogger
	Public Sub New(businessLogic As IBusinessLogic)
		l_ServiceConnected = True
		Me.logger = businessLogic.Logger.ForContext(Of CybelioBackupService)()
	End Sub
	''' <summary>
	''' Raised only by TrackServiceRequest and handled only by TrackProgress, so outside callers see
	''' only the mapped public events.
	''' </summary>
	Private Event Requestprogress(ByVal Progress As Integer, ByVal complete As Integer, ByVal time As Stopwatch)
	Public Event ReportProgress(ByVal Progress As Integer, ByVal message As String)
	Public Event RequestIssue(ByVal ErrorMsg As String)
	Public Event RequestFinished()
	''' <summary>
	''' Maps a polled row to events. req_percent 0 reports 10. Percent 10 while not complete reports
	''' 20 plus one point per full 4 seconds, so 60 s gives 35, up to 100. Percent 100 with complete
	''' 1 finishes. Percent 10 with complete 1 is an issue. Not finished after 480000 ms (8 minutes)
	''' is a timeout.
	''' </summary>
	Private Sub TrackProgress(ByVal Progress As Integer, ByVal complete As Integer, ByVal time As Stopwatch) Handles Me.Requestprogress
		If Progress = 0 And complete <> 1 Then
			RaiseEvent ReportProgress(10, "Request sent to server.")
		End If
		If Progress = 10 And complete <> 1 Then
			' Integer division counts whole 4-second steps: 9500 ms gives 2, so 22; from 320000 ms
			' the sum reaches 100 and Math.Min holds it there.
			RaiseEvent ReportProgress(CInt(Math.Min((time.ElapsedMilliseconds \ 4000) + 20, 100)), "Request being processed.")
		End If
		If Progress = 100 And complete = 1 Then
			RaiseEvent ReportProgress(100, "Request Finished.")
			RaiseEvent RequestFinished()
		End If
		If Progress = 10 And complete = 1 Then
			RaiseEvent RequestIssue("There was an issue processing your request.")
		End If
		' Handlers of events raised above have already run, so a finish or issue in this same call
		' skips the timeout; once it fires, the error flag ends the polling loop.
		If l_RequestComplete = False And l_RequestError = False And time.ElapsedMilliseconds > 480000 Then
			RaiseEvent RequestIssue("Request timed out.")
		End If
	End Sub
	Private Sub RequestError(ByVal msg As String) Handles Me.RequestIssue
		l_RequestError = True
	End Sub
	Private Sub ReqFinish() Handles Me.RequestFinished
		l_RequestComplete = True
	End Sub
	Private Function GetConnectionString() As String
		Dim result As String
		Dim serverName As String
		Dim serviceDBName As String = "CYBELIOService"
		If l_ConnectionString <> "" Then
			result = l_ConnectionString
		Else
			' The server name comes from the Trends/Settings/ServerName setting; without it the
			' literal None is used as the server name.
			serverName = modSettings.GetSettingXml("Trends", "Settings", "ServerName", "None")
			result = String.Format("Server={0}; Database={1}; User ID=sa; Password=YOUR_PASSWORD; Application Name=CYBELIOBackupService; Connect Timeout=30", serverName, serviceDBName)
		End If
		Return result
	End Function
	Private Sub ServiceExecuteCommand(ByRef sql As String, Optional ByVal sqlParameters As Object() = Nothing, Optional ByVal timeout As Integer = 30)
		If sqlParameters IsNot Nothing Then
			If sqlParameters.Count = 0 OrElse sqlParameters.Count Mod 2 > 0 Then
				MsgBox("Unable to process request")
			End If
		Else
			sqlParameters = {}
		End If

		Dim param As SqlParameter = Nothing
		Try
			Using cn As New SqlClient.SqlConnection(ConnectionString)
				cn.Open()
				Using sp As New SqlClient.SqlCommand
					sp.Connection = cn
					sp.CommandText = sql
					sp.CommandType = CommandType.Text
					sp.CommandTimeout = timeout

					For i As Integer = 0 To sqlParameters.Count - 1
						If i Mod 2 = 0 Then
							param = New SqlClient.SqlParameter
							param.ParameterName = CType(sqlParameters(i), String)
						Else
							param.Value = sqlParameters(i)
							param.Direction = ParameterDirection.Input
							sp.Parameters.Add(param)
						End If
					Next

					sp.ExecuteNonQuery()
					sql = ""
				End Using
			End Using
		Catch ex As Exception
			l_ServiceConnected = False
			logger.Here().Error(ex, "Error While Executing Backup Service Command.")
		End Try
	End Sub
	''' <summary>
	''' Converts the same name/value pair array into SqlParameters and defers to GetDataTable; every
	''' call in this class passes none, so the list is empty.
	''' </summary>
	Private Function ServiceGetDataTable(ByVal preparedSQL As String, Optional ByVal sqlParameters As Object() = Nothing) As DataTable
		If sqlParameters IsNot Nothing Then
			If sqlParameters.Count = 0 OrElse sqlParameters.Count Mod 2 > 0 Then
				' Invalid parameters.
				MsgBox("Unable to process request")

			End If
		Else
			sqlParameters = {}

		End If

		Dim sqlParameterList As New List(Of SqlParameter)
		Dim param As SqlParameter = Nothing
		For i As Integer = 0 To sqlParameters.Count - 1
			If i Mod 2 = 0 Then
				param = New SqlClient.SqlParameter
				param.ParameterName = CType(sqlParameters(i), String)
			Else
				param.Value = sqlParameters(i)
				param.Direction = ParameterDirection.Input
				sqlParameterList.Add(param)
			End If
		Next
		Return GetDataTable(preparedSQL, sqlParameterList)
	End Function
	''' <summary>
	''' Returns the first result table, or Nothing when the query fails, in which case the error is
	''' logged and ServiceConnected is cleared. Its 300-second timeout is longer than the 30 used
	''' for commands.
	''' </summary>
	Private Function GetDataTable(ByVal preparedSQL As String, ByVal sqlParameterList As List(Of SqlParameter)) As DataTable
		Dim ds As New DataSet
		Try
			Using cn As New SqlClient.SqlConnection(ConnectionString)
				cn.Open()
				Using sp As New SqlClient.SqlCommand
					sp.Connection = cn
					sp.CommandType = CommandType.Text
					sp.CommandTimeout = 300
					sp.CommandText = preparedSQL
					For Each sqlParameter In sqlParameterList
						sp.Parameters.Add(sqlParameter)
					Next
					Using da As New SqlClient.SqlDataAdapter(sp)
						da.Fill(ds)
					End Using
					If ds Is Nothing OrElse ds.Tables.Count = 0 Then
						Return Nothing
					Else
						Return ds.Tables(0)
					End If
				End Using

			End Using
		Catch ex As Exception
			logger.Here().Error(ex, "Error when returning backup service recordset.")
			l_ServiceConnected = False
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' Polls with no wait between queries until a handler sets one of the two flags; since
	''' TrackProgress raises a timeout after 480000 ms, the loop ends about then at the latest.
	''' </summary>
	Public Sub TrackServiceRequest(ByVal CatKey As Integer, ByVal ReqKey As Integer)

		Dim ProcessTime As New Stopwatch
		' Both start at zero, so before any row is read the first event reports 10 percent with
		' the request-sent message.
		Dim reply As Integer
		Dim ReplyComplete As Integer
		sql = "SELECT req_complete, req_percent FROM Requests WHERE "
		sql &= "cat_autoinc_key = " & CatKey

		sql &= " AND req_autoinc_key = " & ReqKey
		ProcessTime.Start()
		While (l_RequestComplete = False And l_RequestError = False)
			Using dr = ServiceGetDataTable(sql)?.CreateDataReader()
				If dr IsNot Nothing AndAlso dr.Read() Then
					Integer.TryParse(dr("req_percent"), reply)
					Integer.TryParse(dr("req_complete"), ReplyComplete)
				End If
				' A missing row or a failed query keeps the last values, so the timeout still applies.
				RaiseEvent Requestprogress(reply, ReplyComplete, ProcessTime)
			End Using
		End While
	End Sub
	''' <summary>
	''' Returns 0 when the insert failed, otherwise the highest request key stored for the catalog,
	''' or -1 if it has none: keys 12 and 15 for catalog 7 give 15. A failed key lookup also yields
	''' 0.
	''' </summary>
	Public Function SendServiceBackupRequest(ByVal BackupType As RequestIds, ByVal BackupComment As String, ByVal CatKey As Integer) As Integer
		'Format Request
		sql = "INSERT INTO Requests (rqid_type, req_comment ,cat_autoinc_key) "
		sql &= "VALUES (@RequestID, @ReqComment, @CatKey)"

		ServiceExecuteCommand(sql, {"@RequestID", BackupType, "@ReqComment", BackupComment, "@CatKey", CatKey}, 30)
		' A failed insert clears ServiceConnected: the highest key would be an earlier request's.
		If Not l_ServiceConnected Then Return 0
		'Return Results number
		Return GetServiceRequestKey(CatKey)
	End Function
	Private Function GetServiceRequestKey(ByVal CatKey As Integer) As Integer
		Dim RequestID As Integer
		'Pull latest request key for entry. 
		sql = "SELECT ISNULL(MAX(req_autoinc_key), -1) AS RequestId "
		sql &= "FROM Requests WHERE cat_autoinc_key = " & CatKey
		Using dr = ServiceGetDataTable(sql)?.CreateDataReader()
			If dr IsNot Nothing AndAlso dr.Read() Then
				Integer.TryParse(dr("RequestId"), RequestID)
			End If
		End Using
		'Then return request number
		Return RequestID
	End Function
	''' <summary>
	''' Remote server time - NOT LOCAL
	''' </summary>
	''' <remarks></remarks>
	Public Function ServiceTimeReturn() As Date
		' Stays at the Date default when the query fails, returns no row or the value does not
		' parse.
		Dim ServerTime As Date
		sql = "Select CYBELIO_DATETIME FROM ADPCSYSTEM"
		Using dr = ServiceGetDataTable(sql)?.CreateDataReader()
			If dr IsNot Nothing AndAlso dr.Read() Then
				Date.TryParse(dr("CYBELIO_DATETIME"), ServerTime)
			End If
		End Using
		Return ServerTime
	End Function
	''' <summary>
	''' True when at least one row matches; a failed query also gives False.
	''' </summary>
	Public Function CheckCatalogExists(ByVal CatalogNumber As Integer) As Boolean
		sql = "SELECT CAT_AUTOINC_KEY FROM CATALOGS WHERE CAT_AUTOINC_KEY = " & CatalogNumber
		Using dr = ServiceGetDataTable(sql)?.CreateDataReader()
			If dr IsNot Nothing AndAlso dr.Read() Then
				Return True
			Else
				Return False
			End If
		End Using
	End Function
	''' <summary>
	''' RequestIds are ALWAYS from a tcs_requestIds table but want to have a working list in VBA so can have a drop-down & match results.
	''' </summary>
	''' <remarks>Enumerated List called from RequestId table of Trends Central Server</remarks>
	Public Enum RequestIds
		None = 0
		offsite = 1002
		Workstation = 1003
	End Enum
	''' <summary>
	''' Built once on first use and kept for the life of the instance, so a later ServerName change
	''' is not picked up.
	''' </summary>
	Private ReadOnly Property ConnectionString As String
		Get
			If l_ConnectionString Is Nothing Then
				l_ConnectionString = GetConnectionString()
			End If
			Return l_ConnectionString
		End Get
	End Property
	Public ReadOnly Property ServiceConnected As Boolean
		Get
			Return l_ServiceConnected
		End Get
	End Property
End Class
