' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier: the supplier products of
' the default book eProductSupplier.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductSupplier
        Public Const BookName As String = "eProductSupplier"
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>The documents of eProductSupplier matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_ProductInfo, Optional transaction As Object = Nothing) As List(Of CLS_ProductInfo)
            Return EntityBook.FindBy(BookName, filter, ConnectionString)
        End Function
        ''' <summary>The book (one field per entity property) for the assembly to create.</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Productos de Proveedores", assemblyName, GetType(CLS_ProductInfo), EntityBook.FieldsOf(GetType(CLS_ProductInfo)))
        End Function

        ''' <summary>Widens the description column of the supplier products' table to nvarchar(max) when it is still limited.</summary>
        Public Sub AltergProductSupplier()
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return
            For Each column In {"Descripcion", "Description"}
                If CInt(Scalar("select count(*) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @p0 and COLUMN_NAME = @p1 and CHARACTER_MAXIMUM_LENGTH <> -1", ConnectionString, tbl, column)) = 0 Then Continue For
                Exec(String.Format("alter table [{0}] alter column [{1}] nvarchar(max) null", tbl, column), ConnectionString)
            Next
        End Sub
    End Class
End Namespace
