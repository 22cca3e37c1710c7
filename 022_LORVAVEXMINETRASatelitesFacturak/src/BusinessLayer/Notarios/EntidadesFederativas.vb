' Holds the 32 federal entities as {Clave, Descripcion} pairs and writes them into a catalogue
' book. GetBookStructure lays out the two text fields through CatalogueBookStructure. FillHelpBook
' passes Rows to FillCatalogue, which adds them only when the book has no rows yet. Repeating the
' call therefore adds nothing, and later edits to Rows never reach a book that is already filled.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>Catalogue of federal entities for the notary's data of the notarios publicos complement (SAT catNotarios c_EntidadesFederativas).</summary>
Public Class EntidadesFederativas
    Public Const m_BookName As String = "EntidadesFederativas"

    ''' <summary>
    ''' Element 0 of each pair goes to Clave and element 1 to Descripcion. Both fields are text, so
    ''' a key such as "09" stays "09" rather than becoming 9.
    ''' </summary>
    Private Shared ReadOnly Rows As String()() = {
        New String() {"01", "Aguascalientes"}, New String() {"02", "Baja California"}, New String() {"03", "Baja California Sur"},
        New String() {"04", "Campeche"}, New String() {"05", "Coahuila de Zaragoza"}, New String() {"06", "Colima"},
        New String() {"07", "Chiapas"}, New String() {"08", "Chihuahua"}, New String() {"09", "Ciudad de México"},
        New String() {"10", "Durango"}, New String() {"11", "Guanajuato"}, New String() {"12", "Guerrero"},
        New String() {"13", "Hidalgo"}, New String() {"14", "Jalisco"}, New String() {"15", "México"},
        New String() {"16", "Michoacán de Ocampo"}, New String() {"17", "Morelos"}, New String() {"18", "Nayarit"},
        New String() {"19", "Nuevo León"}, New String() {"20", "Oaxaca"}, New String() {"21", "Puebla"},
        New String() {"22", "Querétaro"}, New String() {"23", "Quintana Roo"}, New String() {"24", "San Luis Potosí"},
        New String() {"25", "Sinaloa"}, New String() {"26", "Sonora"}, New String() {"27", "Tabasco"},
        New String() {"28", "Tamaulipas"}, New String() {"29", "Tlaxcala"}, New String() {"30", "Veracruz de Ignacio de la Llave"},
        New String() {"31", "Yucatán"}, New String() {"32", "Zacatecas"}}

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return CatalogueBookStructure(AssemblyName, m_BookName, "Entidades Federativas (Notarios Públicos)")
    End Function

    Public Sub FillHelpBook()
        FillCatalogue(m_BookName, Rows)
    End Sub
End Class
