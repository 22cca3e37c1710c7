' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL: data access of
' the clients of the default book eClient.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
    Public Class CLS_ClientDAL
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>The clients matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_ClientInfo) As List(Of CLS_ClientInfo)
            Return LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EntityBook.FindBy(BusinessLayer.DefaultBooks.Client.BookName, filter, ConnectionString)
        End Function

        ''' <summary>Adds the client as a new document; returns its id.</summary>
        Public Function Insert(info As CLS_ClientInfo) As Integer
            Return LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EntityBook.Save(BusinessLayer.DefaultBooks.Client.BookName, info, ConnectionString)
        End Function

        ''' <summary>The client held in a row of eClient's table.</summary>
        Public Function GetClient(row As DataRow) As CLS_ClientInfo
            Return LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EntityBook.ToEntity(Of CLS_ClientInfo)(row)
        End Function
    End Class
End Namespace
