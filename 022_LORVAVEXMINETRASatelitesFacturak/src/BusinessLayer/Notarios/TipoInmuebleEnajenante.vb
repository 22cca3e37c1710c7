' Holds the 15 property types as {Clave, Descripcion} pairs for the property book's TipoInmueble
' help. FillHelpBook writes them through FillCatalogue only into an empty book, so a book that
' already holds any rows keeps them unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>Catalogue of property types for the property descriptions of the notarios publicos complement (SAT catNotarios c_TipoInmueble).</summary>
Public Class TipoInmuebleEnajenante
    ''' <summary>
    ''' CLS_DescInmueblesBAL finds this catalogue through this constant when it sets the
    ''' TipoInmueble help, so the book and its help stay tied to one name.
    ''' </summary>
    Public Const m_BookName As String = "TipoInmuebleEnajenante"

    Private Shared ReadOnly Rows As String()() = {
        New String() {"01", "Terreno"}, New String() {"02", "Terreno uso comercial"}, New String() {"03", "Construcción habitacional"},
        New String() {"04", "Construcción uso comercial"}, New String() {"05", "Uso mixto"}, New String() {"06", "Departamento uso habitacional"},
        New String() {"07", "Casa uso habitacional"}, New String() {"08", "Departamento uso comercial"}, New String() {"09", "Casa uso comercial"},
        New String() {"10", "Bodega comercial"}, New String() {"11", "Bodega industrial"}, New String() {"12", "Nave industrial"},
        New String() {"13", "Rancho"}, New String() {"14", "Hacienda"}, New String() {"15", "Huerta"}}

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return CatalogueBookStructure(AssemblyName, m_BookName, "Tipos de Inmueble (Notarios Públicos)")
    End Function

    Public Sub FillHelpBook()
        FillCatalogue(m_BookName, Rows)
    End Sub
End Class
