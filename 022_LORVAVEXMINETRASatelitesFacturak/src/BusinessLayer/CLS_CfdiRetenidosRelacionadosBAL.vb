Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The CFDI related to a retention (CFDI de retenciones 2.0): one row per related UUID with its
    ''' relation type, linked to the retention's operation.
    ''' </summary>
    Public Class CLS_CfdiRetenidosRelacionadosBAL
        Public Const BookName As String = "eFact_CfdiRetenidosRelacionados"
        Private Const _Version As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "CFDI Retenciones Relacionados", _Version, New String(,) {
                {CLS_CfdiRetenidosRelacionadosInfo.Fieldname.TipoRelacion, "TEXTO", "2", "E", ""},
                {CLS_CfdiRetenidosRelacionadosInfo.Fieldname.UUID, "TEXTO", "36", "E", ""},
                {CLS_CfdiRetenidosRelacionadosInfo.Fieldname.OperacionId, "NUMERO", "10", "E", "1"},
                {CLS_CfdiRetenidosRelacionadosInfo.Fieldname.OperacionBookId, "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
