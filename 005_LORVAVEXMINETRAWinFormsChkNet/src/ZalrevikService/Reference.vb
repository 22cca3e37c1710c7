' The ZalrevikService WCF client that CreateProjectXtraUserControl names (its generated reference is not in the part).
Imports System.ServiceModel
Imports System.Runtime.Serialization

Namespace ZalrevikService

    ''' <summary>
    ''' Only the three DataMember properties are sent or received, matched by name in the namespace
    ''' given here.
    ''' </summary>
    <DataContract([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ZalrevikConnectionInfo
        <DataMember> Public Property Server As String
        <DataMember> Public Property Login As String
        <DataMember> Public Property Password As String
    End Class

    <ServiceContract([Namespace]:="http://tempuri.org/")>
    Public Interface IService
        <OperationContract> Function GetZalrevikConnectionInfo() As CLS_ZalrevikConnectionInfo
    End Interface

    Public Class ServiceClient
        Inherits ClientBase(Of IService)
        Implements IService

        Public Sub New()
            ' Binding and address are built in code from My.Settings, so the configuration file
            ' needs no client endpoint entry.
            MyBase.New(New BasicHttpBinding(), New EndpointAddress(My.MySettings.Default.CHK_NETWinForms_ZalrevikService_Service))
        End Sub

        Public Function GetZalrevikConnectionInfo() As CLS_ZalrevikConnectionInfo Implements IService.GetZalrevikConnectionInfo
            ' A fault or network failure in the call reaches the caller here as an exception.
            Return Channel.GetZalrevikConnectionInfo()
        End Function
    End Class
End Namespace
