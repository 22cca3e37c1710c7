Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the customs data of a third-party part ("por cuenta de terceros"): one row
    ''' per customs document of a part (IdParte), as CLS_PorCuentadeTercerosDAO reads them.
    ''' </summary>
    Public Class CLS_AduanaTercerosBAL
        Private Const _Version As String = "1.1.0.0"

        ''' <summary>The book of the parts' customs data (CLS_PorCuentadeTercerosDAO.BookName4).</summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return CLS_PorCuentadeTercerosDAO.BookName4
            End Get
        End Property

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName4, "Información Aduanera Por Cuenta de Terceros", _Version, New String(,) {
                {"Numero", "TEXTO", "21", "E", ""}, {"Fecha", "FECHA", "10", "E", ""}, {"Aduana", "TEXTO", "100", "E", ""},
                {"IdParte", "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
