Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the parts of a third-party concept ("por cuenta de terceros"): one row per
    ''' part of a third-party payment (IDPagoTercero), as CLS_PorCuentadeTercerosDAO reads them.
    ''' </summary>
    Public Class CLS_PartesTercerosBAL
        Private Const _Version As String = "1.1.0.0"

        ''' <summary>The book of the parts (CLS_PorCuentadeTercerosDAO.BookName3).</summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return CLS_PorCuentadeTercerosDAO.BookName3
            End Get
        End Property

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName3, "Partes Por Cuenta de Terceros", _Version, New String(,) {
                {"Cantidad", "NUMERO", "10", "E", ""}, {"Unidad", "TEXTO", "50", "E", ""}, {"NoIdentificacion", "TEXTO", "100", "E", ""},
                {"Descripcion", "TEXTO", "1000", "E", ""}, {"ValorUnitario", "NUMERO", "10", "E", ""}, {"Importe", "NUMERO", "10", "E", ""},
                {"IDPagoTercero", "NUMERO", "10", "E", "1"}})
        End Function
    End Class
End Namespace
