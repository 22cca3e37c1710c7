Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the "por cuenta de terceros" complement (a concept billed on behalf of a
    ''' third party): the book of the third party's data per concept, read by CLS_PorCuentadeTercerosDAO.
    ''' </summary>
    Public Class CLS_PorCuentadeTercerosBAL
        Private Const _Version As String = "1.1.0.0"

        ''' <summary>The book of the complement (CLS_PorCuentadeTercerosDAO.BookName).</summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return CLS_PorCuentadeTercerosDAO.BookName
            End Get
        End Property

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName, "Complemento Por Cuenta de Terceros", _Version, New String(,) {
                {"Version", "TEXTO", "10", "E", "1"}, {"RFC", "TEXTO", "13", "E", ""}, {"Nombre", "TEXTO", "254", "E", ""},
                {"Calle", "TEXTO", "100", "E", ""}, {"NoExterior", "TEXTO", "55", "E", ""}, {"NoInterior", "TEXTO", "55", "E", ""},
                {"Colonia", "TEXTO", "120", "E", ""}, {"Localidad", "TEXTO", "120", "E", ""}, {"Referencia", "TEXTO", "250", "E", ""},
                {"Municipio", "TEXTO", "120", "E", ""}, {"Estado", "TEXTO", "30", "E", ""}, {"Pais", "TEXTO", "20", "E", ""},
                {"CodigoPostal", "TEXTO", "5", "E", ""}, {"NumeroPredial", "TEXTO", "150", "E", ""},
                {"Numero", "TEXTO", "21", "E", ""}, {"Fecha", "FECHA", "10", "E", ""}, {"Aduana", "TEXTO", "100", "E", ""},
                {"OperacionId", "NUMERO", "10", "E", "1"}, {"OperacionBookId", "NUMERO", "10", "E", "1"}, {"ConceptoId", "NUMERO", "10", "E", "1"}})
        End Function

        ''' <summary>The complement's rows of operation OperacionId of the serie's book.</summary>
        Public Function GetComplementsByOperacionId(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As List(Of EntityObjects.Complementos.CLS_PorCuentadeTercerosInfo)
            Return (New CLS_PorCuentadeTercerosDAO).GetComplementsByOperacionId(SerieInfo.BookId, OperacionId)
        End Function
    End Class
End Namespace
