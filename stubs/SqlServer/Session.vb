' Stands in for Microsoft SQL Server: one connection's state and the execution of T-SQL batches over the
' current catalog's SQLite file (variables, IF/ELSE, BEGIN/END, TRY/CATCH, SET options, USE, EXEC,
' transactions, result sets; cursors and table variables in Cursors.vb).
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public Class Session
    Implements IDisposable

    ''' <summary>The version the server reports (--version): SERVERPROPERTY, @@VERSION, pre-login and login.</summary>
    Public Shared ProductVersion As New Version(15, 0, 2000, 5)

    Public Shared ReadOnly Property VersionText As String
        Get
            Return $"Microsoft SQL Server - {ProductVersion} (X64) " & vbLf & vbTab & "Developer Edition (64-bit) (stand-in over SQLite)"
        End Get
    End Property

    ''' <summary>The version as TDS sends it: major, minor, build (big-endian).</summary>
    Public Shared Function VersionBytes() As Byte()
        Return {CByte(ProductVersion.Major), CByte(ProductVersion.Minor), CByte(ProductVersion.Build >> 8), CByte(ProductVersion.Build And &HFF)}
    End Function

    Public CatalogName As String
    Public ReadOnly Login As String
    Public ReadOnly Host As String
    Public ReadOnly Spid As Integer
    Public LastRowCount As Long
    Public TranCount As Integer

    Private db As SqliteConnection
    Private vars As New Dictionary(Of String, Object)
    Private declared As New Dictionary(Of String, String)
    Private nocount As Boolean
    Private fmtOnly As Boolean
    Private doneToken As Byte = TokenWriter.DoneToken
    Private tranId As Long
    Private Shared tranIds As Long
    Private columnClasses As Dictionary(Of String, Translator.Cls)
    Private schemaVersion As Long = -1
    ''' <summary>Cleared for each statement translated: the column cache is checked once per statement.</summary>
    Public schemaChecked As Boolean

    Private Class ReturnSignal
        Inherits Exception
    End Class
    Private Class BreakSignal
        Inherits Exception
        Public ReadOnly IsContinue As Boolean
        Public Sub New(isContinue As Boolean)
            Me.IsContinue = isContinue
        End Sub
    End Class

    Public Sub New(catalogName As String, login As String, host As String, Optional spid As Integer = 0)
        Me.Login = login
        Me.Host = host
        Me.Spid = spid
        Open(catalogName)
    End Sub

    Private Sub Open(name As String)
        Dim c = Catalog.Open(name)
        If db IsNot Nothing Then db.Dispose()
        db = c
        CatalogName = name
        schemaVersion = -1
        columnClasses = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If db IsNot Nothing Then db.Dispose()
        db = Nothing
    End Sub

    ''' <summary>Pooled connection reset: login catalog, no open transaction, default options.</summary>
    Public Sub Reset(loginCatalog As String)
        If TranCount > 0 Then Exec("ROLLBACK")
        TranCount = 0
        cursors.Clear()
        FetchStatus = -1
        nocount = False
        fmtOnly = False
        If Not String.Equals(CatalogName, loginCatalog, StringComparison.OrdinalIgnoreCase) Then Open(loginCatalog)
    End Sub

    ''' <summary>Runs one batch; parameters (RPC) become variables. Throws SqlError on failure.</summary>
    Public Sub ExecuteBatch(sql As String, params As Dictionary(Of String, Object), w As TokenWriter, inProc As Boolean)
        vars = New Dictionary(Of String, Object)
        declared = New Dictionary(Of String, String)
        If params IsNot Nothing Then
            For Each p In params
                vars(VarName(p.Key)) = p.Value
            Next
        End If
        doneToken = If(inProc, TokenWriter.DoneInProcToken, TokenWriter.DoneToken)
        Try
            RunList(SqlText.Parse(sql), w)
        Catch ex As ReturnSignal
        Finally
            DropTableVariables()
        End Try
    End Sub

    Private Shared Function VarName(name As String) As String
        name = name.ToLowerInvariant()
        Return If(name.StartsWith("@"), name, "@" & name)
    End Function

    Private Sub RunList(list As List(Of Stmt), w As TokenWriter)
        For Each st In list
            Select Case st.Kind
                Case "IF"
                    Dim tr As New Translator(Me)
                    Dim cond = Scalar("SELECT CASE WHEN " & tr.Sql(st.Tokens) & " THEN 1 ELSE 0 END", tr)
                    RunList(If(Convert.ToInt64(cond) = 1, st.Body, st.Other), w)
                Case "WHILE"
                    Do
                        Dim tr As New Translator(Me)
                        If Convert.ToInt64(Scalar("SELECT CASE WHEN " & tr.Sql(st.Tokens) & " THEN 1 ELSE 0 END", tr)) <> 1 Then Exit Do
                        Try
                            RunList(st.Body, w)
                        Catch ex As BreakSignal
                            If Not ex.IsContinue Then Exit Do
                        End Try
                    Loop
                Case "BLOCK"
                    RunList(st.Body, w)
                Case "TRY"
                    Try
                        RunList(st.Body, w)
                    Catch ex As SqlError
                        RunList(st.Other, w)
                    End Try
                Case Else
                    Simple(st.Tokens, w)
            End Select
        Next
    End Sub

    ' ---- SQLite access ----

    Private Function Command(sql As String, tr As Translator) As SqliteCommand
        If tr IsNot Nothing AndAlso sql.Contains("sys_databases") Then RefreshDatabases()
        Dim cmd = db.CreateCommand()
        cmd.CommandText = sql
        If tr IsNot Nothing Then
            For Each v In tr.UsedVars
                If Not vars.ContainsKey(v) Then Throw New SqlError(137, $"Must declare the scalar variable ""{v}"".")
                Dim value = vars(v)
                If TypeOf value Is Boolean Then value = If(CBool(value), 1L, 0L)
                cmd.Parameters.AddWithValue(v, value)
            Next
        End If
        Return cmd
    End Function

    Public Sub Exec(sql As String, Optional tr As Translator = Nothing)
        Try
            Using cmd = Command(sql, tr)
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Throw MapError(ex)
        End Try
    End Sub

    Public Function Scalar(sql As String, Optional tr As Translator = Nothing) As Object
        Try
            Using cmd = Command(sql, tr)
                Dim r = cmd.ExecuteScalar()
                Return If(r Is Nothing, DBNull.Value, r)
            End Using
        Catch ex As SqliteException
            Throw MapError(ex)
        End Try
    End Function

    ''' <summary>SQLite failures as the SQL Server errors a client expects.</summary>
    Private Function MapError(ex As SqliteException) As SqlError
        Dim fe = TFunction.FunctionError
        TFunction.FunctionError = Nothing
        Dim msg = ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last().Trim()
        If fe IsNot Nothing AndAlso msg.Contains(fe.Message) Then Return fe
        Dim m As Match
        m = Regex.Match(msg, "no such table: (?:\w+\.)?(.+)$")
        If m.Success Then Return New SqlError(208, $"Invalid object name '{m.Groups(1).Value}'.")
        m = Regex.Match(msg, "no such column: (.+)$")
        If m.Success Then Return New SqlError(207, $"Invalid column name '{m.Groups(1).Value.Split("."c).Last()}'.")
        m = Regex.Match(msg, "near ""(.*)"": syntax error")
        If m.Success Then Return New SqlError(102, $"Incorrect syntax near '{m.Groups(1).Value}'.", 15)
        m = Regex.Match(msg, "UNIQUE constraint failed: (\w+)\.")
        If m.Success Then Return New SqlError(2627, $"Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key in object 'dbo.{m.Groups(1).Value}'.", 14)
        m = Regex.Match(msg, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If m.Success Then Return New SqlError(515, $"Cannot insert the value NULL into column '{m.Groups(2).Value}', table '{CatalogName}.dbo.{m.Groups(1).Value}'; column does not allow nulls. INSERT fails.")
        m = Regex.Match(msg, "(?:table|index|view) ""?([^""]+?)""? already exists")
        If m.Success Then Return New SqlError(2714, $"There is already an object named '{m.Groups(1).Value}' in the database.")
        m = Regex.Match(msg, "duplicate column name: (.+)$")
        If m.Success Then Return New SqlError(2705, $"Column names in each table must be unique. Column name '{m.Groups(1).Value}' is specified more than once.")
        m = Regex.Match(msg, "no such function: (.+)$")
        If m.Success Then Return New SqlError(195, $"'{m.Groups(1).Value}' is not a recognized built-in function name.", 15)
        If msg.Contains("database is locked") OrElse msg.Contains("busy") Then Return New SqlError(1222, "Lock request time out period exceeded.")
        If msg.Contains("CHECK constraint failed") Then Return New SqlError(547, "The statement conflicted with a CHECK constraint: " & msg)
        If fe IsNot Nothing Then Return fe
        Return New SqlError(50000, msg)
    End Function

    ' ---- what the translator asks ----

    ''' <summary>Whether a column of this name holds text (in any table of the catalog).</summary>
    Public Function ColumnClass(name As String) As Translator.Cls
        If Not schemaChecked Then
            schemaChecked = True
            Dim version = CLng(Scalar("PRAGMA schema_version"))
            If version <> schemaVersion Then columnClasses = Nothing
            schemaVersion = version
        End If
        If columnClasses Is Nothing Then
            columnClasses = New Dictionary(Of String, Translator.Cls)(StringComparer.OrdinalIgnoreCase)
            Using cmd = Command("SELECT p.name, p.type FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%'", Nothing)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim c = Translator.TypeClass(r.GetString(1))
                        Dim old As Translator.Cls
                        If columnClasses.TryGetValue(r.GetString(0), old) AndAlso old <> c Then c = Translator.Cls.Unknown
                        columnClasses(r.GetString(0)) = c
                    End While
                End Using
            End Using
        End If
        Dim found As Translator.Cls
        Return If(columnClasses.TryGetValue(name, found), found, Translator.Cls.Unknown)
    End Function

    Public Function VariableClass(name As String) As Translator.Cls
        Dim typeName As String = Nothing
        If declared.TryGetValue(name, typeName) Then Return Translator.TypeClass(typeName)
        Dim v As Object = Nothing
        If Not vars.TryGetValue(name, v) Then Return Translator.Cls.Unknown
        If TypeOf v Is String Then Return Translator.Cls.Str
        If TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer Then Return Translator.Cls.Num
        Return Translator.Cls.Unknown
    End Function

    Public Sub RefreshDatabases()
        Exec("DELETE FROM temp.sys_databases")
        Dim id = 5
        For Each name In Catalog.Databases()
            Using cmd = Command("INSERT INTO temp.sys_databases (name, database_id) VALUES (@n, @i)", Nothing)
                cmd.Parameters.AddWithValue("@n", name)
                cmd.Parameters.AddWithValue("@i", id)
                cmd.ExecuteNonQuery()
            End Using
            id += 1
        Next
    End Sub

    ' ---- statements ----

    Private Sub NoEffect(toks As List(Of Tok), w As TokenWriter)
        Dim text = String.Join(" ", toks.Take(8).Select(Function(x) x.Text))
        Program.Log($"accepted without effect: {text} ...")
        w.Done(0, 0, 0, doneToken)
    End Sub

    Private Function Word(toks As List(Of Tok), k As Integer) As String
        Return If(k < toks.Count, toks(k).U, "")
    End Function

    Private Sub Simple(toks As List(Of Tok), w As TokenWriter)
        Dim u0 = Word(toks, 0), u1 = Word(toks, 1)
        Select Case u0
            Case "SELECT", "WITH", "INSERT", "DELETE"
                Dml(toks, w)
            Case "UPDATE"
                ' UPDATE STATISTICS is only logged and answered with an empty DONE; SQL Server
                ' would recompute the statistics.
                If u1 = "STATISTICS" Then NoEffect(toks, w) Else Dml(toks, w)
            Case "CREATE"
                Dim kind = If(u1 = "OR", Word(toks, 3), u1)
                Select Case kind
                    Case "TABLE" : CreateTable(toks) : w.Done(0, 0, 0, doneToken)
                    Case "INDEX", "UNIQUE", "CLUSTERED", "NONCLUSTERED" : CreateIndex(toks) : w.Done(0, 0, 0, doneToken)
                    Case "VIEW" : CreateView(toks, w)
                    Case "PROCEDURE", "PROC", "FUNCTION" : CreateRoutine(toks, w)
                    Case "DATABASE"
                        Catalog.Open(toks(2).Text).Dispose()
                        w.Done(0, 0, 0, doneToken)
                    Case Else : NoEffect(toks, w)
                End Select
            Case "ALTER"
                If u1 = "TABLE" Then
                    AlterTable(toks, w)
                ElseIf u1 = "VIEW" Then
                    CreateView(toks, w)
                ElseIf u1 = "PROCEDURE" OrElse u1 = "PROC" OrElse u1 = "FUNCTION" Then
                    CreateRoutine(toks, w)
                Else
                    NoEffect(toks, w)
                End If
            Case "DROP"
                Select Case u1
                    Case "TABLE", "VIEW", "PROCEDURE", "PROC", "FUNCTION" : DropObjects(toks) : w.Done(0, 0, 0, doneToken)
                    Case "INDEX" : DropIndex(toks) : w.Done(0, 0, 0, doneToken)
                    ' DROP DATABASE always fails here with error 3702, whereas SQL Server drops a
                    ' database that no session is using.
                    Case "DATABASE" : Throw New SqlError(3702, "Cannot drop a database on this server.")
                    Case Else : NoEffect(toks, w)
                End Select
            Case "TRUNCATE"
                Dim name = TableName(toks, 2)
                Exec("DELETE FROM " & Translator.Quote(name.Item1))
                Exec("DELETE FROM sqlite_sequence WHERE name = '" & name.Item1.Replace("'", "''") & "' COLLATE NOCASE")
                w.Done(0, 0, 0, doneToken)
            Case "DECLARE"
                If toks.Count > 3 AndAlso toks(1).Kind <> TokKind.Var AndAlso toks(2).IsWord("CURSOR") Then DeclareCursor(toks) Else DeclareVars(toks)
            Case "OPEN", "FETCH", "CLOSE", "DEALLOCATE" : CursorStatement(toks)
            Case "SET" : SetStatement(toks, w)
            Case "USE"
                UseCatalog(toks(1).Text, w)
                w.Info(5701, $"Changed database context to '{CatalogName}'.")
                w.Done(0, 0, 0, doneToken)
            Case "EXEC", "EXECUTE" : ExecProc(toks, w)
            Case "BEGIN" : BeginTransaction(w) : w.Done(0, 0, 0, doneToken)
            Case "COMMIT" : CommitTransaction(w) : w.Done(0, 0, 0, doneToken)
            Case "ROLLBACK" : RollbackTransaction(w) : w.Done(0, 0, 0, doneToken)
            Case "PRINT"
                Dim tr As New Translator(Me)
                w.Info(0, SqlValues.ToText(Scalar("SELECT " & tr.Sql(toks, 1, toks.Count), tr)))
            Case "RAISERROR" : RaiseError(toks, w)
            Case "THROW"
                Dim tr As New Translator(Me)
                Dim args = SplitTop(toks, 1, toks.Count)
                Dim value = Function(r As Integer()) Scalar("SELECT " & tr.Sql(toks, r(0), r(1)), tr)
                ' Only the first two THROW arguments are evaluated. The state argument is ignored,
                ' and the number is not checked against SQL Server's rule that it be at least
                ' 50000.
                Throw New SqlError(CInt(value(args(0))), SqlValues.ToText(value(args(1))))
            Case "RETURN" : Throw New ReturnSignal()
            Case "BREAK", "CONTINUE" : Throw New BreakSignal(u0 = "CONTINUE")
            ' These statements are logged and acknowledged, but nothing changes; SQL Server runs
            ' the consistency checks, writes the checkpoint or changes the permissions.
            Case "DBCC", "CHECKPOINT", "GRANT", "DENY", "REVOKE" : NoEffect(toks, w)
            Case Else
                Throw New SqlError(156, $"Incorrect syntax near the keyword '{toks(0).Text}'.", 15)
        End Select
    End Sub

    Private Shared Function SplitTop(toks As List(Of Tok), start As Integer, [end] As Integer) As List(Of Integer())
        Dim r As New List(Of Integer())
        Dim depth = 0, from = start
        For k = start To [end] - 1
            If toks(k).IsOp("(") Then depth += 1
            If toks(k).IsOp(")") Then depth -= 1
            If depth = 0 AndAlso toks(k).IsOp(",") Then r.Add({from, k}) : from = k + 1
        Next
        If [end] > start Then r.Add({from, [end]})
        Return r
    End Function

    ''' <summary>SELECT / INSERT / UPDATE / DELETE / WITH: translated and run; results sent.</summary>
    Private Sub Dml(toks As List(Of Tok), w As TokenWriter)
        Dim first = toks(0).U
        If first = "WITH" Then
            Dim depth = 0
            For Each tk In toks
                If tk.IsOp("(") Then depth += 1
                If tk.IsOp(")") Then depth -= 1
                If depth = 0 AndAlso tk.IsWord("SELECT", "INSERT", "UPDATE", "DELETE") Then first = tk.U : Exit For
            Next
        End If
        Dim curCmd = If(first = "SELECT", &HC1, If(first = "INSERT", &HC3, If(first = "DELETE", &HC4, &HC5)))
        If fmtOnly AndAlso curCmd <> &HC1 Then Return
        Dim list = SelectList(toks)
        If toks(0).U = "SELECT" AndAlso toks.Count > list + 1 AndAlso toks(list).Kind = TokKind.Var AndAlso toks(list + 1).IsOp("=") Then
            AssignSelect(toks, list, w)
            Return
        End If
        If first = "UPDATE" OrElse first = "DELETE" Then toks = Rewrites.UpdateFrom(toks)
        If toks(0).IsWord("SELECT") Then toks = Rewrites.OrderByNames(toks)
        toks = Rewrites.Pivot(toks, AddressOf ColumnsOf)
        If toks(0).IsWord("INSERT") AndAlso Not toks(1).IsWord("INTO") Then
            toks = New List(Of Tok)(toks)
            toks.Insert(1, New Tok(TokKind.Word, "INTO"))
        End If
        Dim tr As New Translator(Me)
        Dim sql = tr.Sql(toks)
        Try
            Using cmd = Command(sql, tr)
                Using r = cmd.ExecuteReader()
                    If r.FieldCount > 0 Then
                        SendResult(r, w)
                    Else
                        LastRowCount = Math.Max(0, r.RecordsAffected)
                        w.Done(If(nocount, 0, TokenWriter.DoneCount), curCmd, LastRowCount, doneToken)
                    End If
                End Using
            End Using
        Catch ex As SqliteException
            Throw MapError(ex)
        Catch ex As FormatException
            Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        End Try
    End Sub

    ''' <summary>The column names of a FROM source (a table or a parenthesized query with its alias).</summary>
    Private Function ColumnsOf(source As List(Of Tok)) As List(Of String)
        Dim tr As New Translator(Me)
        Try
            Using cmd = Command("SELECT * FROM " & tr.Sql(source) & " LIMIT 0", tr), r = cmd.ExecuteReader()
                Return Enumerable.Range(0, r.FieldCount).Select(Function(k) r.GetName(k)).ToList()
            End Using
        Catch ex As SqliteException
            Throw MapError(ex)
        End Try
    End Function

    Private Shared ReadOnly PlainName As New Regex("^[\p{L}_#@$][\p{L}\p{N}_#@$ \-]*$")

    Private Sub SendResult(r As SqliteDataReader, w As TokenWriter)
        Dim n = r.FieldCount
        Dim rows As New List(Of Object())
        If Not fmtOnly Then
            While r.Read()
                Dim row(n - 1) As Object
                For k = 0 To n - 1
                    row(k) = r.GetValue(k)
                Next
                rows.Add(row)
            End While
        End If
        Dim cols As New List(Of ResultColumn)
        For k = 0 To n - 1
            Dim name = r.GetName(k)
            cols.Add(ColumnOf(If(PlainName.IsMatch(name), name, ""), r.GetDataTypeName(k), rows, k))
        Next
        w.ResultSet(cols, rows)
        LastRowCount = rows.Count
        w.Done(If(nocount, 0, TokenWriter.DoneCount), &HC1, rows.Count, doneToken)
    End Sub

    ''' <summary>COLMETADATA type from the declared column type, else from the values.</summary>
    Private Shared Function ColumnOf(name As String, decl As String, rows As List(Of Object()), k As Integer) As ResultColumn
        Dim c As New ResultColumn With {.Name = name}
        Dim values = rows.Select(Function(row) row(k)).Where(Function(v) Not SqlValues.IsNull(v)).ToList()
        Dim b = Translator.BaseType(If(decl, ""))
        Dim a = SqlValues.TypeArgs(If(decl, ""))
        Select Case b
            Case "int", "integer", "mediumint"
                c.Type = &H26 : c.Size = If(values.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), 4, 8)
            Case "bigint" : c.Type = &H26 : c.Size = 8
            Case "smallint" : c.Type = &H26 : c.Size = 2
            Case "tinyint" : c.Type = &H26 : c.Size = 1
            Case "bit" : c.Type = &H68 : c.Size = 1
            Case "decimal", "numeric"
                c.Type = &H6A : c.Precision = CByte(If(a.Length > 0, a(0), 18)) : c.Scale = CByte(If(a.Length > 1, a(1), 0))
            ' money and smallmoney go out as DECIMALN with scale 4, where SQL Server sends them as
            ' MONEYN.
            Case "money" : c.Type = &H6A : c.Precision = 19 : c.Scale = 4
            Case "smallmoney" : c.Type = &H6A : c.Precision = 10 : c.Scale = 4
            ' A real column goes out as an 8-byte FLTN, where SQL Server sends real as a 4-byte
            ' float.
            Case "float", "real", "double" : c.Type = &H6D : c.Size = 8
            ' date, smalldatetime, datetime2 and datetimeoffset all go out as 8-byte DATETIMN. SQL
            ' Server, from TDS 7.3 on, sends date, datetime2 and datetimeoffset as types of their
            ' own and smalldatetime in 4 bytes.
            Case "datetime", "date", "smalldatetime", "datetime2", "datetimeoffset" : c.Type = &H6F : c.Size = 8
            ' uniqueidentifier, xml and time go out as NVARCHAR text here, where SQL Server sends
            ' its GUID, XML and TIME types.
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "uniqueidentifier", "xml", "time"
                c.Type = &HE7 : c.Size = If(a.Length > 0 AndAlso a(0) > 0 AndAlso a(0) <= 4000, a(0), 4000)
                If a.Length > 0 AndAlso a(0) < 0 OrElse b = "text" OrElse b = "ntext" OrElse b = "xml" Then c.Plp = True
            Case "varbinary", "binary", "image", "blob", "timestamp", "rowversion"
                c.Type = &HA5 : c.Size = If(a.Length > 0 AndAlso a(0) > 0, a(0), 8000)
                If a.Length > 0 AndAlso a(0) < 0 OrElse b = "image" Then c.Plp = True
            Case Else
                If values.Count = 0 Then
                    c.Type = &H26 : c.Size = 4
                ElseIf values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                    c.Type = &H26 : c.Size = If(values.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), 4, 8)
                ElseIf values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer) Then
                    c.Type = &H6D : c.Size = 8
                ElseIf values.All(Function(v) TypeOf v Is Decimal) Then
                    c.Type = &H6A : c.Precision = 38 : c.Scale = CByte(Math.Min(10, values.Max(Function(v) (Decimal.GetBits(CDec(v))(3) >> 16) And &HFF)))
                ElseIf values.All(Function(v) TypeOf v Is Boolean) Then
                    c.Type = &H68 : c.Size = 1
                ElseIf values.All(Function(v) TypeOf v Is Date OrElse SqlValues.IsStoredDate(v)) Then
                    c.Type = &H6F : c.Size = 8
                ElseIf values.All(Function(v) TypeOf v Is Byte()) Then
                    c.Type = &HA5 : c.Size = 8000
                Else
                    c.Type = &HE7 : c.Size = 4000
                End If
        End Select
        If c.Type = &HE7 AndAlso Not c.Plp Then
            Dim longest = If(values.Count = 0, 0, values.Max(Function(v) SqlValues.ToText(v).Length))
            If longest > 4000 Then c.Plp = True Else c.Size = Math.Max(c.Size, Math.Max(1, longest))
        End If
        If c.Type = &HA5 AndAlso Not c.Plp Then
            Dim longest = If(values.Count = 0, 0, values.Max(Function(v) SqlValues.ToBytes(v).Length))
            If longest > 8000 Then c.Plp = True Else c.Size = Math.Max(c.Size, Math.Max(1, longest))
        End If
        Return c
    End Function

    ''' <summary>Where the select list begins: after SELECT and a TOP n / TOP (n).</summary>
    Private Shared Function SelectList(toks As List(Of Tok)) As Integer
        If toks.Count < 3 OrElse Not toks(1).IsWord("TOP") Then Return 1
        Return If(toks(2).IsOp("("), Close(toks, 2) + 1, 3)
    End Function

    ''' <summary>SELECT [TOP n] @a = expr, @b = expr [FROM ...]: the last row's values go to the variables.</summary>
    Private Sub AssignSelect(toks As List(Of Tok), list As Integer, w As TokenWriter)
        Dim fromAt = toks.Count, depth = 0
        For k = list To toks.Count - 1
            If toks(k).IsOp("(") Then depth += 1
            If toks(k).IsOp(")") Then depth -= 1
            If depth = 0 AndAlso toks(k).IsWord("FROM") Then fromAt = k : Exit For
        Next
        Dim names As New List(Of String)
        Dim rewritten = toks.Take(list).ToList()
        For Each item In SplitTop(toks, list, fromAt)
            If toks(item(0)).Kind <> TokKind.Var OrElse Not toks(item(0) + 1).IsOp("=") Then
                Throw New SqlError(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.")
            End If
            names.Add(toks(item(0)).Text.ToLowerInvariant())
            If rewritten.Count > list Then rewritten.Add(New Tok(TokKind.Op, ","))
            rewritten.AddRange(toks.Skip(item(0) + 2).Take(item(1) - item(0) - 2))
        Next
        rewritten.AddRange(toks.Skip(fromAt))
        Dim tr As New Translator(Me)
        Dim sql = tr.Sql(rewritten)
        Dim count = 0
        Try
            Using cmd = Command(sql, tr)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        For k = 0 To names.Count - 1
                            Assign(names(k), r.GetValue(k))
                        Next
                        count += 1
                    End While
                End Using
            End Using
        Catch ex As SqliteException
            Throw MapError(ex)
        End Try
        LastRowCount = count
        w.Done(If(nocount, 0, TokenWriter.DoneCount), &HC1, count, doneToken)
    End Sub

    Private Sub Assign(name As String, value As Object)
        If Not vars.ContainsKey(name) Then Throw New SqlError(137, $"Must declare the scalar variable ""{name}"".")
        If TypeOf value Is Date Then value = SqlValues.Format(CDate(value))
        If TypeOf value Is Decimal Then value = CDbl(value)
        If TypeOf value Is Integer Then value = CLng(value)
        If TypeOf value Is Boolean Then value = If(CBool(value), 1L, 0L)
        Dim typeName As String = Nothing
        If declared.TryGetValue(name, typeName) Then value = SqlValues.ConvertTo(typeName, value, 0, False)
        vars(name) = value
    End Sub

    Private Sub DeclareVars(toks As List(Of Tok))
        For Each item In SplitTop(toks, 1, toks.Count)
            Dim name = toks(item(0)).Text.ToLowerInvariant()
            If toks(item(0)).Kind <> TokKind.Var Then Throw New SqlError(102, $"Incorrect syntax near '{toks(item(0)).Text}'.", 15)
            Dim k = item(0) + 1
            If k < item(1) AndAlso toks(k).IsWord("AS") Then k += 1
            If k < item(1) AndAlso toks(k).IsWord("TABLE") Then DeclareTable(name, toks, k + 1) : Continue For
            ' SQL Server accepts a cursor variable declared this way; here it raises error 50000
            ' instead.
            If k < item(1) AndAlso toks(k).IsWord("CURSOR") Then Throw New SqlError(50000, "DECLARE CURSOR variables are not supported by this server.")
            Dim eq = k
            While eq < item(1) AndAlso Not toks(eq).IsOp("=") : eq += 1 : End While
            Dim tr As New Translator(Me)
            ' A DECLARE run again (in a loop) keeps the value, as a server declares once per batch.
            If Not declared.ContainsKey(name) Then vars(name) = DBNull.Value
            declared(name) = tr.TypeTextOf(toks, k, eq)
            If eq < item(1) Then
                Dim tr2 As New Translator(Me)
                Assign(name, Scalar("SELECT " & tr2.Sql(toks, eq + 1, item(1)), tr2))
            End If
        Next
    End Sub

    Private Sub SetStatement(toks As List(Of Tok), w As TokenWriter)
        If toks.Count > 2 AndAlso toks(1).Kind = TokKind.Var Then
            Dim name = toks(1).Text.ToLowerInvariant()
            Dim op = toks(2).Text
            Dim expr = toks.Skip(3).ToList()
            If op.Length = 2 AndAlso op.EndsWith("=") Then
                expr.Insert(0, New Tok(TokKind.Op, "("))
                expr.Insert(0, New Tok(TokKind.Op, op.Substring(0, 1)))
                expr.Insert(0, toks(1))
                expr.Add(New Tok(TokKind.Op, ")"))
            ElseIf op <> "=" Then
                Throw New SqlError(102, $"Incorrect syntax near '{op}'.", 15)
            End If
            Dim tr As New Translator(Me)
            Assign(name, Scalar("SELECT " & tr.Sql(expr), tr))
            Return
        End If
        Dim opt = Word(toks, 1)
        Dim isOn = toks.Count > 0 AndAlso toks.Last().IsWord("ON")
        Select Case opt
            Case "NOCOUNT" : nocount = isOn
            Case "FMTONLY" : fmtOnly = isOn
        End Select
        ' The other SET options (ANSI_NULLS, QUOTED_IDENTIFIER, IDENTITY_INSERT, TRANSACTION ISOLATION LEVEL,
        ' DATEFORMAT, XACT_ABORT, TEXTSIZE, NO_BROWSETABLE ...) change nothing in SQLite.
    End Sub

    Private Sub RaiseError(toks As List(Of Tok), w As TokenWriter)
        Dim open = 1
        Dim close = toks.Count - 1
        If Not toks(open).IsOp("(") Then Throw New SqlError(102, "Incorrect syntax near 'RAISERROR'.", 15)
        While close > open AndAlso Not toks(close).IsOp(")") : close -= 1 : End While
        Dim tr As New Translator(Me)
        Dim args = SplitTop(toks, open + 1, close).Select(Function(r) Scalar("SELECT " & tr.Sql(toks, r(0), r(1)), tr)).ToList()
        Dim msg = SqlValues.ToText(args(0))
        For Each extra In args.Skip(3)
            ' The flags, width and precision of each placeholder are matched but then dropped, and
            ' the value goes in as SqlValues.ToText renders it, whatever the conversion letter.
            ' SQL Server's RAISERROR pads the value to the width and writes x and X in
            ' hexadecimal.
            Dim m = Regex.Match(msg, "%[-+ 0#]*\d*(?:\.\d+)?[dsiuxXo]")
            If m.Success Then msg = msg.Substring(0, m.Index) & SqlValues.ToText(extra) & msg.Substring(m.Index + m.Length)
        Next
        Dim severity = CInt(Convert.ToInt64(args(1)))
        If severity >= 11 Then Throw New SqlError(50000, msg, severity)
        w.Info(50000, msg)
    End Sub

    ''' <summary>EXEC sp_executesql / EXEC (@sql); index maintenance procedures are accepted without effect.</summary>
    Private Sub ExecProc(toks As List(Of Tok), w As TokenWriter)
        Dim tr As New Translator(Me)
        If toks(1).IsOp("(") Then
            RunNested(SqlValues.ToText(Scalar("SELECT " & tr.Sql(toks, 1, toks.Count), tr)), New Dictionary(Of String, Object), w)
            Return
        End If
        Dim k = 1
        Dim parts As New List(Of String)
        While k < toks.Count AndAlso (toks(k).Kind = TokKind.Word OrElse toks(k).Kind = TokKind.Name OrElse toks(k).IsOp("."))
            If Not toks(k).IsOp(".") Then parts.Add(toks(k).Text)
            k += 1
        End While
        Dim proc = If(parts.Count = 0, "", parts.Last().ToLowerInvariant())
        Select Case proc
            Case "sp_executesql"
                Dim args = SplitTop(toks, k, toks.Count)
                Dim value = Function(r As Integer()) Scalar("SELECT " & tr.Sql(toks, r(0), r(1)), tr)
                Dim text = SqlValues.ToText(value(args(0)))
                Dim names As New List(Of String)
                If args.Count > 1 Then
                    names = SqlText.Tokenize(SqlValues.ToText(value(args(1)))).Where(Function(x) x.Kind = TokKind.Var).Select(Function(x) x.Text.ToLowerInvariant()).ToList()
                End If
                Dim nested As New Dictionary(Of String, Object)
                For a = 2 To args.Count - 1
                    Dim r = args(a)
                    If toks(r(0)).Kind = TokKind.Var AndAlso r(1) > r(0) + 1 AndAlso toks(r(0) + 1).IsOp("=") Then
                        nested(toks(r(0)).Text.ToLowerInvariant()) = value({r(0) + 2, r(1)})
                    ElseIf a - 2 < names.Count Then
                        nested(names(a - 2)) = value(r)
                    End If
                Next
                RunNested(text, nested, w)
            ' Each procedure listed here returns an empty DONE and changes nothing. SQL Server
            ' would update statistics, run the command for each table or database, mark the object
            ' for recompilation, refresh the view's metadata or set the trigger order.
            Case "sp_updatestats", "sp_msforeachtable", "sp_msforeachdb", "sp_recompile", "sp_refreshview", "sp_settriggerorder"
                NoEffect(toks, w)
            Case Else
                ' A stored procedure created in the catalog is found, but its body is never run:
                ' EXEC raises error 50000 where SQL Server would execute it.
                If Not SqlValues.IsNull(Scalar($"SELECT name FROM {Catalog.Routines} WHERE type = 'P' AND name = {Translator.Literal(parts.Last())}")) Then
                    Throw New SqlError(50000, $"Running the stored procedure '{parts.Last()}' is not supported by this server.")
                End If
                Throw New SqlError(2812, $"Could not find stored procedure '{String.Join(".", parts)}'.")
        End Select
    End Sub

    ''' <summary>Makes name the current catalog and tells the client.</summary>
    Private Sub UseCatalog(name As String, w As TokenWriter)
        Dim old = CatalogName
        If Not String.Equals(old, name, StringComparison.OrdinalIgnoreCase) Then Open(name)
        w.EnvChange(1, CatalogName, old)
    End Sub

    ''' <summary>Runs dynamic SQL in a scope of its own: its variables and table variables, and a USE that lasts until it ends.</summary>
    Private Sub RunNested(sql As String, nestedVars As Dictionary(Of String, Object), w As TokenWriter)
        Dim saveVars = vars, saveDeclared = declared, saveTables = tableVars, saveCatalog = CatalogName
        vars = nestedVars
        declared = New Dictionary(Of String, String)
        tableVars = New Dictionary(Of String, String)
        Try
            RunList(SqlText.Parse(sql), w)
        Catch ex As ReturnSignal
        Finally
            DropTableVariables()
            vars = saveVars
            declared = saveDeclared
            tableVars = saveTables
            If Not String.Equals(CatalogName, saveCatalog, StringComparison.OrdinalIgnoreCase) Then UseCatalog(saveCatalog, w)
        End Try
    End Sub

    ' ---- transactions ----

    Public Sub BeginTransaction(w As TokenWriter)
        TranCount += 1
        If TranCount > 1 Then Return
        Exec("BEGIN")
        tranId = Interlocked.Increment(tranIds)
        w.EnvChangeBytes(8, BitConverter.GetBytes(tranId), New Byte() {})
    End Sub

    Public Sub CommitTransaction(w As TokenWriter)
        If TranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount -= 1
        If TranCount > 0 Then Return
        Exec("COMMIT")
        w.EnvChangeBytes(9, New Byte() {}, BitConverter.GetBytes(tranId))
    End Sub

    Public Sub RollbackTransaction(w As TokenWriter)
        If TranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount = 0
        Exec("ROLLBACK")
        w.EnvChangeBytes(10, New Byte() {}, BitConverter.GetBytes(tranId))
    End Sub

End Class
