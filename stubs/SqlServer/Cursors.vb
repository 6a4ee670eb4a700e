' Stands in for Microsoft SQL Server: cursors (DECLARE name CURSOR FOR select, OPEN, FETCH NEXT ... INTO,
' @@FETCH_STATUS, CLOSE, DEALLOCATE) and table variables (DECLARE @name TABLE (...)), as far as the
' program's own batches use them.
' A cursor belongs to the connection (SQL Server's default GLOBAL scope); OPEN reads its rows, as a STATIC
' cursor does: the program's loops change no row ahead of their cursor, so a dynamic cursor reads the same.
' A table variable is a temporary SQLite table of its batch (or EXEC scope), made once however often its
' DECLARE runs, as a server declares it once for the batch, and dropped when the batch ends.

Partial Public Class Session

    Private Class Cursor
        Public Query As List(Of Tok)
        Public Rows As List(Of Object())
        Public Position As Integer
    End Class

    Private cursors As New Dictionary(Of String, Cursor)(StringComparer.OrdinalIgnoreCase)
    Private tableVars As New Dictionary(Of String, String)
    ''' <summary>@@FETCH_STATUS: 0 after a row was fetched, -1 past the last row.</summary>
    Public FetchStatus As Integer = -1

    ''' <summary>DECLARE name CURSOR FOR select.</summary>
    Private Sub DeclareCursor(toks As List(Of Tok))
        Dim name = toks(1).Text
        If Not toks(3).IsWord("FOR") Then Throw New SqlError(50000, $"Cursor options ('{toks(3).Text}') are not supported by this server.")
        If cursors.ContainsKey(name) Then Throw New SqlError(16915, $"A cursor with the name '{name}' already exists.")
        cursors(name) = New Cursor With {.Query = toks.Skip(4).ToList()}
    End Sub

    ''' <summary>OPEN, FETCH NEXT FROM name INTO @a, ..., CLOSE and DEALLOCATE of a declared cursor.</summary>
    Private Sub CursorStatement(toks As List(Of Tok))
        Dim k = 1
        If toks(0).IsWord("FETCH") Then
            If Not toks(1).IsWord("NEXT") OrElse Not toks(2).IsWord("FROM") Then Throw New SqlError(50000, "Only FETCH NEXT FROM ... INTO is supported by this server.")
            k = 3
        End If
        Dim name = toks(k).Text
        Dim c As Cursor = Nothing
        If Not cursors.TryGetValue(name, c) Then Throw New SqlError(16916, $"A cursor with the name '{name}' does not exist.")
        Dim notOpen = New SqlError(16917, "Cursor is not open.")
        Select Case toks(0).U
            Case "OPEN"
                If c.Rows IsNot Nothing Then Throw New SqlError(16905, "The cursor is already open.")
                Dim tr As New Translator(Me)
                c.Rows = New List(Of Object())
                Try
                    Using cmd = Command(tr.Sql(c.Query), tr), r = cmd.ExecuteReader()
                        While r.Read()
                            Dim row(r.FieldCount - 1) As Object
                            r.GetValues(row)
                            c.Rows.Add(row)
                        End While
                    End Using
                Catch ex As SqliteException
                    c.Rows = Nothing
                    Throw MapError(ex)
                End Try
                c.Position = 0
            Case "FETCH"
                If c.Rows Is Nothing Then Throw notOpen
                If toks.Count <= k + 1 OrElse Not toks(k + 1).IsWord("INTO") Then Throw New SqlError(50000, "Only FETCH NEXT FROM ... INTO is supported by this server.")
                Dim into = SplitTop(toks, k + 2, toks.Count)
                If c.Position >= c.Rows.Count Then
                    FetchStatus = -1
                    Return
                End If
                Dim row = c.Rows(c.Position)
                If into.Count <> row.Length Then Throw New SqlError(16924, "Cursorfetch: The number of variables declared in the INTO list must match that of selected columns.")
                For v = 0 To into.Count - 1
                    Assign(toks(into(v)(0)).Text.ToLowerInvariant(), row(v))
                Next
                c.Position += 1
                FetchStatus = 0
            Case "CLOSE"
                If c.Rows Is Nothing Then Throw notOpen
                c.Rows = Nothing
            Case "DEALLOCATE"
                cursors.Remove(name)
        End Select
    End Sub

    ''' <summary>DECLARE @name TABLE (columns): a temporary table, made the first time the batch declares it.</summary>
    Private Sub DeclareTable(name As String, toks As List(Of Tok), open As Integer)
        If tableVars.ContainsKey(name) Then Return
        Dim table = "#" & name
        Exec("DROP TABLE IF EXISTS temp." & Translator.Quote(table))
        CreateTable(New List(Of Tok) From {toks(0), New Tok(TokKind.Word, "TABLE"), New Tok(TokKind.Name, table)}.Concat(toks.Skip(open)).ToList())
        tableVars(name) = table
    End Sub

    ''' <summary>The SQLite table of a table variable of this scope, or Nothing.</summary>
    Public Function TableVariable(name As String) As String
        Dim table As String = Nothing
        Return If(tableVars.TryGetValue(name, table), table, Nothing)
    End Function

    ''' <summary>Drops the table variables of the scope that ends.</summary>
    Private Sub DropTableVariables()
        For Each table In tableVars.Values
            Exec("DROP TABLE IF EXISTS temp." & Translator.Quote(table))
        Next
        tableVars.Clear()
    End Sub

End Class
