' Stands in for SQL Server's query engine: one SQLite file per database, variables, control flow, stored procedures,
' cursors, transactions and catalog views, for one client session.
Imports System.Globalization
Imports Mono.Data.Sqlite

Public Class Var
    Public Value As Object = DBNull.Value, Type As String
End Class

Public Class Cursor
    Public Query As List(Of Tok), Rows As ResultSet, Pos As Integer
End Class

Friend Class ReturnSignal : Inherits Exception
    Public Status As Integer
End Class
Friend Class LoopSignal : Inherits Exception
    Public IsBreak As Boolean
End Class

Partial Public Class Engine
    Public ReadOnly DataDir As String
    Public Db As String
    Private Conn As SqliteConnection
    Private Vars As New Dictionary(Of String, Var)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Cursors As New Dictionary(Of String, Cursor)(StringComparer.OrdinalIgnoreCase)
    Private NoCount, FmtOnly, NoBrowse As Boolean
    Private TranCount, FetchStatus As Integer
    ' A transaction begun whose SQLite transaction waits for its first write: until then other sessions write, and reads see
    ' what they committed, as under SQL Server's read committed.
    Private Pending As Boolean
    Private RowCount As Long
    Private LastError As String = ""
    Private Outs As List(Of Outcome)

    Public Sub New(dataDir As String)
        Me.DataDir = dataDir
    End Sub

    Private Function FileOf(name As String) As String
        Return Path.Combine(DataDir, name & ".db")
    End Function

    Public Sub Open(name As String)
        Dim f = FileOf(name)
        If Not File.Exists(f) AndAlso Not {"master", "tempdb", "model", "msdb"}.Contains(name.ToLowerInvariant()) Then
            Throw New SqlFault("Cannot open database """ & name & """. It does not exist.", 4060, 11)
        End If
        Close()
        ' Mono.Data.Sqlite sets the journal mode at each open (Delete unless told), which would wait on any open transaction.
        Conn = New SqliteConnection("Data Source=" & f & ";Journal Mode=WAL")
        Conn.Open()
        Db = name
        Exec("PRAGMA busy_timeout = 15000;
              CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, src TEXT);
              CREATE TABLE IF NOT EXISTS __types (name TEXT PRIMARY KEY COLLATE NOCASE, src TEXT);
              CREATE TEMP VIEW sysobjects AS
                SELECT name, rowid AS id, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS xtype, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS type, 1 AS uid
                  FROM main.sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%' AND name NOT IN ('__procs', '__types')
                UNION ALL SELECT name, 100000 + rowid, 'P', 'P', 1 FROM main.__procs
                UNION ALL SELECT name, 200000 + rowid, 'U', 'U', 1 FROM temp.sqlite_master WHERE type = 'table';
              CREATE TEMP VIEW ""sys.objects"" AS SELECT name, id AS object_id, xtype AS type, 1 AS schema_id,
                CASE xtype WHEN 'U' THEN 'USER_TABLE' WHEN 'V' THEN 'VIEW' ELSE 'SQL_STORED_PROCEDURE' END AS type_desc FROM sysobjects;
              CREATE TEMP VIEW ""sys.tables"" AS SELECT * FROM ""sys.objects"" WHERE type = 'U';
              CREATE TEMP VIEW ""sys.procedures"" AS SELECT * FROM ""sys.objects"" WHERE type = 'P';
              CREATE TEMP VIEW sysindexes AS SELECT name, (SELECT id FROM sysobjects o WHERE o.name = m.tbl_name) AS id FROM main.sqlite_master m WHERE type = 'index';
              CREATE TEMP VIEW ""sys.indexes"" AS SELECT name, id AS object_id FROM sysindexes;
              CREATE TEMP VIEW ""sys.columns_"" AS SELECT p.name AS name, o.id AS object_id, p.cid + 1 AS column_id, m.name AS table_name, p.type AS type,
                p.""notnull"" AS nn, p.dflt_value AS dflt FROM main.sqlite_master m JOIN pragma_table_info(m.name) p JOIN sysobjects o ON o.name = m.name WHERE m.type = 'table';
              CREATE TEMP VIEW ""sys.columns"" AS SELECT name, object_id, column_id FROM ""sys.columns_"";
              CREATE TEMP VIEW ""sys.types"" AS SELECT name, 1 AS is_table_type, 1 AS is_user_defined FROM main.__types;
              CREATE TEMP VIEW ""sys.default_constraints"" AS SELECT 'DF_' || table_name || '_' || name AS name, object_id AS parent_object_id,
                column_id AS parent_column_id, dflt AS definition FROM ""sys.columns_"" WHERE dflt IS NOT NULL;
              CREATE TEMP VIEW syscolumns AS SELECT name, object_id AS id, column_id AS colid FROM ""sys.columns_"";
              CREATE TEMP VIEW ""INFORMATION_SCHEMA.TABLES"" AS SELECT " & Q(name) & " AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME,
                CASE xtype WHEN 'V' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM sysobjects WHERE xtype IN ('U','V') AND id < 200000;
              CREATE TEMP VIEW ""INFORMATION_SCHEMA.COLUMNS"" AS SELECT " & Q(name) & " AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, table_name AS TABLE_NAME,
                name AS COLUMN_NAME, column_id AS ORDINAL_POSITION, dflt AS COLUMN_DEFAULT, CASE WHEN nn THEN 'NO' ELSE 'YES' END AS IS_NULLABLE,
                lower(CASE WHEN instr(type, '(') > 0 THEN substr(type, 1, instr(type, '(') - 1) ELSE type END) AS DATA_TYPE,
                CASE WHEN instr(type, '(') > 0 THEN CAST(substr(type, instr(type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH,
                CASE WHEN type LIKE 'decimal%' OR type LIKE 'numeric%' THEN ifnull(CAST(substr(type, nullif(instr(type, '('), 0) + 1) AS INTEGER), 18) END AS NUMERIC_PRECISION,
                CASE WHEN type LIKE 'decimal%' OR type LIKE 'numeric%' THEN ifnull(CAST(substr(type, nullif(instr(type, ','), 0) + 1) AS INTEGER), 0) END AS NUMERIC_SCALE FROM ""sys.columns_"";
              CREATE TEMP VIEW ""INFORMATION_SCHEMA.ROUTINES"" AS SELECT " & Q(name) & " AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME,
                'PROCEDURE' AS ROUTINE_TYPE FROM main.__procs;")
    End Sub

    ' A pooled connection handed out again: temp tables, variables, cursors, options and open work go.
    Public Sub Reset()
        If TranCount > 0 AndAlso Not Pending Then Exec("ROLLBACK")
        TranCount = 0 : Pending = False : NoCount = False : FmtOnly = False : NoBrowse = False
        Vars.Clear() : Cursors.Clear()
        For Each row In Query("SELECT name FROM temp.sqlite_master WHERE type = 'table'").Rows
            Exec("DROP TABLE temp." & Name(CStr(row(0))))
        Next
    End Sub

    Public Sub Close()
        If Conn IsNot Nothing Then Conn.Dispose() : Conn = Nothing
    End Sub

    ' ---- entry points ----
    Public Sub Batch(sql As String, pars As List(Of Param), outs As List(Of Outcome))
        Me.Outs = outs
        Dim saved = Vars
        If pars IsNot Nothing Then
            Vars = New Dictionary(Of String, Var)(StringComparer.OrdinalIgnoreCase)
            For Each p In pars : Vars(p.Name) = New Var With {.Value = p.Value} : Next
        End If
        Try
            ' Variables live on across the GO parts here. In SQL Server, GO is only a client
            ' tool's separator: the server itself rejects it as a syntax error, and each part a
            ' tool sends is its own batch with its own variables.
            For Each part In Regex.Split(sql, "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                ' Any error ends the whole call, later GO parts included. SQL Server ends only the
                ' statement for many errors, such as a constraint violation, and goes on with the
                ' rest of the batch.
                Run(Parse(Lex(part)))
            Next
        Catch ex As ReturnSignal
        Finally
            If pars IsNot Nothing Then
                For Each p In pars.Where(Function(x) x.IsOutput) : p.Value = Vars(p.Name).Value : Next
                Vars = saved
            End If
        End Try
    End Sub

    Public Function CallProc(name As String, pars As List(Of Param), outs As List(Of Outcome)) As Integer
        Me.Outs = outs
        Dim bare = Regex.Replace(name, "^.*\.|[\[\]]", "")
        If bare.StartsWith("sp_tablecollations", StringComparison.OrdinalIgnoreCase) Then TableCollations(CStr(pars(0).Value)) : Return 0
        Dim src = Scalar("SELECT src FROM __procs WHERE name = @n", New Dictionary(Of String, Object) From {{"@n", bare}})
        If src Is Nothing OrElse TypeOf src Is DBNull Then Throw New SqlFault("Could not find stored procedure '" & name & "'.", 2812)
        Dim t = Lex(CStr(src))
        Dim asAt = ProcHeader(t)
        Dim saved = Vars, savedNoCount = NoCount
        Vars = New Dictionary(Of String, Var)(StringComparer.OrdinalIgnoreCase)
        Dim decl = ProcParams(t, asAt)
        For n = 0 To decl.Count - 1
            Dim d = decl(n)
            ' A named argument that the procedure does not declare is ignored; SQL Server fails
            ' with error 8145, saying it is not a parameter of the procedure.
            Dim given = pars.FirstOrDefault(Function(p) d.Item1.Equals(p.Name, StringComparison.OrdinalIgnoreCase))
            If given Is Nothing AndAlso n < pars.Count AndAlso String.IsNullOrEmpty(pars(n).Name) Then given = pars(n)
            Dim v As New Var With {.Type = d.Item2}
            If given IsNot Nothing Then
                v.Value = Coerce(given.Value, d.Item2)
            ElseIf d.Item3 IsNot Nothing Then
                v.Value = Coerce(Eval(d.Item3), d.Item2)
            ElseIf Not d.Item4 Then
                Vars = saved
                Throw New SqlFault("Procedure or function '" & bare & "' expects parameter '" & d.Item1 & "', which was not supplied.", 201)
            End If
            Vars(d.Item1) = v
        Next
        Dim status = 0
        Try
            Run(Parse(t.Skip(asAt + 1).ToList()))
        Catch ex As ReturnSignal
            status = ex.Status
        Finally
            For Each p In pars
                Dim key = If(String.IsNullOrEmpty(p.Name) AndAlso pars.IndexOf(p) < decl.Count, decl(pars.IndexOf(p)).Item1, p.Name)
                If p.IsOutput AndAlso key IsNot Nothing AndAlso Vars.ContainsKey(key) Then p.Value = Vars(key).Value
            Next
            ' Temp tables the procedure created stay for the rest of the session; SQL Server drops
            ' a #table when the procedure that created it ends.
            Vars = saved : NoCount = savedNoCount
        End Try
        Return status
    End Function

    Public Function BulkInsert(table As String, names As List(Of String), rows As List(Of Object())) As Integer
        Dim target = Tr(Lex(table))
        Dim sql = "INSERT INTO " & target & " (" & String.Join(", ", names.Select(Function(x) Name(x))) & ") VALUES (" &
                  String.Join(", ", names.Select(Function(x, n) "@p" & n)) & ")"
        Dim own = TranCount = 0
        If own Then Exec("BEGIN")
        Try
            For Each r In rows
                ' Each row goes in as an ordinary INSERT, so CHECK and foreign-key constraints are
                ' enforced, which a SQL Server bulk load skips unless it is asked to check them.
                Using c = Command(sql, Enumerable.Range(0, names.Count).ToDictionary(Function(n) "@p" & n, Function(n) Bindable(r(n))))
                    Wrap(sql, Function() c.ExecuteNonQuery())
                End Using
            Next
            If own Then Exec("COMMIT")
        Catch
            If own Then Exec("ROLLBACK")
            Throw
        End Try
        Return rows.Count
    End Function

    ' ---- statements ----
    Private Sub Run(list As List(Of Stmt))
        For Each s In list : RunOne(s) : Next
    End Sub

    Private Sub RunOne(s As Stmt)
        Select Case s.Kind
            Case "BLOCK" : Run(s.Body)
            Case "IF"
                If Truth(s.Cond) Then
                    Run(s.Body)
                ElseIf s.Alt IsNot Nothing Then
                    Run(s.Alt)
                End If
            Case "WHILE"
                While Truth(s.Cond)
                    Try
                        Run(s.Body)
                    Catch ex As LoopSignal
                        If ex.IsBreak Then Exit While
                    End Try
                End While
            Case "BREAK", "CONTINUE" : Throw New LoopSignal With {.IsBreak = s.Kind = "BREAK"}
            Case "TRY"
                Try
                    Run(s.Body)
                Catch ex As Exception When TypeOf ex Is SqlFault OrElse TypeOf ex Is SqliteException
                    LastError = ex.Message
                    If s.Alt IsNot Nothing Then Run(s.Alt)
                End Try
            Case "RETURN"
                Throw New ReturnSignal With {.Status = If(s.Toks.Count > 1, CInt(Eval(s.Toks.Skip(1).ToList())), 0)}
            Case "BEGINTRAN"
                If TranCount = 0 Then Pending = True
                TranCount += 1
            Case "COMMIT"
                If TranCount = 1 AndAlso Not Pending Then Exec("COMMIT")
                TranCount = Math.Max(0, TranCount - 1) : Pending = Pending AndAlso TranCount > 0
            Case "ROLLBACK"
                If TranCount > 0 AndAlso Not Pending Then Exec("ROLLBACK")
                TranCount = 0 : Pending = False
            ' PRINT sends nothing back, where SQL Server sends its text as an informational
            ' message. DEALLOCATE does nothing and CLOSE forgets the cursor, so a closed cursor
            ' cannot be opened again as it can in SQL Server.
            Case "PRINT", "DEALLOCATE"
            Case "CLOSE" : Cursors.Remove(s.Toks(s.Toks.Count - 1).Text)
            Case "USE" : Open(s.Toks(1).Text)
            Case "DECLARE" : DeclareStmt(s.Toks)
            Case "SET" : SetStmt(s.Toks)
            Case "EXEC", "EXECUTE" : ExecStmt(s.Toks)
            Case "OPEN"
                Dim c = Cursors(s.Toks(s.Toks.Count - 1).Text)
                ' All rows are read at OPEN, so changes made to the tables while the cursor is
                ' open are not seen, as with a STATIC cursor.
                c.Rows = Query(Tr(c.Query)) : c.Pos = 0
            Case "FETCH"
                ' Every FETCH moves to the next row whatever direction it names; FIRST, PRIOR,
                ' LAST and ABSOLUTE are not honoured.
                Dim into = s.Toks.FindIndex(Function(x) x.Is_("INTO"))
                Dim c = Cursors(s.Toks(into - 1).Text)
                If c.Pos < c.Rows.Rows.Count Then
                    Dim row = c.Rows.Rows(c.Pos)
                    Dim targets = s.Toks.Skip(into + 1).Where(Function(x) x.Kind = "v"c).ToList()
                    For n = 0 To targets.Count - 1 : Assign(targets(n).Text, row(n)) : Next
                    c.Pos += 1 : FetchStatus = 0
                Else
                    FetchStatus = -1
                End If
            Case "RAISERROR", "THROW"
                Dim a = If(s.Kind = "THROW", s.Toks.Skip(1).ToList(), Nothing)
                Dim msg As Object, sev = 16
                If a Is Nothing Then
                    Dim r = Args(s.Toks, 1)
                    msg = Eval(s.Toks.GetRange(r(0).Item1, r(0).Item2 - r(0).Item1))
                    If r.Count > 1 Then sev = CInt(Eval(s.Toks.GetRange(r(1).Item1, r(1).Item2 - r(1).Item1)))
                Else
                    Dim c = a.FindIndex(Function(x) x.Is_(","))
                    msg = Eval(a.Skip(c + 1).TakeWhile(Function(x) Not x.Is_(",")).ToList())
                End If
                If a Is Nothing Then
                    Dim r = Args(s.Toks, 1)
                    For n = 3 To r.Count - 1
                        Dim sub_ = AsText(Eval(s.Toks.GetRange(r(n).Item1, r(n).Item2 - r(n).Item1)))
                        msg = New Regex("%[-+ 0#]*\d*[sdiu]").Replace(CStr(msg), sub_.Replace("$", "$$"), 1)
                    Next
                End If
                ' A severity above 18 is sent as 18, and one of 10 or below raises nothing, where
                ' SQL Server sends it as an informational message. Every error here has number
                ' 50000, while THROW in SQL Server keeps the number it is given.
                If sev > 10 Then Throw New SqlFault(CStr(msg), 50000, CByte(Math.Min(sev, 18)))
            Case "CREATE", "ALTER", "DROP" : Ddl(s.Toks)
            Case "BACKUP", "RESTORE" : BackupRestore(s.Toks)
            Case "TRUNCATE"
                Dim target = s.Toks.Last(Function(x) x.Kind = "q"c OrElse x.Kind = "w"c).Text
                Exec("DELETE FROM " & Tr(s.Toks.Skip(2).ToList()))
                If CLng(Scalar("SELECT count(*) FROM sqlite_master WHERE name = 'sqlite_sequence'", Nothing)) > 0 Then Exec("DELETE FROM sqlite_sequence WHERE name = " & Q(target))
            Case "SELECT" : SelectStmt(s.Toks)
            Case "INSERT", "UPDATE", "DELETE", "WITH"
                If JoinedDml(s.Toks) Then Return
                If s.Toks(0).Is_("DELETE") AndAlso s.Toks.Count > 1 AndAlso Not s.Toks(1).Is_("FROM") Then s.Toks.Insert(1, New Tok("w"c, "FROM"))
                If s.Toks(0).Is_("INSERT") AndAlso Not s.Toks(1).Is_("INTO") Then s.Toks.Insert(1, New Tok("w"c, "INTO"))
                Dim ex = s.Toks.FindIndex(Function(x) x.Is_("EXEC", "EXECUTE"))
                If ex > 0 Then InsertExec(s.Toks, ex) : Return
                If s.Toks(0).Is_("WITH") AndAlso s.Toks.Any(Function(x) x.Is_("SELECT")) AndAlso Not s.Toks.Any(Function(x) x.Is_("INSERT", "UPDATE", "DELETE")) Then
                    Result(Query(Tr(s.Toks))) : Return
                End If
                Count(Exec(Tr(s.Toks)))
            Case Else
                Throw New SqlFault("Incorrect syntax near '" & s.Toks(0).Text & "'.", 102)
        End Select
    End Sub

    Private Sub Result(rs As ResultSet)
        RowCount = rs.Rows.Count
        Outs.Add(New Outcome With {.Rows = rs})
    End Sub

    Private Sub Count(n As Long)
        RowCount = n
        If Not NoCount Then Outs.Add(New Outcome With {.Count = n})
    End Sub

    Private Function Truth(cond As List(Of Tok)) As Boolean
        Dim v = Scalar("SELECT CASE WHEN " & Tr(cond) & " THEN 1 ELSE 0 END", Nothing)
        Return Convert.ToInt64(v) = 1
    End Function

    Private Function Eval(toks As List(Of Tok)) As Object
        If toks.Count = 0 Then Return DBNull.Value
        If toks(0).Is_("(") AndAlso toks.Count > 1 AndAlso toks(1).Is_("SELECT") AndAlso Matching(toks, 0) = toks.Count - 1 Then
            Dim rs = Query(Tr(toks.Skip(1).Take(toks.Count - 2).ToList()))
            Return If(rs.Rows.Count > 0, rs.Rows(0)(0), DBNull.Value)
        End If
        Return Scalar("SELECT " & Tr(toks), Nothing)
    End Function

    Private Sub DeclareStmt(t As List(Of Tok))
        If t.Count > 2 AndAlso t(2).Is_("CURSOR") Then
            Dim f = t.FindIndex(Function(x) x.Is_("FOR"))
            Cursors(t(1).Text) = New Cursor With {.Query = t.Skip(f + 1).ToList()}
            Return
        End If
        If t.Count > 2 AndAlso t(2).Is_("TABLE") Then
            Vars(t(1).Text) = New Var With {.Type = "TABLE"}
            ' The table variable is a session temp table, so it outlives the batch, and a ROLLBACK
            ' after a write undoes its rows. SQL Server scopes a table variable to its batch and
            ' leaves its rows out of a rollback.
            Exec("DROP TABLE IF EXISTS temp." & Name(t(1).Text) & "; " & CreateTable(New List(Of Tok) From {New Tok("w"c, "CREATE"), New Tok("w"c, "TABLE"), New Tok("q"c, "#" & t(1).Text)}.Concat(t.Skip(3)).ToList()).Replace(Name("#" & t(1).Text), Name(t(1).Text)))
            Return
        End If
        Dim a = Args(New List(Of Tok) From {New Tok("o"c, "(")}.Concat(t.Skip(1)).Concat({New Tok("o"c, ")")}).ToList(), 0)
        Dim all = New List(Of Tok) From {New Tok("o"c, "(")}.Concat(t.Skip(1)).Concat({New Tok("o"c, ")")}).ToList()
        For Each r In a
            Dim d = all.GetRange(r.Item1, r.Item2 - r.Item1)
            Dim eq = d.FindIndex(Function(x) x.Is_("="))
            Dim type = String.Join("", d.Skip(1).Take(If(eq < 0, d.Count, eq) - 1).Where(Function(x) Not x.Is_("AS")).Select(Function(x) x.Text))
            Dim v As New Var With {.Type = type}
            If eq >= 0 Then v.Value = Coerce(Eval(d.Skip(eq + 1).ToList()), type)
            Vars(d(0).Text) = v
        Next
    End Sub

    Private Sub SetStmt(t As List(Of Tok))
        If t.Count < 2 Then Return
        If t(1).Kind <> "v"c Then
            ' Any other option, such as XACT_ABORT, ANSI_NULLS, DATEFORMAT or TRANSACTION
            ' ISOLATION LEVEL, is accepted and has no effect.
            Dim opt = t(1).U, isOn = t.Last().Is_("ON")
            If opt = "NOCOUNT" Then NoCount = isOn
            If opt = "FMTONLY" Then FmtOnly = isOn
            If opt = "NO_BROWSETABLE" Then NoBrowse = isOn
            Return
        End If
        Dim name = t(1).Text, op = t(2).Text
        Dim rhs = t.Skip(3).ToList()
        If op <> "=" Then rhs = New List(Of Tok) From {t(1), New Tok("o"c, op.Substring(0, 1))}.Concat(rhs).ToList()
        Assign(name, Eval(rhs))
    End Sub

    Private Sub Assign(name As String, value As Object)
        Dim v As Var = Nothing
        If Not Vars.TryGetValue(name, v) Then Throw New SqlFault("Must declare the scalar variable """ & name & """.", 137, 15)
        v.Value = Coerce(value, v.Type)
    End Sub

    Private Shared Function Coerce(value As Object, type As String) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull OrElse type Is Nothing Then Return If(value, DBNull.Value)
        Dim k = DeclaredKind(type)
        Try
            ' A string is not cut to the declared length: assigning 'abcdef' to a varchar(3) keeps
            ' all six characters here, while SQL Server keeps 'abc'.
            If k Is GetType(String) Then Return AsText(value)
            If k Is GetType(DateTime) Then Return AsDate(value)
            If k Is GetType(Guid) Then Return If(TypeOf value Is Guid, value, New Guid(value.ToString()))
            If k Is GetType(Byte()) Then Return value
            If k Is GetType(Boolean) Then Return If(TypeOf value Is String, value.ToString() = "1" OrElse value.ToString().ToLower() = "true", Convert.ToBoolean(value))
            Return Convert.ChangeType(value, k, CultureInfo.InvariantCulture)
        Catch ex As FormatException
            Throw New SqlFault("Conversion failed when converting the value '" & AsText(value) & "' to data type " & type & ".", 245)
        End Try
    End Function

    ' SELECT: results, assignments to variables, SELECT ... INTO.
    Private Sub SelectStmt(t As List(Of Tok))
        Dim targets As New List(Of String), d = 0, body As New List(Of Tok), atItem = True, into = -1
        For i = 0 To t.Count - 1
            Dim k = t(i)
            If k.Is_("(") Then d += 1
            If k.Is_(")") Then d -= 1
            If d = 0 AndAlso k.Is_("FROM", "WHERE", "UNION", "ORDER", "GROUP") Then atItem = False
            If d = 0 AndAlso atItem AndAlso k.Kind = "v"c AndAlso i + 1 < t.Count AndAlso t(i + 1).Is_("=") AndAlso (i = 1 OrElse t(i - 1).Is_(",") OrElse t(i - 1).Is_("DISTINCT") OrElse (i > 2 AndAlso t(i - 2).Is_("TOP"))) Then
                targets.Add(k.Text) : i += 1 : Continue For
            End If
            If d = 0 AndAlso k.Is_("INTO") AndAlso into < 0 Then into = body.Count
            body.Add(k)
        Next
        If into >= 0 Then
            Dim target = body(into + 1)
            body.RemoveRange(into, 2)
            Count(Exec("CREATE " & If(target.Text.StartsWith("#"), "TEMP ", "") & "TABLE " & Tr(New List(Of Tok) From {target}) & " AS " & Tr(body)))
            Return
        End If
        Dim rs = Query(Tr(body))
        If targets.Count > 0 Then
            If rs.Rows.Count > 0 Then
                For n = 0 To targets.Count - 1 : Assign(targets(n), rs.Rows.Last()(n)) : Next
            End If
            RowCount = rs.Rows.Count
            Return
        End If
        If FmtOnly Then rs.Rows.Clear()
        BitItems(body, rs)
        Result(rs)
    End Sub

    ' Select items cast or converted to BIT: SQLite gives them no declared type; SQL Server sends them as bit.
    Private Shared Sub BitItems(body As List(Of Tok), rs As ResultSet)
        Dim d = 0, e = body.Count, s = If(body.Count > 1 AndAlso body(1).Is_("DISTINCT"), 2, 1)
        For i = 1 To body.Count - 1
            If body(i).Is_("(") Then d += 1
            If body(i).Is_(")") Then d -= 1
            If d = 0 AndAlso body(i).Is_("FROM", "WHERE", "UNION", "ORDER", "GROUP") Then e = i : Exit For
        Next
        If s + 1 < e AndAlso body(s).Is_("TOP") Then s += If(body(s + 1).Is_("("), Matching(body, s + 1) - s + 1, 2)
        Dim items = New List(Of Tok) From {New Tok("o"c, "(")}.Concat(body.Skip(s).Take(e - s)).Concat({New Tok("o"c, ")")}).ToList()
        Dim n = 0
        For Each r In Args(items, 0)
            Dim it = items.GetRange(r.Item1, r.Item2 - r.Item1)
            If it.Last().Is_("*") OrElse n >= rs.DeclTypes.Count Then Exit For
            Dim c = If(it.Count > 3 AndAlso it(0).Is_("CAST", "CONVERT") AndAlso it(1).Is_("("), Matching(it, 1), -1), rest = it.Count - c - 1
            If c > 0 AndAlso If(it(0).Is_("CAST"), it(c - 1), it(2)).Is_("BIT") AndAlso (rest = 0 OrElse (rest = 1 AndAlso it(c + 1).Kind <> "o"c) OrElse (rest = 2 AndAlso it(c + 1).Is_("AS"))) Then rs.DeclTypes(n) = "bit"
            n += 1
        Next
    End Sub

    ' UPDATE alias SET ... FROM table alias JOIN ... / DELETE alias FROM ...: SQLite takes these through rowid.
    Private Function JoinedDml(t As List(Of Tok)) As Boolean
        If t.Count < 4 OrElse t(1).Is_("FROM") OrElse t(0).Is_("INSERT", "WITH") Then Return False
        Dim top = New List(Of Integer), d = 0
        For i = 0 To t.Count - 1
            If t(i).Is_("(") Then d += 1
            If t(i).Is_(")") Then d -= 1
            If d = 0 AndAlso t(i).Is_("FROM", "WHERE", "SET") Then top.Add(i)
        Next
        Dim from = top.FirstOrDefault(Function(i) t(i).Is_("FROM"))
        If from = 0 Then Return False
        Dim alias_ = t(1).Text
        Dim rest = t.Skip(from + 1).ToList()
        Dim table As Tok = Nothing
        For j = 0 To rest.Count - 1
            If Not rest(j).Text.Equals(alias_, StringComparison.OrdinalIgnoreCase) OrElse (rest(j).Kind <> "w"c AndAlso rest(j).Kind <> "q"c) Then Continue For
            Dim p = If(j > 0 AndAlso rest(j - 1).Is_("AS"), j - 2, j - 1)
            table = If(p >= 0 AndAlso (rest(p).Kind = "q"c OrElse (rest(p).Kind = "w"c AndAlso Not rest(p).Is_("FROM", "JOIN", "ON", "AND", "OR", "WHERE", ","))), rest(p), rest(j))
            Exit For
        Next
        If table Is Nothing Then table = t(1)
        Dim target = Tr(New List(Of Tok) From {table}), al = Tr(New List(Of Tok) From {t(1)})
        If t(0).Is_("DELETE") Then
            Count(Exec("DELETE FROM " & target & " WHERE rowid IN (SELECT " & al & ".rowid FROM " & Tr(rest) & ")"))
            Return True
        End If
        Dim setAt = top.FirstOrDefault(Function(i) t(i).Is_("SET"))
        Dim whereAt = top.FirstOrDefault(Function(i) i > from AndAlso t(i).Is_("WHERE"))
        Dim fromSql = Tr(t, from + 1, If(whereAt > 0, whereAt, t.Count))
        Dim cond = If(whereAt > 0, "(" & Tr(t, whereAt + 1, t.Count) & ") AND ", "")
        Dim items = New List(Of Tok) From {New Tok("o"c, "(")}.Concat(t.Skip(setAt + 1).Take(from - setAt - 1)).Concat({New Tok("o"c, ")")}).ToList()
        Dim sets As New List(Of String)
        For Each r In Args(items, 0)
            Dim it = items.GetRange(r.Item1, r.Item2 - r.Item1)
            Dim eq = it.FindIndex(Function(x) x.Is_("="))
            sets.Add(Name(it(eq - 1).Text) & " = (SELECT " & Tr(it, eq + 1, it.Count) & " FROM " & fromSql & " WHERE " & cond & al & ".rowid = __u.rowid)")
        Next
        Count(Exec("UPDATE " & target & " AS __u SET " & String.Join(", ", sets) & " WHERE __u.rowid IN (SELECT " & al & ".rowid FROM " & fromSql & If(whereAt > 0, " WHERE " & Tr(t, whereAt + 1, t.Count), "") & ")"))
        Return True
    End Function

    Private Sub InsertExec(t As List(Of Tok), ex As Integer)
        Dim inner As New List(Of Outcome), saved = Outs
        Outs = inner
        Try
            ExecStmt(t.Skip(ex).ToList())
        Finally
            Outs = saved
        End Try
        Dim head = Tr(t.Take(ex).ToList())
        Dim n = 0
        For Each o In inner.Where(Function(x) x.Rows IsNot Nothing)
            For Each r In o.Rows.Rows
                Dim sql = head & " VALUES (" & String.Join(", ", r.Select(Function(x, j) "@c" & j)) & ")"
                Using c = Command(sql, Enumerable.Range(0, r.Length).ToDictionary(Function(j) "@c" & j, Function(j) Bindable(r(j))))
                    n += Wrap(sql, Function() c.ExecuteNonQuery())
                End Using
            Next
        Next
        Count(n)
    End Sub

    ' EXEC proc args | EXEC (@sql) | EXEC sp_executesql @sql, N'decl', @p = v
    Private Sub ExecStmt(t As List(Of Tok))
        Dim i = 1, retVar As String = Nothing
        If t(i).Kind = "v"c AndAlso i + 1 < t.Count AndAlso t(i + 1).Is_("=") Then retVar = t(i).Text : i += 2
        If t(i).Is_("(") Then
            Batch(CStr(Eval(t.Skip(i).ToList())), New List(Of Param)(), Outs)
            Return
        End If
        While t(i).Is_(".") : i += 1 : End While
        Dim nameEnd = i
        ' db..proc (the default schema left out) is db.proc.
        While nameEnd + 1 < t.Count AndAlso t(nameEnd + 1).Is_(".") : nameEnd += If(nameEnd + 2 < t.Count AndAlso t(nameEnd + 2).Is_("."), 3, 2) : End While
        Dim procName = String.Join(".", t.Skip(i).Take(nameEnd - i + 1).Where(Function(x) Not x.Is_(".")).Select(Function(x) x.Text))
        Dim argToks = New List(Of Tok) From {New Tok("o"c, "(")}.Concat(t.Skip(nameEnd + 1)).Concat({New Tok("o"c, ")")}).ToList()
        Dim pars As New List(Of Param), targets As New Dictionary(Of Param, String)
        For Each r In If(argToks.Count > 2, Args(argToks, 0), New List(Of Tuple(Of Integer, Integer)))
            Dim a = argToks.GetRange(r.Item1, r.Item2 - r.Item1)
            Dim p As New Param()
            If a.Count > 2 AndAlso a(0).Kind = "v"c AndAlso a(1).Is_("=") Then p.Name = a(0).Text : a = a.Skip(2).ToList()
            If a.Last().Is_("OUTPUT", "OUT") Then
                p.IsOutput = True : a = a.Take(a.Count - 1).ToList()
                If a.Count = 1 AndAlso a(0).Kind = "v"c Then targets(p) = a(0).Text
            End If
            p.Value = If(a.Count = 1 AndAlso a(0).Kind = "w"c AndAlso Not a(0).Is_("NULL"), a(0).Text, Eval(a))
            pars.Add(p)
        Next
        Dim status = 0
        If procName.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' The declaration list in the second argument is not read, so the named values keep
            ' the types they came with instead of being converted to the declared ones as SQL
            ' Server does.
            Dim named = pars.Skip(2).ToList()
            Batch(CStr(pars(0).Value), named, Outs)
        Else
            status = CallProc(procName, pars, Outs)
        End If
        For Each kv In targets : Assign(kv.Value, kv.Key.Value) : Next
        If retVar IsNot Nothing Then Assign(retVar, status)
    End Sub

    Private Sub TableCollations(table As String)
        Dim target = Lex(table).Last(Function(x) x.Kind = "q"c OrElse x.Kind = "w"c).Text
        Dim rs = Query("SELECT cid + 1 AS colid, name, NULL AS tds_collation_100, NULL AS collation_100 FROM pragma_table_info(" & Q(target) & ")")
        rs.DeclTypes = New List(Of String) From {"int", "nvarchar", "varbinary", "nvarchar"}
        Result(rs)
    End Sub

    ' CREATE/ALTER/DROP of databases, procedures, tables, indexes.
    Private Sub Ddl(t As List(Of Tok))
        Dim what = If(t.Count > 1, t(1).U, "")
        If what = "UNIQUE" OrElse what = "CLUSTERED" OrElse what = "NONCLUSTERED" Then what = "INDEX"
        Select Case what
            Case "DATABASE"
                Dim f = FileOf(t(2).Text)
                If t(0).Is_("DROP") Then
                    File.Delete(f)
                ElseIf t(0).Is_("CREATE") Then
                    If File.Exists(f) Then Throw New SqlFault("Database '" & t(2).Text & "' already exists. Choose a different database name.", 1801)
                    Using c As New SqliteConnection("Data Source=" & f) : c.Open() : End Using
                End If
            Case "PROC", "PROCEDURE", "FUNCTION"
                Dim name = ProcName(t)
                If t(0).Is_("DROP") Then Exec("DELETE FROM __procs WHERE name = " & Q(name)) : Return
                Dim src = "CREATE " & SourceOf(t.Skip(1).ToList())
                Dim exists = Scalar("SELECT count(*) FROM __procs WHERE name = " & Q(name), Nothing)
                If t(0).Is_("CREATE") AndAlso CLng(exists) > 0 Then Throw New SqlFault("There is already an object named '" & name & "' in the database.", 2714)
                ' ALTER of a procedure that does not exist creates it; SQL Server fails because
                ' the procedure is not found.
                Using c = Command("INSERT OR REPLACE INTO __procs (name, src) VALUES (@n, @s)", New Dictionary(Of String, Object) From {{"@n", name}, {"@s", src}})
                    c.ExecuteNonQuery()
                End Using
            Case "TYPE"
                ' A user-defined table type is kept by name with its definition.
                If t(0).Is_("DROP") Then Exec("DELETE FROM __types WHERE name = " & Q(t(2).Text)) : Return
                Using c = Command("INSERT INTO __types (name, src) VALUES (@n, @s)", New Dictionary(Of String, Object) From {{"@n", t(2).Text}, {"@s", Tr(t)}})
                    c.ExecuteNonQuery()
                End Using
            Case "TABLE"
                If t(0).Is_("CREATE") Then Exec(CreateTable(t)) : BitTriggers(t(t.FindIndex(Function(x) x.Is_("(")) - 1).Text) : Return
                If t(0).Is_("DROP") Then Exec(Tr(t)) : Return
                Dim verb = t.FindIndex(3, Function(x) x.Is_("ADD", "DROP", "ALTER"))
                BitTriggers(t(verb - 1).Text, False)
                Dim tableSql = Tr(t, 2, verb)
                If t(verb).Is_("ADD") AndAlso Not t(verb + 1).Is_("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK") Then
                    Dim defs = New List(Of Tok) From {New Tok("o"c, "(")}.Concat(t.Skip(verb + 1)).Concat({New Tok("o"c, ")")}).ToList()
                    For Each r In Args(defs, 0)
                        Dim one = CreateTable(New List(Of Tok) From {New Tok("w"c, "CREATE"), New Tok("w"c, "TABLE"), New Tok("w"c, "x"), New Tok("o"c, "(")}.Concat(defs.GetRange(r.Item1, r.Item2 - r.Item1)).Concat({New Tok("o"c, ")")}).ToList())
                        Exec("ALTER TABLE " & tableSql & " ADD COLUMN " & one.Substring(one.IndexOf("("c) + 1).TrimEnd().TrimEnd(")"c))
                    Next
                ElseIf t(verb).Is_("DROP") AndAlso t(verb + 1).Is_("COLUMN") Then
                    Exec(Tr(t))
                End If
                BitTriggers(t(verb - 1).Text)
            Case "INDEX"
                If t(0).Is_("DROP") Then Exec("DROP INDEX IF EXISTS " & Name(t(t.Count - 1).Text)) : Return
                Dim d = t.Where(Function(x) Not x.Is_("CLUSTERED", "NONCLUSTERED")).ToList()
                Dim close = Matching(d, d.FindIndex(Function(x) x.Is_("(")))
                Exec(Tr(d.Take(close + 1).ToList()))
            Case "VIEW"
                ' CREATE VIEW over a view that exists keeps the old one without an error, where
                ' SQL Server fails with error 2714.
                Exec(Tr(t).Replace("CREATE VIEW", "CREATE VIEW IF NOT EXISTS").Replace("ALTER VIEW", "CREATE VIEW"))
            Case Else
                Exec(Tr(t))
        End Select
    End Sub

    ' BACKUP DATABASE x TO DISK = 'file' copies the database's SQLite file there; RESTORE DATABASE x FROM DISK = 'file' copies
    ' it back (the options after WITH are not read). A relative file is in DATADIR, the server's backup folder. Over a database
    ' that exists, the backup's tables, rows and procedures take the place of its own inside its file, so the sessions that hold
    ' it open go on with the restored contents.
    Private Sub BackupRestore(t As List(Of Tok))
        Dim db = If(t(2).Kind = "v"c, AsText(Eval(t.GetRange(2, 1))), t(2).Text), f = FileOf(db)
        Dim at = t.FindIndex(Function(x) x.Is_("DISK")) + 2, upto = t.FindIndex(at, Function(x) x.Is_("WITH"))
        Dim disk = Path.Combine(DataDir, AsText(Eval(t.GetRange(at, If(upto < 0, t.Count, upto) - at))))
        If t(0).Is_("BACKUP") AndAlso Not File.Exists(f) Then Throw New SqlFault("Database '" & db & "' does not exist. Make sure that the name is entered correctly.", 911)
        If t(0).Is_("RESTORE") AndAlso Not File.Exists(disk) Then Throw New SqlFault("Cannot open backup device '" & disk & "'. Operating system error 2(The system cannot find the file specified.).", 3201)
        If t(0).Is_("RESTORE") AndAlso Not File.Exists(f) Then File.Copy(disk, f) : Return
        Using c As New SqliteConnection("Data Source=" & f & ";Journal Mode=WAL")
            c.Open()
            Dim run = Function(sql As String, read As Boolean)
                          Using cmd = c.CreateCommand()
                              cmd.CommandText = sql
                              cmd.Parameters.Add(New SqliteParameter("@disk", disk))
                              Return Wrap(sql, Function()
                                                   If Not read Then cmd.ExecuteNonQuery() : Return New List(Of Object())
                                                   Dim rows As New List(Of Object())
                                                   Using r = cmd.ExecuteReader()
                                                       While r.Read() : rows.Add({r.GetValue(0), r.GetValue(1), r.GetValue(2)}) : End While
                                                   End Using
                                                   Return rows
                                               End Function)
                          End Using
                      End Function
            run("PRAGMA busy_timeout = 15000", False)
            If t(0).Is_("BACKUP") Then File.Delete(disk) : run("VACUUM INTO @disk", False) : Return
            run("ATTACH DATABASE @disk AS bak", False)
            run("BEGIN IMMEDIATE", False)
            For Each o In run("SELECT type, name, NULL FROM main.sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%'", True)
                run("DROP " & CStr(o(0)).ToUpperInvariant() & " IF EXISTS main." & Name(CStr(o(1))), False)
            Next
            For Each o In run("SELECT type, name, sql FROM bak.sqlite_master WHERE sql IS NOT NULL AND name NOT LIKE 'sqlite%' ORDER BY CASE type WHEN 'table' THEN 0 WHEN 'index' THEN 1 ELSE 2 END", True)
                run(CStr(o(2)), False)
                If CStr(o(0)) = "table" Then run("INSERT INTO main." & Name(CStr(o(1))) & " SELECT * FROM bak." & Name(CStr(o(1))), False)
            Next
            If run("SELECT name, NULL, NULL FROM bak.sqlite_master WHERE name = 'sqlite_sequence'", True).Count > 0 Then
                run("DELETE FROM main.sqlite_sequence", False)
                run("INSERT INTO main.sqlite_sequence SELECT * FROM bak.sqlite_sequence", False)
            End If
            run("COMMIT", False)
            run("DETACH DATABASE bak", False)
        End Using
    End Sub

    ' SQL Server stores the text 'True'/'False' given to a bit column as 1/0: triggers do it here after each insert and update.
    Private Sub BitTriggers(table As String, Optional create As Boolean = True)
        Dim bits = Query("SELECT name FROM pragma_table_info(" & Q(table) & ") WHERE type LIKE 'bit%'").Rows.Select(Function(r) Name(CStr(r(0)))).ToList()
        For Each ev In {"INSERT", "UPDATE"}
            Exec("DROP TRIGGER IF EXISTS " & Name(table & "__bit_" & ev))
            If create AndAlso bits.Count > 0 Then
                Exec("CREATE TRIGGER " & Name(table & "__bit_" & ev) & " AFTER " & ev & " ON " & Name(table) & " WHEN " & String.Join(" OR ", bits.Select(Function(c) "typeof(new." & c & ") = 'text'")) &
                     " BEGIN UPDATE " & Name(table) & " SET " & String.Join(", ", bits.Select(Function(c) c & " = CASE upper(" & c & ") WHEN 'TRUE' THEN 1 WHEN 'FALSE' THEN 0 ELSE " & c & " END")) & " WHERE rowid = new.rowid; END")
            End If
        Next
    End Sub

    Private Shared Function ProcName(t As List(Of Tok)) As String
        Dim i = 2
        While i + 1 < t.Count AndAlso t(i + 1).Is_(".") : i += 2 : End While
        Return t(i).Text
    End Function

    ' The source text of a procedure, kept to run later.
    Private Shared Function SourceOf(t As List(Of Tok)) As String
        Return String.Join(" ", t.Select(Function(x) If(x.Kind = "s"c, "N" & Q(x.Text), If(x.Kind = "q"c AndAlso Not x.Text.StartsWith("#"), "[" & x.Text & "]", If(x.Kind = "x"c, "0x" & x.Text, x.Text)))))
    End Function

    Private Shared Function ProcHeader(t As List(Of Tok)) As Integer
        Dim d = 0
        For i = 0 To t.Count - 1
            If t(i).Is_("(") Then d += 1
            If t(i).Is_(")") Then d -= 1
            If d = 0 AndAlso t(i).Is_("AS") AndAlso i > 2 Then Return i
        Next
        Throw New SqlFault("Incorrect syntax: procedure without AS.", 156)
    End Function

    ' (name, type, default, isOutput) of each declared parameter.
    Private Shared Function ProcParams(t As List(Of Tok), asAt As Integer) As List(Of Tuple(Of String, String, List(Of Tok), Boolean))
        Dim r As New List(Of Tuple(Of String, String, List(Of Tok), Boolean))
        Dim s = t.FindIndex(Function(x) x.Kind = "v"c)
        If s < 0 OrElse s > asAt Then Return r
        Dim e = asAt
        Dim w = t.FindIndex(s, Function(x) x.Is_("WITH"))
        If w >= 0 AndAlso w < e Then e = w
        Dim part = New List(Of Tok) From {New Tok("o"c, "(")}.Concat(t.Skip(s).Take(e - s)).ToList()
        If part.Last().Is_(")") AndAlso t(s - 1).Is_("(") Then part.RemoveAt(part.Count - 1)
        part.Add(New Tok("o"c, ")"))
        For Each a In Args(part, 0)
            Dim d = part.GetRange(a.Item1, a.Item2 - a.Item1)
            Dim eq = d.FindIndex(Function(x) x.Is_("="))
            Dim isOut = d.Any(Function(x) x.Is_("OUTPUT", "OUT"))
            Dim typeEnd = If(eq >= 0, eq, d.FindIndex(Function(x) x.Is_("OUTPUT", "OUT", "READONLY")))
            If typeEnd < 0 Then typeEnd = d.Count
            Dim type = String.Join("", d.Skip(1).Take(typeEnd - 1).Where(Function(x) Not x.Is_("AS")).Select(Function(x) x.Text))
            Dim def = If(eq >= 0, d.Skip(eq + 1).Where(Function(x) Not x.Is_("OUTPUT", "OUT", "READONLY")).ToList(), Nothing)
            r.Add(Tuple.Create(d(0).Text, type, def, isOut))
        Next
        Return r
    End Function

    ' ---- SQLite ----
    Private Function Command(sql As String, extra As Dictionary(Of String, Object)) As SqliteCommand
        Dim c = Conn.CreateCommand()
        If Pending AndAlso Not Regex.IsMatch(sql, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then
            ' BEGIN IMMEDIATE takes SQLite's single write lock on the whole database file. Another
            ' session's write waits, up to the 15-second busy_timeout, until this transaction
            ' ends, where SQL Server locks only what it touches.
            Pending = False : c.CommandText = "BEGIN IMMEDIATE" : Wrap(c.CommandText, Function() c.ExecuteNonQuery())
        End If
        c.CommandText = sql
        For Each m As Match In Regex.Matches(sql, "(?<![@\w])@\w+")
            If c.Parameters.Cast(Of SqliteParameter).Any(Function(x) x.ParameterName = m.Value) Then Continue For
            Dim v As Var = Nothing
            If extra IsNot Nothing AndAlso extra.ContainsKey(m.Value) Then
                c.Parameters.Add(New SqliteParameter(m.Value, extra(m.Value)))
            ElseIf Vars.TryGetValue(m.Value, v) Then
                c.Parameters.Add(New SqliteParameter(m.Value, Bindable(v.Value)))
            ElseIf Not InLiteral(sql, m.Index) Then
                Throw New SqlFault("Must declare the scalar variable """ & m.Value & """.", 137, 15)
            End If
        Next
        Return c
    End Function

    Private Shared Function InLiteral(sql As String, at As Integer) As Boolean
        Return sql.Substring(0, at).Count(Function(ch) ch = "'"c) Mod 2 = 1 OrElse sql.Substring(0, at).Count(Function(ch) ch = """"c) Mod 2 = 1
    End Function

    Private Function Exec(sql As String) As Integer
        Using c = Command(sql, Nothing)
            Return Wrap(sql, Function() c.ExecuteNonQuery())
        End Using
    End Function

    Private Function Scalar(sql As String, extra As Dictionary(Of String, Object)) As Object
        Using c = Command(sql, extra)
            Return Wrap(sql, Function() c.ExecuteScalar())
        End Using
    End Function

    Private Function Query(sql As String) As ResultSet
        Using c = Command(sql, Nothing)
            Return Wrap(sql, Function()
                            Dim rs As New ResultSet()
                            Using r = c.ExecuteReader(If(NoBrowse, Data.CommandBehavior.KeyInfo, Data.CommandBehavior.Default))
                                If NoBrowse Then
                                    rs.Bases = New List(Of Object())
                                    For Each b As Data.DataRow In r.GetSchemaTable().Rows
                                        rs.Bases.Add({b("BaseTableName"), b("BaseColumnName"), b("IsKey"), b("IsAutoIncrement")})
                                    Next
                                End If
                                For i = 0 To r.FieldCount - 1
                                    Dim n = r.GetName(i)
                                    ' A name with a space is an expression's text, unless it is a table's column (e.g. [Tipo Factor]).
                                    Dim spaced = n.Contains(" ") AndAlso Not n.Equals(r.GetSchemaTable().Rows(i)("BaseColumnName").ToString(), StringComparison.OrdinalIgnoreCase)
                                    rs.Names.Add(If(n.Contains("(") OrElse n.Contains("'") OrElse spaced OrElse Regex.IsMatch(n, "^[\d.-]+$"), "", n))
                                    rs.DeclTypes.Add(If(r.GetDataTypeName(i), ""))
                                Next
                                While r.Read()
                                    Dim row(r.FieldCount - 1) As Object
                                    For i = 0 To r.FieldCount - 1
                                        Try
                                            row(i) = r.GetValue(i)
                                        Catch ex As FormatException
                                            row(i) = r.GetString(i)
                                        End Try
                                    Next
                                    rs.Rows.Add(row)
                                End While
                            End Using
                            Return rs
                        End Function)
        End Using
    End Function

    Private Shared Function Wrap(Of T)(sql As String, f As Func(Of T)) As T
        Try
            Return f()
        Catch ex As SqliteException
            Console.Error.WriteLine("sqlite: " & sql)
            Dim msg = Regex.Replace(ex.Message, "^SQLite error\s*", "").Replace(vbCr, " ").Replace(vbLf, " ")
            Dim obj = Regex.Match(msg, "no such (table|column): (?:\w+\.)?(.+)$")
            Dim near = Regex.Match(msg, "^near ""(.*)"": syntax error")
            If msg.StartsWith("incomplete input") Then msg = "Incorrect syntax near the end of the batch."
            If near.Success Then msg = "Incorrect syntax near '" & near.Groups(1).Value & "'."
            Dim dup = Regex.Match(msg, "^(?:table|index) (\S+) already exists")
            If dup.Success Then msg = "There is already an object named '" & dup.Groups(1).Value & "' in the database."
            If obj.Success Then msg = "Invalid " & If(obj.Groups(1).Value = "table", "object", "column") & " name '" & obj.Groups(2).Value & "'."
            Dim num = If(msg.StartsWith("Incorrect syntax") OrElse msg.Contains("syntax error"), 102, If(msg.StartsWith("Invalid object"), 208, If(msg.StartsWith("Invalid column"), 207,
                      If(msg.Contains("UNIQUE constraint"), 2627, If(msg.StartsWith("There is already"), 2714, 50000)))))
            Throw New SqlFault(msg, num)
        End Try
    End Function

    ' ---- values ----
    Public Shared Function Bindable(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        ' A decimal is bound as a double, so values that need more than about 15 significant
        ' digits lose precision that SQL Server's decimal keeps.
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is TimeSpan Then Return CType(v, TimeSpan).ToString()
        Return v
    End Function

    Public Shared Function AsText(v As Object) As String
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Public Shared Function AsDate(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CDate(v)
        Dim s = AsText(v)
        Dim d As DateTime
        If DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        If DateTime.TryParseExact(s, {"yyyyMMdd", "dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Throw New SqlFault("Conversion failed when converting date and/or time from character string.", 241)
    End Function

    ' The .NET type that a declared SQL type reads as.
    Public Shared Function DeclaredKind(decl As String) As Type
        Dim d = If(decl, "").ToUpperInvariant()
        If d.StartsWith("BIGINT") Then Return GetType(Long)
        If d.StartsWith("SMALLINT") Then Return GetType(Short)
        If d.StartsWith("TINYINT") Then Return GetType(Byte)
        If d.StartsWith("INT") Then Return GetType(Integer)
        If d.StartsWith("BIT") Then Return GetType(Boolean)
        If d.StartsWith("DECIMAL") OrElse d.StartsWith("NUMERIC") OrElse d.Contains("MONEY") Then Return GetType(Decimal)
        If d.StartsWith("FLOAT") OrElse d.StartsWith("REAL") OrElse d.StartsWith("DOUBLE") Then Return GetType(Double)
        If d.StartsWith("DATE") OrElse d.StartsWith("SMALLDATETIME") Then Return GetType(DateTime)
        If d.StartsWith("UNIQUEIDENTIFIER") Then Return GetType(Guid)
        If d.Contains("BINARY") OrElse d.StartsWith("IMAGE") OrElse d.StartsWith("BLOB") Then Return GetType(Byte())
        Return GetType(String)
    End Function
End Class
