' Stands in for Microsoft SQL Server: T-SQL UPDATE ... FROM and DELETE alias FROM ... rewritten into the forms
' SQLite runs (UPDATE table AS alias ... FROM ... WHERE join-condition; DELETE ... WHERE rowid IN (...)); a
' DELETE from a common table expression over one table deletes that table's rows.
' A bare ORDER BY name is resolved to the select list's qualified column, as SQL Server resolves it.
' PIVOT becomes the grouped query with one CASE aggregate per listed value that it stands for.

Public Module Rewrites

    Private ReadOnly JoinWords As String() = {"INNER", "LEFT", "RIGHT", "FULL", "CROSS", "JOIN"}

    Private Function Find(toks As List(Of Tok), words As String(), start As Integer, [end] As Integer) As Integer
        Dim depth = 0
        For k = start To [end] - 1
            If toks(k).IsOp("(") Then depth += 1
            If toks(k).IsOp(")") Then depth -= 1
            If depth = 0 AndAlso toks(k).Kind = TokKind.Word AndAlso words.Contains(toks(k).U) Then Return k
            If depth = 0 AndAlso words.Contains(",") AndAlso toks(k).IsOp(",") Then Return k
        Next
        Return -1
    End Function

    Private Function Range(toks As List(Of Tok), a As Integer, b As Integer) As IEnumerable(Of Tok)
        Return toks.Skip(a).Take(Math.Max(0, b - a))
    End Function

    Private Function W(text As String) As Tok
        Return New Tok(TokKind.Word, text)
    End Function

    Private Function O(text As String) As Tok
        Return New Tok(TokKind.Op, text)
    End Function

    ''' <summary>Table and alias of the first FROM source in [a, b).</summary>
    Private Sub Source(toks As List(Of Tok), a As Integer, b As Integer, ByRef table As List(Of Tok), ByRef [alias] As String)
        Dim k = a + 1
        While k + 1 < b AndAlso toks(k).IsOp(".") : k += 2 : End While
        table = Range(toks, a, k).ToList()
        If k < b AndAlso toks(k).IsWord("AS") Then k += 1
        [alias] = If(k < b, toks(k).Text, table.Last().Text)
    End Sub

    ''' <summary>Rewrites the UPDATE or DELETE of a statement, keeping a leading WITH (common table expressions).</summary>
    Public Function UpdateFrom(toks As List(Of Tok)) As List(Of Tok)
        Dim at = Find(toks, {"UPDATE", "DELETE"}, 0, toks.Count)
        If at < 0 Then Return toks
        Dim body = toks.Skip(at).ToList()
        Dim r = toks.Take(at).ToList()
        If body(0).IsWord("DELETE") AndAlso CteDelete(r, body) Then Return r
        r.AddRange(If(body(0).IsWord("DELETE"), DeleteFrom(body), UpdateBody(body)))
        Return r
    End Function

    ''' <summary>
    ''' WITH c AS (SELECT ... FROM t ...) DELETE [FROM] c [WHERE ...]: the rows of t behind the chosen rows of c,
    ''' as SQL Server deletes through a common table expression over one table. The CTE also selects t's rowid,
    ''' and the statement becomes DELETE FROM t WHERE rowid IN (SELECT that rowid FROM c [WHERE ...]).
    ''' Adds to r (the WITH part) and returns True when the DELETE names such a CTE.
    ''' </summary>
    Private Function CteDelete(r As List(Of Tok), body As List(Of Tok)) As Boolean
        Dim k = If(body(1).IsWord("FROM"), 2, 1)
        If k + 1 < body.Count AndAlso Not body(k + 1).IsWord("WHERE") Then Return False
        Dim depth = 0, open = -1
        For j = 0 To r.Count - 3
            If r(j).IsOp("(") Then depth += 1
            If r(j).IsOp(")") Then depth -= 1
            If depth = 0 AndAlso r(j).U = body(k).U AndAlso r(j + 1).IsWord("AS") AndAlso r(j + 2).IsOp("(") Then open = j + 2
        Next
        If open < 0 OrElse Not r(open + 1).IsWord("SELECT") Then Return False
        Dim close = Session.Close(r, open)
        Dim fromAt = Find(r, {"FROM"}, open + 1, close)
        Dim tableEnd = If(fromAt < 0, -1, fromAt + 2)
        While tableEnd > 0 AndAlso tableEnd + 1 < close AndAlso r(tableEnd).IsOp(".") : tableEnd += 2 : End While
        If fromAt < 0 OrElse (tableEnd < close AndAlso Not r(tableEnd).IsWord("WHERE", "GROUP", "ORDER")) Then Return False
        Dim table = Range(r, fromAt + 1, tableEnd).ToList()
        Dim key = New Tok(TokKind.Name, "~rowid")
        r.InsertRange(open + 2, {W("rowid"), W("AS"), key, O(",")})
        r.Add(body(0)) : r.Add(W("FROM")) : r.AddRange(table)
        r.AddRange({W("WHERE"), W("rowid"), W("IN"), O("("), W("SELECT"), key, W("FROM"), body(k)})
        r.AddRange(body.Skip(k + 1)) : r.Add(O(")"))
        Return True
    End Function

    Private Function UpdateBody(toks As List(Of Tok)) As List(Of Tok)
        Dim n = toks.Count
        Dim setAt = Find(toks, {"SET"}, 1, n)
        If setAt < 0 Then Return toks
        Dim fromAt = Find(toks, {"FROM"}, setAt, n)
        Dim whereAt = Find(toks, {"WHERE"}, Math.Max(fromAt, setAt), n)
        If whereAt < 0 Then whereAt = n
        Dim target = toks(setAt - 1).Text
        Dim r As New List(Of Tok)
        ' SET a.col = ... : SQLite takes unqualified column names
        Dim sets As New List(Of Tok)
        Dim depth = 0
        Dim setEnd = If(fromAt < 0, whereAt, fromAt)
        Dim k = setAt + 1
        While k < setEnd
            If (k = setAt + 1 OrElse (toks(k - 1).IsOp(",") AndAlso depth = 0)) AndAlso k + 3 < setEnd AndAlso toks(k + 1).IsOp(".") AndAlso toks(k + 3).IsOp("=") Then k += 2
            If toks(k).IsOp("(") Then depth += 1
            If toks(k).IsOp(")") Then depth -= 1
            sets.Add(toks(k)) : k += 1
        End While
        If fromAt < 0 Then
            r.AddRange(Range(toks, 0, setAt + 1)) : r.AddRange(sets) : r.AddRange(Range(toks, whereAt, n))
            Return r
        End If
        Dim srcEnd = Find(toks, JoinWords.Concat({","}).ToArray(), fromAt + 1, whereAt)
        If srcEnd < 0 Then srcEnd = whereAt
        Dim table As List(Of Tok) = Nothing, [alias] As String = Nothing
        Source(toks, fromAt + 1, srcEnd, table, [alias])
        If Not (String.Equals([alias], target, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(table.Last().Text, target, StringComparison.OrdinalIgnoreCase)) Then
            r.AddRange(Range(toks, 0, setAt + 1)) : r.AddRange(sets) : r.AddRange(Range(toks, fromAt, n))
            Return r
        End If
        Dim rest As New List(Of Tok), cond As New List(Of Tok)
        If srcEnd < whereAt AndAlso toks(srcEnd).IsOp(",") Then
            rest.AddRange(Range(toks, srcEnd + 1, whereAt))
        ElseIf srcEnd < whereAt Then
            Dim j = srcEnd
            While Not toks(j).IsWord("JOIN") : j += 1 : End While
            Dim onAt = Find(toks, {"ON"}, j + 1, whereAt)
            Dim nextJoin = If(onAt < 0, -1, Find(toks, JoinWords, onAt + 1, whereAt))
            If nextJoin < 0 Then nextJoin = whereAt
            rest.AddRange(Range(toks, j + 1, If(onAt < 0, whereAt, onAt)))
            rest.AddRange(Range(toks, nextJoin, whereAt))
            If onAt >= 0 Then cond.AddRange(Range(toks, onAt + 1, nextJoin))
        End If
        r.Add(toks(0)) : r.AddRange(table) : r.Add(W("AS")) : r.Add(New Tok(TokKind.Name, [alias]))
        r.Add(toks(setAt)) : r.AddRange(sets)
        If rest.Count > 0 Then r.Add(W("FROM")) : r.AddRange(rest)
        Dim hasWhere = whereAt < n
        If cond.Count > 0 OrElse hasWhere Then r.Add(W("WHERE"))
        If cond.Count > 0 Then r.Add(O("(")) : r.AddRange(cond) : r.Add(O(")"))
        If cond.Count > 0 AndAlso hasWhere Then r.Add(W("AND"))
        If hasWhere Then r.Add(O("(")) : r.AddRange(Range(toks, whereAt + 1, n)) : r.Add(O(")"))
        Return r
    End Function

    Private Function DeleteFrom(toks As List(Of Tok)) As List(Of Tok)
        If toks(1).IsWord("TOP") Then
            ' DELETE TOP (n) FROM t WHERE ...: the first n matching rows by rowid.
            Dim close = 2
            If toks(2).IsOp("(") Then
                Dim depth = 0
                Do
                    If toks(close).IsOp("(") Then depth += 1
                    If toks(close).IsOp(")") Then depth -= 1
                    close += 1
                Loop While depth > 0
                close -= 1
            End If
            Dim rest = toks.Skip(close + 1).ToList()
            If rest(0).IsWord("FROM") Then rest.RemoveAt(0)
            Dim nameEnd = 1
            While nameEnd + 1 < rest.Count AndAlso rest(nameEnd).IsOp(".") : nameEnd += 2 : End While
            Dim r0 As New List(Of Tok) From {toks(0), W("FROM")}
            r0.AddRange(rest.Take(nameEnd))
            r0.AddRange({W("WHERE"), W("rowid"), W("IN"), O("("), W("SELECT"), W("rowid"), W("FROM")})
            r0.AddRange(rest)
            r0.Add(W("LIMIT")) : r0.AddRange(Range(toks, 2, close + 1)) : r0.Add(O(")"))
            Return r0
        End If
        Dim n = toks.Count
        Dim k = If(toks(1).IsWord("FROM"), 2, 1)
        Dim targetEnd = k + 1
        While targetEnd + 1 < n AndAlso toks(targetEnd).IsOp(".") : targetEnd += 2 : End While
        Dim fromAt = Find(toks, {"FROM"}, targetEnd, n)
        If fromAt < 0 Then
            If k = 2 Then Return toks
            Dim plain As New List(Of Tok) From {toks(0), W("FROM")}
            plain.AddRange(Range(toks, 1, n))
            Return plain
        End If
        Dim target = toks(targetEnd - 1).Text
        Dim srcEnd = Find(toks, JoinWords.Concat({",", "WHERE"}).ToArray(), fromAt + 1, n)
        If srcEnd < 0 Then srcEnd = n
        Dim table As List(Of Tok) = Nothing, [alias] As String = Nothing
        Source(toks, fromAt + 1, srcEnd, table, [alias])
        Dim realTable = If(String.Equals([alias], target, StringComparison.OrdinalIgnoreCase), table, Range(toks, k, targetEnd).ToList())
        Dim r As New List(Of Tok) From {toks(0), W("FROM")}
        r.AddRange(realTable)
        r.Add(W("WHERE")) : r.Add(W("rowid")) : r.Add(W("IN")) : r.Add(O("("))
        r.Add(W("SELECT")) : r.Add(New Tok(TokKind.Name, target)) : r.Add(O(".")) : r.Add(W("rowid"))
        r.AddRange(Range(toks, fromAt, n))
        r.Add(O(")"))
        Return r
    End Function

    ''' <summary>
    ''' FROM source PIVOT (agg(value) FOR column IN ([a], [b] ...)) AS p, as SQL Server reads it: grouped
    ''' by the source's other columns (one row when there are none), one aggregate per listed value:
    ''' FROM (SELECT others, agg(CASE WHEN column = 'a' THEN value END) AS [a], ... FROM source GROUP BY others) AS p.
    ''' columnsOf gives the names of the source's columns.
    ''' </summary>
    Public Function Pivot(toks As List(Of Tok), columnsOf As Func(Of List(Of Tok), List(Of String))) As List(Of Tok)
        Dim at = toks.FindIndex(Function(x) x.IsWord("PIVOT"))
        If at < 0 Then Return toks
        Dim fromAt = at - 1, depth = 0
        While fromAt > 0 AndAlso Not (depth = 0 AndAlso toks(fromAt).IsWord("FROM"))
            If toks(fromAt).IsOp(")") Then depth += 1
            If toks(fromAt).IsOp("(") Then depth -= 1
            fromAt -= 1
        End While
        Dim close = Session.Close(toks, at + 1)
        Dim aggClose = Session.Close(toks, at + 3)
        Dim inAt = Find(toks, {"IN"}, aggClose + 2, close)
        If fromAt <= 0 OrElse Not toks(aggClose + 1).IsWord("FOR") OrElse inAt < 0 Then Throw New SqlError(102, "Incorrect syntax near 'PIVOT'.", 15)
        Dim value = Range(toks, at + 4, aggClose).ToList()
        Dim column = Range(toks, aggClose + 2, inAt).ToList()
        Dim source = Range(toks, fromAt + 1, at).ToList()
        Dim others = columnsOf(source).Where(Function(c) Not {value.Last().Text, column.Last().Text}.Contains(c, StringComparer.OrdinalIgnoreCase)).
                                       Select(Function(c) New Tok(TokKind.Name, c)).ToList()
        Dim r = toks.Take(fromAt + 1).ToList()
        r.Add(O("(")) : r.Add(W("SELECT"))
        For Each c In others
            r.Add(c) : r.Add(O(","))
        Next
        Dim items = Range(toks, inAt + 2, Session.Close(toks, inAt + 1)).Where(Function(x) Not x.IsOp(",")).ToList()
        For Each item In items
            r.AddRange({toks(at + 2), O("("), W("CASE"), W("WHEN")}) : r.AddRange(column) : r.Add(O("="))
            ' compared as the server compares: numbers as numbers, text without regard to case
            r.AddRange(If(IsNumeric(item.Text), {New Tok(TokKind.Num, item.Text)}, {New Tok(TokKind.Str, item.Text), W("COLLATE"), W("NOCASE")}))
            r.Add(W("THEN")) : r.AddRange(value) : r.AddRange({W("END"), O(")"), W("AS"), New Tok(TokKind.Name, item.Text)})
            If item IsNot items.Last() Then r.Add(O(","))
        Next
        r.Add(W("FROM")) : r.AddRange(source)
        If others.Count > 0 Then
            r.AddRange({W("GROUP"), W("BY")})
            For Each c In others
                r.Add(c)
                If c IsNot others.Last() Then r.Add(O(","))
            Next
        End If
        r.Add(O(")"))
        r.AddRange(toks.Skip(close + 1))
        Return Pivot(r, columnsOf)
    End Function

    ''' <summary>
    ''' SQL Server reads a bare name in ORDER BY as the select list's column first: one that a
    ''' qualified column of the list carries (SELECT t.col ... ORDER BY col) is written t.col, which
    ''' SQLite would otherwise find ambiguous when both joined tables hold col.
    ''' </summary>
    Public Function OrderByNames(toks As List(Of Tok)) As List(Of Tok)
        Dim fromAt = Find(toks, {"FROM"}, 1, toks.Count)
        Dim orderAt = Find(toks, {"ORDER"}, 1, toks.Count)
        If fromAt < 0 OrElse orderAt < fromAt Then Return toks
        Dim qualified As New Dictionary(Of String, List(Of Tok))(StringComparer.OrdinalIgnoreCase)
        Dim a = If(toks(1).IsWord("DISTINCT", "ALL"), 2, 1)
        While a < fromAt
            Dim b = Find(toks, {","}, a, fromAt)
            If b < 0 Then b = fromAt
            If b - a = 3 AndAlso toks(a + 1).IsOp(".") Then qualified(toks(a + 2).Text) = Range(toks, a, b).ToList()
            a = b + 1
        End While
        Dim r = toks.Take(orderAt).ToList()
        For k = orderAt To toks.Count - 1
            Dim bare = toks(k).U <> "" AndAlso Not toks(k - 1).IsOp(".") AndAlso Not (k + 1 < toks.Count AndAlso toks(k + 1).IsOp("."))
            If bare AndAlso qualified.ContainsKey(toks(k).Text) Then r.AddRange(qualified(toks(k).Text)) Else r.Add(toks(k))
        Next
        Return r
    End Function

End Module
