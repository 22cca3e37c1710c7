Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the INE complement (Instituto Nacional Electoral 1.1): the process and
    ''' committee type of an operation; its entities and accounting ids are kept by CLS_EntidadBAL and
    ''' CLS_ContabilidadBAL.
    ''' </summary>
    Public Class CLS_INEBAL
        Public Const BookName As String = "ComplementoINE"
        Private Const _Version As String = "1.1.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "Complemento INE", _Version, New String(,) {
                {"Version", "TEXTO", "10", "E", "1"}, {"TipoProceso", "TEXTO", "20", "E", ""}, {"TipoComite", "TEXTO", "20", "E", ""},
                {"IdContabilidad", "NUMERO", "10", "E", ""}, {"OperacionId", "NUMERO", "10", "E", "1"}, {"OperacionBookId", "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
