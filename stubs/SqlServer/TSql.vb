' Stands in for SQL Server's T-SQL parser: splits a batch into tokens and statements (blocks, IF/ELSE, WHILE, TRY/CATCH);
' the rewriting into SQLite's dialect is in Rewrite.vb.
Imports System.Globalization

Public Class Tok
    ' Kind: w word, q quoted name, s string, n number, v variable, o operator, x binary literal
    Public Kind As Char, Text As String
    Public Sub New(kind As Char, text As String)
        Me.Kind = kind : Me.Text = text
    End Sub
    Public Function Is_(ParamArray words As String()) As Boolean
        Return (Kind = "w"c OrElse Kind = "o"c) AndAlso words.Any(Function(x) String.Equals(x, Text, StringComparison.OrdinalIgnoreCase))
    End Function
    Public ReadOnly Property U As String
        Get
            Return If(Kind = "w"c, Text.ToUpperInvariant(), Text)
        End Get
    End Property
End Class

Public Class Stmt
    Public Kind As String, Toks As New List(Of Tok), Cond As List(Of Tok), Body As New List(Of Stmt), Alt As List(Of Stmt)
End Class

Public Module TSql
    Private ReadOnly Starters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "DECLARE", "SET", "IF", "ELSE", "BEGIN", "END",
        "EXEC", "EXECUTE", "RETURN", "PRINT", "TRUNCATE", "WHILE", "USE", "RAISERROR", "OPEN", "CLOSE", "FETCH", "DEALLOCATE",
        "COMMIT", "ROLLBACK", "WITH", "BREAK", "CONTINUE", "THROW"}

    Public Function Lex(sql As String) As List(Of Tok)
        Dim t As New List(Of Tok), i = 0, n = sql.Length
        While i < n
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim e = sql.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder()
                i += 1
                While i < n
                    If sql(i) = "'"c Then
                        If i + 1 < n AndAlso sql(i + 1) = "'"c Then sb.Append("'"c) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1
                t.Add(New Tok("s"c, sb.ToString()))
            ElseIf c = "["c OrElse c = """"c Then
                ' A quoted name ends at the first closing bracket or double quote here, while SQL
                ' Server reads a doubled ]] or "" inside the name as one character.
                Dim close = If(c = "["c, "]"c, """"c), e = sql.IndexOf(close, i + 1)
                If e < 0 Then e = n
                t.Add(New Tok("q"c, sql.Substring(i + 1, e - i - 1)))
                i = e + 1
            ElseIf c = "@"c OrElse c = "#"c OrElse Char.IsLetter(c) OrElse c = "_"c Then
                Dim s = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".IndexOf(sql(i)) >= 0) : i += 1 : End While
                Dim w = sql.Substring(s, i - s)
                t.Add(New Tok(If(c = "@"c, "v"c, If(c = "#"c, "q"c, "w"c)), w))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                Dim s = i
                If c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                    t.Add(New Tok("x"c, sql.Substring(s + 2, i - s - 2)))
                    Continue While
                End If
                While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c OrElse ((sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(sql(i + 1)) OrElse sql(i + 1) = "-"c))) : i += 1 : End While
                t.Add(New Tok("n"c, sql.Substring(s, i - s)))
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                If {"<=", ">=", "<>", "!=", "+=", "-=", "*=", "/=", "||"}.Contains(two) Then
                    t.Add(New Tok("o"c, two)) : i += 2
                Else
                    t.Add(New Tok("o"c, c.ToString())) : i += 1
                End If
            End If
        End While
        Return t
    End Function

    ' ---- statements ----
    Public Function Parse(t As List(Of Tok)) As List(Of Stmt)
        Dim i = 0, all As New List(Of Stmt)
        While i < t.Count
            If t(i).Is_(";") Then i += 1 : Continue While
            If t(i).Is_("END") Then Throw New SqlFault("Incorrect syntax near the keyword 'END'.", 156)
            all.Add(ParseOne(t, i))
        End While
        Return all
    End Function

    Private Function ParseUntilEnd(t As List(Of Tok), ByRef i As Integer) As List(Of Stmt)
        Dim list As New List(Of Stmt)
        While i < t.Count AndAlso Not t(i).Is_("END")
            If t(i).Is_(";") Then i += 1 : Continue While
            list.Add(ParseOne(t, i))
        End While
        If i >= t.Count Then Throw New SqlFault("Incorrect syntax: BEGIN without END.", 102)
        i += 1
        If i < t.Count AndAlso t(i).Is_("TRY", "CATCH") Then i += 1
        Return list
    End Function

    Private Function ParseOne(t As List(Of Tok), ByRef i As Integer) As Stmt
        Dim s As New Stmt With {.Kind = t(i).U}
        Dim nxt = If(i + 1 < t.Count, t(i + 1), New Tok("o"c, ""))
        Select Case s.Kind
            Case "BEGIN"
                If nxt.Is_("TRAN", "TRANSACTION") Then
                    s.Kind = "BEGINTRAN" : i += 2
                    If i < t.Count AndAlso (t(i).Kind = "w"c OrElse t(i).Kind = "v"c) AndAlso Not Starters.Contains(t(i).Text) Then i += 1
                    Return s
                End If
                If nxt.Is_("TRY") Then
                    s.Kind = "TRY" : i += 2
                    s.Body = ParseUntilEnd(t, i)
                    If i + 1 < t.Count AndAlso t(i).Is_("BEGIN") AndAlso t(i + 1).Is_("CATCH") Then i += 2 : s.Alt = ParseUntilEnd(t, i)
                    Return s
                End If
                s.Kind = "BLOCK" : i += 1
                s.Body = ParseUntilEnd(t, i)
                Return s
            Case "IF", "WHILE"
                i += 1
                s.Cond = Collect(t, i, s.Kind)
                While i < t.Count AndAlso t(i).Is_(";") : i += 1 : End While
                s.Body.Add(ParseOne(t, i))
                Dim j = i
                While j < t.Count AndAlso t(j).Is_(";") : j += 1 : End While
                If s.Kind = "IF" AndAlso j < t.Count AndAlso t(j).Is_("ELSE") Then
                    i = j + 1
                    s.Alt = New List(Of Stmt) From {ParseOne(t, i)}
                End If
                Return s
            Case "CREATE", "ALTER"
                If nxt.Is_("PROC", "PROCEDURE", "FUNCTION", "TRIGGER", "VIEW") Then
                    ' The rest of the batch becomes this one statement whatever came before it,
                    ' while SQL Server requires CREATE or ALTER of a procedure, function, trigger
                    ' or view to be the first statement of its batch.
                    s.Toks = t.Skip(i).ToList() : i = t.Count : Return s
                End If
        End Select
        If t(i).Kind <> "w"c Then Throw New SqlFault("Incorrect syntax near '" & t(i).Text & "'.", 102)
        s.Toks.Add(t(i)) : i += 1
        s.Toks.AddRange(Collect(t, i, s.Kind))
        Return s
    End Function

    ' Tokens up to the start of the next statement.
    Private Function Collect(t As List(Of Tok), ByRef i As Integer, first As String) As List(Of Tok)
        Dim r As New List(Of Tok), depth = 0, cases = 0, seenSelect = False, seenSet = False, seenDml = False
        While i < t.Count
            Dim k = t(i), prev = If(r.Count > 0, r(r.Count - 1), Nothing)
            If k.Is_("(") Then depth += 1
            If k.Is_(")") Then depth -= 1
            If depth = 0 AndAlso k.Kind = "w"c Then
                If k.Is_("CASE") Then cases += 1
                If k.Is_(";") Then Exit While
                Dim stops = Starters.Contains(k.Text)
                If k.Is_("END") AndAlso cases > 0 Then cases -= 1 : stops = False
                If k.Is_("ELSE") AndAlso cases > 0 Then stops = False
                If stops AndAlso first <> "IF" AndAlso first <> "WHILE" Then
                    Dim pu = If(prev Is Nothing, "", prev.U)
                    If k.Is_("SELECT") AndAlso (((first = "INSERT" AndAlso Not r.Any(Function(x) x.Is_("VALUES", "EXEC", "EXECUTE")) OrElse first = "WITH" OrElse first = "CREATE") AndAlso Not seenSelect) OrElse
                        pu = "UNION" OrElse pu = "ALL" OrElse pu = "EXCEPT" OrElse pu = "INTERSECT" OrElse pu = "FOR") Then stops = False : seenSelect = True
                    If k.Is_("SET") AndAlso first = "UPDATE" AndAlso Not seenSet Then stops = False : seenSet = True
                    If k.Is_("WITH") AndAlso (i + 1 < t.Count AndAlso t(i + 1).Is_("(") OrElse first = "BACKUP" OrElse first = "RESTORE") Then stops = False
                    If k.Is_("INSERT", "UPDATE", "DELETE", "SELECT") AndAlso first = "WITH" AndAlso Not seenDml Then stops = False : seenDml = True
                    If k.Is_("EXEC", "EXECUTE") AndAlso first = "INSERT" Then stops = False
                    If k.Is_("DELETE", "UPDATE") AndAlso pu = "ON" Then stops = False
                    If k.Is_("DROP", "ALTER") AndAlso first = "ALTER" AndAlso r.Count > 0 AndAlso r(0).Is_("TABLE") AndAlso Not r.Any(Function(x) x.Is_("ADD", "DROP", "ALTER")) Then stops = False
                    If k.Is_("IF") AndAlso pu <> "" AndAlso r.Count = 1 Then stops = False
                End If
                If stops AndAlso (r.Count > 0 OrElse first = "IF" OrElse first = "WHILE") Then Exit While
            End If
            If depth = 0 AndAlso k.Is_(";") Then Exit While
            r.Add(k) : i += 1
        End While
        Return r
    End Function

    ' ---- rewriting ----
    Public Function Q(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    Public Function Name(s As String) As String
        Return """" & s.Replace("""", """""") & """"
    End Function

    ' Where the matching close parenthesis of t(open) is.
    Public Function Matching(t As List(Of Tok), open As Integer) As Integer
        Dim d = 0
        For j = open To t.Count - 1
            If t(j).Is_("(") Then d += 1
            If t(j).Is_(")") Then d -= 1 : If d = 0 Then Return j
        Next
        Return t.Count
    End Function

    ' Arguments of the call whose "(" is at t(open): ranges (start, end exclusive).
    Public Function Args(t As List(Of Tok), open As Integer) As List(Of Tuple(Of Integer, Integer))
        Dim r As New List(Of Tuple(Of Integer, Integer)), c = Matching(t, open), s = open + 1, d = 0
        For j = open + 1 To c - 1
            If t(j).Is_("(") Then d += 1
            If t(j).Is_(")") Then d -= 1
            If d = 0 AndAlso t(j).Is_(",") Then r.Add(Tuple.Create(s, j)) : s = j + 1
        Next
        If c > open + 1 Then r.Add(Tuple.Create(s, c))
        Return r
    End Function

    Friend ReadOnly DateFormats As New Dictionary(Of Integer, String) From {
        {101, "%m/%d/%Y"}, {103, "%d/%m/%Y"}, {104, "%d.%m.%Y"}, {105, "%d-%m-%Y"}, {108, "%H:%M:%S"}, {110, "%m-%d-%Y"},
        {111, "%Y/%m/%d"}, {112, "%Y%m%d"}, {120, "%Y-%m-%d %H:%M:%S"}, {121, "%Y-%m-%d %H:%M:%f"}, {126, "%Y-%m-%dT%H:%M:%f"},
        {23, "%Y-%m-%d"}, {102, "%Y.%m.%d"}, {1, "%m/%d/%y"}, {3, "%d/%m/%y"}}

    ''' <summary>
    ''' Abbreviations such as wk, q, dw and ms are not mapped here and come back as given, and dy
    ''' and y map to days, while SQL Server treats dy and y as the day of the year.
    ''' </summary>
    Friend Function DatePart(p As String) As String
        Select Case p.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "years"
            Case "month", "mm", "m" : Return "months"
            Case "day", "dd", "d", "dy", "y" : Return "days"
            Case "hour", "hh" : Return "hours"
            Case "minute", "mi", "n" : Return "minutes"
            Case "second", "ss", "s" : Return "seconds"
        End Select
        Return p
    End Function

    Public Const Now As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
End Module
