' Declares the same customer-service contract under a separate namespace and ConfigurationName, so
' each copy can be bound to its own endpoint entry through configuration alone. It offers account
' status, customer registration and certificate-token requests, each as a blocking method and as
' an asynchronous Begin/End pair. Each Begin method reuses the request Action of its blocking
' form, so both forms address one remote operation. A Begin call must be completed by the matching
' End call, passing the returned IAsyncResult.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel

Namespace Ecodex.Test.Clientes
    
    ''' <summary>
    ''' The wire namespace matches the other copy while ConfigurationName does not, so only the
    ''' configuration entry tells the two contracts apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Test.Clientes.Clientes")>  _
    Public Interface Clientes
        
        ''' <summary>
        ''' Faults of these declared types arrive as typed FaultException instances with the detail
        ''' deserialized; other faults arrive untyped.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaServicioFault", Name:="FallaServicio")>  _
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta
        
        ''' <summary>
        ''' The asynchronous start for account status; it shares the Action of EstatusCuenta.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse", AsyncPattern:=true)>  _
        Function BeginEstatusCuenta(ByVal request As SolicitudEstatusCuenta, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' WCF finds this as the end half of BeginEstatusCuenta by its name, which is why it needs
        ''' no OperationContract attribute.
        ''' </summary>
        Function EndEstatusCuenta(ByVal result As System.IAsyncResult) As RespuestaEstatusCuenta
        
        ''' <summary>
        ''' Adds FallaValidacion to the session and service faults, the only operation in this
        ''' contract that does.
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
        ''' Only session and service faults are declared for the token request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaSesionFault", Name:="FallaSesion")>  _
        Function TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado
        
        ''' <summary>
        ''' Asynchronous start of the token request, completed by EndTokenCertificado.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse", AsyncPattern:=true)>  _
        Function BeginTokenCertificado(ByVal request As SolicitudTokenCertificado1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndTokenCertificado(ByVal result As System.IAsyncResult) As RespuestaSolicitudTokenCertificado
    End Interface
End Namespace
