' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileFieldAttachInfo (a file kept
' in a file field of a book's record).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_FileFieldAttachInfo
        Public Property BookId As Integer
        ''' <summary>"E" header or "D" detail.</summary>
        Public Property SectionType As String = "E"
        Public Property RowId As Integer
        Public Property FieldName As String = ""
        Public Property FileName As String = ""
        Public Property FileSize As Long
        Public Property FileData As Byte()
        Public Property ContentType As String = ""
        Public Property UserInitials As String = ""
        Public Property UploadDate As Date
    End Class
End Namespace
