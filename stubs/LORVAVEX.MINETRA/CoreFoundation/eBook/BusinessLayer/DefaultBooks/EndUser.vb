' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser: the contacts
' (portal users) of the clients, documents of the default book eEndUser.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class EndUser
        Public Const BookName As String = "eEndUser"
        Public Property ConnectionString As String = ""

        ''' <summary>The first contact of the client, Nothing when it has none.</summary>
        Public Function GetContactInfoByClaveCliente(clientId As Integer) As CLS_ContactUserInfo
            Dim book = New CLS_Book(ConnectionString).GetBook(BookName)
            If book Is Nothing Then Return Nothing
            Dim t = Table(String.Format("select * from {0} where NUM_DOC > 0 and ClientId = @p0 order by NUM_DOC", book.HeaderTableName), ConnectionString, clientId)
            If t.Rows.Count = 0 Then Return Nothing
            Dim info As New CLS_ContactUserInfo
            For Each p In GetType(CLS_ContactUserInfo).GetProperties()
                If Not t.Columns.Contains(p.Name) OrElse IsDBNull(t.Rows(0)(p.Name)) Then Continue For
                p.SetValue(info, Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(t.Rows(0)(p.Name), p.PropertyType))
            Next
            Return info
        End Function
        ''' <summary>The structure of the default book eEndUser (one field per contact property).</summary>
        Public Function GetEndUserBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Contactos de clientes", assemblyName, GetType(CLS_ContactUserInfo), EntityBook.FieldsOf(GetType(CLS_ContactUserInfo)))
        End Function
    End Class
End Namespace
