' Stores and reads the field-equivalence book: one header per product and book pair, with one
' detail row per source-to-destination field. Insert and Update flatten a CLS_FieldsImport_Info
' into header and detail field lists and pass them to the eBOOK book functions. GetList reads live
' headers by a condition and loads each header's detail rows with a second query. Deletion is
' split into separate header and detail calls, each a hard delete by NUM_DOC.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    ''' <summary>
    ''' Data layer of the field-equivalence book (CLS_FieldsImport_BAL.BookName): one header per product and book
    ''' pair, its detail rows the source and destination fields.
    ''' </summary>
    Public Class CLS_FieldsImport_DAL
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Uses the same book name as the business layer, so both address the same book.
        ''' </summary>
        Private Const BookName As String = BusinessLayer.CLS_FieldsImport_BAL.BookName

        Public Sub New(Optional ConnectionString As String = "")
            ' A blank or whitespace string leaves the inherited ConnectionString unchanged.
            If Not String.IsNullOrWhiteSpace(ConnectionString) Then Me.ConnectionString = ConnectionString
        End Sub

        Private Function HeaderValues(Info As CLS_FieldsImport_Info) As List(Of CLS_FieldValues)
            ' ID is not among the header fields. The book assigns NUM_DOC on insert, and Update
            ' passes the ID separately.
            Return New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.Producto, Info.Producto),
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.BookOrigen, Info.BookOrigen),
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.BookDestino, Info.BookDestino),
                New CLS_FieldValues(CLS_FieldsImport_Info.FieldNames.BookDestinoInterno, Info.BookDestinoInterno)}
        End Function

        Private Function DetailValues(Info As CLS_FieldsImport_Info) As List(Of List(Of CLS_FieldValues))
            ' Returns Nothing when Detalle is Nothing. Otherwise it builds one field list per
            ' detail entry, in Detalle's order.
            If Info.Detalle Is Nothing Then Return Nothing
            Return Info.Detalle.Select(Function(d) New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.CampoOrigen, d.CampoOrigen),
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.CampoDestino, d.CampoDestino),
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.TipoCampo, d.TipoCampo),
                New CLS_FieldValues(CLS_FieldsImportDetail_Info.FieldNames.Parametro, d.Parametro)}).ToList()
        End Function

        Public Function Insert(Info As CLS_FieldsImport_Info) As Integer
            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeaderValues(Info), DetailValues(Info), Me.ConnectionString)
        End Function

        Public Function Update(Info As CLS_FieldsImport_Info) As Integer
            ' UpdateinBook's own result is discarded, and the caller always gets back Info.ID.
            CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, HeaderValues(Info), DetailValues(Info), Info.ID, Me.ConnectionString)
            Return Info.ID
        End Function

        Public Function DeleteHeaderTable(Id As Integer) As Integer
            ' Removes only header rows. The detail rows with the same NUM_DOC are removed by
            ' DeleteDetailTable.
            Return ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE NUM_DOC = @Id", CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, Me.ConnectionString)), {"@Id"}, {Id})
        End Function

        Public Function DeleteDetailTable(Id As Integer) As Integer
            Return ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE NUM_DOC = @Id", CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName, Me.ConnectionString)), {"@Id"}, {Id})
        End Function

        Public Function GetEntityObject(Id As Integer) As CLS_FieldsImport_Info
            ' Returns Nothing when no live header has this NUM_DOC.
            Return GetList("NUM_DOC = @Value", Id).FirstOrDefault()
        End Function

        Public Function GetFieldsByProduct(productName As String) As List(Of CLS_FieldsImport_Info)
            Return GetList("Producto = @Value", productName)
        End Function

        Private Function GetList(Condition As String, Value As Object) As List(Of CLS_FieldsImport_Info)
            Dim Header As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, Me.ConnectionString)
            Dim Detail As String = CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName, Me.ConnectionString)
            Dim Result As New List(Of CLS_FieldsImport_Info)
            ' Condition is inserted into the SQL as it stands and must use the single parameter
            ' @Value. Headers with NUM_DOC <= 0 are excluded. NULL text columns become "" through
            ' ToString, while a NULL NUM_DOC would make CInt raise an error.
            For Each Row As DataRow In ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND {1}", Header, Condition), {"@Value"}, {Value}).Rows
                Dim Info As New CLS_FieldsImport_Info With {
                    .ID = CInt(Row(CLS_FieldsImport_Info.FieldNames.ID)), .Producto = Row(CLS_FieldsImport_Info.FieldNames.Producto).ToString(),
                    .BookOrigen = Row(CLS_FieldsImport_Info.FieldNames.BookOrigen).ToString(), .BookDestino = Row(CLS_FieldsImport_Info.FieldNames.BookDestino).ToString(),
                    .BookDestinoInterno = Row(CLS_FieldsImport_Info.FieldNames.BookDestinoInterno).ToString(), .Detalle = New List(Of CLS_FieldsImportDetail_Info)}
                ' Runs one detail query per header, ordered by RENGLON, so Detalle keeps the rows'
                ' stored order.
                For Each D As DataRow In ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = @Id ORDER BY RENGLON", Detail), {"@Id"}, {Info.ID}).Rows
                    Info.Detalle.Add(New CLS_FieldsImportDetail_Info With {
                        .CampoOrigen = D("CampoOrigen").ToString(), .CampoDestino = D("CampoDestino").ToString(),
                        .TipoCampo = D("TipoCampo").ToString(), .Parametro = D("Parametro").ToString()})
                Next
                Result.Add(Info)
            Next
            Return Result
        End Function
    End Class
End Namespace
