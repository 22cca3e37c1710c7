' Stands in for the maker's framework module of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer that holds BAL_Book, the books'
' business object on the current project's eBook database.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Module MOD_Books
        ''' <summary>The books of the current project (CONFIG's system database).</summary>
        Public ReadOnly Property BAL_Book As CLS_Book
            Get
                Return New CLS_Book()
            End Get
        End Property
    End Module
End Namespace
