Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' Catalogue of the CoproSocConyugalE answer of the sellers' and buyers' data of the notarios
''' publicos complement: whether the property is co-owned or in a conjugal partnership.
''' </summary>
Public Class EnajenanteYAdquirientes
    Public Const m_BookName As String = "EnajenanteYAdquirientes"

    Private Shared ReadOnly Rows As String()() = {New String() {"Si", "Sí"}, New String() {"No", "No"}}

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return CatalogueBookStructure(AssemblyName, m_BookName, "Copropiedad o Sociedad Conyugal (Notarios Públicos)")
    End Function

    Public Sub FillHelpBook()
        FillCatalogue(m_BookName, Rows)
    End Sub
End Class
