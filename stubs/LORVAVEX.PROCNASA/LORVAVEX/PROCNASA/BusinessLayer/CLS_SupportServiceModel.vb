' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_SupportServiceModel: the WCF binding and address
' of a contract, taken from the client endpoint of that contract in the application's configuration file (and the
' security mode of its named wsHttpBinding).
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
                    ' Mono has no WSHttpBinding(configurationName): the named configuration's security mode is taken from the section.
                    Dim bindings = CType(ConfigurationManager.GetSection("system.serviceModel/bindings"), BindingsSection)
                    Dim named = bindings.WSHttpBinding.Bindings.Cast(Of WSHttpBindingElement)().FirstOrDefault(Function(b) b.Name = ep.BindingConfiguration)
                    _WSHttpBinding_ = If(named Is Nothing, New WSHttpBinding(), New WSHttpBinding(named.Security.Mode))
                    Return
                End If
            Next
            Throw New InvalidOperationException(String.Format("No client endpoint for contract '{0}' in the configuration file.", ContractName))
        End Sub
    End Class
End Namespace
