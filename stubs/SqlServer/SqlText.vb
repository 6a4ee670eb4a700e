' Stands in for Microsoft SQL Server: T-SQL tokens and statements (batches split on ';' or by keyword,
' IF/ELSE, BEGIN/END, BEGIN TRY/CATCH).

Public Enum TokKind
    Word
    Name
    Str
    Num
    Var
    Op
End Enum

Public Class Tok
    Public Kind As TokKind
    Public Text As String
    Public Sub New(kind As TokKind, text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub
    ''' <summary>Upper-case text of a word or bracketed name, else "".</summary>
    Public ReadOnly Property U As String
        Get
            Return If(Kind = TokKind.Word OrElse Kind = TokKind.Name, Text.ToUpperInvariant(), "")
        End Get
    End Property
    Public Function IsOp(s As String) As Boolean
        Return Kind = TokKind.Op AndAlso Text = s
    End Function
    Public Function IsWord(ParamArray words As String()) As Boolean
        Return Kind = TokKind.Word AndAlso words.Contains(Text.ToUpperInvariant())
    End Function
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

Public Class Stmt
    Public Kind As String            ' SIMPLE, IF, BLOCK, TRY
    Public Tokens As List(Of Tok)    ' the statement, or the IF condition
    Public Body As New List(Of Stmt) ' IF: then; BLOCK/TRY: statements
    Public Other As New List(Of Stmt) ' IF: else; TRY: catch
End Class

Public Module SqlText

    Private ReadOnly StartWords As New HashSet(Of String) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "IF", "ELSE", "BEGIN", "DECLARE", "SET",
        "USE", "TRUNCATE", "EXEC", "EXECUTE", "PRINT", "RETURN", "WITH", "MERGE", "GRANT", "DENY", "REVOKE", "COMMIT",
        "ROLLBACK", "SAVE", "RAISERROR", "THROW", "WHILE", "DBCC", "CHECKPOINT", "BREAK", "CONTINUE", "OPEN", "FETCH", "CLOSE", "DEALLOCATE"}

    Public Function Tokenize(sql As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim i = 0, n = sql.Length
        While i < n
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim depth = 0
                Do
                    If i + 1 < n AndAlso sql(i) = "/"c AndAlso sql(i + 1) = "*"c Then
                        depth += 1 : i += 2
                    ElseIf i + 1 < n AndAlso sql(i) = "*"c AndAlso sql(i + 1) = "/"c Then
                        depth -= 1 : i += 2
                    Else
                        i += 1
                    End If
                Loop While depth > 0 AndAlso i < n
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                r.Add(New Tok(TokKind.Str, Quoted(sql, i, "'"c)))
            ElseIf c = "["c Then
                r.Add(New Tok(TokKind.Name, Quoted(sql, i, "]"c)))
            ElseIf c = """"c Then
                ' Double quotes always give a name here, as with QUOTED_IDENTIFIER ON; SQL Server
                ' reads them as a string literal when QUOTED_IDENTIFIER is OFF, a setting this
                ' stub ignores.
                r.Add(New Tok(TokKind.Name, Quoted(sql, i, """"c)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                Dim s = i
                If c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                Else
                    While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                    If i < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) Then
                        i += 1
                        If i < n AndAlso (sql(i) = "+"c OrElse sql(i) = "-"c) Then i += 1
                        While i < n AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                    End If
                End If
                r.Add(New Tok(TokKind.Num, sql.Substring(s, i - s)))
            ElseIf c = "@"c OrElse Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim s = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".IndexOf(sql(i)) >= 0) : i += 1 : End While
                r.Add(New Tok(If(c = "@"c, TokKind.Var, TokKind.Word), sql.Substring(s, i - s)))
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                If {"<=", ">=", "<>", "!=", "!<", "!>", "||", "+=", "-=", "*=", "/=", "::"}.Contains(two) Then
                    r.Add(New Tok(TokKind.Op, two)) : i += 2
                Else
                    r.Add(New Tok(TokKind.Op, c.ToString())) : i += 1
                End If
            End If
        End While
        Return r
    End Function

    Private Function Quoted(sql As String, ByRef i As Integer, close As Char) As String
        Dim sb As New StringBuilder()
        i += 1
        While i < sql.Length
            If sql(i) = close Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                    sb.Append(close) : i += 2 : Continue While
                End If
                i += 1
                Return sb.ToString()
            End If
            sb.Append(sql(i)) : i += 1
        End While
        Throw New SqlError(105, $"Unclosed quotation mark after the character string '{sb}'.")
    End Function

    Public Function Parse(sql As String) As List(Of Stmt)
        Dim tokens = Tokenize(sql)
        ' An empty IN list, which SQLite takes as matching no row, is a syntax error to SQL Server,
        ' refused before anything in the batch runs.
        For k = 0 To tokens.Count - 3
            If tokens(k).IsWord("IN") AndAlso tokens(k + 1).IsOp("(") AndAlso tokens(k + 2).IsOp(")") Then
                Throw New SqlError(102, "Incorrect syntax near ')'.", 15)
            End If
        Next
        Dim p As New StmtParser(tokens)
        Dim r As New List(Of Stmt)
        Do
            Dim s = p.Statement()
            If s Is Nothing Then Exit Do
            r.Add(s)
        Loop
        Return r
    End Function

    Private Class StmtParser
        Private ReadOnly t As List(Of Tok)
        Private p As Integer

        Public Sub New(tokens As List(Of Tok))
            t = tokens
        End Sub

        Private Function U(k As Integer) As String
            Return If(k < t.Count AndAlso t(k).Kind = TokKind.Word, t(k).U, "")
        End Function

        Private Sub SkipSemicolons()
            While p < t.Count AndAlso t(p).IsOp(";") : p += 1 : End While
        End Sub

        Public Function Statement() As Stmt
            SkipSemicolons()
            If p >= t.Count Then Return Nothing
            Dim w = U(p)
            If w = "END" OrElse w = "ELSE" Then Throw New SqlError(156, $"Incorrect syntax near the keyword '{t(p).Text}'.")
            If w = "IF" Then
                p += 1
                Dim s As New Stmt With {.Kind = "IF", .Tokens = New List(Of Tok)}
                Dim depth = 0
                While p < t.Count
                    If t(p).IsOp("(") Then depth += 1
                    If t(p).IsOp(")") Then depth -= 1
                    If depth = 0 AndAlso t(p).Kind = TokKind.Word AndAlso StartWords.Contains(t(p).U) Then Exit While
                    s.Tokens.Add(t(p)) : p += 1
                End While
                s.Body.Add(Required())
                Dim save = p
                SkipSemicolons()
                If U(p) = "ELSE" Then
                    p += 1
                    s.Other.Add(Required())
                Else
                    p = save
                End If
                Return s
            End If
            If w = "WHILE" Then
                p += 1
                Dim s As New Stmt With {.Kind = "WHILE", .Tokens = New List(Of Tok)}
                Dim depth = 0
                While p < t.Count
                    If t(p).IsOp("(") Then depth += 1
                    If t(p).IsOp(")") Then depth -= 1
                    If depth = 0 AndAlso t(p).Kind = TokKind.Word AndAlso (StartWords.Contains(t(p).U) OrElse t(p).IsWord("BREAK", "CONTINUE")) Then Exit While
                    s.Tokens.Add(t(p)) : p += 1
                End While
                s.Body.Add(Required())
                Return s
            End If
            If w = "BEGIN" AndAlso U(p + 1) = "TRY" Then
                p += 2
                Dim s As New Stmt With {.Kind = "TRY", .Body = UntilEnd("TRY")}
                If U(p) <> "BEGIN" OrElse U(p + 1) <> "CATCH" Then Throw New SqlError(156, "Incorrect syntax: BEGIN CATCH expected after END TRY.")
                p += 2
                s.Other = UntilEnd("CATCH")
                Return s
            End If
            ' BEGIN DIALOG and BEGIN CONVERSATION TIMER fall through to a BEGIN...END block here,
            ' whereas SQL Server parses them as Service Broker statements.
            If w = "BEGIN" AndAlso Not {"TRAN", "TRANSACTION", "DISTRIBUTED"}.Contains(U(p + 1)) Then
                p += 1
                Return New Stmt With {.Kind = "BLOCK", .Body = UntilEnd("")}
            End If
            Return Simple()
        End Function

        Private Function Required() As Stmt
            Dim s = Statement()
            If s Is Nothing Then Throw New SqlError(102, "Incorrect syntax near the end of the batch.")
            Return s
        End Function

        Private Function UntilEnd(suffix As String) As List(Of Stmt)
            Dim r As New List(Of Stmt)
            Do
                SkipSemicolons()
                If p >= t.Count Then Throw New SqlError(102, "Incorrect syntax: END expected.")
                If U(p) = "END" Then
                    p += 1
                    If suffix <> "" AndAlso U(p) = suffix Then p += 1
                    Return r
                End If
                r.Add(Statement())
            Loop
        End Function

        Private Function Simple() As Stmt
            Dim s As New Stmt With {.Kind = "SIMPLE", .Tokens = New List(Of Tok)}
            Dim main = U(p)
            Dim k = p + 1
            If main = "CREATE" OrElse main = "ALTER" Then
                If U(k) = "OR" Then k += 2
                ' The body takes every remaining token of the batch, as in SQL Server, but nothing
                ' checks that this CREATE or ALTER is the first statement of the batch, which SQL
                ' Server requires for these objects.
                If {"PROCEDURE", "PROC", "FUNCTION", "TRIGGER", "VIEW"}.Contains(U(k)) Then
                    s.Tokens.AddRange(t.Skip(p))
                    p = t.Count
                    Return s
                End If
            End If
            s.Tokens.Add(t(p)) : p += 1
            Dim depth = 0, caseDepth = 0
            Dim seenSet = False, seenSelect = False, cteMain = False
            While p < t.Count
                Dim tk = t(p)
                If tk.IsOp("(") Then depth += 1
                If tk.IsOp(")") Then depth -= 1
                If depth = 0 Then
                    ' A statement may end without a semicolon wherever a start word begins the
                    ' next one, but SQL Server requires a semicolon before the WITH of a common
                    ' table expression and before THROW, and this stub does not check for it.
                    If tk.IsOp(";") Then p += 1 : Exit While
                    If tk.Kind = TokKind.Word Then
                        Dim w = tk.U
                        If w = "CASE" Then
                            caseDepth += 1
                        ElseIf w = "END" Then
                            If caseDepth = 0 Then Exit While
                            caseDepth -= 1
                        ElseIf caseDepth = 0 AndAlso StartWords.Contains(w) Then
                            Dim prev = If(s.Tokens.Count > 0, s.Tokens.Last().U, "")
                            Dim goesOn = False
                            If w = "SELECT" AndAlso {"UNION", "ALL", "EXCEPT", "INTERSECT"}.Contains(prev) Then goesOn = True
                            ' WITH starts a statement only as "WITH name AS (" or "WITH name (columns)"; else it is a hint or option
                            If w = "WITH" AndAlso Not (p + 2 < t.Count AndAlso (t(p + 1).Kind = TokKind.Word OrElse t(p + 1).Kind = TokKind.Name) AndAlso (t(p + 2).IsWord("AS") OrElse t(p + 2).IsOp("("))) Then goesOn = True
                            If main = "WITH" AndAlso Not cteMain AndAlso {"SELECT", "INSERT", "UPDATE", "DELETE"}.Contains(w) Then
                                cteMain = True : main = w : goesOn = True
                                If w = "UPDATE" Then seenSet = False
                            End If
                            If main = "INSERT" AndAlso Not seenSelect AndAlso (w = "SELECT" OrElse w = "EXEC" OrElse w = "EXECUTE" OrElse w = "WITH") Then seenSelect = True : goesOn = True
                            If main = "UPDATE" AndAlso w = "SET" AndAlso Not seenSet Then seenSet = True : goesOn = True
                            If main = "ALTER" AndAlso (w = "DROP" OrElse w = "SET" OrElse (w = "ALTER" AndAlso U(p + 1) = "COLUMN")) Then goesOn = True
                            If (main = "DROP" OrElse main = "CREATE") AndAlso w = "IF" AndAlso U(p + 1) = "EXISTS" Then goesOn = True
                            If main = "DECLARE" AndAlso prev = "FOR" Then goesOn = True
                            If Not goesOn Then Exit While
                        End If
                    End If
                End If
                s.Tokens.Add(tk) : p += 1
            End While
            Return s
        End Function
    End Class

End Module
