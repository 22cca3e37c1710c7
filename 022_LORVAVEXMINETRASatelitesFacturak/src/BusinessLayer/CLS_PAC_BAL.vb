Imports System.ServiceModel
Imports CFDLib.PacService
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer
    ''' <summary>The stamping providers' (PAC) service: a provider's credentials, and which provider this client uses for each job.</summary>
    Public Class CLS_PAC_BAL
        Private Const ContractName As String = "PacService.IService"

        Private Shared Function Call_(Of T)(work As Func(Of ServiceClient, T)) As T
            Dim ssm As New LORVAVEX.PROCNASA.BusinessLayer.CLS_SupportServiceModel(ContractName)
            Dim service As New ServiceClient(ssm.WSHttpBinding_, ssm.EndpointAddress_)
            Try
                ' On a pool thread: under Mono a WCF call made on a screen's thread may hand its own answer to that
                ' (waiting) thread's message loop, and then waits out its timeout.
                Return Task.Run(Function() work(service)).GetAwaiter().GetResult()
            Finally
                If service.State = CommunicationState.Opened Then service.Close()
            End Try
        End Function

        ''' <summary>The service credentials of this provider.</summary>
        Public Shared Function GetPacCredentials(psecfdi As CLS_GeneralConfigInfo.ePSECFDI) As CLS_Credentials_Info
            Return Call_(Function(s) s.GetCredentials(CLS_GeneralConfigBAL.GetPacCode(psecfdi)))
        End Function

        ''' <summary>Records that Facturak uses this provider for the job (TIMBRADO, CONSULTA).</summary>
        Public Shared Function SaveClientPacConfig(tipo As String, psecfdi As CLS_GeneralConfigInfo.ePSECFDI) As Integer
            Return SaveClientPacConfig("Facturak", tipo, psecfdi)
        End Function

        ''' <summary>Records that this program uses this provider for the job.</summary>
        Public Shared Function SaveClientPacConfig(programa As String, tipo As String, psecfdi As CLS_GeneralConfigInfo.ePSECFDI) As Integer
            Dim info As New CLS_ClientPacConfig_Info With {.Program = programa, .Type = tipo, .PacCode = CLS_GeneralConfigBAL.GetPacCode(psecfdi)}
            Return Call_(Function(s) s.SaveClientPacConfig(info))
        End Function
    End Class
End Namespace
