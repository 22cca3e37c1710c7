Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    ''' <summary>
    ''' The gMaestra book: one row per imported CFDI (issued, received, payroll), with its XML. Each
    ''' property of CLS_gMaestraInfo maps to the column its DataBaseFieldName constant of the same name gives.
    ''' </summary>
    Public Class CLS_gMaestraDAL
        Inherits CLS_BaseDataObject

        Public Const BookName As String = "gMaestra"

        Private Shared ReadOnly Columns As Dictionary(Of String, String) =
            GetType(CLS_gMaestraInfo.DataBaseFieldName).GetFields(BindingFlags.Public Or BindingFlags.Static).ToDictionary(Function(f) f.Name, Function(f) CStr(f.GetValue(Nothing)))

        Private Shared Function Prop(name As String) As PropertyInfo
            Return GetType(CLS_gMaestraInfo).GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        Private Function HeaderTable() As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
        End Function

        Private Function Rows(where As String, names() As String, values() As Object) As List(Of CLS_gMaestraInfo)
            Return ExecuteDatatable($"select * from {HeaderTable()} where NUM_DOC > 0{where} order by NUM_DOC", names, values).Rows.Cast(Of DataRow).Select(Function(r) GetEntityObjects(r)).ToList()
        End Function

        Private Function Dal(conn As String) As CLS_gMaestraDAL
            Return If(String.IsNullOrEmpty(conn), Me, New CLS_gMaestraDAL With {.ConnectionString = conn})
        End Function

        Public Function GetEntityObjects(Row As DataRow) As CLS_gMaestraInfo
            Dim info As New CLS_gMaestraInfo
            For Each c In Columns
                Dim p = Prop(c.Key)
                If p IsNot Nothing AndAlso p.CanWrite AndAlso Row.Table.Columns.Contains(c.Value) AndAlso Not IsDBNull(Row(c.Value)) Then
                    p.SetValue(info, Convert.ChangeType(Row(c.Value), p.PropertyType))
                End If
            Next
            Return info
        End Function

        Public Function GetEntityObjects(Id As Integer) As CLS_gMaestraInfo
            Return Rows(" and NUM_DOC = @Id", {"@Id"}, {Id}).FirstOrDefault()
        End Function

        Public Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
            Return Rows("", Nothing, Nothing)
        End Function

        Public Function GetEntityObjects(Origen As String) As List(Of CLS_gMaestraInfo)
            Return Rows(" and Origen = @Origen", {"@Origen"}, {Origen})
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String) As CLS_gMaestraInfo
            Return Rows(" and UUID = @UUID", {"@UUID"}, {UUID}).FirstOrDefault()
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, conn As String) As CLS_gMaestraInfo
            Return Dal(conn).GetEntityObjectsByUUID(UUID)
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
            Dim cmd As New SqlClient.SqlCommand($"select * from {HeaderTable()} where NUM_DOC > 0 and UUID = @UUID", Transaction.Connection, Transaction.Transaction)
            cmd.Parameters.AddWithValue("@UUID", If(UUID, ""))
            Dim dt As New DataTable
            Using da As New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return If(dt.Rows.Count > 0, GetEntityObjects(dt.Rows(0)), Nothing)
        End Function

        ''' <summary>NUM_DOC of the live record of UUID, 0 when there is none.</summary>
        Public Function GetComprobanteId(UUID As String) As Integer
            Dim v = ExecuteScalar($"select top 1 NUM_DOC from {HeaderTable()} where NUM_DOC > 0 and UUID = @UUID", {"@UUID"}, {If(UUID, "")})
            Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
        End Function

        Private Function Column(Name As String, where As String, value As Object) As String
            Dim v = ExecuteScalar($"select top 1 isnull({Name},'') from {HeaderTable()} where NUM_DOC > 0 and {where} = @v", {"@v"}, {value})
            Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
        End Function

        Public Function GetXML(gMaestraID As Integer) As String
            Return Column("Xml", "NUM_DOC", gMaestraID)
        End Function

        Public Function GetXML(UUID As String) As String
            Return Column("Xml", "UUID", If(UUID, ""))
        End Function

        Public Function GetAcuseCancelado(gMaestraID As Integer) As String
            Return Column("AcuseCancelado", "NUM_DOC", gMaestraID)
        End Function

        Public Function GetAcuseCancelado(UUID As String) As String
            Return Column("AcuseCancelado", "UUID", If(UUID, ""))
        End Function

        Public Function GetDtMaestraById(Id As Integer) As DataTable
            Return ExecuteDatatable($"select * from {HeaderTable()} where NUM_DOC > 0 and NUM_DOC = @Id", {"@Id"}, {Id})
        End Function

        ' The record's values as book fields; NUM_DOC is the book's own.
        Private Shared Function Fields(info As CLS_gMaestraInfo) As List(Of CLS_FieldValues)
            Dim list As New List(Of CLS_FieldValues)
            For Each c In Columns.Where(Function(x) x.Key <> "Id")
                Dim p = Prop(c.Key)
                If p Is Nothing Then Continue For
                Dim v = p.GetValue(info)
                Dim kind = ModEnums.FieldType.Texto
                If TypeOf v Is Date Then
                    kind = ModEnums.FieldType.Fecha
                    If CDate(v) = Date.MinValue Then v = Nothing
                ElseIf TypeOf v Is Boolean Then
                    kind = ModEnums.FieldType.Numero
                    v = If(CBool(v), 1, 0)
                ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String Then
                    kind = ModEnums.FieldType.Numero
                End If
                list.Add(New CLS_FieldValues(c.Value, v, kind))
            Next
            Return list
        End Function

        ''' <summary>Inserts the record; returns the new NUM_DOC.</summary>
        Public Function Insert(info As CLS_gMaestraInfo) As Integer
            Return Functions.InsertinBook(BookName, Fields(info), Nothing, ConnectionString)
        End Function

        Public Function Insert(info As CLS_gMaestraInfo, conn As String) As Integer
            Return Dal(conn).Insert(info)
        End Function

        ''' <summary>Same as Insert; the book write runs on its own connection, as CLS_gComprobanteDAL's does.</summary>
        Public Function Insert(info As CLS_gMaestraInfo, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Return Insert(info)
        End Function

        Public Function Update(info As CLS_gMaestraInfo) As Integer
            Return Functions.UpdateinBook(BookName, Fields(info), Nothing, info.ID, ConnectionString)
        End Function

        Public Function Update(info As CLS_gMaestraInfo, conn As String) As Integer
            Return Dal(conn).Update(info)
        End Function

        Public Function Update(info As CLS_gMaestraInfo, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Return Update(info)
        End Function

        ' Columns of the book, without Xml when IncludeXML is False; Origenes, a list like "'Clientes','Proveedores'"
        ' or "Clientes,Proveedores", goes as parameters.
        Private Function Periodo(Mes As String, Anio As Integer?, IncludeXML As Boolean, Origenes As String) As DataTable
            Dim cols = If(IncludeXML, "*", String.Join(", ", Columns.Values.Where(Function(c) c <> "Xml").Select(Function(c) $"[{c}]")))
            Dim names As New List(Of String), values As New List(Of Object), where = ""
            If Mes IsNot Nothing Then where &= " and Mes = @Mes" : names.Add("@Mes") : values.Add(Mes)
            If Anio.HasValue Then where &= " and Anio = @Anio" : names.Add("@Anio") : values.Add(Anio.Value)
            If Not String.IsNullOrWhiteSpace(Origenes) Then
                Dim o = Origenes.Split(","c).Select(Function(x) x.Trim().Trim("'"c)).ToList()
                Dim ps = o.Select(Function(x, i) $"@O{i}").ToList()
                where &= $" and Origen in ({String.Join(",", ps)})" : names.AddRange(ps) : values.AddRange(o)
            End If
            Return ExecuteDatatable($"select {cols} from {HeaderTable()} where NUM_DOC > 0{where} order by NUM_DOC", names.ToArray(), values.ToArray())
        End Function

        Private Function List(dt As DataTable) As List(Of CLS_gMaestraInfo)
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) GetEntityObjects(r)).ToList()
        End Function

        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date) As List(Of CLS_gMaestraInfo)
            Return Rows(" and FechaTimbrado between @Ini and @Fin", {"@Ini", "@Fin"}, {FechaInicial, FechaFinal})
        End Function

        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, Optional Origen As String = Nothing) As List(Of CLS_gMaestraInfo)
            Return List(Periodo(Mes, Anio, IncludeXML, Origen))
        End Function

        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean) As DataTable
            Return Periodo(Mes, Anio, IncludeXML, Nothing)
        End Function

        Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer) As DataTable
            Return Periodo(Mes, Anio, False, Nothing)
        End Function

        Public Function GetEntityObjectsbyAño(Anio As Integer) As List(Of CLS_gMaestraInfo)
            Return List(Periodo(Nothing, Anio, False, Nothing))
        End Function

        Public Function GetDTbyAño(Anio As Integer) As DataTable
            Return Periodo(Nothing, Anio, False, Nothing)
        End Function

        ''' <summary>The live records no accounting entry (póliza) has been generated for.</summary>
        Public Function GetEntityObjectsNoContablilizadas() As List(Of CLS_gMaestraInfo)
            Return Rows(" and isnull(PolizaGenerada,0) = 0", Nothing, Nothing)
        End Function

        ''' <summary>Clears the generated-entry mark of the records Ids (NUM_DOC), so they are accounted again.</summary>
        Public Function DesmarcarPoliza(Ids As List(Of String)) As Boolean
            If Ids Is Nothing OrElse Ids.Count = 0 Then Return False
            Dim ps = Ids.Select(Function(x, i) $"@I{i}").ToArray()
            Return ExecuteNonQuery($"update {HeaderTable()} set PolizaGenerada = 0, FechaGeneracionPoliza = null where NUM_DOC in ({String.Join(",", ps)})", ps, Ids.Select(Function(x) CObj(CInt(x))).ToArray()) > 0
        End Function

        Public Function ActualizarFechaCambioEstatus(gMaestraInfo As CLS_gMaestraInfo) As Boolean
            Return ExecuteNonQuery($"update {HeaderTable()} set FechaCambioEstatus = @Fecha where NUM_DOC = @Id", {"@Fecha", "@Id"}, {If(gMaestraInfo.FechaCambioEstatus = Date.MinValue, CObj(DBNull.Value), gMaestraInfo.FechaCambioEstatus), gMaestraInfo.ID}) > 0
        End Function

        ''' <summary>Soft delete, as the other g books do: NUM_DOC turns negative.</summary>
        Public Function Delete(Id As Integer) As Integer
            Return ExecuteNonQuery($"update {HeaderTable()} set NUM_DOC = -NUM_DOC where NUM_DOC = @Id", {"@Id"}, {Id})
        End Function
    End Class
End Namespace
