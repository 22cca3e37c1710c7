' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO: writes and
' reads the products of the default book eProduct (a product's Code is also its key Clave, the column the parts read).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
    Public Class CLS_ProductDAO
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>Adds the product as a new document; returns its NUM_DOC.</summary>
        Public Function Insert(info As CLS_ProductInfo) As Integer
            info.Id = 0
            Return Update(info)
        End Function

        ''' <summary>Rewrites product document info.Id; returns it.</summary>
        Public Function Update(info As CLS_ProductInfo) As Integer
            Dim id = EntityBook.Save(CLS_ProductBAL.BookName, info, ConnectionString)
            EntityBook.UpdateColumn(CLS_ProductBAL.BookName, id, "Clave", info.Code, ConnectionString)
            Return id
        End Function

        ''' <summary>The product held by a row of eProduct.</summary>
        Public Function GetEntityObject(row As DataRow) As CLS_ProductInfo
            Return EntityBook.ToEntity(Of CLS_ProductInfo)(row)
        End Function

        ''' <summary>The product of eProduct whose Code is the given one; Nothing when there is none.</summary>
        Public Function GetEntityObject(code As String) As CLS_ProductInfo
            Return EntityBook.FindBy(CLS_ProductBAL.BookName, New CLS_ProductInfo With {.Code = code}, ConnectionString).FirstOrDefault()
        End Function
    End Class
End Namespace
