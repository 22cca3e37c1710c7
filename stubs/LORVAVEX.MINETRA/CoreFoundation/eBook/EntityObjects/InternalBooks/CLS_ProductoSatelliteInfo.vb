' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo:
' one add-on product of the catalog kept in the eBook database.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_ProductoSatelliteInfo
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property ExeFile As String = ""
        Public Property Icon As String = ""
        Public Property URL As String = ""
        Public Property Version As String = ""
        Public Property ProductLicense As String = ""
        Public Property InstallationDate As Date?
        Public Property ExpirationDate As Date?
    End Class
End Namespace
