' Stand-in for the Oracle client, handing the work to SQLite (no Oracle server can be had here):
' this part turns the Oracle SQL the program builds into SQLite SQL just before it runs; the
' program's own SQL text stays as written.
'   NVL(a,b)                  -> IFNULL(a,b)
'   FROM A, B ... WHERE A.x = B.y(+) AND c
'                             -> FROM A LEFT JOIN B ON A.x = B.y ... WHERE c
' at every nesting depth. != and :NAME placeholders SQLite understands as they are.

Imports System.Text
Imports System.Text.RegularExpressions

Namespace Oracle.DataAccess.Client

    Friend Module OracleDialect

        ' Tokens: 'string', "identifier", (+), words / numbers / :NAME, two-character operators, any other character.
        Private ReadOnly TokenPattern As New Regex("'(?:[^']|'')*'|""[^""]*""|\(\s*\+\s*\)|:?[\w$#]+(?:\.\d+)?|[!<>]=|<>|\|\||\S")

        Friend Function ToSqlite(sql As String) As String
            Dim tokens As New List(Of String)
            For Each m As Match In TokenPattern.Matches(sql)
                tokens.Add(If(m.Value.StartsWith("(") AndAlso m.Value.Length > 1, "(+)", m.Value))
            Next
            Return Emit(Rewrite(Parse(tokens, 0)))
        End Function

        ''' <summary>Nests the tokens: each parenthesised part becomes a List(Of Object) without its parentheses.</summary>
        Private Function Parse(tokens As List(Of String), ByRef i As Integer) As List(Of Object)
            Dim items As New List(Of Object)
            While i < tokens.Count
                Dim t As String = tokens(i)
                i += 1
                If t = "(" Then
                    items.Add(Parse(tokens, i))
                ElseIf t = ")" Then
                    Exit While
                Else
                    items.Add(t)
                End If
            End While
            Return items
        End Function

        Private Function Emit(items As List(Of Object)) As String
            Dim sb As New StringBuilder
            Dim prev As String = ""
            For Each item As Object In items
                Dim s As String = If(TypeOf item Is String, item, "(" & Emit(item) & ")")
                If sb.Length > 0 AndAlso prev <> "." AndAlso s <> "." Then sb.Append(" ")
                sb.Append(s)
                prev = s
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Inner parts first, then this level: its FROM list is split at commas, its WHERE at AND;
        ''' each condition with (+) after B.col goes to the ON of "LEFT JOIN B", the rest stay in WHERE.
        ''' </summary>
        Private Function Rewrite(items As List(Of Object)) As List(Of Object)
            For i As Integer = 0 To items.Count - 1
                If TypeOf items(i) Is List(Of Object) Then
                    items(i) = Rewrite(items(i))
                ElseIf IsWord(items(i), "NVL") Then
                    items(i) = "IFNULL"
                End If
            Next
            If Not items.Contains("(+)") Then Return items
            Dim f As Integer = FindWord(items, 0, "FROM")
            Dim w As Integer = FindWord(items, f + 1, "WHERE")
            If f < 0 OrElse w < 0 Then Return items
            Dim e As Integer = FindWord(items, w + 1, "GROUP", "ORDER", "HAVING", "UNION")
            If e < 0 Then e = items.Count

            Dim tables As List(Of List(Of Object)) = SplitOn(items.GetRange(f + 1, w - f - 1), ",")
            Dim aliases As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each t As List(Of Object) In tables
                aliases.Add(TryCast(t(t.Count - 1), String))
            Next

            Dim ons As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
            Dim rest As New List(Of Object)
            For Each c As List(Of Object) In SplitOn(items.GetRange(w + 1, e - w - 1), "AND")
                Dim target As List(Of Object) = rest
                Dim k As Integer = c.IndexOf("(+)")
                If k >= 0 Then
                    c.RemoveAt(k)
                    Dim outer As String = If(k >= 3, TryCast(c(k - 3), String), Nothing)   ' B in "B . col (+)"
                    If outer IsNot Nothing AndAlso aliases.Contains(outer) Then
                        If Not ons.ContainsKey(outer) Then ons(outer) = New List(Of Object)
                        target = ons(outer)
                    End If
                End If
                If target.Count > 0 Then target.Add("AND")
                target.AddRange(c)
            Next

            Dim result As New List(Of Object)(items.GetRange(0, f + 1))
            Dim first As Boolean = True
            For Each t As List(Of Object) In tables
                If ons.ContainsKey(TryCast(t(t.Count - 1), String)) Then Continue For
                If Not first Then result.Add(",")
                result.AddRange(t)
                first = False
            Next
            For Each t As List(Of Object) In tables
                Dim name As String = TryCast(t(t.Count - 1), String)
                If Not ons.ContainsKey(name) Then Continue For
                result.Add("LEFT")
                result.Add("JOIN")
                result.AddRange(t)
                result.Add("ON")
                result.AddRange(ons(name))
            Next
            If rest.Count > 0 Then
                result.Add("WHERE")
                result.AddRange(rest)
            End If
            result.AddRange(items.GetRange(e, items.Count - e))
            Return result
        End Function

        ''' <summary>Splits at sep; the AND of "BETWEEN x AND y" is no separator.</summary>
        Private Function SplitOn(items As List(Of Object), sep As String) As List(Of List(Of Object))
            Dim parts As New List(Of List(Of Object)) From {New List(Of Object)}
            Dim inBetween As Boolean = False
            For Each item As Object In items
                If IsWord(item, sep) AndAlso Not inBetween Then
                    parts.Add(New List(Of Object))
                Else
                    If IsWord(item, "BETWEEN") Then inBetween = True Else If IsWord(item, "AND") Then inBetween = False
                    parts(parts.Count - 1).Add(item)
                End If
            Next
            Return parts
        End Function

        Private Function FindWord(items As List(Of Object), start As Integer, ParamArray words() As String) As Integer
            For i As Integer = Math.Max(start, 0) To items.Count - 1
                For Each word As String In words
                    If IsWord(items(i), word) Then Return i
                Next
            Next
            Return -1
        End Function

        Private Function IsWord(item As Object, word As String) As Boolean
            Return TypeOf item Is String AndAlso String.Equals(item, word, StringComparison.OrdinalIgnoreCase)
        End Function

    End Module

End Namespace
