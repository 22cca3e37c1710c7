Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Namespace BusinessLayer
    ''' <summary>
    ''' The relation types between CFDI (SAT c_TipoRelacion): book eFact_TipoRelacion with the SAT
    ''' code, its description and a note on when it applies.
    ''' </summary>
    Public Class CLS_TipoRelacionBAL
        Public Const BookName As String = "eFact_TipoRelacion"
        Private Const _Version As String = "1.0.0.0"

        Private Shared ReadOnly Defaults As String(,) = {
            {"01", "Nota de crédito de los documentos relacionados", "Descuentos, devoluciones o bonificaciones sobre los CFDI relacionados."},
            {"02", "Nota de débito de los documentos relacionados", "Cargos adicionales sobre los CFDI relacionados."},
            {"03", "Devolución de mercancía sobre facturas o traslados previos", "Devolución de la mercancía amparada por los CFDI relacionados."},
            {"04", "Sustitución de los CFDI previos", "El CFDI sustituye a los CFDI relacionados, que se cancelan."},
            {"05", "Traslados de mercancías facturados previamente", "Traslado de mercancía ya facturada."},
            {"06", "Factura generada por los traslados previos", "Factura de la mercancía trasladada con anterioridad."},
            {"07", "CFDI por aplicación de anticipo", "Aplicación de un anticipo facturado con anterioridad."}}

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "Tipos de Relación", _Version, New String(,) {
                {CLS_TipoRelacionInfo.FieldName.Code, "TEXTO", "2", "E", ""},
                {CLS_TipoRelacionInfo.FieldName.Description, "TEXTO", "250", "E", ""},
                {CLS_TipoRelacionInfo.FieldName.Note, "TEXTO", "1000", "E", ""}})
        End Function

        ''' <summary>Adds the SAT relation types the book lacks (by Code). Nothing happens while the book does not exist.</summary>
        Public Sub VerifyDefault()
            Dim Table As String = (New CLS_MAESTRA).GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(Table) Then Return
            Dim Stored As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(
                String.Format("select {1} from {0} where NUM_DOC > 0", Table, CLS_TipoRelacionInfo.FieldName.Code), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim Codes As New HashSet(Of String)(Stored.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(0)).Trim()))
            For i As Integer = 0 To Defaults.GetUpperBound(0)
                If Codes.Contains(Defaults(i, 0)) Then Continue For
                Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {
                    New CLS_FieldValues(CLS_TipoRelacionInfo.FieldName.Code, Defaults(i, 0), ModEnums.FieldType.Text),
                    New CLS_FieldValues(CLS_TipoRelacionInfo.FieldName.Description, Defaults(i, 1), ModEnums.FieldType.Text),
                    New CLS_FieldValues(CLS_TipoRelacionInfo.FieldName.Note, Defaults(i, 2), ModEnums.FieldType.Text)})
            Next
        End Sub
    End Class
End Namespace
