' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq (the book catalogue, dbCONF_BLOQ).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_Conf_Bloq
        Public Property ConnectionString As String = ""

        ''' <summary>The id of the book of this name (or header table), 0 when there is none.</summary>
        Public Function GetBookId(bookName As String) As Integer
            Return New CLS_Book(ConnectionString).GetBookId(bookName)
        End Function
    End Class
End Namespace
