' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_SupportServiceModel: the WCF binding and address
' of a contract, taken from the client endpoint of that contract in the application's configuration file (and the
' security mode of its named wsHttpBinding). The file is read itself: under Mono, once a web service client has loaded
' System.Web, ConfigurationManager answers from the web configuration; and Mono has no WSHttpBinding(configurationName).
Imports System.ServiceModel

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_SupportServiceModel
        Public ReadOnly Property WSHttpBinding_ As WSHttpBinding
        Public ReadOnly Property EndpointAddress_ As EndpointAddress

        Public Sub New(ContractName As String)
            Dim file = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
            Dim model = If(IO.File.Exists(file), XDocument.Load(file).Root.Element("system.serviceModel"), Nothing)
            Dim ep = If(model Is Nothing, Nothing, model.Elements("client").Elements("endpoint").FirstOrDefault(Function(e) CStr(e.Attribute("contract")) = ContractName))
            If ep Is Nothing Then Throw New InvalidOperationException(String.Format("No client endpoint for contract '{0}' in the configuration file.", ContractName))
            _EndpointAddress_ = New EndpointAddress(CStr(ep.Attribute("address")))
            Dim mode = model.Elements("bindings").Elements("wsHttpBinding").Elements("binding").Where(Function(b) CStr(b.Attribute("name")) = CStr(ep.Attribute("bindingConfiguration"))).
                Elements("security").Attributes("mode").FirstOrDefault()
            _WSHttpBinding_ = If(mode Is Nothing, New WSHttpBinding(), New WSHttpBinding(CType([Enum].Parse(GetType(SecurityMode), mode.Value), SecurityMode)))
        End Sub
    End Class
End Namespace
