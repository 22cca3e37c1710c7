' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    Public Class CLS_ProjectInfo
        Public Property EbookDatabase As String = ""
        Public Property Id As Integer
        Public Property EbookServer As String = ""
        Public Property EbookUser As String = ""
        Public Property EbookPassword As String = ""
        Public Property ConfigurationName As String = ""
        Public Property PasswordServer As String = ""
        Public Property PasswordUser As String = ""
        Public Property PasswordPassword As String = ""
        Public Property PasswordDatabase As String = ""
        Public Property EstuderDatabase As String = ""
        Public Property Name As String = ""
        Public Property EstuderServer As String = ""
        Public Property EstuderUser As String = ""
        Public Property EstuderPassword As String = ""
        Public Property LicenseSerial As String = ""
        Public Property LicenseObjectId As Integer
        Public Property Exe_Version As String = ""
        Public Property MinetraServer As String = ""
        Public Property MinetraUser As String = ""
        Public Property MinetraPassword As String = ""
        Public Property MinetraDatabase As String = ""
        Public Property Version As String = ""
        Public Property ProjectKey As String = ""
        Public Property IsActive As Boolean
        Public Property CreationDate As Date
        Public Property ClientId As Integer
        Public Property IdSerial As Integer
        Public Property Consecutivo As Integer
    End Class
End Namespace
