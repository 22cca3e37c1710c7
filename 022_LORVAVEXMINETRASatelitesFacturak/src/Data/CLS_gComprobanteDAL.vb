Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    ''' <summary>
    ''' Invoice headers of the gComprobanteENC book and their concept lines (its detail table, which
    ''' bulk loads label gComprobanteDET). Each property maps to the column its entity's
    ''' DataBaseFieldName constant of the same name gives.
    ''' </summary>
    Public Class CLS_gComprobanteDAL
        Inherits CLS_BaseDataObject

        Public ReadOnly Property BookName As String = "gComprobanteENC"
        Public ReadOnly Property BookDetailName As String = "gComprobanteDET"

        Private Shared ReadOnly HeaderColumns As Dictionary(Of String, String) = Columns(GetType(CLS_gComprobanteInfo))
        Private Shared ReadOnly DetailColumns As Dictionary(Of String, String) = Columns(GetType(CLS_gComprobanteDetalleInfo))

        ' Property name to column name, from the entity's DataBaseFieldName constants.
        Private Shared Function Columns(t As Type) As Dictionary(Of String, String)
            Return t.GetNestedType("DataBaseFieldName").GetFields(BindingFlags.Public Or BindingFlags.Static).ToDictionary(Function(f) f.Name, Function(f) CStr(f.GetValue(Nothing)))
        End Function

        Private Shared Function Prop(t As Type, name As String) As PropertyInfo
            Return t.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        Private Shared Function Fill(Of T As New)(row As DataRow, cols As Dictionary(Of String, String)) As T
            Dim info As New T
            For Each c In cols
                If row.Table.Columns.Contains(c.Value) AndAlso Not IsDBNull(row(c.Value)) Then
                    Dim p = Prop(GetType(T), c.Key)
                    p.SetValue(info, Convert.ChangeType(row(c.Value), p.PropertyType))
                End If
            Next
            Return info
        End Function

        ' The entity's values as book fields; the keys (header Id, detail Id and NUM_DOC) are the book's own.
        Private Shared Function Fields(info As Object, cols As Dictionary(Of String, String), ParamArray skip() As String) As List(Of CLS_FieldValues)
            Dim list As New List(Of CLS_FieldValues)
            For Each c In cols.Where(Function(x) Not skip.Contains(x.Key))
                Dim v = Prop(info.GetType, c.Key).GetValue(info)
                Dim kind = ModEnums.FieldType.Texto
                If TypeOf v Is Date Then
                    kind = ModEnums.FieldType.Fecha
                    If CDate(v) = Date.MinValue Then v = Nothing
                ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String Then
                    kind = ModEnums.FieldType.Numero
                End If
                list.Add(New CLS_FieldValues(c.Value, v, kind))
            Next
            Return list
        End Function

        Private Function HeaderTable() As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
        End Function

        Private Function DetailTable() As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)
        End Function

        Private Function Headers(where As String, names() As String, values() As Object, withDetail As Boolean) As List(Of CLS_gComprobanteInfo)
            Dim list As New List(Of CLS_gComprobanteInfo)
            For Each row As DataRow In ExecuteDatatable($"select * from {HeaderTable()} where NUM_DOC > 0{where} order by NUM_DOC", names, values).Rows
                Dim info = GetEntityObjects(row)
                If withDetail Then info.Detalle = GetDetalles(info.Id)
                list.Add(info)
            Next
            Return list
        End Function

        Public Function GetEntityObjects(Row As DataRow) As CLS_gComprobanteInfo
            Return Fill(Of CLS_gComprobanteInfo)(Row, HeaderColumns)
        End Function

        Public Function GetEntityObjects(Id As Integer) As CLS_gComprobanteInfo
            Return Headers(" and NUM_DOC = @Id", {"@Id"}, {Id}, True).FirstOrDefault()
        End Function

        ''' <summary>The first header (with its lines) meeting Filtro, a SQL condition on the header table, read through conn.</summary>
        Public Function GetEntityObjects(Filtro As String, conn As String) As CLS_gComprobanteInfo
            Dim dal As New CLS_gComprobanteDAL With {.ConnectionString = conn}
            Return dal.Headers(If(String.IsNullOrWhiteSpace(Filtro), "", $" and ({Filtro})"), Nothing, Nothing, True).FirstOrDefault()
        End Function

        Public Function GetEntityObjects() As List(Of CLS_gComprobanteInfo)
            Return Headers("", Nothing, Nothing, False)
        End Function

        ''' <summary>The header of a gMaestra record, with its lines.</summary>
        Public Function GetEntityObject(IdgMaestra As Integer) As CLS_gComprobanteInfo
            Return Headers(" and IdgMaestra = @IdgMaestra", {"@IdgMaestra"}, {IdgMaestra}, True).FirstOrDefault()
        End Function

        ''' <summary>The header of a gMaestra record, without its lines.</summary>
        Public Function GetEntityObject2(IdgMaestra As Integer) As CLS_gComprobanteInfo
            Return Headers(" and IdgMaestra = @IdgMaestra", {"@IdgMaestra"}, {IdgMaestra}, False).FirstOrDefault()
        End Function

        Public Function GetDetalles(gComprobanteId As Integer) As List(Of CLS_gComprobanteDetalleInfo)
            Return GetDetalleComprobante(gComprobanteId, DetailTable())
        End Function

        ''' <summary>The lines of header Id read from the detail table NombreTablaeFacts.</summary>
        Public Function GetDetalleComprobante(Id As Integer, NombreTablaeFacts As String) As List(Of CLS_gComprobanteDetalleInfo)
            Dim dt = ExecuteDatatable($"select * from {NombreTablaeFacts} where NUM_DOC = @Id", {"@Id"}, {Id})
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) Fill(Of CLS_gComprobanteDetalleInfo)(r, DetailColumns)).ToList()
        End Function

        Private Function Lines(info As CLS_gComprobanteInfo) As List(Of List(Of CLS_FieldValues))
            If info.Detalle Is Nothing Then Return Nothing
            Return info.Detalle.Select(Function(d) Fields(d, DetailColumns, "Id", "ComprobanteId")).ToList()
        End Function

        ''' <summary>Inserts the header and its lines; returns the new NUM_DOC, also left in Id.</summary>
        Public Function Insert(info As CLS_gComprobanteInfo) As Integer
            info.Id = Functions.InsertinBook(BookName, Fields(info, HeaderColumns, "Id"), Lines(info), ConnectionString)
            Return info.Id
        End Function

        ''' <summary>Same as Insert; the book write runs on its own connection, as CLS_ComprobanteDAO's does.</summary>
        Public Function Insert(info As CLS_gComprobanteInfo, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Return Insert(info)
        End Function

        ''' <summary>A header from a layout import: inserted without lines, which the layout brings apart.</summary>
        Public Function InsertLayout(info As CLS_gComprobanteInfo) As Integer
            info.Id = Functions.InsertinBook(BookName, Fields(info, HeaderColumns, "Id"), Nothing, ConnectionString)
            Return info.Id
        End Function

        ''' <summary>Updates header Id; its lines, when given, replace the stored ones.</summary>
        Public Function Update(info As CLS_gComprobanteInfo) As Integer
            Return Functions.UpdateinBook(BookName, Fields(info, HeaderColumns, "Id"), Lines(info), info.Id, ConnectionString)
        End Function

        Public Function Update(info As CLS_gComprobanteInfo, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            Return Update(info)
        End Function

        ''' <summary>Soft delete, as the other g books do: NUM_DOC turns negative on the header and its lines.</summary>
        Public Function Delete(Id As Integer) As Integer
            ExecuteNonQuery($"update {DetailTable()} set NUM_DOC = -NUM_DOC where NUM_DOC = @Id", {"@Id"}, {Id})
            Return ExecuteNonQuery($"update {HeaderTable()} set NUM_DOC = -NUM_DOC where NUM_DOC = @Id", {"@Id"}, {Id})
        End Function

        ''' <summary>
        ''' The statement of the "GetComprobantes" print report: headers and lines of the gMaestra
        ''' records listed (comma separated) in @gMaestraIds.
        ''' </summary>
        Public Function GetStoredProcedureScript() As String
            Return $"select e.*, d.* from {HeaderTable()} e left join {DetailTable()} d on d.NUM_DOC = e.NUM_DOC " &
                   "where e.NUM_DOC > 0 and charindex(',' + cast(e.IdgMaestra as nvarchar(20)) + ',', ',' + replace(@gMaestraIds, ' ', '') + ',') > 0 order by e.IdgMaestra, d.RENGLON"
        End Function

        Private Function CreateIndex(table As String, name As String, cols As String) As Boolean
            ExecuteNonQuery($"if not exists (select name from sysindexes where name = '{name}') create index [{name}] on [dbo].[{table}] ({cols})", Nothing, Nothing)
            Return True
        End Function

        Public Function CreateIdgMaestraIndex() As Boolean
            Dim t = HeaderTable()
            Return CreateIndex(t, $"idx_{t}_IdgMaestra", "[IdgMaestra]")
        End Function

        ''' <summary>Index for finding the invoices that relate to a UUID (credit notes).</summary>
        Public Function CreateIndexComprobanteCFDIRelacionado() As Boolean
            Dim t = HeaderTable()
            Return CreateIndex(t, $"idx_{t}_CfdiRelacionado", "[CfdiRelacionadoUUID], [TipoRelacion]")
        End Function

        ''' <summary>Adds to the header and detail tables the mapped columns they lack.</summary>
        Public Sub AltergComprobante()
            For Each part In {(HeaderTable(), GetType(CLS_gComprobanteInfo), HeaderColumns), (DetailTable(), GetType(CLS_gComprobanteDetalleInfo), DetailColumns)}
                Dim have = ExecuteDatatable("select COLUMN_NAME from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @t", {"@t"}, {part.Item1}).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).ToUpperInvariant()).ToList()
                For Each c In part.Item3.Where(Function(x) Not have.Contains(x.Value.ToUpperInvariant()))
                    Dim pt = Prop(part.Item2, c.Key).PropertyType
                    Dim sqlType = If(pt Is GetType(String), "nvarchar(max)", If(pt Is GetType(Date), "datetime", If(pt Is GetType(Integer), "int", "decimal(18,6)")))
                    ExecuteNonQuery($"alter table {part.Item1} add [{c.Value}] {sqlType} null", Nothing, Nothing)
                Next
            Next
        End Sub
    End Class
End Namespace
