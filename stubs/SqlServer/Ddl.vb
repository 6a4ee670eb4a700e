' Stands in for Microsoft SQL Server: CREATE TABLE with T-SQL types, IDENTITY, PRIMARY KEY, DEFAULT; CREATE INDEX;
' CREATE VIEW; CREATE/ALTER PROCEDURE and FUNCTION (kept and listed, not run); DROP TABLE/VIEW/PROCEDURE/FUNCTION/INDEX;
' ALTER TABLE ADD / ALTER COLUMN / DROP COLUMN / ADD CONSTRAINT.
' SQLite cannot change a column in place, so ALTER COLUMN and ADD CONSTRAINT ... DEFAULT ... FOR rebuild the
' table (new definition, rows copied, indexes made again); no type change is left undone.

Partial Public Class Session

    Private Shared ReadOnly TextTypes As String() = {"char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "uniqueidentifier"}

    Private Class ColumnSpec
        Public Name As String
        Public Type As String
        Public Identity As Boolean
        Public Seed As Long = 1
        Public NotNull As Boolean
        Public Pk As Boolean
        Public Unique As Boolean
        Public DefaultSql As String
        Public Computed As String
        Public Extra As New List(Of String)

        Public Function ToSql() As String
            Dim q = Translator.Quote(Name)
            If Computed IsNot Nothing Then Return q & " AS (" & Computed & ")"
            ' An IDENTITY column always becomes the table's INTEGER PRIMARY KEY in this stub, and
            ' only its seed is kept, so the increment in IDENTITY(seed, increment) has no effect.
            ' SQL Server steps by the increment and does not make an identity column a key.
            If Identity Then Return q & " INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL"
            Dim sb As New StringBuilder(q & " " & Type)
            If NotNull Then sb.Append(" NOT NULL")
            If DefaultSql IsNot Nothing Then sb.Append(" DEFAULT (" & DefaultSql & ")")
            If TextTypes.Contains(Translator.BaseType(Type)) Then sb.Append(" COLLATE NOCASE")
            If Pk Then sb.Append(" PRIMARY KEY")
            If Unique Then sb.Append(" UNIQUE")
            For Each e In Extra
                sb.Append(" " & e)
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>Last part of a possibly qualified name at k ([db].[dbo].[t], dbo.t, #t); next index after it.</summary>
    Private Shared Function TableName(toks As List(Of Tok), k As Integer) As Tuple(Of String, Integer)
        Dim name = toks(k).Text
        k += 1
        While k + 1 < toks.Count AndAlso toks(k).IsOp(".")
            If toks(k + 1).IsOp(".") Then k += 1 : Continue While
            name = toks(k + 1).Text
            k += 2
        End While
        Return Tuple.Create(name, k)
    End Function

    Friend Shared Function Close(toks As List(Of Tok), open As Integer) As Integer
        Dim depth = 0
        For k = open To toks.Count - 1
            If toks(k).IsOp("(") Then depth += 1
            If toks(k).IsOp(")") Then
                depth -= 1
                If depth = 0 Then Return k
            End If
        Next
        Throw New SqlError(102, "Incorrect syntax: missing ')'.", 15)
    End Function

    Private Shared ReadOnly ConstraintWords As String() = {"NOT", "NULL", "PRIMARY", "UNIQUE", "CONSTRAINT", "CHECK", "REFERENCES", "IDENTITY", "COLLATE", "ROWGUIDCOL", "FOREIGN", "WITH", "SPARSE", "DEFAULT"}

    Private Function ParseColumn(toks As List(Of Tok), a As Integer, b As Integer) As ColumnSpec
        Dim c As New ColumnSpec With {.Name = toks(a).Text}
        Dim tr As New Translator(Me)
        Dim k = a + 1
        If k < b AndAlso toks(k).IsWord("AS") Then
            c.Computed = tr.Sql(toks, k + 1, b)
            Return c
        End If
        Dim typeEnd = k + 1
        If typeEnd < b AndAlso toks(typeEnd).IsWord("PRECISION", "VARYING") Then typeEnd += 1
        If typeEnd < b AndAlso toks(typeEnd).IsOp("(") Then typeEnd = Close(toks, typeEnd) + 1
        c.Type = tr.TypeTextOf(toks, k, typeEnd)
        ' Here sysname becomes nvarchar(128) without NOT NULL. In SQL Server, a sysname column is
        ' NOT NULL unless NULL is written.
        If c.Type = "sysname" Then c.Type = "nvarchar(128)"
        k = typeEnd
        While k < b
            Select Case toks(k).U
                Case "IDENTITY"
                    c.Identity = True
                    k += 1
                    If k < b AndAlso toks(k).IsOp("(") Then
                        Dim e = Close(toks, k)
                        c.Seed = CLng(Val(String.Join("", toks.Skip(k + 1).Take(e - k - 1).TakeWhile(Function(x) Not x.IsOp(",")).Select(Function(x) x.Text))))
                        k = e + 1
                    End If
                Case "NOT"
                    If toks(k + 1).IsWord("NULL") Then c.NotNull = True : k += 2 Else k += 3 ' NOT FOR REPLICATION
                Case "NULL", "ROWGUIDCOL", "SPARSE", "FILESTREAM", "CLUSTERED", "NONCLUSTERED", "ASC", "DESC"
                    k += 1
                ' An explicit COLLATE is skipped together with its name, so every text column
                ' still compares without case in this stub (see ToSql). SQL Server applies the
                ' collation given, including case-sensitive ones.
                Case "CONSTRAINT", "COLLATE"
                    k += 2
                Case "PRIMARY"
                    c.Pk = True : k += 2
                Case "UNIQUE"
                    c.Unique = True : k += 1
                Case "DEFAULT"
                    k += 1
                    If toks(k).IsWord("NULL") Then
                        c.DefaultSql = "NULL" : k += 1
                    Else
                        Dim e = k, depth = 0
                        While e < b
                            If toks(e).IsOp("(") Then depth += 1
                            If toks(e).IsOp(")") Then depth -= 1
                            If depth = 0 AndAlso e > k AndAlso toks(e).Kind = TokKind.Word AndAlso ConstraintWords.Contains(toks(e).U) Then Exit While
                            e += 1
                        End While
                        c.DefaultSql = tr.Sql(toks, k, e)
                        k = e
                    End If
                Case "CHECK"
                    Dim e = Close(toks, k + 1)
                    c.Extra.Add("CHECK " & tr.Sql(toks, k + 1, e + 1))
                    k = e + 1
                Case "REFERENCES"
                    Dim e = k + 1
                    While e < b AndAlso Not (toks(e).Kind = TokKind.Word AndAlso ConstraintWords.Contains(toks(e).U) AndAlso toks(e).U <> "NULL") : e += 1 : End While
                    c.Extra.Add(tr.Sql(toks, k, e))
                    k = e
                Case Else
                    Throw New SqlError(102, $"Incorrect syntax near '{toks(k).Text}'.", 15)
            End Select
        End While
        Return c
    End Function

    ''' <summary>Column names inside (a, b DESC, ...) starting at an opening parenthesis.</summary>
    Private Shared Function ColumnList(toks As List(Of Tok), open As Integer, ByRef closeAt As Integer) As List(Of String)
        closeAt = Close(toks, open)
        Return SplitTop(toks, open + 1, closeAt).Select(Function(r) toks(r(0)).Text).ToList()
    End Function

    Private Sub CreateTable(toks As List(Of Tok))
        Dim tn = TableName(toks, 2)
        Dim name = tn.Item1
        Dim open = tn.Item2
        If open >= toks.Count OrElse Not toks(open).IsOp("(") Then Throw New SqlError(102, $"Incorrect syntax near '{name}'.", 15)
        Dim e = Close(toks, open)
        Dim columns As New List(Of ColumnSpec)
        Dim constraints As New List(Of String)
        Dim pkCols As List(Of String) = Nothing
        Dim indexes As New List(Of String)
        Dim tr As New Translator(Me)
        For Each item In SplitTop(toks, open + 1, e)
            Dim k = item(0)
            Dim first = If(toks(k).Kind = TokKind.Word, toks(k).U, "")
            If Not {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX"}.Contains(first) Then
                columns.Add(ParseColumn(toks, item(0), item(1)))
                Continue For
            End If
            If first = "CONSTRAINT" Then k += 2
            Dim closeAt As Integer
            Select Case toks(k).U
                Case "PRIMARY", "UNIQUE"
                    Dim isPk = toks(k).U = "PRIMARY"
                    k += If(isPk, 2, 1)
                    While toks(k).IsWord("CLUSTERED", "NONCLUSTERED") : k += 1 : End While
                    Dim cols = ColumnList(toks, k, closeAt)
                    If isPk Then pkCols = cols
                    constraints.Add(If(isPk, "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", cols.Select(AddressOf Translator.Quote)) & ")")
                Case "FOREIGN"
                    constraints.Add(tr.Sql(toks, k, item(1)))
                Case "CHECK"
                    constraints.Add(tr.Sql(toks, k, item(1)))
                Case "INDEX"
                    Dim idx = toks(k + 1).Text
                    k += 2
                    While toks(k).IsWord("CLUSTERED", "NONCLUSTERED") : k += 1 : End While
                    Dim cols = ColumnList(toks, k, closeAt)
                    indexes.Add($"CREATE INDEX {Translator.Quote(name & "." & idx)} ON {Translator.Quote(name)} ({String.Join(", ", cols.Select(AddressOf Translator.Quote))})")
            End Select
        Next
        ' SQLite's identity is the INTEGER PRIMARY KEY, so another primary key becomes a unique key.
        Dim identity = columns.FirstOrDefault(Function(c) c.Identity)
        If identity IsNot Nothing Then
            ' When there is an identity column, a primary key on other columns is kept only as a
            ' unique key in this stub. SQL Server keeps it as the table's primary key beside the
            ' identity column.
            For Each c In columns.Where(Function(x) x.Pk AndAlso Not x.Identity)
                c.Pk = False : c.Unique = True
            Next
            If pkCols IsNot Nothing Then
                Dim pkText = constraints.First(Function(x) x.StartsWith("PRIMARY KEY"))
                constraints.Remove(pkText)
                If Not (pkCols.Count = 1 AndAlso String.Equals(pkCols(0), identity.Name, StringComparison.OrdinalIgnoreCase)) Then
                    constraints.Add("UNIQUE" & pkText.Substring("PRIMARY KEY".Length))
                End If
            End If
        End If
        Dim temp = name.StartsWith("#")
        Exec($"CREATE {If(temp, "TEMP ", "")}TABLE {Translator.Quote(name)} ({String.Join(", ", columns.Select(Function(c) c.ToSql()).Concat(constraints))})")
        If identity IsNot Nothing AndAlso identity.Seed <> 1 Then
            Exec($"INSERT INTO sqlite_sequence (name, seq) VALUES ({Translator.Literal(name)}, {identity.Seed - 1})")
        End If
        For Each indexSql In indexes
            Exec(indexSql)
        Next
    End Sub

    Private Sub CreateIndex(toks As List(Of Tok))
        Dim k = 1, unique = False
        While toks(k).IsWord("UNIQUE", "CLUSTERED", "NONCLUSTERED")
            If toks(k).IsWord("UNIQUE") Then unique = True
            k += 1
        End While
        Dim idx = toks(k + 1).Text
        Dim tn = TableName(toks, k + 3)
        Dim closeAt = Close(toks, tn.Item2)
        Dim cols = SplitTop(toks, tn.Item2 + 1, closeAt).Select(Function(r) Translator.Quote(toks(r(0)).Text) & If(r(1) > r(0) + 1, " " & toks(r(0) + 1).Text, "")).ToList()
        Dim where = ""
        Dim w = closeAt + 1
        If w < toks.Count AndAlso toks(w).IsWord("INCLUDE") Then w = Close(toks, w + 1) + 1
        If w < toks.Count AndAlso toks(w).IsWord("WHERE") Then
            Dim e = w + 1
            While e < toks.Count AndAlso Not toks(e).IsWord("WITH", "ON") : e += 1 : End While
            where = " " & New Translator(Me).Sql(toks, w, e)
        End If
        Exec($"CREATE {If(unique, "UNIQUE ", "")}INDEX {Translator.Quote(tn.Item1 & "." & idx)} ON {Translator.Quote(tn.Item1)} ({String.Join(", ", cols)}){where}")
    End Sub

    ''' <summary>CREATE [OR ALTER] VIEW / ALTER VIEW: made in SQLite when its SELECT translates; else accepted without effect.</summary>
    Private Sub CreateView(toks As List(Of Tok), w As TokenWriter)
        Dim k = 1
        Dim replace = toks(0).IsWord("ALTER")
        If toks(k).IsWord("OR") Then replace = True : k += 2
        Dim tn = TableName(toks, k + 1)
        Dim asAt = tn.Item2
        While asAt < toks.Count AndAlso Not toks(asAt).IsWord("AS") : asAt += 1 : End While
        Try
            Dim tr As New Translator(Me)
            Dim body = tr.Sql(toks, asAt + 1, toks.Count)
            If replace Then Exec("DROP VIEW IF EXISTS " & Translator.Quote(tn.Item1))
            Exec($"CREATE VIEW {Translator.Quote(tn.Item1)} {tr.Sql(toks, tn.Item2, asAt)} AS {body}")
            w.Done(0, 0, 0, doneToken)
        Catch ex As SqlError When ex.Number <> 2714
            NoEffect(toks, w)
        End Try
    End Sub

    ''' <summary>
    ''' CREATE [OR ALTER] / ALTER PROCEDURE or FUNCTION: the routine is kept under its name and type
    ''' (P; FN scalar, IF inline table, TF table function), as sys.objects and INFORMATION_SCHEMA.ROUTINES list it.
    ''' </summary>
    Private Sub CreateRoutine(toks As List(Of Tok), w As TokenWriter)
        Dim k = 1
        Dim alter = toks(0).IsWord("ALTER"), replace = False
        If toks(k).IsWord("OR") Then replace = True : k += 2
        Dim type = "P"
        Dim tn = TableName(toks, k + 1)
        If toks(k).IsWord("FUNCTION") Then
            Dim r = toks.FindIndex(tn.Item2, Function(x) x.IsWord("RETURNS"))
            type = If(r < 0 OrElse r + 2 >= toks.Count, "FN", If(toks(r + 1).IsWord("TABLE"), "IF", If(toks(r + 1).Kind = TokKind.Var AndAlso toks(r + 2).IsWord("TABLE"), "TF", "FN")))
        End If
        Dim name = tn.Item1
        Dim existing = Scalar("SELECT type FROM sys_objects WHERE name = " & Translator.Literal(name))
        If alter AndAlso SqlValues.IsNull(existing) Then Throw New SqlError(208, $"Invalid object name '{name}'.")
        If Not SqlValues.IsNull(existing) AndAlso (Not (alter OrElse replace) OrElse {"U", "V"}.Contains(CStr(existing))) Then
            Throw New SqlError(2714, $"There is already an object named '{name}' in the database.")
        End If
        Exec($"INSERT OR REPLACE INTO {Catalog.Routines} (name, type) VALUES ({Translator.Literal(name)}, '{type}')")
        w.Done(0, 0, 0, doneToken)
    End Sub

    Private Sub DropObjects(toks As List(Of Tok))
        Dim kind = If(toks(1).U = "PROC", "PROCEDURE", toks(1).U)
        Dim k = 2
        Dim ifExists = toks(k).IsWord("IF")
        If ifExists Then k += 2
        For Each r In SplitTop(toks, k, toks.Count)
            Dim name = TableName(toks, r(0)).Item1
            Dim objects = If(kind = "PROCEDURE" OrElse kind = "FUNCTION",
                             $"SELECT CASE type WHEN 'P' THEN 'procedure' ELSE 'function' END AS type, name FROM {Catalog.Routines}",
                             "SELECT type, name FROM sqlite_master UNION ALL SELECT type, name FROM sqlite_temp_master")
            Dim found = Scalar($"SELECT name FROM ({objects}) WHERE type = " & Translator.Literal(kind.ToLowerInvariant()) & " AND name = " & Translator.Literal(name) & " COLLATE NOCASE")
            If SqlValues.IsNull(found) Then
                If ifExists Then Continue For
                Throw New SqlError(3701, $"Cannot drop the {kind.ToLowerInvariant()} '{name}', because it does not exist or you do not have permission.", 11)
            End If
            If objects.Contains(Catalog.Routines) Then
                Exec($"DELETE FROM {Catalog.Routines} WHERE name = " & Translator.Literal(CStr(found)))
            Else
                Exec($"DROP {kind} {Translator.Quote(CStr(found))}")
            End If
        Next
    End Sub

    Private Sub DropIndex(toks As List(Of Tok))
        Dim k = 2
        Dim ifExists = toks(k).IsWord("IF")
        If ifExists Then k += 2
        For Each r In SplitTop(toks, k, toks.Count)
            Dim parts = toks.Skip(r(0)).Take(r(1) - r(0)).Where(Function(x) x.Kind = TokKind.Word OrElse x.Kind = TokKind.Name).Select(Function(x) x.Text).ToList()
            Dim onAt = parts.FindIndex(Function(x) x.ToUpperInvariant() = "ON")
            Dim full = If(onAt > 0, parts.Last() & "." & parts(0), parts(parts.Count - 2) & "." & parts.Last())
            Exec($"DROP INDEX {If(ifExists, "IF EXISTS ", "")}{Translator.Quote(full)}")
        Next
    End Sub

    Private Sub AlterTable(toks As List(Of Tok), w As TokenWriter)
        Dim tn = TableName(toks, 2)
        Dim table = tn.Item1
        Dim k = tn.Item2
        If toks(k).IsWord("WITH") Then k += 2
        Select Case toks(k).U
            Case "ADD"
                For Each item In SplitTop(toks, k + 1, toks.Count)
                    If toks(item(0)).IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "DEFAULT") Then
                        AddConstraint(table, toks, item(0), item(1), w)
                        Continue For
                    End If
                    Dim c = ParseColumn(toks, item(0), item(1))
                    Dim def = c.ToSql()
                    Dim simple = Not (c.Identity OrElse c.Pk OrElse c.Unique)
                    If simple Then
                        Try
                            Exec($"ALTER TABLE {Translator.Quote(table)} ADD COLUMN {def}")
                        Catch ex As SqlError When ex.Message.Contains("non-constant default") OrElse ex.Message.Contains("NOT NULL")
                            simple = False
                        End Try
                    End If
                    If Not simple Then Recreate(table, Function(items) items.Concat({def}).ToList())
                Next
            Case "ALTER"
                Dim c = ParseColumn(toks, k + 2, toks.Count)
                Recreate(table, Function(items) items.Select(Function(item)
                                                                 If Not String.Equals(ItemName(item), c.Name, StringComparison.OrdinalIgnoreCase) Then Return item
                                                                 If item.Contains("AUTOINCREMENT") Then Return item
                                                                 Dim def = c.ToSql()
                                                                 If c.DefaultSql Is Nothing Then def &= " " & DefaultPart(item)
                                                                 If item.Contains(" PRIMARY KEY") AndAlso Not c.Pk Then def &= " PRIMARY KEY"
                                                                 If item.Contains(" UNIQUE") AndAlso Not c.Unique Then def &= " UNIQUE"
                                                                 Return def
                                                             End Function).ToList())
            Case "DROP"
                If toks(k + 1).IsWord("CONSTRAINT") Then
                    ' Dropping a named constraint always fails here with error 3728, as if the
                    ' constraint did not exist. SQL Server drops an existing constraint.
                    Throw New SqlError(3728, $"'{toks(toks.Count - 1).Text}' is not a constraint.")
                End If
                Dim start = If(toks(k + 1).IsWord("COLUMN"), k + 2, k + 1)
                For Each r In SplitTop(toks, start, toks.Count)
                    Exec($"ALTER TABLE {Translator.Quote(table)} DROP COLUMN {Translator.Quote(toks(r(1) - 1).Text)}")
                Next
            ' NOCHECK, CHECK, ENABLE and DISABLE are accepted here without effect, so constraints
            ' and triggers are neither switched off nor checked again. In SQL Server these options
            ' take effect.
            Case "NOCHECK", "CHECK", "ENABLE", "DISABLE"
                NoEffect(toks, w)
                Return
            Case Else
                Throw New SqlError(102, $"Incorrect syntax near '{toks(k).Text}'.", 15)
        End Select
        w.Done(0, 0, 0, doneToken)
    End Sub

    Private Sub AddConstraint(table As String, toks As List(Of Tok), a As Integer, b As Integer, w As TokenWriter)
        Dim k = a
        ' Every unnamed constraint gets this same name, so a second unnamed PRIMARY KEY or UNIQUE
        ' on one table fails on a duplicate index name. SQL Server generates a distinct name for
        ' each unnamed constraint.
        Dim name = table & "_constraint"
        If toks(k).IsWord("CONSTRAINT") Then name = toks(k + 1).Text : k += 2
        Dim closeAt As Integer
        Select Case toks(k).U
            Case "DEFAULT"
                Dim forAt = k + 1
                While forAt < b AndAlso Not toks(forAt).IsWord("FOR") : forAt += 1 : End While
                Dim expr = New Translator(Me).Sql(toks, k + 1, forAt)
                Dim col = toks(forAt + 1).Text
                Recreate(table, Function(items) items.Select(Function(item)
                                                                 If Not String.Equals(ItemName(item), col, StringComparison.OrdinalIgnoreCase) Then Return item
                                                                 Dim old = DefaultPart(item)
                                                                 ' An existing default on the column is replaced here
                                                                 ' without error. SQL Server refuses to add a default
                                                                 ' to a column that already has one bound.
                                                                 Return If(old = "", item, item.Replace(old, "")).TrimEnd() & " DEFAULT (" & expr & ")"
                                                             End Function).ToList())
            Case "PRIMARY", "UNIQUE"
                k += If(toks(k).IsWord("PRIMARY"), 2, 1)
                While toks(k).IsWord("CLUSTERED", "NONCLUSTERED") : k += 1 : End While
                Dim cols = ColumnList(toks, k, closeAt)
                ' An added PRIMARY KEY is only a unique index in this stub, so its columns may
                ' still hold NULL. SQL Server rejects a primary key on columns that allow NULL.
                Exec($"CREATE UNIQUE INDEX {Translator.Quote(table & "." & name)} ON {Translator.Quote(table)} ({String.Join(", ", cols.Select(AddressOf Translator.Quote))})")
            Case Else
                ' FOREIGN KEY / CHECK: SQLite adds constraints only by rebuilding, and enforces no foreign keys here.
                NoEffect(toks, w)
        End Select
    End Sub

    ''' <summary>Column name of one item of a stored CREATE TABLE.</summary>
    Private Shared Function ItemName(item As String) As String
        item = item.Trim()
        If item.StartsWith("""") Then Return item.Substring(1, item.IndexOf(""""c, 1) - 1)
        Dim sp = item.IndexOf(" "c)
        Return If(sp < 0, item, item.Substring(0, sp))
    End Function

    ''' <summary>The "DEFAULT (...)" part of a stored column definition, or "".</summary>
    Private Shared Function DefaultPart(item As String) As String
        Dim at = item.IndexOf(" DEFAULT (", StringComparison.Ordinal)
        If at < 0 Then Return ""
        Dim depth = 0, quote = False
        For k = at + 9 To item.Length - 1
            Dim ch = item(k)
            If ch = "'"c Then quote = Not quote
            If quote Then Continue For
            If ch = "("c Then depth += 1
            If ch = ")"c Then
                depth -= 1
                If depth = 0 Then Return item.Substring(at, k - at + 1)
            End If
        Next
        Return ""
    End Function

    ''' <summary>Top-level comma split of SQL text, respecting quotes and parentheses.</summary>
    Private Shared Function SplitSql(text As String) As List(Of String)
        Dim r As New List(Of String)
        Dim depth = 0, from = 0
        Dim quote As Char = Nothing
        For k = 0 To text.Length - 1
            Dim ch = text(k)
            If quote <> Nothing Then
                If ch = quote Then quote = Nothing
                Continue For
            End If
            If ch = "'"c OrElse ch = """"c Then quote = ch : Continue For
            If ch = "("c Then depth += 1
            If ch = ")"c Then depth -= 1
            If ch = ","c AndAlso depth = 0 Then r.Add(text.Substring(from, k - from).Trim()) : from = k + 1
        Next
        r.Add(text.Substring(from).Trim())
        Return r
    End Function

    ''' <summary>Rebuilds a table with changed column definitions, copying rows and indexes.</summary>
    Private Sub Recreate(table As String, change As Func(Of List(Of String), List(Of String)))
        Dim real = Scalar("SELECT name FROM sqlite_master WHERE type = 'table' AND name = " & Translator.Literal(table) & " COLLATE NOCASE")
        If SqlValues.IsNull(real) Then Throw New SqlError(4902, $"Cannot find the object ""{table}"" because it does not exist or you do not have permissions.")
        Dim name = CStr(real)
        Dim createSql = CStr(Scalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = " & Translator.Literal(name)))
        Dim open = createSql.IndexOf("("c)
        Dim items = change(SplitSql(createSql.Substring(open + 1, createSql.LastIndexOf(")"c) - open - 1)))
        Dim indexes As New List(Of String)
        Using cmd = Command("SELECT sql FROM sqlite_master WHERE type = 'index' AND sql IS NOT NULL AND tbl_name = " & Translator.Literal(name), Nothing)
            Using r = cmd.ExecuteReader()
                While r.Read() : indexes.Add(r.GetString(0)) : End While
            End Using
        End Using
        Dim temp = name & "__rebuild"
        Dim seq = Scalar("SELECT seq FROM sqlite_sequence WHERE name = " & Translator.Literal(name))
        Exec("SAVEPOINT rebuild")
        Try
            Exec($"CREATE TABLE {Translator.Quote(temp)} ({String.Join(", ", items)})")
            Dim oldCols = Columns(name), newCols = Columns(temp)
            Dim common = String.Join(", ", oldCols.Where(Function(c) newCols.Contains(c, StringComparer.OrdinalIgnoreCase)).Select(AddressOf Translator.Quote))
            If common <> "" Then Exec($"INSERT INTO {Translator.Quote(temp)} ({common}) SELECT {common} FROM {Translator.Quote(name)}")
            Exec($"DROP TABLE {Translator.Quote(name)}")
            Exec($"ALTER TABLE {Translator.Quote(temp)} RENAME TO {Translator.Quote(name)}")
            For Each indexSql In indexes
                Exec(indexSql)
            Next
            If Not SqlValues.IsNull(seq) Then
                Exec("DELETE FROM sqlite_sequence WHERE name = " & Translator.Literal(name))
                Exec($"INSERT INTO sqlite_sequence (name, seq) VALUES ({Translator.Literal(name)}, {seq})")
            End If
            Exec("RELEASE rebuild")
        Catch
            Exec("ROLLBACK TO rebuild")
            Exec("RELEASE rebuild")
            Throw
        End Try
    End Sub

    Private Function Columns(table As String) As List(Of String)
        Dim r As New List(Of String)
        Using cmd = Command("SELECT name FROM pragma_table_info(" & Translator.Literal(table) & ")", Nothing)
            Using rd = cmd.ExecuteReader()
                While rd.Read() : r.Add(rd.GetString(0)) : End While
            End Using
        End Using
        Return r
    End Function

End Class
