' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    Public Class CLS_SatelliteInfo
        Public Property ProgramCode As String = ""
        Public Property Version As String = ""
        Public Property IsActive As Boolean
        Public Property ExpirationDate As Date
        Public Property SerialKey As String = ""
        Public Property CreationDate As Date
        Public Property Id As Integer
        Public Property EbookServer As String = ""
        Public Property EbookUser As String = ""
        Public Property EbookPassword As String = ""
        Public Property EbookDatabase As String = ""
    End Class
End Namespace
