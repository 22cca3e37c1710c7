Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
''' <summary>The parts of a por cuenta de terceros complement (book ParteTerceros, IDPagoTercero = the complement's document).</summary>
Public Class CLS_PartesTercerosBAL
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName3, "Partes Por Cuenta de Terceros", TemplateVersion,
            {"IDPagoTercero", "NUMERO", "Complemento"}, {"Cantidad", "NUMERO", "Cantidad"}, {"Unidad", "TEXTO", "Unidad"},
            {"NoIdentificacion", "TEXTO", "No. identificación"}, {"Descripcion", "TEXTO", "Descripción"},
            {"ValorUnitario", "NUMERO", "Valor unitario"}, {"Importe", "NUMERO", "Importe"})
    End Function
End Class
End Namespace
