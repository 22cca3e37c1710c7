Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>Catalogue of countries for the property descriptions of the notarios publicos complement (SAT c_Pais).</summary>
Public Class NotariosPaises
    Public Const m_BookName As String = "NotariosPaises"

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return CatalogueBookStructure(AssemblyName, m_BookName, "Países (Notarios Públicos)")
    End Function

    ''' <summary>Fills the empty book from the SAT country catalogue kept in the resources.</summary>
    Public Sub FillHelpBook()
        BusinessLayer.MOD_RetencionBooks.LoadCatalogue(m_BookName, "CFDIPais.xlsx", My.Resources.CfdiPais)
    End Sub
End Class
