Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
''' <summary>The customs data of the parts of a por cuenta de terceros complement (book AduanaParteTerceros, IdParte = the part's document).</summary>
Public Class CLS_AduanaTercerosBAL
    Public Const TemplateVersion As String = "1.0.0.0"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName4, "Aduanas de Partes Por Cuenta de Terceros", TemplateVersion,
            {"IdParte", "NUMERO", "Parte"}, {"Numero", "TEXTO", "Número de pedimento"}, {"Fecha", "FECHA", "Fecha del pedimento"}, {"Aduana", "TEXTO", "Aduana"})
    End Function
End Class
End Namespace
