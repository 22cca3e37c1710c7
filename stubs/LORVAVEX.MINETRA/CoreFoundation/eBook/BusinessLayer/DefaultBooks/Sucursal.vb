' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Sucursal: the company's
' branches, documents of the default book eSucursal.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class Sucursal
        Public Const BookName As String = "eSucursal"
        Public Property ConnectionString As String = ""

        ''' <summary>The book of the branches (key, name and address) for the assembly to create.</summary>
        Public Function GetSucursalBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Sucursales", assemblyName, GetType(Object),
                                            {"Clave", "Nombre", "Calle", "NoExterior", "NoInterior", "Colonia", "Localidad", "Municipio", "Estado", "Pais", "CodigoPostal", "Telefono"})
        End Function
    End Class
End Namespace
