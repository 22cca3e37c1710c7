' Stands in for the maker's central web service LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS.Service (DbMinetra registration).
' That service can't be had: this stand-in always refuses. Its address is the setting DbMinetraWS (appSettings), on this machine.
Namespace LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS
    Public Class Service
        Private Const Refused As String = "El servicio DbMinetra no está disponible."
        Public Property Url As String = If(System.Configuration.ConfigurationManager.AppSettings("DbMinetraWS"), "http://127.0.0.1/DbMinetraWS/Service.asmx")

        Public Function SaveDbMinetraConnection(serialKey As String, licenseId As Integer, connection As CLS_SQLConnectionInfo) As Integer
            Throw New Exception(Refused)
        End Function

        Public Sub SaveLicence(license As CLS_LicenseInfo)
            Throw New Exception(Refused)
        End Sub

        Public Function SaveRootUser(serialKey As String, user As CLS_SuperUserInfo) As Integer
            Throw New Exception(Refused)
        End Function
    End Class
End Namespace
