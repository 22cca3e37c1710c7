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
            ' Under Mono, once a web service client has loaded System.Web, ConfigurationManager answers from the web
            ' configuration: the program's own .config is opened.
            Dim config = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}, ConfigurationUserLevel.None)
            Dim client = CType(config.GetSection("system.serviceModel/client"), ClientSection)
            For Each ep As ChannelEndpointElement In client.Endpoints
                If ep.Contract = ContractName Then
                    _EndpointAddress_ = New EndpointAddress(ep.Address)
                    ' Mono has no WSHttpBinding(configurationName): the named configuration's security mode is taken from the section.
                    Dim bindings = CType(config.GetSection("system.serviceModel/bindings"), BindingsSection)
                    Dim named = bindings.WSHttpBinding.Bindings.Cast(Of WSHttpBindingElement)().FirstOrDefault(Function(b) b.Name = ep.BindingConfiguration)
                    _WSHttpBinding_ = New NoTransactionFlowBinding(If(named Is Nothing, New WSHttpBinding().Security.Mode, named.Security.Mode))
                    Return
                End If
            Next
            Throw New InvalidOperationException(String.Format("No client endpoint for contract '{0}' in the configuration file.", ContractName))
        End Sub

        ''' <summary>
        ''' Mono's WSHttpBinding always puts a transaction-flow element in its channel stack, whose channel leaves an
        ''' ambient transaction open after the call (every later SQL connection then asks for DTC): it is left out.
        ''' </summary>
        Private Class NoTransactionFlowBinding
            Inherits WSHttpBinding

            Public Sub New(mode As SecurityMode)
                MyBase.New(mode)
            End Sub

            Public Overrides Function CreateBindingElements() As Channels.BindingElementCollection
                Dim elements = MyBase.CreateBindingElements()
                elements.Remove(elements.Find(Of Channels.TransactionFlowBindingElement)())
                Return elements
            End Function
        End Class
    End Class
End Namespace
