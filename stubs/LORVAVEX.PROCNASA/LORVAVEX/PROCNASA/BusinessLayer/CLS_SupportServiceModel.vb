' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_SupportServiceModel: the WCF binding and address
' of a contract, taken from the client endpoint of that contract in the application's configuration file.
Imports System.Configuration
Imports System.ServiceModel
Imports System.ServiceModel.Configuration

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_SupportServiceModel
        Public ReadOnly Property WSHttpBinding_ As WSHttpBinding
        Public ReadOnly Property EndpointAddress_ As EndpointAddress

        Public Sub New(ContractName As String)
            Dim client = CType(ConfigurationManager.GetSection("system.serviceModel/client"), ClientSection)
            For Each ep As ChannelEndpointElement In client.Endpoints
                If ep.Contract = ContractName Then
                    _EndpointAddress_ = New EndpointAddress(ep.Address)
                    _WSHttpBinding_ = If(String.IsNullOrEmpty(ep.BindingConfiguration), New WSHttpBinding(), New WSHttpBinding(ep.BindingConfiguration))
                    Return
                End If
            Next
            Throw New InvalidOperationException(String.Format("No client endpoint for contract '{0}' in the configuration file.", ContractName))
        End Sub
    End Class
End Namespace
