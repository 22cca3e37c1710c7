' Stands in for the maker's licence web service LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service (licences, stamp credits).
' That service can't be had: this stand-in answers each call with its refusal (no licence, no project, no folios). Its address is the setting MinetraLicenseService (appSettings), on this machine.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
    Public Class Service
        Private Const Refused As String = "El servicio de licencias no está disponible."
        Public Property Url As String = If(System.Configuration.ConfigurationManager.AppSettings("MinetraLicenseService"), "http://127.0.0.1/MinetraLicenseService/Service.asmx")
        Public Property UserAgent As String
        Public Property AuthSoapHdValue As AuthSoapHd

        Public Function SaveInfoCambioCFDI33(inputs As String) As Integer
            Return 0
        End Function

        Public Function GetFoliosDescargados(licenseCode As String, projectCode As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetLicense(licenseSerial As String) As CLS_LicenseInfo
            Return Nothing
        End Function

        Public Function GetFoliosLicense(licenseCode As String) As Integer
            Return 0
        End Function

        Public Function SetFoliosLicense(movement As CLS_FoliosControlInfo) As String
            Return Refused
        End Function
    End Class
End Namespace
