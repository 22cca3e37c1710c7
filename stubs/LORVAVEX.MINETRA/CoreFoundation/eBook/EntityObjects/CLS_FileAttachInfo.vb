' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_FileAttachInfo
        Public Property FileName As String = ""
        Public Property FileData As String = ""
        Public Property IdSec As String = ""
        Public Property ProgramSec As String = ""
        Public Property AttachDate As Date
        Public Property Id As Integer
        Public Property ContentType As String = ""
        Public Property FileSize As String = ""
    End Class
End Namespace
