' Stands in for Microsoft SQL Server: one client connection speaking TDS 7.4 (pre-login, login, SQL batch,
' RPC sp_executesql, transaction manager requests, attention).
Imports System.Net.Sockets

''' <summary>
''' Serves one client socket: Run reads each TDS message through ReadMessage and dispatches it to
''' pre-login, login, batch, RPC, transaction or attention handling. Replies are gathered in a
''' TokenWriter and written by Send in packets of the size agreed at login.
''' </summary>
Public Class TdsConnection

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly spid As Integer
    Private packetSize As Integer = 4096
    Private session As Session
    Private loginCatalog As String

    Public Sub New(client As TcpClient, spid As Integer)
        Me.client = client
        Me.stream = client.GetStream()
        Me.spid = spid
    End Sub

    Public Sub Run()
        Try
            While True
                Dim type As Integer, status As Integer
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit While
                Select Case type
                    Case 18 : Send(PreLoginReply())
                    Case 16 : Send(Login(msg))
                    Case 1, 3, 14
                        ' Both reset bits lead to the same session.Reset, so a reset sent with
                        ' 0x10 also goes through it, whereas SQL Server keeps the open transaction
                        ' for that bit.
                        If (status And &H18) <> 0 Then ResetConnection()
                        Dim w As New TokenWriter()
                        Try
                            Select Case type
                                Case 1 : session.ExecuteBatch(Encoding.Unicode.GetString(msg, SkipHeaders(msg), msg.Length - SkipHeaders(msg)), Nothing, w, False)
                                Case 3 : ExecuteRpc(msg, w)
                                Case 14 : TransactionRequest(msg, w)
                            End Select
                        Catch ex As Exception
                            Dim e = TryCast(ex, SqlError)
                            If e Is Nothing Then
                                Program.Log($"spid {spid}: {ex}")
                                e = New SqlError(50000, ex.Message)
                            End If
                            w.ErrorToken(e.Number, e.Message, e.Severity)
                            w.Done(TokenWriter.DoneError, 0, 0, If(type = 3, TokenWriter.DoneProcToken, TokenWriter.DoneToken))
                        End Try
                        w.FinishDone()
                        Send(w.ToArray())
                    Case 6
                        Dim w As New TokenWriter()
                        w.Done(TokenWriter.DoneAttn, 0, 0, TokenWriter.DoneToken)
                        w.FinishDone()
                        Send(w.ToArray())
                    Case Else
                        Program.Log($"spid {spid}: unsupported packet type {type}")
                        Exit While
                End Select
            End While
        Catch ex As IOException
        Catch ex As Exception
            Program.Log($"spid {spid}: {ex}")
        Finally
            If session IsNot Nothing Then session.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadExact(buf As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = stream.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Reads packets up to end-of-message; returns the joined payload.</summary>
    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim payload As New MemoryStream()
        Dim header(7) As Byte
        Dim first = True
        Do
            If Not ReadExact(header, 8) Then Return Nothing
            If first Then type = header(0) : status = header(1) : first = False
            Dim length = header(2) * 256 + header(3)
            Dim body(length - 9) As Byte
            If length > 8 AndAlso Not ReadExact(body, length - 8) Then Return Nothing
            payload.Write(body, 0, length - 8)
            If (header(1) And 1) <> 0 Then Exit Do
        Loop
        Return payload.ToArray()
    End Function

    ''' <summary>Sends a tabular-result message split to the negotiated packet size.</summary>
    Private Sub Send(data As Byte())
        Dim max = packetSize - 8
        Dim offset = 0
        Dim packetId = 1
        Do
            Dim n = Math.Min(max, data.Length - offset)
            Dim last = offset + n >= data.Length
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((n + 8) >> 8) : packet(3) = CByte((n + 8) And &HFF)
            packet(4) = CByte(spid >> 8) : packet(5) = CByte(spid And &HFF)
            packet(6) = CByte(packetId And &HFF)
            Buffer.BlockCopy(data, offset, packet, 8, n)
            stream.Write(packet, 0, packet.Length)
            offset += n
            packetId += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ' ---- pre-login and login ----

    Private Function PreLoginReply() As Byte()
        ' VERSION (major, minor, build, sub-build 0), ENCRYPTION NOT_SUP, INSTOPT "", THREADID, MARS off.
        Dim options = New Byte()() {
            Session.VersionBytes().Concat(New Byte() {0, 0}).ToArray(),
            New Byte() {2},
            New Byte() {0},
            BitConverter.GetBytes(spid),
            New Byte() {0}}
        Dim tokens = New Byte() {0, 1, 2, 3, 4}
        Dim ms As New MemoryStream()
        Dim offset = options.Length * 5 + 1
        For k = 0 To options.Length - 1
            ms.WriteByte(tokens(k))
            ms.WriteByte(CByte(offset >> 8)) : ms.WriteByte(CByte(offset And &HFF))
            ms.WriteByte(0) : ms.WriteByte(CByte(options(k).Length))
            offset += options(k).Length
        Next
        ms.WriteByte(&HFF)
        For Each o In options
            ms.Write(o, 0, o.Length)
        Next
        Return ms.ToArray()
    End Function

    Private Shared Function LoginString(msg As Byte(), at As Integer) As String
        Dim offset = BitConverter.ToUInt16(msg, at)
        Dim length = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, offset, length * 2)
    End Function

    ''' <summary>
    ''' No password is read or checked, so any login name is accepted here, unlike SQL Server, which
    ''' authenticates the login before opening the database.
    ''' </summary>
    Private Function Login(msg As Byte()) As Byte()
        Dim requested = BitConverter.ToInt32(msg, 8)
        If requested >= 512 AndAlso requested <= 32767 Then packetSize = requested
        Dim host = LoginString(msg, 36)
        Dim user = LoginString(msg, 40)
        loginCatalog = LoginString(msg, 68)
        If loginCatalog = "" Then loginCatalog = "master"
        Dim w As New TokenWriter()
        Try
            session = New Session(loginCatalog, user, host)
        Catch ex As SqlError
            w.ErrorToken(4060, $"Cannot open database ""{loginCatalog}"" requested by the login. The login failed.", 11)
            w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneToken)
            w.FinishDone()
            Return w.ToArray()
        End Try
        w.EnvChange(1, loginCatalog, "master")
        w.Info(5701, $"Changed database context to '{loginCatalog}'.")
        w.EnvChangeBytes(7, New Byte() {9, 4, &HD0, 0, &H34}, New Byte() {})
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.Done(0, 0, 0, TokenWriter.DoneToken)
        w.FinishDone()
        Return w.ToArray()
    End Function

    ''' <summary>Connection reset from the pool: back to the login catalog, open transaction rolled back.</summary>
    Private Sub ResetConnection()
        session.Reset(loginCatalog)
    End Sub

    ' ---- requests ----

    ''' <summary>Offset of the data after ALL_HEADERS.</summary>
    Private Shared Function SkipHeaders(msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        If total >= 4 AndAlso total <= msg.Length Then Return total
        Return 0
    End Function

    Private Sub TransactionRequest(msg As Byte(), w As TokenWriter)
        Dim r As New TdsReader(msg, SkipHeaders(msg))
        Dim request = r.ReadU16()
        ' Only begin, commit and rollback are served; other requests that SQL Server accepts, such
        ' as save points, fail here with error 8524.
        Select Case request
            Case 5 : session.BeginTransaction(w)
            Case 7 : session.CommitTransaction(w)
            Case 8 : session.RollbackTransaction(w)
            Case Else
                Throw New SqlError(8524, $"Transaction manager request {request} is not supported.")
        End Select
        w.Done(0, 0, 0, TokenWriter.DoneToken)
    End Sub

    ''' <summary>RPC: sp_executesql (ProcID 10 or by name); several calls may be batched.</summary>
    Private Sub ExecuteRpc(msg As Byte(), w As TokenWriter)
        Dim r As New TdsReader(msg, SkipHeaders(msg))
        While Not r.AtEnd
            Dim nameLen = r.ReadU16()
            Dim procName As String
            If nameLen = &HFFFF Then
                Dim procId = r.ReadU16()
                procName = If(procId = 10, "sp_executesql", "procid " & procId)
            Else
                procName = r.UnicodeString(nameLen)
            End If
            r.ReadU16() ' option flags
            Dim params As New List(Of KeyValuePair(Of String, Object))
            While Not r.AtEnd AndAlso r.Peek() <> &H80 AndAlso r.Peek() <> &HFF AndAlso r.Peek() <> &HFE
                Dim pname = r.UnicodeString(r.Byte1())
                r.Byte1() ' status flags
                params.Add(New KeyValuePair(Of String, Object)(pname, r.TypedValue()))
            End While
            Dim name = procName.ToLowerInvariant()
            If name.StartsWith("dbo.") Then name = name.Substring(4)
            ' Any procedure other than sp_executesql fails here with error 2812, whereas SQL
            ' Server runs any stored procedure that exists.
            If name <> "sp_executesql" Then
                Throw New SqlError(2812, $"Could not find stored procedure '{procName}'.")
            End If
            Dim stmt = If(params.Count > 0, params(0).Value, Nothing)
            Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For k = 2 To params.Count - 1
                vars(params(k).Key) = params(k).Value
            Next
            session.ExecuteBatch(If(TypeOf stmt Is String, CStr(stmt), ""), vars, w, True)
            w.ReturnStatus(0)
            w.Done(0, 0, 0, TokenWriter.DoneProcToken)
            If Not r.AtEnd Then r.Byte1()
        End While
    End Sub

End Class

''' <summary>A failure reported to the client as an ERROR token.</summary>
Public Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Integer
    Public Sub New(number As Integer, message As String, Optional severity As Integer = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class
