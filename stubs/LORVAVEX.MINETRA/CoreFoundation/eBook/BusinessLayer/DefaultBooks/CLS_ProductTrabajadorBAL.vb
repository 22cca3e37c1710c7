' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL: the employees' pay concepts of
' the default book eProductTrabajador.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductTrabajadorBAL
        Public Const BookName As String = "eProductTrabajador"
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>The documents of eProductTrabajador matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_ProductInfo, Optional transaction As Object = Nothing) As List(Of CLS_ProductInfo)
            Return EntityBook.FindBy(BookName, filter, ConnectionString)
        End Function
        ''' <summary>The book (one field per entity property) for the assembly to create.</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Productos de Trabajadores", assemblyName, GetType(CLS_ProductInfo), EntityBook.FieldsOf(GetType(CLS_ProductInfo)))
        End Function
    End Class
End Namespace
