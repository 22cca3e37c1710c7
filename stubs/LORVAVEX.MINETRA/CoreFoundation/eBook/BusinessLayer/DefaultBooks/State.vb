' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.State: the states of
' the default book eState (Clave, Descripcion; the SAT keys of the Mexican states) and their help.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class State
        Public Const BookName As String = "eState"
        Public Property ConnectionString As String = ""

        Private Shared ReadOnly Defaults As String(,) = {
            {"AGU", "Aguascalientes"}, {"BCN", "Baja California"}, {"BCS", "Baja California Sur"}, {"CAM", "Campeche"}, {"CHP", "Chiapas"},
            {"CHH", "Chihuahua"}, {"COA", "Coahuila"}, {"COL", "Colima"}, {"CMX", "Ciudad de México"}, {"DUR", "Durango"}, {"GUA", "Guanajuato"},
            {"GRO", "Guerrero"}, {"HID", "Hidalgo"}, {"JAL", "Jalisco"}, {"MEX", "Estado de México"}, {"MIC", "Michoacán"}, {"MOR", "Morelos"},
            {"NAY", "Nayarit"}, {"NLE", "Nuevo León"}, {"OAX", "Oaxaca"}, {"PUE", "Puebla"}, {"QUE", "Querétaro"}, {"ROO", "Quintana Roo"},
            {"SLP", "San Luis Potosí"}, {"SIN", "Sinaloa"}, {"SON", "Sonora"}, {"TAB", "Tabasco"}, {"TAM", "Tamaulipas"}, {"TLA", "Tlaxcala"},
            {"VER", "Veracruz"}, {"YUC", "Yucatán"}, {"ZAC", "Zacatecas"}}

        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return CatalogBook.BookStructure(BookName, "Estados", assemblyName)
        End Function

        ''' <summary>Adds the Mexican states the book lacks.</summary>
        Public Shared Sub VerifyStateData()
            CatalogBook.VerifyRows(BookName, Defaults, "")
        End Sub

        ''' <summary>The id of the states' help (made when missing); 0 while the book isn't created.</summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return CatalogBook.Help(BookName, "Estado", "")
        End Function
    End Class
End Namespace
