' Client of the SAT's CFDI status service (ConsultaCFDIService), as a service reference generates it; built in the
' Facturak lib (its one copy, linked there). Its address is the lib's setting ConsultaCFDI_ConsultaCFDIService.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Global.LORVAVEX.MINETRA.Satelites.Facturak.ConsultaCFDI
    ''' <summary>
    ''' Name and Namespace fix the XML names the reply is read by. They have to stay as the service
    ''' sends them for the three fields to fill.
    ''' </summary>
    <DataContract(Name:="Acuse", [Namespace]:="http://schemas.datacontract.org/2004/07/Sat.Cfdi.Negocio.ConsultaCfdi.Servicio")>
    Public Class Acuse
        <DataMember> Public Property EsCancelable As String
        <DataMember> Public Property Estado As String
        <DataMember> Public Property EstatusCancelacion As String
    End Class

    <ServiceContract(ConfigurationName:="ConsultaCFDI.IConsultaCFDIService")>
    Public Interface IConsultaCFDIService
        ''' <summary>
        ''' The service routes the request by the Action header, and ReplyAction is the action
        ''' expected on the answer.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IConsultaCFDIService/Consulta", ReplyAction:="http://tempuri.org/IConsultaCFDIService/ConsultaResponse")>
        Function Consulta(expresionImpresa As String) As Acuse
    End Interface

    Public Class ConsultaCFDIServiceClient
        Inherits ClientBase(Of IConsultaCFDIService)
        Implements IConsultaCFDIService

        Public Sub New()
            ' An address starting with https, in any letter case, gets transport security, and any
            ' other address gets none. Editing the setting alone therefore switches both the
            ' address and the security mode.
            MyBase.New(New BasicHttpBinding(If(My.Settings.ConsultaCFDI_ConsultaCFDIService.StartsWith("https", StringComparison.OrdinalIgnoreCase), BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None)),
                       New EndpointAddress(My.Settings.ConsultaCFDI_ConsultaCFDIService))
        End Sub

        Public Function Consulta(expresionImpresa As String) As Acuse Implements IConsultaCFDIService.Consulta
            Return Channel.Consulta(expresionImpresa)
        End Function
    End Class
End Namespace
