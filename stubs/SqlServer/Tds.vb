' Stands in for SQL Server's network side: TDS 7.4 packets, prelogin, login7, SQL batch, RPC, bulk load,
' transaction requests, and the tokens (column metadata, rows, done, errors, return values) sent back.
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Public Class TdsSession
    Private ReadOnly Net As NetworkStream
    Private ReadOnly Eng As Engine
    Private PacketSize As Integer = 4096
    Private BulkTable As String, ResetRequested As Boolean
    Private Shared ReadOnly Trace As Boolean = Environment.GetEnvironmentVariable("SQLSERVER_TRACE") = "1"

    Public Sub New(client As TcpClient, dataDir As String)
        Net = client.GetStream()
        Eng = New Engine(dataDir)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Dim w As New TokenWriter()
                If ResetRequested Then Eng.Reset()
                Select Case type
                    Case &H12 : Send(PreloginReply())
                    Case &H10 : Login(msg, w)
                    Case &H1 : Batch(msg, w)
                    Case &H3 : Rpc(msg, w)
                    Case &H7 : BulkLoad(msg, w)
                    Case &HE : TransactionRequest(msg, w)
                    Case &H6 : w.Done(&H20, 0, 0, &HFD)
                    Case Else : w.Done(0, 0, 0, &HFD)
                End Select
                If w.Length > 0 Then Send(w.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("session ended: " & ex.ToString())
        Finally
            Eng.Close()
            Net.Close()
        End Try
    End Sub

    ' ---- packets ----
    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = Net.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream()
        ResetRequested = False
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            type = h(0)
            If ms.Length = 0 AndAlso (h(1) And &H18) <> 0 Then ResetRequested = True
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Sub Send(data As Byte())
        Dim pos = 0, id As Byte = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = If(pos + n >= data.Length, CByte(1), CByte(0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255) : p(6) = id
            Array.Copy(data, pos, p, 8, n)
            Net.Write(p, 0, p.Length)
            pos += n : id = CByte((id + 1) And 255)
        Loop While pos < data.Length
    End Sub

    ' ---- login ----
    Private Shared Function PreloginReply() As Byte()
        ' VERSION (6), ENCRYPTION = not supported (1), INSTOPT (1), THREADID (0), MARS off (1)
        Dim opts As Byte()() = {New Byte() {0, 14, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim tokens As Byte() = {0, 1, 2, 3, 4}
        Dim ms As New MemoryStream(), off = tokens.Length * 5 + 1
        For i = 0 To tokens.Length - 1
            ms.WriteByte(tokens(i)) : ms.WriteByte(CByte(off >> 8)) : ms.WriteByte(CByte(off And 255))
            ms.WriteByte(0) : ms.WriteByte(CByte(opts(i).Length))
            off += opts(i).Length
        Next
        ms.WriteByte(&HFF)
        For Each o In opts : ms.Write(o, 0, o.Length) : Next
        Return ms.ToArray()
    End Function

    Private Sub Login(m As Byte(), w As TokenWriter)
        ' Only the database name and packet size are read from the login record. The user name and
        ' password are never checked, so any login succeeds once the database opens, unlike SQL
        ' Server, which authenticates the login first.
        Dim size = BitConverter.ToInt32(m, 8)
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2)
        Dim db = field(68)
        If db = "" Then db = "master"
        If size >= 512 AndAlso size <= 32767 Then PacketSize = size
        Try
            Eng.Open(db)
        Catch ex As Exception
            w.Err(4060, "Cannot open database """ & db & """ requested by the login. The login failed.", 11)
            w.Done(2, 0, 0, &HFD)
            Return
        End Try
        w.EnvChange(1, db, "master")
        w.EnvChangeBytes(7, TokenWriter.Collation)
        w.EnvChange(4, PacketSize.ToString(), "4096")
        w.Raw(&HAD)
        Dim prog = Encoding.Unicode.GetBytes("Microsoft SQL Server")
        w.U16(CUShort(1 + 4 + 1 + prog.Length + 4))
        w.Raw(1) : w.Raw(&H74) : w.Raw(0) : w.Raw(0) : w.Raw(4)
        w.Raw(CByte(prog.Length \ 2)) : w.Bytes(prog)
        w.Raw(14) : w.Raw(0) : w.Raw(0) : w.Raw(0)
        w.Done(0, 0, 0, &HFD)
    End Sub

    ' ---- requests ----
    Private Shared Function SkipHeaders(m As Byte()) As Integer
        If m.Length >= 4 Then
            Dim total = BitConverter.ToInt32(m, 0)
            If total >= 4 AndAlso total <= m.Length AndAlso total < 1024 Then Return total
        End If
        Return 0
    End Function

    Private Sub Batch(m As Byte(), w As TokenWriter)
        Dim at = SkipHeaders(m)
        Dim sql = Encoding.Unicode.GetString(m, at, m.Length - at)
        If Trace Then Console.WriteLine("batch: " & sql)
        ' The column list after the table name is neither read nor checked against the table,
        ' unlike SQL Server, which validates it.
        Dim bulk = Regex.Match(sql, "^\s*insert\s+bulk\s+(\S+)\s*\(", RegexOptions.IgnoreCase)
        If bulk.Success Then
            BulkTable = bulk.Groups(1).Value
            w.Done(0, 0, 0, &HFD)
            Return
        End If
        Dim outs As New List(Of Outcome), db = Eng.Db
        Try
            Eng.Batch(sql, Nothing, outs)
            If Eng.Db <> db Then w.EnvChange(1, Eng.Db, db)
            WriteOutcomes(w, outs, &HFD, False)
        Catch ex As Exception
            WriteOutcomes(w, outs, &HFD, True)
            WriteError(w, ex, &HFD)
            Return
        End Try
        If outs.Count = 0 Then w.Done(0, 0, 0, &HFD)
    End Sub

    Private Sub Rpc(m As Byte(), w As TokenWriter)
        Dim r As New BinaryReader(New MemoryStream(m))
        r.BaseStream.Position = SkipHeaders(m)
        Dim nameLen = r.ReadUInt16(), proc As String
        If nameLen = &HFFFF Then
            Dim id = r.ReadUInt16()
            ' Only procedure ids 10 and 13 get names. Any other id, such as the one for sp_prepare
            ' or sp_execute, becomes "#" plus the number and is passed on as an ordinary procedure
            ' name, unlike SQL Server, which runs each of its numbered system procedures.
            proc = If(id = 10, "sp_executesql", If(id = 13, "sp_prepexec", "#" & id))
        Else
            proc = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2))
        End If
        ' The RPC option flags are read and discarded, so flags such as recompile or no-metadata
        ' have no effect, unlike SQL Server, which honors them.
        r.ReadUInt16()
        If Trace Then Console.WriteLine("rpc: " & proc)
        Dim pars As New List(Of Param)
        While r.BaseStream.Position < m.Length
            Dim p As New Param()
            p.Name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            p.IsOutput = (r.ReadByte() And 1) <> 0
            Dim ti = TypeInfo.Read(r, False)
            p.Kind = ti.Kind
            p.Value = ti.ReadValue(r)
            pars.Add(p)
        End While
        Dim outs As New List(Of Outcome), status = 0
        Try
            If proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                ' The second parameter, the declaration list, is skipped unread, and parameter
                ' types come only from the RPC type info. SQL Server, by contrast, parses the
                ' declarations and matches the values against them.
                Eng.Batch(CStr(pars(0).Value), pars.Skip(2).ToList(), outs)
            Else
                status = Eng.CallProc(proc, pars, outs)
            End If
        Catch ex As Exception
            WriteOutcomes(w, outs, &HFF, True)
            WriteError(w, ex, &HFE)
            Return
        End Try
        WriteOutcomes(w, outs, &HFF, True)
        w.Raw(&H79) : w.I32(status)
        For i = 0 To pars.Count - 1
            If pars(i).IsOutput Then w.ReturnValue(i, pars(i))
        Next
        w.Done(0, 0, 0, &HFE)
    End Sub

    Private Sub BulkLoad(m As Byte(), w As TokenWriter)
        Dim r As New BinaryReader(New MemoryStream(m))
        Dim cols As New List(Of TypeInfo), names As New List(Of String), rows As New List(Of Object())
        Do While r.BaseStream.Position < m.Length
            Dim tok = r.ReadByte()
            If tok = &H81 Then
                Dim n = r.ReadUInt16()
                If n = &HFFFF Then n = 0
                For i = 1 To n
                    r.ReadUInt32() : r.ReadUInt16()
                    cols.Add(TypeInfo.Read(r, True))
                    names.Add(Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2)))
                Next
            ElseIf tok = &HD1 Then
                rows.Add(cols.Select(Function(c) c.ReadValue(r)).ToArray())
            Else
                Exit Do
            End If
        Loop
        Try
            Dim n = Eng.BulkInsert(BulkTable, names, rows)
            w.Done(&H10, &HC3, n, &HFD)
        Catch ex As Exception
            WriteError(w, ex, &HFD)
        End Try
    End Sub

    Private Sub TransactionRequest(m As Byte(), w As TokenWriter)
        Dim kind = BitConverter.ToUInt16(m, SkipHeaders(m))
        ' Every transaction gets the same descriptor value 1, unlike SQL Server, which gives each
        ' transaction its own descriptor.
        Dim desc = BitConverter.GetBytes(1L)
        Try
            ' Only begin, commit and rollback requests do anything. Any other request kind, such
            ' as a save point, still gets a success DONE with no effect, and transaction names and
            ' isolation levels in the request are never read, unlike SQL Server.
            Select Case kind
                Case 5 : Eng.Batch("BEGIN TRANSACTION", Nothing, New List(Of Outcome)) : w.EnvChangeBytes(8, desc)
                Case 7 : Eng.Batch("COMMIT", Nothing, New List(Of Outcome)) : w.EnvChangeBytes(9, New Byte() {}, desc)
                Case 8 : Eng.Batch("ROLLBACK", Nothing, New List(Of Outcome)) : w.EnvChangeBytes(10, New Byte() {}, desc)
            End Select
            w.Done(0, 0, 0, &HFD)
        Catch ex As Exception
            WriteError(w, ex, &HFD)
        End Try
    End Sub

    Private Sub WriteOutcomes(w As TokenWriter, outs As List(Of Outcome), doneTok As Byte, more As Boolean)
        For i = 0 To outs.Count - 1
            Dim o = outs(i), st = If(more OrElse i < outs.Count - 1, 1, 0)
            If o.Rows IsNot Nothing Then
                w.Rows(o.Rows)
                w.Done(CUShort(st Or &H10), &HC1, o.Rows.Rows.Count, doneTok)
            Else
                w.Done(CUShort(st Or If(o.Count >= 0, &H10, 0)), &HC3, Math.Max(o.Count, 0), doneTok)
            End If
        Next
    End Sub

    Private Shared Sub WriteError(w As TokenWriter, ex As Exception, doneTok As Byte)
        Dim f = TryCast(ex, SqlFault)
        Console.Error.WriteLine("error: " & ex.Message)
        w.Err(If(f IsNot Nothing, f.Number, 50000), ex.Message, If(f IsNot Nothing, f.Severity, 16))
        w.Done(2, 0, 0, doneTok)
    End Sub
End Class

' A type as the client describes a parameter or a bulk-load column, and the reading of its values.
Public Class TypeInfo
    Public Code As Byte, Len As Integer, Scale As Byte, Plp As Boolean, Kind As Type

    Public Shared Function Read(r As BinaryReader, inResult As Boolean) As TypeInfo
        Dim t As New TypeInfo With {.Code = r.ReadByte()}
        Select Case t.Code
            Case &H30 : t.Len = 1 : t.Kind = GetType(Byte)
            Case &H32 : t.Len = 1 : t.Kind = GetType(Boolean)
            Case &H34 : t.Len = 2 : t.Kind = GetType(Short)
            Case &H38 : t.Len = 4 : t.Kind = GetType(Integer)
            Case &H7F : t.Len = 8 : t.Kind = GetType(Long)
            Case &H3B : t.Len = 4 : t.Kind = GetType(Double)
            Case &H3E : t.Len = 8 : t.Kind = GetType(Double)
            Case &H3C, &H7A : t.Len = If(t.Code = &H3C, 8, 4) : t.Kind = GetType(Decimal)
            Case &H3D, &H3A : t.Len = If(t.Code = &H3D, 8, 4) : t.Kind = GetType(DateTime)
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                t.Len = r.ReadByte()
                t.Kind = If(t.Code = &H68, GetType(Boolean), If(t.Code = &H6D, GetType(Double), If(t.Code = &H6E, GetType(Decimal),
                         If(t.Code = &H6F, GetType(DateTime), If(t.Code = &H24, GetType(Guid),
                         If(t.Len = 8, GetType(Long), If(t.Len = 2, GetType(Short), If(t.Len = 1, GetType(Byte), GetType(Integer)))))))))
            Case &H6A, &H6C : r.ReadByte() : r.ReadByte() : t.Scale = r.ReadByte() : t.Kind = GetType(Decimal)
            Case &H28 : t.Kind = GetType(DateTime)
            Case &H29, &H2A, &H2B : t.Scale = r.ReadByte() : t.Kind = If(t.Code = &H29, GetType(TimeSpan), GetType(DateTime))
            Case &HA5, &HAD : t.Len = r.ReadUInt16() : t.Plp = t.Len = &HFFFF : t.Kind = GetType(Byte())
            Case &HA7, &HAF, &HE7, &HEF : t.Len = r.ReadUInt16() : t.Plp = t.Len = &HFFFF : r.ReadBytes(5) : t.Kind = GetType(String)
            Case &H22, &H23, &H63
                t.Len = r.ReadInt32()
                If t.Code <> &H22 Then r.ReadBytes(5)
                If inResult Then
                    Dim parts = r.ReadByte()
                    For i = 1 To parts : r.ReadBytes(r.ReadUInt16() * 2) : Next
                End If
                t.Kind = If(t.Code = &H22, GetType(Byte()), GetType(String))
            Case &HF1
                If r.ReadByte() = 1 Then r.ReadBytes(r.ReadByte() * 2) : r.ReadBytes(r.ReadByte() * 2) : r.ReadBytes(r.ReadUInt16() * 2)
                t.Plp = True : t.Kind = GetType(String)
            Case Else
                ' Types outside this list, including sql_variant and table-valued parameters, end
                ' the request with this error, unlike SQL Server, which accepts them.
                Throw New SqlFault("Type 0x" & t.Code.ToString("X2") & " is not supported by this server.")
        End Select
        Return t
    End Function

    Public Function ReadValue(r As BinaryReader) As Object
        Dim b As Byte()
        If Plp Then
            Dim total = r.ReadUInt64()
            If total = &HFFFFFFFFFFFFFFFFUL Then Return DBNull.Value
            Dim ms As New MemoryStream()
            Do
                Dim n = r.ReadInt32()
                If n = 0 Then Exit Do
                ms.Write(r.ReadBytes(n), 0, n)
            Loop
            b = ms.ToArray()
        ElseIf Code = &H22 OrElse Code = &H23 OrElse Code = &H63 Then
            Dim n = r.ReadInt32()
            If n < 0 Then Return DBNull.Value
            b = r.ReadBytes(n)
        ElseIf Code >= &HA5 Then
            Dim n = r.ReadUInt16()
            If n = &HFFFF Then Return DBNull.Value
            b = r.ReadBytes(n)
        ElseIf Code = &H30 OrElse Code = &H32 OrElse Code = &H34 OrElse Code = &H38 OrElse Code = &H7F OrElse Code = &H3B OrElse
               Code = &H3E OrElse Code = &H3C OrElse Code = &H7A OrElse Code = &H3D OrElse Code = &H3A Then
            b = r.ReadBytes(Len)
        Else
            Dim n = r.ReadByte()
            If n = 0 Then Return DBNull.Value
            b = r.ReadBytes(n)
        End If
        Select Case Code
            Case &HA7, &HAF, &H23 : Return Encoding.GetEncoding(1252).GetString(b)
            Case &HE7, &HEF, &H63, &HF1 : Return Encoding.Unicode.GetString(b)
            Case &HA5, &HAD, &H22 : Return b
            Case &H24 : Return New Guid(b)
            Case &H6A, &H6C
                Dim x(15) As Byte
                Array.Copy(b, 1, x, 0, Math.Min(12, b.Length - 1))
                Return New Decimal(BitConverter.ToInt32(x, 0), BitConverter.ToInt32(x, 4), BitConverter.ToInt32(x, 8), b(0) = 0, Scale)
            Case &H3B : Return CDbl(BitConverter.ToSingle(b, 0))
            Case &H68, &H32 : Return b(0) <> 0
            Case &H28 : Return New DateTime(1, 1, 1).AddDays(Days3(b, 0))
            Case &H29 : Return TimeSpan.FromTicks(Units(b, b.Length) * TickScale())
            Case &H2A, &H2B
                Dim tl = b.Length - 3 - If(Code = &H2B, 2, 0)
                Dim d = New DateTime(1, 1, 1).AddDays(Days3(b, tl)).AddTicks(Units(b, tl) * TickScale())
                If Code = &H2B Then d = d.AddMinutes(BitConverter.ToInt16(b, tl + 3))
                Return d
        End Select
        Select Case Kind
            Case GetType(Byte) : Return b(0)
            Case GetType(Short) : Return BitConverter.ToInt16(b, 0)
            Case GetType(Integer) : Return BitConverter.ToInt32(b, 0)
            Case GetType(Long) : Return BitConverter.ToInt64(b, 0)
            Case GetType(Double) : Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case GetType(Decimal)
                If b.Length = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
                Return (CLng(BitConverter.ToInt32(b, 0)) << 32 Or BitConverter.ToUInt32(b, 4)) / 10000D
            Case GetType(DateTime)
                If b.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
        End Select
        Return DBNull.Value
    End Function

    Private Shared Function Days3(b As Byte(), at As Integer) As Integer
        Return b(at) Or (CInt(b(at + 1)) << 8) Or (CInt(b(at + 2)) << 16)
    End Function

    Private Shared Function Units(b As Byte(), n As Integer) As Long
        Dim v = 0L
        For i = n - 1 To 0 Step -1 : v = (v << 8) Or b(i) : Next
        Return v
    End Function

    Private Function TickScale() As Long
        Return CLng(Math.Pow(10, 7 - Scale))
    End Function
End Class

' The token stream of a reply.
Public Class TokenWriter
    Private ReadOnly ms As New MemoryStream()
    Private ReadOnly w As BinaryWriter
    ' Latin1_General_CI_AS, code page 1252: the server's collation.
    Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New()
        w = New BinaryWriter(ms)
    End Sub
    Public ReadOnly Property Length As Long
        Get
            Return ms.Length
        End Get
    End Property
    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function
    Public Sub Raw(b As Byte)
        w.Write(b)
    End Sub
    Public Sub Bytes(b As Byte())
        w.Write(b)
    End Sub
    Public Sub U16(v As UShort)
        w.Write(v)
    End Sub
    Public Sub I32(v As Integer)
        w.Write(v)
    End Sub
    Private Sub BVarchar(s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length)))
        w.Write(type) : BVarchar(newValue) : BVarchar(oldValue)
    End Sub

    Public Sub EnvChangeBytes(type As Byte, newValue As Byte(), Optional oldValue As Byte() = Nothing)
        If oldValue Is Nothing Then oldValue = New Byte() {}
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + newValue.Length + oldValue.Length)) : w.Write(type)
        w.Write(CByte(newValue.Length)) : w.Write(newValue) : w.Write(CByte(oldValue.Length)) : w.Write(oldValue)
    End Sub

    Public Sub Done(status As UShort, cmd As UShort, count As Long, token As Byte)
        w.Write(token) : w.Write(status) : w.Write(cmd) : w.Write(count)
    End Sub

    Public Sub Err(number As Integer, message As String, severity As Byte)
        Dim server = "SqlServer"
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        w.Write(number) : w.Write(CByte(1)) : w.Write(severity)
        w.Write(CUShort(message.Length)) : w.Write(Encoding.Unicode.GetBytes(message))
        BVarchar(server) : w.Write(CByte(0)) : w.Write(1)
    End Sub

    ' The .NET type a column is sent as: from its values, else from its declared SQL type.
    Public Shared Function ColumnKind(rs As ResultSet, i As Integer) As Type
        Dim dk = Engine.DeclaredKind(rs.DeclTypes(i))
        If rs.DeclTypes(i) <> "" AndAlso dk IsNot GetType(String) AndAlso Convertible(rs, i, dk) Then Return dk
        Dim kinds = rs.Rows.Select(Function(r) r(i)).Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull).Select(Function(v) v.GetType()).Distinct().ToList()
        If kinds.Count = 0 Then Return Engine.DeclaredKind(rs.DeclTypes(i))
        If rs.DeclTypes(i) = "" AndAlso kinds.Count = 1 AndAlso kinds(0) Is GetType(String) AndAlso
           rs.Rows.All(Function(r) Not TypeOf r(i) Is String OrElse Regex.IsMatch(CStr(r(i)), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?$")) Then Return GetType(DateTime)
        If kinds.Count > 1 Then
            If kinds.All(Function(k) k Is GetType(Integer) OrElse k Is GetType(Long) OrElse k Is GetType(Short) OrElse k Is GetType(Byte)) Then Return GetType(Long)
            If kinds.All(Function(k) k Is GetType(Integer) OrElse k Is GetType(Long) OrElse k Is GetType(Double) OrElse k Is GetType(Decimal)) Then Return GetType(Double)
            Return GetType(String)
        End If
        Dim t = kinds(0)
        If t Is GetType(Single) Then Return GetType(Double)
        If t Is GetType(Long) AndAlso Not rs.DeclTypes(i).ToUpperInvariant().Contains("BIGINT") AndAlso
           rs.Rows.All(Function(r) TypeOf r(i) IsNot Long OrElse (CLng(r(i)) >= Integer.MinValue AndAlso CLng(r(i)) <= Integer.MaxValue)) Then Return GetType(Integer)
        If {GetType(Integer), GetType(Long), GetType(Short), GetType(Byte), GetType(Boolean), GetType(Double), GetType(Decimal),
            GetType(DateTime), GetType(Guid), GetType(Byte())}.Contains(t) Then Return t
        Return GetType(String)
    End Function

    Private Shared Function Convertible(rs As ResultSet, i As Integer, k As Type) As Boolean
        Try
            For Each r In rs.Rows
                If r(i) Is Nothing OrElse TypeOf r(i) Is DBNull OrElse r(i).GetType() Is k Then Continue For
                If k Is GetType(DateTime) Then
                    Engine.AsDate(r(i))
                ElseIf k Is GetType(Guid) Then
                    Dim g = New Guid(r(i).ToString())
                ElseIf k Is GetType(Byte()) Then
                    Return False
                Else
                    Convert.ChangeType(r(i), k, Globalization.CultureInfo.InvariantCulture)
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub TypeInfoOf(k As Type, scale As Byte)
        ' Strings are always described as nvarchar(max) with the fixed collation, dates as
        ' datetime and decimals with precision 38, whatever length, precision or date type the
        ' column declares. SQL Server instead sends each column's declared type.
        Select Case k
            Case GetType(Integer) : w.Write(CByte(&H26)) : w.Write(CByte(4))
            Case GetType(Long) : w.Write(CByte(&H26)) : w.Write(CByte(8))
            Case GetType(Short) : w.Write(CByte(&H26)) : w.Write(CByte(2))
            Case GetType(Byte) : w.Write(CByte(&H26)) : w.Write(CByte(1))
            Case GetType(Boolean) : w.Write(CByte(&H68)) : w.Write(CByte(1))
            Case GetType(Double) : w.Write(CByte(&H6D)) : w.Write(CByte(8))
            Case GetType(Decimal) : w.Write(CByte(&H6A)) : w.Write(CByte(17)) : w.Write(CByte(38)) : w.Write(scale)
            Case GetType(DateTime) : w.Write(CByte(&H6F)) : w.Write(CByte(8))
            Case GetType(Guid) : w.Write(CByte(&H24)) : w.Write(CByte(16))
            Case GetType(Byte()) : w.Write(CByte(&HA5)) : w.Write(&HFFFFUS)
            Case Else : w.Write(CByte(&HE7)) : w.Write(&HFFFFUS) : w.Write(Collation)
        End Select
    End Sub

    Private Sub Value(k As Type, scale As Byte, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        If k Is GetType(Byte()) OrElse k Is GetType(String) Then
            If isNull Then w.Write(&HFFFFFFFFFFFFFFFFUL) : Return
            Dim b = If(k Is GetType(String), Encoding.Unicode.GetBytes(Engine.AsText(v)), CType(v, Byte()))
            w.Write(CULng(b.Length))
            If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
            w.Write(0)
            Return
        End If
        If isNull Then w.Write(CByte(0)) : Return
        Select Case k
            Case GetType(Integer) : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v))
            Case GetType(Long) : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v))
            Case GetType(Short) : w.Write(CByte(2)) : w.Write(Convert.ToInt16(v))
            Case GetType(Byte) : w.Write(CByte(1)) : w.Write(Convert.ToByte(v))
            Case GetType(Boolean) : w.Write(CByte(1)) : w.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
            Case GetType(Double) : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v))
            Case GetType(Decimal)
                Dim d = Decimal.Round(Convert.ToDecimal(v), scale)
                Dim bits = Decimal.GetBits(Decimal.Truncate(Math.Abs(d) * CDec(Math.Pow(10, scale))))
                w.Write(CByte(17)) : w.Write(CByte(If(d < 0, 0, 1)))
                w.Write(bits(0)) : w.Write(bits(1)) : w.Write(bits(2)) : w.Write(0)
            Case GetType(DateTime)
                Dim d = Engine.AsDate(v)
                w.Write(CByte(8)) : w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case GetType(Guid) : w.Write(CByte(16)) : w.Write(If(TypeOf v Is Guid, CType(v, Guid), New Guid(v.ToString())).ToByteArray())
        End Select
    End Sub

    Private Shared Function ScaleOf(rs As ResultSet, i As Integer, k As Type) As Byte
        If k IsNot GetType(Decimal) Then Return 0
        Dim s = 0
        Dim m = System.Text.RegularExpressions.Regex.Match(rs.DeclTypes(i), ",\s*(\d+)")
        If m.Success Then s = CInt(m.Groups(1).Value)
        If rs.DeclTypes(i).ToUpperInvariant().Contains("MONEY") Then s = 4
        For Each r In rs.Rows
            If TypeOf r(i) Is Decimal Then s = Math.Max(s, (Decimal.GetBits(CDec(r(i)))(3) >> 16) And 255)
        Next
        Return CByte(Math.Min(s, 20))
    End Function

    Public Sub Rows(rs As ResultSet)
        Dim n = rs.Names.Count
        Dim kinds = Enumerable.Range(0, n).Select(Function(i) ColumnKind(rs, i)).ToArray()
        Dim scales = Enumerable.Range(0, n).Select(Function(i) ScaleOf(rs, i, kinds(i))).ToArray()
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i = 0 To n - 1
            Dim ident = rs.Bases IsNot Nothing AndAlso True.Equals(rs.Bases(i)(3))
            ' Flag bit 1, nullable, is set for every column whatever its declaration, unlike SQL
            ' Server, which reports each column's real nullability.
            w.Write(0) : w.Write(CUShort(If(ident, &H11, 9))) : TypeInfoOf(kinds(i), scales(i)) : BVarchar(rs.Names(i))
        Next
        If rs.Bases IsNot Nothing Then KeyInfo(rs)
        For Each r In rs.Rows
            w.Write(CByte(&HD1))
            For i = 0 To n - 1 : Value(kinds(i), scales(i), r(i)) : Next
        Next
    End Sub

    ' TABNAME and COLINFO: the base table and column of each result column, and which are keys.
    Private Sub KeyInfo(rs As ResultSet)
        Dim tables = rs.Bases.Select(Function(b) If(TypeOf b(0) Is String, CStr(b(0)), "")).Where(Function(x) x <> "").Distinct().ToList()
        Dim tab As New MemoryStream(), tw As New BinaryWriter(tab)
        For Each t In tables
            tw.Write(CByte(1)) : tw.Write(CUShort(t.Length)) : tw.Write(Encoding.Unicode.GetBytes(t))
        Next
        w.Write(CByte(&HA4)) : w.Write(CUShort(tab.Length)) : w.Write(tab.ToArray())
        Dim col As New MemoryStream(), cw As New BinaryWriter(col)
        For i = 0 To rs.Bases.Count - 1
            Dim b = rs.Bases(i), t = If(TypeOf b(0) Is String, CStr(b(0)), ""), c = If(TypeOf b(1) Is String, CStr(b(1)), "")
            Dim status = If(t = "", 4, 0) Or If(True.Equals(b(2)), 8, 0) Or If(t <> "" AndAlso c <> rs.Names(i), &H20, 0)
            cw.Write(CByte(i + 1)) : cw.Write(CByte(tables.IndexOf(t) + 1)) : cw.Write(CByte(status))
            If (status And &H20) <> 0 Then cw.Write(CByte(c.Length)) : cw.Write(Encoding.Unicode.GetBytes(c))
        Next
        w.Write(CByte(&HA5)) : w.Write(CUShort(col.Length)) : w.Write(col.ToArray())
    End Sub

    Public Sub ReturnValue(ordinal As Integer, p As Param)
        Dim k = If(p.Kind, GetType(String))
        If k Is GetType(TimeSpan) Then k = GetType(String)
        Dim scale As Byte = If(TypeOf p.Value Is Decimal, CByte((Decimal.GetBits(CDec(p.Value))(3) >> 16) And 255), CByte(0))
        w.Write(CByte(&HAC)) : w.Write(CUShort(ordinal)) : BVarchar(p.Name) : w.Write(CByte(1)) : w.Write(0) : w.Write(CUShort(9))
        TypeInfoOf(k, scale)
        Dim v = p.Value
        If v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso k IsNot GetType(String) AndAlso k IsNot GetType(Byte()) AndAlso
           k IsNot GetType(DateTime) AndAlso k IsNot GetType(Guid) Then v = Convert.ChangeType(v, k)
        Value(k, scale, v)
    End Sub
End Class

Public Class Param
    Public Name As String, Value As Object, IsOutput As Boolean, Kind As Type
End Class

Public Class ResultSet
    Public Names As New List(Of String), DeclTypes As New List(Of String), Rows As New List(Of Object())
    ' For each column (base table, base column, is key, is identity) when the client asked for key information.
    Public Bases As List(Of Object())
End Class

Public Class Outcome
    Public Rows As ResultSet, Count As Long = -1
End Class

Public Class SqlFault
    Inherits Exception
    Public Number As Integer, Severity As Byte
    Public Sub New(message As String, Optional number As Integer = 50000, Optional severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number : Me.Severity = severity
    End Sub
End Class
