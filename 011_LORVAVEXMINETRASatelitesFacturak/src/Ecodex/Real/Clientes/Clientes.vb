' Declares the client-side WCF service contract for three customer operations: querying account
' status, registering a customer and requesting a certificate token. Each operation appears as a
' blocking call and as a Begin/End pair whose Begin method carries the same request Action, so
' both forms reach the same remote operation. A caller that starts with a Begin method must hand
' the IAsyncResult it gets back to the matching End method to obtain the response.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel

Namespace Ecodex.Real.Clientes
    
    ''' <summary>
    ''' ConfigurationName is the key a client endpoint entry in the application configuration must
    ''' use to bind to this contract; it differs from the one in Ecodex.Test.Clientes, so both
    ''' contracts can be configured side by side.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Real.Clientes.Clientes")>  _
    Public Interface Clientes
        
        ''' <summary>
        ''' A service fault of either declared type reaches the caller as a FaultException of that
        ''' type carrying the detail object; an undeclared fault arrives only as a plain
        ''' FaultException.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaServicioFault", Name:="FallaServicio")>  _
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta
        
        ''' <summary>
        ''' AsyncPattern marks this as the start half of an asynchronous call; callback runs once
        ''' the reply is available, and asyncState is handed back through the IAsyncResult.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse", AsyncPattern:=true)>  _
        Function BeginEstatusCuenta(ByVal request As SolicitudEstatusCuenta, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Has no attribute of its own because WCF pairs it with BeginEstatusCuenta by its name.
        ''' </summary>
        Function EndEstatusCuenta(ByVal result As System.IAsyncResult) As RespuestaEstatusCuenta
        
        ''' <summary>
        ''' Registrar is the only operation here that also declares FallaValidacion, so callers need
        ''' a third typed catch beside the session and service faults.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/Registrar", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaSesionFault", Name:="FallaSesion")>  _
        Function Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/Registrar", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarResponse", AsyncPattern:=true)>  _
        Function BeginRegistrar(ByVal request As SolicitudRegistroCliente1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndRegistrar(ByVal result As System.IAsyncResult) As RespuestaRegistroCliente
        
        ''' <summary>
        ''' Declares only session and service faults, so no validation detail is mapped for this
        ''' call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaSesionFault", Name:="FallaSesion")>  _
        Function TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse", AsyncPattern:=true)>  _
        Function BeginTokenCertificado(ByVal request As SolicitudTokenCertificado1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndTokenCertificado(ByVal result As System.IAsyncResult) As RespuestaSolicitudTokenCertificado
    End Interface
End Namespace
