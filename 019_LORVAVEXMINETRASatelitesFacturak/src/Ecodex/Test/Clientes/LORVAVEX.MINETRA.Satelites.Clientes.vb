' Wraps a WCF service channel so that callers can pass plain request objects and get back only the
' useful part of each reply. Each operation comes in two forms. One form implements the contract
' interface and forwards a message-contract wrapper straight to the channel. The other builds that
' wrapper, calls the interface member through a cast of Me, and unwraps one field of the response.
' The constructors take the endpoint either from configuration or from an explicit binding and
' address, and the base class opens the channel on first use.
Imports System.ComponentModel
Imports System.ServiceModel


Namespace Ecodex.Test.Clientes
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes)
        Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes
        
        ''' <summary>
        ''' Uses the single endpoint configured for this contract. The base constructor throws if
        ''' configuration has no matching endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces the configured address, while the binding and behaviors still
        ''' come from the named endpoint.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Skips configuration entirely, so the binding and address come only from the caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Hidden from IntelliSense. This is the contract member that the Registrar overload below
        ''' routes through, and it sends the wrapper unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Test_Clientes_Clientes_Registrar(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudRegistroCliente1) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.RespuestaRegistroCliente Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes.Registrar
            Return MyBase.Channel.Registrar(request)
        End Function
        
        ''' <summary>
        ''' Wraps the caller's request in SolicitudRegistroCliente1, sends it, and returns only
        ''' Respuesta. A Nothing argument is not rejected here and is wrapped and sent as is.
        ''' </summary>
        Public Function Registrar(ByVal SolicitudRegistroCliente As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudRegistroCliente) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.ResultadoRegistroEmisor
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudRegistroCliente1 = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            ' The cast is required because the implementing method carries a different name.
            ' Calling through the interface is how the contract's Registrar is reached.
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.RespuestaRegistroCliente = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes).Registrar(inValue)
            Return retVal.Respuesta
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Test_Clientes_Clientes_TokenCertificado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudTokenCertificado1) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.RespuestaSolicitudTokenCertificado Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes.TokenCertificado
            Return MyBase.Channel.TokenCertificado(request)
        End Function
        
        ''' <summary>
        ''' Follows the same wrap, call and unwrap steps as Registrar, keeping only ClaveCertificado
        ''' from the token reply.
        ''' </summary>
        Public Function TokenCertificado(ByVal SolicitudTokenCertificado As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudTokenCertificado) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.ClaveCertificado
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudTokenCertificado1 = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.RespuestaSolicitudTokenCertificado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes).TokenCertificado(inValue)
            Return retVal.ClaveCertificado
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Overloads Function EstatusCuenta(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudEstatusCuenta) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.RespuestaEstatusCuenta Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes.EstatusCuenta
            Return MyBase.Channel.EstatusCuenta(request)
        End Function
        
        ''' <summary>
        ''' TransaccionID is both sent and overwritten from the reply. A caller who passes 5 gets
        ''' back whatever ID the service returns. ListaCertificados is output-only and any value
        ''' passed in is discarded.
        ''' </summary>
        Public Overloads Function EstatusCuenta(ByVal RFC As String, ByRef TransaccionID As Long, <System.Runtime.InteropServices.Out()> ByRef ListaCertificados As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.ListaCertificados) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.CuentaEstatus
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudEstatusCuenta = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.RespuestaEstatusCuenta = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Clientes.Clientes).EstatusCuenta(inValue)
            ListaCertificados = retVal.ListaCertificados
            ' Overwrites the caller's variable only after the call has returned. If the call
            ' throws, the original TransaccionID stays unchanged.
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
    End Class
    
End Namespace
