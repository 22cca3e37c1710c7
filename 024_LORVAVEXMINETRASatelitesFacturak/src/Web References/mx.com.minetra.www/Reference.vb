' Web reference proxy of the Minetra service that refreshes the SAT blacklists (69-B); its address is My.Settings.
Namespace mx.com.minetra.www

    <System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The endpoint is read from application settings each time a proxy is created, so the
        ''' service address can be changed in configuration without rebuilding.
        ''' </summary>
        Public Sub New()
            Me.Url = My.Settings.Facturak_mx_com_minetra_www_Service
        End Sub

        ''' <summary>
        ''' Document/literal wrapped call with no parameters and no return value; the attribute's
        ''' first argument is sent as the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklist", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Sub LoadBlacklist()
            ' Invoke blocks until the reply arrives, and a server fault surfaces as an exception
            ' to the caller.
            Me.Invoke("LoadBlacklist", New Object() {})
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklistIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Sub LoadBlacklistIndividual()
            ' Same empty-argument, no-result pattern as LoadBlacklist, but for the individual list
            ' operation.
            Me.Invoke("LoadBlacklistIndividual", New Object() {})
        End Sub
    End Class
End Namespace
