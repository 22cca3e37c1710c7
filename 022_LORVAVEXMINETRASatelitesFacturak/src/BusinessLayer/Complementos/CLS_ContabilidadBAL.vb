Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the accounting ids of the INE complement: one row per IdContabilidad of an
    ''' entity (IdEntidad, a document of CLS_EntidadBAL's book).
    ''' </summary>
    Public Class CLS_ContabilidadBAL
        Public Const BookName As String = "ComplementoINEContabilidad"
        Private Const _Version As String = "1.1.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "Contabilidad del Complemento INE", _Version, New String(,) {
                {"IdContabilidad", "NUMERO", "10", "E", ""}, {"IdEntidad", "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
