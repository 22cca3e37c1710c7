' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy,
' the client of the maker's licence service. That service can't be had: this stand-in always refuses (no service active,
' no licence, no project, no registration).
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    Public Class CLS_LicenseServiceProxy
        Public Enum eActiveService
            Ninguno
            Fast
            [Public]
            LicenseService01
            CoreServices
            Minetra_Mx
            Minetra_Com_Mx
            Facturak_Mx
            Facturak_Com_Mx
        End Enum

        Private Const Refused As String = "El servicio de licencias no está disponible."

        Public Property ActiveService As eActiveService = eActiveService.Ninguno
        Public Property Proxy As WebProxy

        ''' <summary>Looks for an active licence service; none answers, so none is active.</summary>
        Public Function LicenseServiceActive() As Boolean
            ActiveService = eActiveService.Ninguno
            Return False
        End Function

        Public Function GetLicense(serialKey As String) As CLS_LicenseInfo
            Return Nothing
        End Function

        Public Function GetProjects(serialKey As String) As List(Of CLS_ProjectInfo)
            Return New List(Of CLS_ProjectInfo)
        End Function

        ''' <summary>The satellites' training material; the service lists none.</summary>
        Public Function GetTrainingSatellites() As List(Of CLS_TrainingSatelliteInfo)
            Return New List(Of CLS_TrainingSatelliteInfo)
        End Function

        Public Function GetProject(projectId As Integer) As CLS_ProjectInfo
            Return Nothing
        End Function

        Public Function CreateProject(project As CLS_ProjectInfo) As Integer
            Throw New Exception(Refused)
        End Function

        Public Function DeleteProject(project As CLS_ProjectInfo) As Boolean
            Return False
        End Function

        Public Function CanCreateNewProject(serialKey As String) As Boolean
            Return False
        End Function

        Public Function RegisterSatellite(projectId As Integer, programCode As String, Optional serialKey As String = "") As Boolean
            Return False
        End Function

        Public Function RegisterSatelliteSerialKey(projectId As Integer, programCode As String, serialKey As String) As Boolean
            Return False
        End Function

        Public Function UnregisterSatellite(projectId As Integer, programCode As String) As Boolean
            Return False
        End Function

        Public Function GetMinetraConnectionInfo() As CLS_DatabaseConnectionInfo
            Return Nothing
        End Function

        Public Function ListasRFC(rfc As String) As List(Of String)
            Return New List(Of String)
        End Function
    End Class
End Namespace
