' Stands in for Microsoft SQL Server: rewrites T-SQL expressions and statements into SQLite SQL
' ([names], dbo. prefixes, N'' literals, TOP n, string +, built-in functions, @@ values, catalog views).
Imports System.Globalization

''' <summary>
''' Turns tokenised T-SQL into SQLite text. Sql points the shared token list t at the caller's
''' tokens for the duration of one call. Expr walks a range of those tokens, dropping dbo and
''' catalog prefixes and table hints and mapping @@ values, catalog views and functions through
''' GlobalVariable and FunctionCall. It recurses into parentheses and CASE, and tracks each
''' operand's Cls so that a + between string operands becomes ||, leaving the final class in
''' LastOperandClass.
''' </summary>
Public Class Translator

    ''' <summary>Operand class used to decide whether + concatenates.</summary>
    Public Enum Cls
        Unknown
        Str
        Num
    End Enum

    Private ReadOnly s As Session
    Private t As List(Of Tok)
    ''' <summary>Variables the translated text refers to (lower case, with @).</summary>
    Public ReadOnly UsedVars As New HashSet(Of String)
    Private lastClass As Cls

    Public Const NowExpr As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"

    ''' <summary>
    ''' Hints in this set are dropped from the output, so they change nothing about locking or index
    ''' choice here, unlike SQL Server, which honours them.
    ''' </summary>
    Private Shared ReadOnly Hints As New HashSet(Of String) From {"NOLOCK", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "PAGLOCK", "XLOCK", "READUNCOMMITTED", "READCOMMITTED", "NOWAIT", "SERIALIZABLE", "INDEX", "FORCESEEK"}
    Private Shared ReadOnly Keywords As New HashSet(Of String) From {"SELECT", "FROM", "WHERE", "AND", "OR", "ON", "AS", "THEN", "ELSE", "WHEN", "CASE", "END", "SET", "VALUES", "BY", "IN", "IS", "NOT", "LIKE", "BETWEEN", "DISTINCT", "JOIN", "INNER", "OUTER", "CROSS", "UNION", "ALL", "ORDER", "GROUP", "HAVING", "INTO", "UPDATE", "DELETE", "INSERT", "NULL", "EXISTS", "ASC", "DESC", "TOP", "WITH", "ESCAPE"}
    Private Shared ReadOnly StrFuncs As New HashSet(Of String) From {"LTRIM", "RTRIM", "TRIM", "UPPER", "LOWER", "REPLACE", "SUBSTRING", "LEFT", "RIGHT", "REVERSE", "SPACE", "REPLICATE", "CHAR", "NCHAR", "CONCAT", "FORMAT", "DATENAME", "QUOTENAME", "NEWID"}
    Private Shared ReadOnly NumFuncs As New HashSet(Of String) From {"COUNT", "LEN", "DATALENGTH", "CHARINDEX", "DATEDIFF", "DATEPART", "YEAR", "MONTH", "DAY", "ABS", "ROUND", "CEILING", "FLOOR", "ISNUMERIC", "ISDATE", "ROW_NUMBER", "RANK", "SCOPE_IDENTITY", "ASCII"}
    Private Shared ReadOnly Renamed As New Dictionary(Of String, String) From {
        {"ISNULL", "ifnull"}, {"LEN", "T_LEN"}, {"DATALENGTH", "T_DATALENGTH"}, {"LEFT", "T_LEFT"}, {"RIGHT", "T_RIGHT"},
        {"SUBSTRING", "substr"}, {"CHARINDEX", "T_CHARINDEX"}, {"REVERSE", "T_REVERSE"}, {"SPACE", "T_SPACE"},
        {"REPLICATE", "T_REPLICATE"}, {"CONCAT", "T_CONCAT"}, {"FORMAT", "T_FORMAT"}, {"NEWID", "T_NEWID"},
        {"ISNUMERIC", "T_ISNUMERIC"}, {"ISDATE", "T_ISDATE"}, {"CEILING", "T_CEILING"}, {"FLOOR", "T_FLOOR"},
        {"ROUND", "T_ROUND"}, {"EOMONTH", "T_EOMONTH"}, {"SCOPE_IDENTITY", "last_insert_rowid"}, {"SQUARE", "T_SQUARE"},
        {"ASCII", "unicode"}, {"QUOTENAME", "T_QUOTENAME"}}

    Public Sub New(session As Session)
        s = session
        s.schemaChecked = False
    End Sub

    ''' <summary>Translates a whole token list.</summary>
    Public Function Sql(tokens As List(Of Tok)) As String
        Return Sql(tokens, 0, tokens.Count)
    End Function

    Public Function Sql(tokens As List(Of Tok), start As Integer, [end] As Integer) As String
        Dim save = t
        t = tokens
        Try
            Return Expr(start, [end])
        Finally
            t = save
        End Try
    End Function

    ''' <summary>Class of the last operand translated by Sql (for variables and CONVERT).</summary>
    Public ReadOnly Property LastOperandClass As Cls
        Get
            Return lastClass
        End Get
    End Property

    ''' <summary>The END that closes the CASE at index k, or -1 when it is not within [k, end).</summary>
    Private Function MatchCase(k As Integer, [end] As Integer) As Integer
        Return Closing(k, [end], Function(x) x.IsWord("CASE"), Function(x) x.IsWord("END"))
    End Function

    Private Function MatchParen(open As Integer, [end] As Integer) As Integer
        Dim close = Closing(open, [end], Function(x) x.IsOp("("), Function(x) x.IsOp(")"))
        If close < 0 Then Throw New SqlError(102, "Incorrect syntax: missing ')'.")
        Return close
    End Function

    ''' <summary>The token that closes the one opened at index k, or -1 when it is not within [k, end).</summary>
    Private Function Closing(k As Integer, [end] As Integer, opens As Func(Of Tok, Boolean), closes As Func(Of Tok, Boolean)) As Integer
        Dim depth = 0
        For j = k To [end] - 1
            If opens(t(j)) Then depth += 1
            If closes(t(j)) Then
                depth -= 1
                If depth = 0 Then Return j
            End If
        Next
        Return -1
    End Function

    ''' <summary>Top-level comma-separated ranges within [start, end).</summary>
    Public Function SplitArgs(start As Integer, [end] As Integer) As List(Of Integer())
        Dim r As New List(Of Integer())
        Dim depth = 0, from = start
        For k = start To [end] - 1
            If t(k).IsOp("(") Then depth += 1
            If t(k).IsOp(")") Then depth -= 1
            If depth = 0 AndAlso t(k).IsOp(",") Then r.Add({from, k}) : from = k + 1
        Next
        If [end] > start Then r.Add({from, [end]})
        Return r
    End Function

    Public Shared Function Quote(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Public Shared Function Literal(v As String) As String
        Return "'" & v.Replace("'", "''") & "'"
    End Function

    Private Shared Function IsNamePart(tk As Tok) As Boolean
        Return tk.Kind = TokKind.Word OrElse tk.Kind = TokKind.Name
    End Function

    Private Function IsDbo(k As Integer) As Boolean
        Return k < t.Count AndAlso IsNamePart(t(k)) AndAlso t(k).U = "DBO"
    End Function

    Private Function Dot(k As Integer, [end] As Integer) As Boolean
        Return k < [end] AndAlso t(k).IsOp(".")
    End Function

    ''' <summary>Translates tokens [start, end) into SQLite text.</summary>
    Private Function Expr(start As Integer, [end] As Integer) As String
        Dim out As New List(Of String)
        Dim limit As String = Nothing
        Dim cur = Cls.Unknown, pendingPlus = -1, leftClass = Cls.Unknown
        Dim operandBefore = False
        Dim i = start
        ' Adds one operand and settles a pending '+' between it and what came before.
        Dim operand = Sub(text As String, c As Cls)
                          out.Add(text)
                          If pendingPlus >= 0 Then
                              If (leftClass = Cls.Str OrElse c = Cls.Str) AndAlso leftClass <> Cls.Num AndAlso c <> Cls.Num Then
                                  out(pendingPlus) = "||" : cur = Cls.Str
                              Else
                                  cur = If(leftClass = Cls.Num AndAlso c = Cls.Num, Cls.Num, Cls.Unknown)
                              End If
                              pendingPlus = -1
                          Else
                              cur = c
                          End If
                          operandBefore = True
                      End Sub
        While i < [end]
            Dim tk = t(i)
            Select Case tk.Kind
                Case TokKind.Word, TokKind.Name
                    Dim u = tk.U
                    ' dbo. / catalog.dbo. / catalog.. prefixes
                    If Dot(i + 1, [end]) Then
                        If u = "DBO" Then i += 2 : Continue While
                        If i + 2 < [end] AndAlso t(i + 2).IsOp(".") Then i += 3 : Continue While
                        If IsDbo(i + 2) AndAlso Dot(i + 3, [end]) Then i += 4 : Continue While
                        If (u = "INFORMATION_SCHEMA" OrElse u = "SYS") AndAlso i + 2 < [end] Then
                            operand(u.ToLowerInvariant() & "_" & t(i + 2).Text.ToLowerInvariant(), Cls.Unknown)
                            If u = "SYS" AndAlso t(i + 2).U = "DATABASES" Then s.RefreshDatabases()
                            ' table-valued functions such as sys.dm_db_index_physical_stats(...) are views here
                            If i + 3 < [end] AndAlso t(i + 3).IsOp("(") Then i = MatchParen(i + 3, [end]) + 1 Else i += 3
                            Continue While
                        End If
                        out.Add(If(tk.Kind = TokKind.Name, Quote(tk.Text), tk.Text)) : out.Add(".")
                        i += 2 : Continue While
                    End If
                    If i + 3 < [end] AndAlso t(i + 1).IsOp("(") AndAlso Hints.Contains(t(i + 2).U) AndAlso t(i + 3).IsOp(")") Then
                        operand(If(tk.Kind = TokKind.Name, Quote(tk.Text), tk.Text), Cls.Unknown)
                        i += 4 : Continue While
                    End If
                    If tk.Kind = TokKind.Word AndAlso i + 1 < [end] AndAlso t(i + 1).IsOp("(") Then
                        Dim close = MatchParen(i + 1, [end])
                        Dim c As Cls
                        Dim text = FunctionCall(u, tk.Text, i + 2, close, c)
                        If text Is Nothing Then
                            ' a hint list after WITH
                            i = close + 1 : Continue While
                        End If
                        If Keywords.Contains(u) Then
                            out.Add(text) : cur = Cls.Unknown : pendingPlus = -1 : operandBefore = False
                        Else
                            operand(text, c)
                        End If
                        i = close + 1 : Continue While
                    End If
                    If tk.Kind = TokKind.Word Then
                        If u = "TOP" AndAlso out.Count > 0 AndAlso {"SELECT", "DISTINCT", "ALL"}.Contains(out.Last().ToUpperInvariant()) Then
                            If i + 1 < [end] AndAlso t(i + 1).IsOp("(") Then
                                Dim close = MatchParen(i + 1, [end])
                                limit = Expr(i + 2, close)
                                i = close + 1
                            Else
                                limit = Expr(i + 1, i + 2)
                                i += 2
                            End If
                            ' SQL Server accepts TOP ... PERCENT, but here it is refused with
                            ' error 102.
                            If i < [end] AndAlso t(i).IsWord("PERCENT") Then Throw New SqlError(102, "TOP ... PERCENT is not supported by this server.")
                            Continue While
                        End If
                        If u = "CURRENT_TIMESTAMP" Then operand(NowExpr, Cls.Num) : i += 1 : Continue While
                        If u = "SYSOBJECTS" Then operand("sysobjects_v", Cls.Unknown) : i += 1 : Continue While
                        ' CASE ... END is one operand, of the class of its last result (so + beside it can concatenate).
                        Dim caseEnd = If(u = "CASE", MatchCase(i, [end]), -1)
                        If caseEnd > 0 Then
                            Dim inner = Expr(i + 1, caseEnd)
                            operand("CASE " & inner & " END", lastClass)
                            i = caseEnd + 1 : Continue While
                        End If
                        If Keywords.Contains(u) Then
                            out.Add(tk.Text) : cur = Cls.Unknown : pendingPlus = -1 : operandBefore = False
                            i += 1 : Continue While
                        End If
                        operand(If(tk.Text.StartsWith("#"), Quote(tk.Text), tk.Text), s.ColumnClass(tk.Text))
                    Else
                        operand(Quote(tk.Text), s.ColumnClass(tk.Text))
                    End If
                Case TokKind.Str
                    operand(Literal(tk.Text), Cls.Str)
                Case TokKind.Num
                    If tk.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                        operand("X'" & tk.Text.Substring(2) & If(tk.Text.Length Mod 2 = 1, "0", "") & "'", Cls.Unknown)
                    Else
                        operand(tk.Text, Cls.Num)
                    End If
                Case TokKind.Var
                    If tk.Text.StartsWith("@@") Then
                        Dim c As Cls
                        operand(GlobalVariable(tk.Text.Substring(2).ToUpperInvariant(), c), c)
                    Else
                        Dim name = tk.Text.ToLowerInvariant()
                        Dim table = s.TableVariable(name)
                        If table IsNot Nothing Then
                            operand(Quote(table), Cls.Unknown)
                        Else
                            UsedVars.Add(name)
                            operand(name, s.VariableClass(name))
                        End If
                    End If
                Case TokKind.Op
                    If tk.Text = "(" Then
                        Dim close = MatchParen(i, [end])
                        ' bare table hint: t (NOLOCK)
                        If close = i + 2 AndAlso Hints.Contains(t(i + 1).U) Then i = close + 1 : Continue While
                        Dim inner = Expr(i + 1, close)
                        operand("(" & inner & ")", lastClass)
                        i = close + 1 : Continue While
                    End If
                    ' A unary + after a binary one (a + + b) changes nothing.
                    If tk.Text = "+" AndAlso Not operandBefore AndAlso pendingPlus >= 0 Then i += 1 : Continue While
                    If tk.Text = "+" AndAlso operandBefore Then
                        leftClass = cur : pendingPlus = out.Count : out.Add("+") : operandBefore = False
                    Else
                        out.Add(If(tk.Text = "!<", ">=", If(tk.Text = "!>", "<=", tk.Text)))
                        If tk.Text <> "." Then cur = Cls.Unknown : pendingPlus = -1 : operandBefore = False
                    End If
            End Select
            i += 1
        End While
        If limit IsNot Nothing Then out.Add("LIMIT " & limit)
        lastClass = cur
        Dim sb As New StringBuilder()
        For k = 0 To out.Count - 1
            If k > 0 AndAlso out(k) <> "." AndAlso out(k - 1) <> "." Then sb.Append(" "c)
            sb.Append(out(k))
        Next
        Return sb.ToString()
    End Function

    Private Function GlobalVariable(name As String, ByRef c As Cls) As String
        c = Cls.Num
        Select Case name
            Case "IDENTITY" : Return "last_insert_rowid()"
            Case "ROWCOUNT" : Return s.LastRowCount.ToString()
            ' @@ERROR is always 0 here, while SQL Server gives the error number of the previous
            ' statement.
            Case "ERROR" : Return "0"
            Case "TRANCOUNT" : Return s.TranCount.ToString()
            Case "SPID" : Return s.Spid.ToString()
            Case "FETCH_STATUS" : Return s.FetchStatus.ToString()
            ' @@DATEFIRST is fixed at 7, whereas SQL Server reports the session's current setting.
            Case "DATEFIRST" : Return "7"
        End Select
        c = Cls.Str
        Select Case name
            Case "VERSION" : Return Literal(Session.VersionText)
            Case "SERVERNAME", "SERVICENAME" : Return Literal(Environment.MachineName)
            Case "LANGUAGE" : Return "'us_english'"
        End Select
        Throw New SqlError(137, $"Must declare the scalar variable ""@@{name}"".")
    End Function

    ''' <summary>One function call name(args) with args at [a, close).</summary>
    Private Function FunctionCall(u As String, written As String, a As Integer, close As Integer, ByRef c As Cls) As String
        c = If(StrFuncs.Contains(u), Cls.Str, If(NumFuncs.Contains(u), Cls.Num, Cls.Unknown))
        Dim args = Function() SplitArgs(a, close).Select(Function(r) Expr(r(0), r(1))).ToList()
        Select Case u
            Case "WITH"
                If a < close AndAlso Hints.Contains(t(a).U) Then Return Nothing
                Return "WITH (" & Expr(a, close) & ")"
            Case "GETDATE", "SYSDATETIME" : c = Cls.Num : Return NowExpr
            Case "GETUTCDATE", "SYSUTCDATETIME" : c = Cls.Num : Return "strftime('%Y-%m-%d %H:%M:%f','now')"
            Case "DATEDIFF", "DATEADD", "DATEPART", "DATENAME"
                Dim r = SplitArgs(a, close)
                Dim rest = r.Skip(1).Select(Function(x) Expr(x(0), x(1)))
                If u = "DATEADD" Then c = Cls.Num
                Return $"T_{u}({Literal(t(r(0)(0)).Text.ToLowerInvariant())}, {String.Join(", ", rest)})"
            Case "YEAR", "MONTH", "DAY"
                Return $"T_DATEPART('{u.ToLowerInvariant()}', {Expr(a, close)})"
            Case "CONVERT", "TRY_CONVERT"
                Dim r = SplitArgs(a, close)
                Dim typeName = TypeText(r(0)(0), r(0)(1))
                c = TypeClass(typeName)
                Dim rest = r.Skip(1).Select(Function(x) Expr(x(0), x(1)))
                Return $"T_{If(u = "CONVERT", "CONVERT", "TRYCONVERT")}({Literal(typeName)}, {String.Join(", ", rest)})"
            Case "CAST", "TRY_CAST"
                Dim asAt = -1, depth = 0
                For k = a To close - 1
                    If t(k).IsOp("(") Then depth += 1
                    If t(k).IsOp(")") Then depth -= 1
                    If depth = 0 AndAlso t(k).IsWord("AS") Then asAt = k
                Next
                If asAt < 0 Then Throw New SqlError(102, $"Incorrect syntax near '{written}'.")
                Dim typeName = TypeText(asAt + 1, close)
                c = TypeClass(typeName)
                Dim converted = $"T_{If(u = "CAST", "CONVERT", "TRYCONVERT")}({Literal(typeName)}, {Expr(a, asAt)})"
                ' An integer result keeps INTEGER affinity, so a compared string parameter is read as a
                ' number, as SQL Server converts nvarchar to int.
                Return If({"int", "integer", "bigint", "smallint", "tinyint"}.Contains(BaseType(typeName)), $"CAST({converted} AS INTEGER)", converted)
            Case "ISNULL", "COALESCE"
                Dim r = SplitArgs(a, close)
                Dim texts As New List(Of String)
                For Each x In r
                    texts.Add(Expr(x(0), x(1)))
                    If c = Cls.Unknown Then c = lastClass
                Next
                Return If(u = "ISNULL", "ifnull", "coalesce") & "(" & String.Join(", ", texts) & ")"
            Case "OBJECT_ID"
                c = Cls.Num
                Return $"(SELECT object_id FROM sys_objects WHERE name = T_OBJNAME({args()(0)}))"
            Case "OBJECTPROPERTY"
                c = Cls.Num
                Dim x = args()
                Return $"T_OBJPROP((SELECT type FROM sys_objects WHERE object_id = ({x(0)})), {x(1)})"
            Case "IDENT_CURRENT"
                c = Cls.Num
                Return $"(SELECT seq FROM sqlite_sequence WHERE name = T_OBJNAME({args()(0)}) COLLATE NOCASE)"
            Case "COL_LENGTH"
                c = Cls.Num
                Dim x = args()
                Return $"(SELECT max_length FROM sys_columns WHERE object_id = (SELECT object_id FROM sys_objects WHERE name = T_OBJNAME({x(0)})) AND name = {x(1)})"
            Case "DB_NAME" : c = Cls.Str : Return Literal(s.CatalogName)
            Case "DB_ID" : c = Cls.Num : Return $"(SELECT database_id FROM sys_databases WHERE name = {Literal(s.CatalogName)})"
            Case "OBJECT_NAME" : c = Cls.Str : Return $"(SELECT name FROM sys_objects WHERE object_id = ({Expr(a, close)}))"
            ' OBJECT_SCHEMA_NAME ignores its argument and always gives 'dbo', and USER_NAME and
            ' CURRENT_USER give 'dbo' whatever the login, whereas SQL Server looks these names up.
            Case "OBJECT_SCHEMA_NAME" : c = Cls.Str : Return "'dbo'"
            Case "HOST_NAME" : c = Cls.Str : Return Literal(s.Host)
            Case "SUSER_SNAME", "SUSER_NAME", "SYSTEM_USER", "ORIGINAL_LOGIN" : c = Cls.Str : Return Literal(s.Login)
            Case "USER_NAME", "CURRENT_USER" : c = Cls.Str : Return "'dbo'"
            Case "SERVERPROPERTY"
                Dim x = SplitArgs(a, close)
                c = Cls.Str
                Return ServerProperty(t(x(0)(0)).Text)
        End Select
        Dim name As String = Nothing
        If Not Renamed.TryGetValue(u, name) Then name = If(written.StartsWith("#"), Quote(written), written)
        If Keywords.Contains(u) OrElse Not (Renamed.ContainsKey(u) OrElse u = "IIF" OrElse u = "NULLIF" OrElse u = "REPLACE") Then
            ' keywords (IN, EXISTS, AS, OVER, VALUES ...) and plain functions: one inner expression
            Return name & "(" & Expr(a, close) & ")"
        End If
        Return name & "(" & String.Join(", ", args()) & ")"
    End Function

    Private Function ServerProperty(prop As String) As String
        Select Case prop.ToUpperInvariant()
            Case "PRODUCTVERSION" : Return Literal(Session.ProductVersion.ToString())
            Case "PRODUCTLEVEL" : Return "'RTM'"
            ' Edition and engine edition are fixed values here, whereas SQL Server reports those
            ' of the installed instance.
            Case "EDITION" : Return "'Developer Edition (64-bit)'"
            Case "ENGINEEDITION" : Return "3"
            Case "PRODUCTMAJORVERSION" : Return Literal(Session.ProductVersion.Major.ToString())
            Case "SERVERNAME", "MACHINENAME" : Return Literal(Environment.MachineName)
            Case "COLLATION" : Return "'SQL_Latin1_General_CP1_CI_AS'"
            Case Else : Return "NULL"
        End Select
    End Function

    Public Function TypeTextOf(tokens As List(Of Tok), start As Integer, [end] As Integer) As String
        Dim save = t
        t = tokens
        Try
            Return TypeText(start, [end])
        Finally
            t = save
        End Try
    End Function

    ''' <summary>A type written as tokens, e.g. varchar(10), decimal(12, 2), nvarchar(max).</summary>
    Public Function TypeText(start As Integer, [end] As Integer) As String
        Dim sb As New StringBuilder()
        For k = start To [end] - 1
            Dim tk = t(k)
            If tk.IsOp(",") Then sb.Append(",") : Continue For
            sb.Append(If(tk.U = "MAX", "-1", tk.Text.ToLowerInvariant()))
        Next
        Return sb.ToString().Replace("doubleprecision", "float")
    End Function

    Public Shared Function TypeClass(typeName As String) As Cls
        Dim b = BaseType(typeName)
        If {"char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "uniqueidentifier", "xml"}.Contains(b) Then Return Cls.Str
        If b = "" Then Return Cls.Unknown
        Return Cls.Num
    End Function

    Public Shared Function BaseType(typeName As String) As String
        Dim b = typeName.Trim().Trim(""""c).ToLowerInvariant()
        Dim p = b.IndexOf("("c)
        If p >= 0 Then b = b.Substring(0, p)
        Return b.Trim()
    End Function

End Class
