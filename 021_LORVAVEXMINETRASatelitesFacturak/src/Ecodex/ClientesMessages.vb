' The Ecodex Clientes service's message contracts (request and reply wrappers) that the generated proxies call.
Namespace Ecodex.Real.Clientes

    ''' <summary>
    ''' The wrapper and member namespaces are both the CFDI model namespace, and Order puts RFC
    ''' before TransaccionID inside the SolicitudEstatusCuenta element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudEstatusCuenta
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public RFC As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public TransaccionID As Long
        ''' <summary>
        ''' Declaring the parameterised constructor removes the implicit one, so this empty one
        ''' keeps New SolicitudEstatusCuenta() and object-initialiser use available.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The parameters shadow the fields of the same names, which is why each assignment goes
        ''' through Me.
        ''' </summary>
        Public Sub New(ByVal RFC As String, ByVal TransaccionID As Long)
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' Unlike the unwrapped contract of this name in the Ecodex.Clientes namespace, this one is
    ''' wrapped, so the registration object sits inside a SolicitudRegistroCliente wrapper element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudRegistroCliente", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudRegistroCliente1
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public SolicitudRegistroCliente As SolicitudRegistroCliente
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Lets the proxy build the request from a ready registration object in one step.
        ''' </summary>
        Public Sub New(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente)
            Me.SolicitudRegistroCliente = SolicitudRegistroCliente
        End Sub
    End Class

    ''' <summary>
    ''' The reply's single Respuesta member is read from inside the RespuestaRegistroCliente
    ''' wrapper.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaRegistroCliente", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaRegistroCliente
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public Respuesta As ResultadoRegistroEmisor
        Public Sub New()
        End Sub
        Public Sub New(ByVal Respuesta As ResultadoRegistroEmisor)
            Me.Respuesta = Respuesta
        End Sub
    End Class

    ''' <summary>
    ''' Wrapped as well: the token request object goes inside a SolicitudTokenCertificado element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudTokenCertificado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudTokenCertificado1
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public SolicitudTokenCertificado As SolicitudTokenCertificado
        Public Sub New()
        End Sub
        Public Sub New(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado)
            Me.SolicitudTokenCertificado = SolicitudTokenCertificado
        End Sub
    End Class

    ''' <summary>
    ''' The certificate key comes back as the only member of the RespuestaSolicitudTokenCertificado
    ''' wrapper.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaSolicitudTokenCertificado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaSolicitudTokenCertificado
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public ClaveCertificado As ClaveCertificado
        Public Sub New()
        End Sub
        Public Sub New(ByVal ClaveCertificado As ClaveCertificado)
            Me.ClaveCertificado = ClaveCertificado
        End Sub
    End Class
End Namespace

Namespace Ecodex.Test.Clientes

    ''' <summary>
    ''' The test copies match the Real contracts member for member; only the .NET namespace differs,
    ''' so the XML exchanged is the same for both services.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudEstatusCuenta
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public RFC As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public TransaccionID As Long
        Public Sub New()
        End Sub
        Public Sub New(ByVal RFC As String, ByVal TransaccionID As Long)
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' Same wrapped registration request as in Ecodex.Real.Clientes, for the test service.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudRegistroCliente", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudRegistroCliente1
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public SolicitudRegistroCliente As SolicitudRegistroCliente
        Public Sub New()
        End Sub
        Public Sub New(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente)
            Me.SolicitudRegistroCliente = SolicitudRegistroCliente
        End Sub
    End Class

    ''' <summary>
    ''' Test-service counterpart of the registration reply, with the same Respuesta member.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaRegistroCliente", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaRegistroCliente
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public Respuesta As ResultadoRegistroEmisor
        Public Sub New()
        End Sub
        Public Sub New(ByVal Respuesta As ResultadoRegistroEmisor)
            Me.Respuesta = Respuesta
        End Sub
    End Class

    ''' <summary>
    ''' Test-service counterpart of the wrapped token request.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudTokenCertificado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudTokenCertificado1
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public SolicitudTokenCertificado As SolicitudTokenCertificado
        Public Sub New()
        End Sub
        Public Sub New(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado)
            Me.SolicitudTokenCertificado = SolicitudTokenCertificado
        End Sub
    End Class

    ''' <summary>
    ''' Test-service counterpart of the token reply.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaSolicitudTokenCertificado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaSolicitudTokenCertificado
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public ClaveCertificado As ClaveCertificado
        Public Sub New()
        End Sub
        Public Sub New(ByVal ClaveCertificado As ClaveCertificado)
            Me.ClaveCertificado = ClaveCertificado
        End Sub
    End Class

    ''' <summary>
    ''' Because DataMember gives no Name, the property names become the element names; with no Order
    ''' set, the data contract serializer writes them alphabetically: Codigo, Estatus, then RFC.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class CuentaEstatus
        ''' <summary>
        ''' A reply with these elements out of alphabetical order may leave later members unset,
        ''' since the serializer expects the alphabetical sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property RFC As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Codigo As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Estatus As String
    End Class

    ''' <summary>
    ''' Read as a ListaCertificados element whose CertificadoCargado children become the list items.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Name:="ListaCertificados", ItemName:="CertificadoCargado")>
    Public Class ListaCertificados
        Inherits System.Collections.Generic.List(Of CertificadoCargado)
    End Class
End Namespace
