Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the fiscal legends complement (LeyendasFiscales 1.0): the complement's
    ''' header per operation and its legends (tax provision, rule, text) as detail rows.
    ''' </summary>
    Public Class CLS_LeyendasFiscalesBAL
        Public Const BookName As String = "LeyendasFiscales"
        Private Const _Version As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "Complemento Leyendas Fiscales", _Version, New String(,) {
                {CLS_LeyendasFiscalesInfo.FieldNames.Version, "TEXTO", "10", "E", "1"},
                {CLS_LeyendasFiscalesInfo.FieldNames.OperacionId, "NUMERO", "10", "E", "1"},
                {CLS_LeyendasFiscalesInfo.FieldNames.OperacionBookId, "NUMERO", "10", "E", "1"},
                {CLS_LeyendaInfo.FieldNames.DisposicionFiscal, "TEXTO", "20", "D", ""},
                {CLS_LeyendaInfo.FieldNames.Norma, "TEXTO", "100", "D", ""},
                {CLS_LeyendaInfo.FieldNames.TextoLeyenda, "TEXTO", "4000", "D", ""}})
        End Function
    End Class
End Namespace
