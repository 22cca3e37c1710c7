' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf.CLS_GeneralConfigBAL: reads the
' accounting module's general configuration (first document of the book eConfigGral).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
    Public Class CLS_GeneralConfigBAL
        Public Const BookName As String = "eConfigGral"
        Public Property ConnectionString As String = ""

        ''' <summary>The configuration, Nothing while the book or its document is missing.</summary>
        Public Function GetEntityObject() As CLS_GeneralConfigInfo
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return Nothing
            Dim t = Table(String.Format("select * from {0} where NUM_DOC > 0 order by NUM_DOC", tbl), ConnectionString)
            If t.Rows.Count = 0 Then Return Nothing
            Return DefaultBooks.EntityBook.ToEntity(Of CLS_GeneralConfigInfo)(t.Rows(0))
        End Function
    End Class
End Namespace
