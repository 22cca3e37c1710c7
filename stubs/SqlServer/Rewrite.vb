' Stands in for SQL Server's T-SQL expression semantics: rewrites a statement's tokens into SQLite text.
Imports System.Globalization
Partial Public Class Engine
    Private Shared ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "XLOCK", "PAGLOCK", "INDEX", "NOWAIT"}
    Private Shared ReadOnly Breaks As New HashSet(Of String) From {
        "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "THEN", "ELSE", "WHEN", "CASE", "AS", "ON", "SET", "IS", "IN", "LIKE", "BETWEEN",
        "ORDER", "GROUP", "BY", "HAVING", "UNION", "JOIN", "VALUES", "INTO", "DISTINCT", "TOP", "LEFT", "INNER", "OUTER", "RIGHT", "CROSS", "EXISTS"}
    Private Shared ReadOnly TextFuncs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "LTRIM", "RTRIM", "UPPER", "LOWER", "SUBSTRING", "REPLACE", "LEFT", "RIGHT", "CONCAT", "REPLICATE", "SPACE", "DB_NAME", "NEWID"}

    Public Function Tr(t As List(Of Tok)) As String
        Return Tr(t, 0, t.Count)
    End Function

    Private Function Tr(t As List(Of Tok), a As Integer, b As Integer) As String
        Dim sb As New StringBuilder(), limit As String = Nothing, chain = False, i = a
        While i < b
            Dim k = t(i), nx = If(i + 1 < b, t(i + 1), New Tok("o"c, "")), n2 = If(i + 2 < b, t(i + 2), New Tok("o"c, ""))
            If (k.Kind = "w"c OrElse k.Kind = "q"c) AndAlso k.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso nx.Is_(".") Then i += 2 : Continue While
            ' A database name before the schema (db.dbo.X or db..X) is dropped here as well, so X
            ' resolves in the current database's file, while SQL Server would read the other
            ' database.
            If (k.Kind = "w"c OrElse k.Kind = "q"c) AndAlso nx.Is_(".") AndAlso (n2.Is_(".") OrElse ((n2.Kind = "w"c OrElse n2.Kind = "q"c) AndAlso n2.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase))) Then
                i += If(n2.Is_("."), 3, 2) : Continue While
            End If
            Select Case k.Kind
                Case "s"c : sb.Append(Q(DateLiteral(k.Text)))
                Case "x"c : sb.Append("X'" & If(k.Text.Length Mod 2 = 1, "0", "") & k.Text & "'")
                Case "q"c : sb.Append(Name(k.Text))
                Case "n"c : sb.Append(k.Text)
                Case "v"c
                    Dim tv As Var = Nothing
                    sb.Append(If(Vars.TryGetValue(k.Text, tv) AndAlso tv.Type = "TABLE", Name(k.Text), VarSql(k.Text)))
                Case "o"c
                    If k.Is_("(") Then
                        Dim c = Matching(t, i)
                        If nx.Is_("MAX") AndAlso n2.Is_(")") Then i += 3 : Continue While
                        ' Table hints in parentheses are dropped here, so NOLOCK, UPDLOCK,
                        ' HOLDLOCK and the rest have no effect, unlike SQL Server, which honors
                        ' them.
                        If Hints.Contains(nx.Text) Then i = c + 1 : Continue While
                        sb.Append("(" & Tr(t, i + 1, Math.Min(c, b)) & ")")
                        i = c + 1 : sb.Append(" ") : Continue While
                    ElseIf k.Is_("+") AndAlso (chain OrElse Stringy(t, i - 1, True) OrElse Stringy(t, i + 1, False)) Then
                        sb.Append("||") : chain = True
                    Else
                        If Not k.Is_("+", "-", "*", "/", ".") Then chain = False
                        sb.Append(k.Text)
                    End If
                Case Else
                    Dim u = k.U
                    If Breaks.Contains(u) Then chain = False
                    If (u = "SYS" OrElse u = "INFORMATION_SCHEMA") AndAlso nx.Is_(".") Then
                        Dim obj = n2.Text.ToLowerInvariant()
                        If u <> "SYS" Then obj = n2.Text.ToUpperInvariant()
                        If obj = "databases" OrElse obj = "master_files" Then DbList()
                        sb.Append(Name(k.Text.ToLowerInvariant().Replace("information_schema", "INFORMATION_SCHEMA") & "." & obj))
                        i += 3 : sb.Append(" ") : Continue While
                    End If
                    If u = "SYSDATABASES" Then DbList() : sb.Append(Name("sys.databases")) : i += 1 : sb.Append(" ") : Continue While
                    If u = "TOP" Then
                        If nx.Is_("(") Then
                            Dim c = Matching(t, i + 1)
                            limit = Tr(t, i + 2, c) : i = c + 1
                        Else
                            limit = nx.Text : i += 2
                        End If
                        ' TOP n PERCENT becomes LIMIT n here, so it returns n rows rather than n
                        ' percent of the rows as in SQL Server.
                        If i < b AndAlso t(i).Is_("PERCENT") Then i += 1
                        Continue While
                    End If
                    If u = "WITH" AndAlso nx.Is_("(") AndAlso Hints.Contains(n2.Text) Then i = Matching(t, i + 1) + 1 : Continue While
                    ' COLLATE and its collation name are skipped, so an explicit collation changes
                    ' no comparison here, unlike SQL Server.
                    If u = "COLLATE" Then i += 2 : Continue While
                    If u = "CURRENT_TIMESTAMP" Then sb.Append(Now) : i += 1 : sb.Append(" ") : Continue While
                    If nx.Is_("(") Then
                        Dim f = Func(t, i, u)
                        If f IsNot Nothing Then sb.Append(f) : i = Matching(t, i + 1) + 1 : sb.Append(" ") : Continue While
                    End If
                    sb.Append(k.Text)
            End Select
            sb.Append(" ")
            i += 1
        End While
        If limit IsNot Nothing Then sb.Append(" LIMIT " & limit)
        Return sb.ToString()
    End Function

    ' Dates written as yyyy/MM/dd, MM/dd/yyyy, yyyyMMdd or yyyy-MM-ddTHH:mm:ss are read by SQL Server as dates; here they become
    ' the stored form yyyy-MM-dd HH:mm:ss.fff, so that they compare with stored dates.
    Private Shared Function DateLiteral(s As String) As String
        Dim d As DateTime
        If s.Length >= 8 AndAlso s.Length <= 23 AndAlso Regex.IsMatch(s, "^(\d{4}/\d\d/\d\d|\d\d/\d\d/\d{4}|\d{4}-\d\d-\d\dT\d|(19|20)\d{6}$)") AndAlso
           DateTime.TryParseExact(s, {"yyyyMMdd", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyy/MM/dd HH:mm", "MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss", "MM/dd/yyyy HH:mm",
                                      "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
            Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        End If
        Return s
    End Function

    ' Whether the operand at t(i) is text, so that + joins strings.
    Private Function Stringy(t As List(Of Tok), i As Integer, before As Boolean) As Boolean
        If i < 0 OrElse i >= t.Count Then Return False
        Dim k = t(i)
        If k.Kind = "s"c Then Return True
        If k.Kind = "v"c Then
            Dim v As Var = Nothing
            If Not Vars.TryGetValue(k.Text, v) Then Return False
            Return TypeOf v.Value Is String OrElse (v.Type IsNot Nothing AndAlso Regex.IsMatch(v.Type, "char|text|sysname", RegexOptions.IgnoreCase))
        End If
        Dim fn As Tok = Nothing, open = -1
        If before AndAlso k.Is_(")") Then
            Dim d = 0
            For j = i To 0 Step -1
                If t(j).Is_(")") Then d += 1
                If t(j).Is_("(") Then d -= 1 : If d = 0 Then open = j : Exit For
            Next
            If open > 0 Then fn = t(open - 1)
        ElseIf Not before AndAlso k.Kind = "w"c AndAlso i + 1 < t.Count AndAlso t(i + 1).Is_("(") Then
            fn = k : open = i + 1
        End If
        If fn Is Nothing Then Return False
        If TextFuncs.Contains(fn.Text) Then Return True
        If fn.Is_("ISNULL", "COALESCE", "IIF") AndAlso t.Skip(open).Take(Matching(t, open) - open).Any(Function(x) x.Kind = "s"c) Then Return True
        If fn.Is_("CAST", "CONVERT") Then
            Return t.Skip(open).Take(Matching(t, open) - open).Any(Function(x) x.Kind = "w"c AndAlso Regex.IsMatch(x.Text, "^n?(var)?char$|^n?text$|^sysname$", RegexOptions.IgnoreCase))
        End If
        Return False
    End Function

    ' The date 0 is SQL Server's base date (dateadd(dd, datediff(dd, 0, X), 0) is X's day).
    Private Shared Function BaseDate(d As String) As String
        Return If(d.Trim() = "0", "'1900-01-01'", d)
    End Function

    Private Function VarSql(v As String) As String
        Select Case v.ToUpperInvariant()
            Case "@@IDENTITY" : Return "last_insert_rowid()"
            Case "@@ROWCOUNT" : Return RowCount.ToString()
            Case "@@TRANCOUNT" : Return TranCount.ToString()
            Case "@@FETCH_STATUS" : Return FetchStatus.ToString()
            ' @@ERROR is always 0 here, while SQL Server gives the error number of the last
            ' statement.
            Case "@@ERROR" : Return "0"
            Case "@@SPID" : Return "51"
            Case "@@VERSION" : Return Q("Microsoft SQL Server stand-in on SQLite")
            Case "@@SERVERNAME" : Return Q("SqlServer")
        End Select
        Return v
    End Function

    ' sys.databases and sys.master_files as they stand now: one database per file of the data folder.
    Private Sub DbList()
        Exec("DROP TABLE IF EXISTS temp.""sys.databases""; DROP TABLE IF EXISTS temp.""sys.master_files"";
              CREATE TEMP TABLE ""sys.databases"" (name TEXT COLLATE NOCASE, database_id INT, dbid INT);
              CREATE TEMP TABLE ""sys.master_files"" (database_id INT, file_id INT, type INT, name TEXT COLLATE NOCASE, physical_name TEXT, size INT)")
        Dim n = 0
        For Each f In Directory.GetFiles(DataDir, "*.db").OrderBy(Function(x) x)
            n += 1
            Dim size = New FileInfo(f).Length + If(File.Exists(f & "-wal"), New FileInfo(f & "-wal").Length, 0)
            Dim vals As New Dictionary(Of String, Object) From {{"@n", Path.GetFileNameWithoutExtension(f)}, {"@i", n}, {"@f", f}, {"@s", (size + 8191) \ 8192}}
            Using c = Command("INSERT INTO ""sys.databases"" VALUES (@n, @i, @i); INSERT INTO ""sys.master_files"" VALUES (@i, 1, 0, @n, @f, @s)", vals)
                c.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ' A T-SQL function call at t(i) rewritten for SQLite, or Nothing when SQLite has it as it is.
    Private Function Func(t As List(Of Tok), i As Integer, u As String) As String
        Dim a = Args(t, i + 1)
        Dim arg = Function(n As Integer) If(n < a.Count, Tr(t, a(n).Item1, a(n).Item2), "NULL")
        Dim typeOf_ = Function(n As Integer) If(n < a.Count, String.Join("", t.Skip(a(n).Item1).Take(a(n).Item2 - a(n).Item1).Select(Function(x) x.Text)), "").ToUpperInvariant()
        Select Case u
            Case "ISNULL" : Return "ifnull(" & arg(0) & ", " & arg(1) & ")"
            Case "LEN" : Return "length(rtrim(" & arg(0) & "))"
            Case "DATALENGTH" : Return "length(" & arg(0) & ")"
            Case "GETDATE", "SYSDATETIME" : Return Now
            Case "GETUTCDATE", "SYSUTCDATETIME" : Return "strftime('%Y-%m-%d %H:%M:%f','now')"
            Case "SCOPE_IDENTITY" : Return "last_insert_rowid()"
            Case "IDENT_CURRENT" : Return "(SELECT seq FROM sqlite_sequence WHERE name = " & ObjName(arg(0)) & ")"
            Case "OBJECT_ID" : Return "(SELECT id FROM sysobjects WHERE name = " & ObjName(arg(0)) & ")"
            Case "COL_NAME" : Return "(SELECT name FROM ""sys.columns"" WHERE object_id = " & arg(0) & " AND column_id = " & arg(1) & ")"
            Case "DB_NAME" : Return Q(Db)
            Case "SERVERPROPERTY"
                ' Only these four properties give a value here; any other property name gives
                ' NULL, though SQL Server answers many more.
                Return "(CASE upper(" & arg(0) & ") WHEN 'PRODUCTVERSION' THEN '14.0.1000.169' WHEN 'PRODUCTLEVEL' THEN 'RTM' WHEN 'SERVERNAME' THEN 'SqlServer' WHEN 'MACHINENAME' THEN 'SqlServer' END)"
            Case "COL_LENGTH"
                Return "(SELECT CASE WHEN instr(type, '(') > 0 THEN CAST(substr(type, instr(type, '(') + 1) AS INTEGER) * (CASE WHEN upper(type) LIKE 'N%' THEN 2 ELSE 1 END) " &
                       "WHEN upper(type) LIKE '%CHAR%' OR upper(type) LIKE '%TEXT%' OR upper(type) LIKE '%BINARY%' THEN -1 WHEN upper(type) LIKE 'BIGINT%' THEN 8 WHEN upper(type) LIKE 'SMALLINT%' THEN 2 " &
                       "WHEN upper(type) LIKE 'TINYINT%' OR upper(type) LIKE 'BIT%' THEN 1 WHEN upper(type) LIKE 'INT%' THEN 4 WHEN upper(type) LIKE 'UNIQUEIDENTIFIER%' THEN 16 ELSE 8 END " &
                       "FROM pragma_table_info(" & ObjName(arg(0)) & ") WHERE name = " & arg(1) & " COLLATE NOCASE)"
            ' Each of these is 'sa' here whatever login connected, HOST_NAME included, which in
            ' SQL Server gives the client's workstation name.
            Case "SUSER_SNAME", "USER_NAME", "SUSER_NAME", "HOST_NAME" : Return Q("sa")
            Case "ERROR_MESSAGE" : Return Q(LastError)
            ' ERROR_NUMBER is 50000 here for any caught error, where SQL Server gives the caught
            ' error's own number.
            Case "ERROR_NUMBER" : Return "50000"
            Case "NEWID" : Return "(SELECT upper(substr(h,1,8)||'-'||substr(h,9,4)||'-'||substr(h,13,4)||'-'||substr(h,17,4)||'-'||substr(h,21)) FROM (SELECT hex(randomblob(16)) AS h))"
            ' A third argument to CHARINDEX, the start position, is ignored here, unlike SQL
            ' Server.
            Case "CHARINDEX" : Return "instr(" & arg(1) & ", " & arg(0) & ")"
            Case "LEFT" : Return "substr(" & arg(0) & ", 1, " & arg(1) & ")"
            Case "RIGHT" : Return "substr(" & arg(0) & ", -(" & arg(1) & "))"
            Case "SPACE" : Return "substr(printf('%4000s',''), 1, " & arg(0) & ")"
            Case "REPLICATE" : Return "replace(substr(printf('%4000s',''), 1, " & arg(1) & "), ' ', " & arg(0) & ")"
            Case "CONCAT" : Return "(" & String.Join(" || ", Enumerable.Range(0, a.Count).Select(Function(n) "ifnull(" & arg(n) & ", '')")) & ")"
            Case "YEAR" : Return "CAST(strftime('%Y', " & arg(0) & ") AS INTEGER)"
            Case "MONTH" : Return "CAST(strftime('%m', " & arg(0) & ") AS INTEGER)"
            Case "DAY" : Return "CAST(strftime('%d', " & arg(0) & ") AS INTEGER)"
            Case "DATEPART"
                Dim f = New Dictionary(Of String, String) From {{"years", "%Y"}, {"months", "%m"}, {"days", "%d"}, {"hours", "%H"}, {"minutes", "%M"}, {"seconds", "%S"}}
                Dim p = DatePart(typeOf_(0))
                ' Parts missing from this table, such as q or wk, give the day of the month here,
                ' and so do dy and y; SQL Server gives the quarter, the week or the day of the
                ' year for these.
                Return "CAST(strftime('" & If(f.ContainsKey(p), f(p), "%d") & "', " & arg(1) & ") AS INTEGER)"
            Case "DATEADD"
                Dim part = DatePart(typeOf_(0))
                If part = "months" OrElse part = "years" Then
                    Dim d = BaseDate(arg(2)), n = "((" & arg(1) & ")" & If(part = "years", " * 12", "") & ")"
                    Return "(CASE WHEN strftime('%d', " & d & ", " & n & " || ' months') <> strftime('%d', " & d & ") THEN strftime('%Y-%m-%d', " & d &
                           ", 'start of month', (" & n & " + 1) || ' months', '-1 day') || strftime(' %H:%M:%f', " & d & ") ELSE strftime('%Y-%m-%d %H:%M:%f', " & d & ", " & n & " || ' months') END)"
                End If
                ' Parts other than year, month, day, hour, minute and second reach SQLite as
                ' modifiers it does not know (for example '2 week'), so DATEADD by week or quarter
                ' gives NULL here, unlike SQL Server.
                Return "strftime('%Y-%m-%d %H:%M:%f', " & BaseDate(arg(2)) & ", (" & arg(1) & ") || ' " & DatePart(typeOf_(0)) & "')"
            Case "DATEDIFF"
                Dim x = BaseDate(arg(1)), y = BaseDate(arg(2))
                Select Case DatePart(typeOf_(0))
                    Case "years" : Return "(CAST(strftime('%Y'," & y & ") AS INTEGER) - CAST(strftime('%Y'," & x & ") AS INTEGER))"
                    Case "months" : Return "((CAST(strftime('%Y'," & y & ") AS INTEGER) - CAST(strftime('%Y'," & x & ") AS INTEGER)) * 12 + CAST(strftime('%m'," & y & ") AS INTEGER) - CAST(strftime('%m'," & x & ") AS INTEGER))"
                    ' Hours, minutes and seconds are counted here as elapsed time truncated, not
                    ' as boundaries crossed the way SQL Server counts them: from 10:59 to 11:01
                    ' this gives 0 hours, where SQL Server gives 1.
                    Case "hours" : Return "CAST((julianday(" & y & ") - julianday(" & x & ")) * 24 AS INTEGER)"
                    Case "minutes" : Return "CAST((julianday(" & y & ") - julianday(" & x & ")) * 1440 AS INTEGER)"
                    Case "seconds" : Return "CAST((julianday(" & y & ") - julianday(" & x & ")) * 86400 AS INTEGER)"
                End Select
                Return "CAST(julianday(date(" & y & ")) - julianday(date(" & x & ")) AS INTEGER)"
            Case "CONVERT"
                Dim ty = typeOf_(0)
                Dim style = If(a.Count > 2, CInt(Val(typeOf_(2))), -1)
                If Regex.IsMatch(ty, "CHAR|TEXT") AndAlso DateFormats.ContainsKey(style) Then
                    Return "strftime('" & DateFormats(style) & "', " & arg(1) & ")"
                End If
                If Regex.IsMatch(ty, "DATE") AndAlso (style = 103 OrElse style = 3) Then
                    Dim v = arg(1)
                    Return "(substr(" & v & ",7,4)||'-'||substr(" & v & ",4,2)||'-'||substr(" & v & ",1,2)||substr(" & v & ",11))"
                End If
                Return CastTo(arg(1), ty)
            Case "CAST"
                Dim r = a(0), asAt = -1, d = 0
                For j = r.Item1 To r.Item2 - 1
                    If t(j).Is_("(") Then d += 1
                    If t(j).Is_(")") Then d -= 1
                    If d = 0 AndAlso t(j).Is_("AS") Then asAt = j
                Next
                If asAt < 0 Then Return Nothing
                Return CastTo(Tr(t, r.Item1, asAt), String.Join("", t.Skip(asAt + 1).Take(r.Item2 - asAt - 1).Select(Function(x) x.Text)).ToUpperInvariant())
        End Select
        Return Nothing
    End Function

    Private Shared Function CastTo(v As String, ty As String) As String
        If ty.StartsWith("DATETIME") OrElse ty = "SMALLDATETIME" Then Return "strftime('%Y-%m-%d %H:%M:%f', " & v & ")"
        If ty = "DATE" Then Return "date(" & v & ")"
        If Regex.IsMatch(ty, "CHAR|TEXT|SYSNAME") Then Return "CAST(" & v & " AS TEXT)"
        If ty = "BIT" Then Return "(CASE upper(" & v & ") WHEN 'TRUE' THEN 1 WHEN 'FALSE' THEN 0 ELSE CAST(" & v & " AS INTEGER) <> 0 END)"
        If ty.Contains("INT") Then Return "CAST(" & v & " AS INTEGER)"
        If Regex.IsMatch(ty, "FLOAT|REAL") Then Return "CAST(" & v & " AS REAL)"
        If Regex.IsMatch(ty, "DECIMAL|NUMERIC|MONEY") Then
            Dim m = Regex.Match(ty, ",(\d+)")
            ' DECIMAL, NUMERIC and MONEY become a rounded floating-point value here, not SQL
            ' Server's exact decimal, so values with many digits can lose precision.
            Return "round(CAST(" & v & " AS REAL), " & If(m.Success, m.Groups(1).Value, If(ty.Contains("MONEY"), "4", "0")) & ")"
        End If
        Return v
    End Function

    ' A name given as text ('dbo.X', '[X]', 'tempdb..#X') reduced to the bare object name.
    Private Shared Function ObjName(e As String) As String
        Return "replace(replace(replace(replace(replace(" & e & ", '[', ''), ']', ''), 'tempdb..', ''), 'dbo.', ''), 'DBO.', '')"
    End Function

    ' CREATE TABLE: identity columns become SQLite's autoincrement key; text columns compare without case, as SQL Server's.
    Private Function CreateTable(t As List(Of Tok)) As String
        Dim open = t.FindIndex(Function(x) x.Is_("("))
        Dim nameTok = t(open - 1)
        Dim head = "CREATE " & If(nameTok.Text.StartsWith("#"), "TEMP ", "") & "TABLE " & Tr(t, 2, open)
        Dim parts As New List(Of String), identity = False
        For Each r In Args(t, open)
            Dim d = t.GetRange(r.Item1, r.Item2 - r.Item1).Where(Function(x) Not x.Is_("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL")).ToList()
            Dim w = d.FindIndex(Function(x) x.Is_("WITH"))
            If w >= 0 AndAlso w + 1 < d.Count AndAlso d(w + 1).Is_("(") Then d.RemoveRange(w, Matching(d, w + 1) - w + 1)
            Dim onAt = d.FindIndex(Function(x) x.Is_("ON"))
            If onAt >= 0 AndAlso onAt + 1 < d.Count AndAlso d(onAt + 1).Text.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) Then d.RemoveRange(onAt, 2)
            If d(0).Is_("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK") Then
                If identity AndAlso d.Any(Function(x) x.Is_("PRIMARY")) Then Continue For
                parts.Add(Tr(d)) : Continue For
            End If
            If d.Any(Function(x) x.Is_("IDENTITY")) Then
                ' The seed and increment given to IDENTITY are ignored here; SQLite's
                ' autoincrement key numbers rows upward by one, whatever seed and step SQL Server
                ' would use.
                parts.Add(Name(d(0).Text) & " INTEGER PRIMARY KEY AUTOINCREMENT") : identity = True : Continue For
            End If
            Dim df = d.FindIndex(Function(x) x.Is_("DEFAULT"))
            If df >= 0 AndAlso df + 1 < d.Count AndAlso Not d(df + 1).Is_("(") Then
                Dim e = If(df + 2 < d.Count AndAlso d(df + 2).Is_("("), Matching(d, df + 2) + 1, df + 2)
                d.Insert(e, New Tok("o"c, ")")) : d.Insert(df + 1, New Tok("o"c, "("))
            End If
            Dim sql = Tr(d)
            ' SQLite's NOCASE folds only ASCII letters, so accented letters still compare by case
            ' here, unlike SQL Server's case-insensitive collations.
            If d.Count > 1 AndAlso Regex.IsMatch(d(1).Text, "char|text|sysname|xml", RegexOptions.IgnoreCase) Then
                Dim afterType = If(d.Count > 2 AndAlso d(2).Is_("("), Matching(d, 2) + 1, 2)
                sql = Tr(d, 0, afterType) & " COLLATE NOCASE " & Tr(d, afterType, d.Count)
            End If
            parts.Add(sql)
        Next
        Return head & " (" & Regex.Replace(String.Join(", ", parts), "(\w+)\s*\(\s*(\d+)\s*(?:,\s*(\d+)\s*)?\)", Function(m) m.Groups(1).Value & "(" & m.Groups(2).Value & If(m.Groups(3).Success, "," & m.Groups(3).Value, "") & ")") & ")"
    End Function
End Class
