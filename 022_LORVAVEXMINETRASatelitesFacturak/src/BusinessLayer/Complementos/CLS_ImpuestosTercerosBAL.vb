Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
''' <summary>
''' The taxes of a por cuenta de terceros complement (book ImpuestosTerceros, IDPagoTercero = the
''' complement's document): each one withheld ("retencion") or transferred ("traslado").
''' </summary>
Public Class CLS_ImpuestosTercerosBAL
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName2, "Impuestos Por Cuenta de Terceros", TemplateVersion,
            {"IDPagoTercero", "NUMERO", "Complemento"}, {"RetencionTraslado", "TEXTO", "Retención o traslado"}, {"Impuesto", "TEXTO", "Impuesto"},
            {"Tasa", "NUMERO", "Tasa"}, {"Importe", "NUMERO", "Importe"})
    End Function

    ''' <summary>Puts the help of the ImpuestosyTipos catalogue on RetencionTraslado; False when a book or the field is missing.</summary>
    Public Function VerifyHelpInFieldTipo() As Boolean
        Return SetCatalogueHelp(CLS_PorCuentadeTercerosDAO.BookName2, "RetencionTraslado", ImpuestosyTipos.m_BookName)
    End Function
End Class
End Namespace
