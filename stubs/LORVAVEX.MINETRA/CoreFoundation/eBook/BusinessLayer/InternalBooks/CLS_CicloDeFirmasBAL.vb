' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL (the signature cycle (ciclo de firmas)).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_CicloDeFirmasBAL
        Public Property ConnectionString As String = ""

        ''' <summary>Verifies the framework tables the signature cycle (ciclo de firmas) rests on.</summary>
        Public Sub VerificaPermisivoCicloFirmas()
            EnsureCatalog(ConnectionString)
        End Sub
        Public Const BookName As String = "iCicloDeFirmas"

        ''' <summary>The cycle of this key; Nothing when there is none.</summary>
        Public Function GetEntityObject(clave As String) As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo
            Return DefaultBooks.EntityBook.FindBy(BookName, New EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo With {.Clave = clave}, ConnectionString).FirstOrDefault()
        End Function

        ''' <summary>Stores the cycle (new document when its Id is 0); returns its id.</summary>
        Public Function Save(info As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo) As Integer
            Return DefaultBooks.EntityBook.Save(BookName, info, ConnectionString)
        End Function
    End Class
End Namespace
