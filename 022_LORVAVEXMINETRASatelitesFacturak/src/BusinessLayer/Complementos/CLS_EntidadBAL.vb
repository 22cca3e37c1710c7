Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the entities of the INE complement: one row per federal entity (ClaveEntidad)
    ''' and its scope (Ambito), linked to the complement's document (IdINE).
    ''' </summary>
    Public Class CLS_EntidadBAL
        Public Const BookName As String = "ComplementoINEEntidad"
        Private Const _Version As String = "1.1.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, BookName, "Entidades del Complemento INE", _Version, New String(,) {
                {"ClaveEntidad", "TEXTO", "3", "E", ""}, {"Ambito", "TEXTO", "10", "E", ""}, {"IdINE", "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
