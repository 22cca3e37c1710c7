' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_FileAttachInfo
        Public Property FileName As String = ""
        Public Property FileData As Byte()
        Public Property IdSec As Integer
        Public Property ProgramSec As String = ""
        Public Property AttachDate As Date
        Public Property Id As Integer
        Public Property ContentType As String = ""
        Public Property FileSize As Long
    End Class
End Namespace
