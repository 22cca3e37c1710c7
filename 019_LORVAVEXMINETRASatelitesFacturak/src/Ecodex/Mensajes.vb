' Message contracts of the Ecodex Clientes and Timbrado services that the proxies in this folder send
' and receive, written from the proxies' calls (the WSDL-generated originals are absent).
Imports System.ServiceModel

Namespace Ecodex.Clientes

    ''' <summary>
    ''' IsWrapped with this wrapper name puts RFC and TransaccionID inside one
    ''' SolicitudEstatusCuenta element in the CFDI namespace, and Order writes RFC before
    ''' TransaccionID.
    ''' </summary>
    <MessageContract(WrapperName:="SolicitudEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudEstatusCuenta
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public RFC As String
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)> Public TransaccionID As Long
    End Class

    ''' <summary>
    ''' Unwrapped, so the SolicitudRegistroCliente data object is the body itself; the 1 suffix
    ''' keeps this contract's name apart from that type.
    ''' </summary>
    <MessageContract(IsWrapped:=False)>
    Public Class SolicitudRegistroCliente1
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public SolicitudRegistroCliente As SolicitudRegistroCliente
    End Class

    ''' <summary>
    ''' The reply is read as a RespuestaRegistroCliente wrapper whose single Respuesta member holds
    ''' the registration result.
    ''' </summary>
    <MessageContract(WrapperName:="RespuestaRegistroCliente", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaRegistroCliente
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public Respuesta As ResultadoRegistroEmisor
    End Class

    ''' <summary>
    ''' Also unwrapped: the token request object forms the whole body.
    ''' </summary>
    <MessageContract(IsWrapped:=False)>
    Public Class SolicitudTokenCertificado1
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public SolicitudTokenCertificado As SolicitudTokenCertificado
    End Class

    ''' <summary>
    ''' The token reply carries one ClaveCertificado inside a RespuestaSolicitudTokenCertificado
    ''' wrapper.
    ''' </summary>
    <MessageContract(WrapperName:="RespuestaSolicitudTokenCertificado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaSolicitudTokenCertificado
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public ClaveCertificado As ClaveCertificado
    End Class

End Namespace

Namespace Ecodex.Test.Clientes

    ''' <summary>
    ''' The test contracts repeat the production ones with identical wrapper names and XML
    ''' namespace, so the test and production services see the same messages; keeping them aligned
    ''' needs edits in both namespaces.
    ''' </summary>
    <MessageContract(WrapperName:="SolicitudEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudEstatusCuenta
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public RFC As String
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)> Public TransaccionID As Long
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class SolicitudRegistroCliente1
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public SolicitudRegistroCliente As SolicitudRegistroCliente
    End Class

    <MessageContract(WrapperName:="RespuestaRegistroCliente", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaRegistroCliente
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public Respuesta As ResultadoRegistroEmisor
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class SolicitudTokenCertificado1
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public SolicitudTokenCertificado As SolicitudTokenCertificado
    End Class

    <MessageContract(WrapperName:="RespuestaSolicitudTokenCertificado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaSolicitudTokenCertificado
        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)> Public ClaveCertificado As ClaveCertificado
    End Class

    ''' <summary>
    ''' Serialized as a ListaCertificados element with one CertificadoCargado element per item.
    ''' </summary>
    <Runtime.Serialization.CollectionDataContract(Name:="ListaCertificados", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="CertificadoCargado")>
    Public Class ListaCertificados
        Inherits List(Of CertificadoCargado)
    End Class

End Namespace

Namespace Ecodex.Test.Timbrado

    ''' <summary>
    ''' Each test timbrado contract declares its own MessageContract but takes its body members from
    ''' the Ecodex.Timbrado base class.
    ''' </summary>
    <MessageContract(WrapperName:="SolicitudObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudObtenerTimbrado
        Inherits Ecodex.Timbrado.SolicitudObtenerTimbrado
    End Class

    ''' <summary>
    ''' Unwrapped, like its base's use in the proxy, so the inherited members form the body
    ''' directly.
    ''' </summary>
    <MessageContract(IsWrapped:=False)>
    Public Class SolicitudHora
        Inherits Ecodex.Timbrado.SolicitudHora
    End Class

    <MessageContract(IsWrapped:=False)>
    Public Class RespuestaHoraSistema
        Inherits Ecodex.Timbrado.RespuestaHoraSistema
    End Class

    ''' <summary>
    ''' Validation warnings come back as an AdvertenciasValidacion element holding
    ''' AdvertenciaValidacion items.
    ''' </summary>
    <Runtime.Serialization.CollectionDataContract(Name:="AdvertenciasValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="AdvertenciaValidacion")>
    Public Class AdvertenciasValidacion
        Inherits List(Of AdvertenciaValidacion)
    End Class

    ''' <summary>
    ''' Cancellation results are read as a ListaResultadoCancelacion element with one
    ''' ResultadoCancelacion per item.
    ''' </summary>
    <Runtime.Serialization.CollectionDataContract(Name:="ListaResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="ResultadoCancelacion")>
    Public Class ListaResultadoCancelacion
        Inherits List(Of ResultadoCancelacion)
    End Class

End Namespace
