' Stands in for Microsoft SQL Server: T-SQL UPDATE ... FROM and DELETE alias FROM ... rewritten into the forms
' SQLite runs (UPDATE table AS alias ... FROM ... WHERE join-condition; DELETE ... WHERE rowid IN (...)).
' A bare ORDER BY name is resolved to the select list's qualified column, as SQL Server resolves it.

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
        r.AddRange(If(body(0).IsWord("DELETE"), DeleteFrom(body), UpdateBody(body)))
        Return r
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
