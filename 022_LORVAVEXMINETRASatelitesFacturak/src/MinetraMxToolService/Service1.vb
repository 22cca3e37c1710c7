' Calls the tool service over SOAP. The constructor points the client at the configured address.
' Each method passes its arguments as an object array to Invoke, which serializes them in order
' into the request element its attribute names and returns the response values as an array.
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace MinetraMxToolService
    ''' <summary>
    ''' SOAP client of the tool service (HelloWorld, SendInvoiceEmail), document/literal wrapped like
    ''' the other proxies here. Its address is the setting eFacturasCore_MinetraMxToolService_Service1.
    ''' </summary>
    <System.ComponentModel.DesignerCategory("code"),
     WebServiceBinding(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>
    Public Class Service1
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' The address is read once, when the instance is built, so a setting changed later
            ' affects only clients created afterwards.
            Me.Url = My.MySettings.Default.eFacturasCore_MinetraMxToolService_Service1
        End Sub

        <SoapDocumentMethod("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty array because HelloWorld takes no parameters; element
            ' 0 of the reply holds the returned string.
            Return CType(Me.Invoke("HelloWorld", New Object(-1) {})(0), String)
        End Function

        <SoapDocumentMethod("http://tempuri.org/SendInvoiceEmail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub SendInvoiceEmail(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String,
                                    ByVal FromEmail As String, ByVal FromName As String, ByVal Subject As String, ByVal Body As String,
                                    ByVal MailTo() As String, ByVal XmlContent As String, ByVal XmlFileName As String,
                                    <System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal PdfContent() As Byte, ByVal PdfFileName As String)
            ' The array order must match the parameter order, since Invoke pairs values with the
            ' method's parameters by position. PdfContent travels as base64 text.
            Me.Invoke("SendInvoiceEmail", New Object() {SmtpServer, SmtpPort, SmtpLogin, SmtpPass, FromEmail, FromName, Subject, Body, MailTo, XmlContent, XmlFileName, PdfContent, PdfFileName})
        End Sub
    End Class
End Namespace
