Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
''' <summary>
''' Business layer of the por cuenta de terceros complement (book PorCuentaTerceros of
''' CLS_PorCuentadeTercerosDAO): one document per concept of an operation, with the third party's
''' fiscal data, customs and property-tax data; its taxes and parts sit in their own books.
''' </summary>
Public Class CLS_PorCuentadeTercerosBAL
    Public Const TemplateVersion As String = "1.0.0.0"
    Private m_PorCuentadeTercerosDAO As New CLS_PorCuentadeTercerosDAO

    Public Shared ReadOnly Property BookName As String
        Get
            Return CLS_PorCuentadeTercerosDAO.BookName
        End Get
    End Property

    ''' <summary>The complements of an operation of the series' book; Nothing when it has none.</summary>
    Public Function GetComplementsByOperacionId(SerieInfo As CLS_SerieInfo, OperacionId As Integer) As List(Of CLS_PorCuentadeTercerosInfo)
        Return m_PorCuentadeTercerosDAO.GetComplementsByOperacionId(SerieInfo.BookId, OperacionId)
    End Function

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, BookName, "Complemento Por Cuenta de Terceros", TemplateVersion,
            {"OperacionId", "NUMERO", "Operación"}, {"OperacionBookId", "NUMERO", "Book de la operación"}, {"ConceptoId", "NUMERO", "Concepto"},
            {"Version", "TEXTO", "Versión"}, {"RFC", "TEXTO", "RFC"}, {"Nombre", "TEXTO", "Nombre"}, {"RegimenFiscal", "TEXTO", "Régimen fiscal"},
            {"Calle", "TEXTO", "Calle"}, {"NoExterior", "TEXTO", "No. exterior"}, {"NoInterior", "TEXTO", "No. interior"},
            {"Colonia", "TEXTO", "Colonia"}, {"Localidad", "TEXTO", "Localidad"}, {"Referencia", "TEXTO", "Referencia"},
            {"Municipio", "TEXTO", "Municipio"}, {"Estado", "TEXTO", "Estado"}, {"Pais", "TEXTO", "País"}, {"CodigoPostal", "TEXTO", "Código postal"},
            {"Numero", "TEXTO", "Número de pedimento"}, {"Fecha", "FECHA", "Fecha del pedimento"}, {"Aduana", "TEXTO", "Aduana"},
            {"NumeroPredial", "TEXTO", "Número de cuenta predial"})
    End Function
End Class
End Namespace
