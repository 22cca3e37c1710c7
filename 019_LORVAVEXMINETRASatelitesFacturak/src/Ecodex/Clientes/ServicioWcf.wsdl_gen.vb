' Declares the WCF service contracts that client proxies use to call a remote SOAP service. One
' contract covers accounts: EstatusCuenta, Registrar and TokenCertificado. The other covers
' TimbraXML, CancelaTimbrado, ObtenerTimbrado and ObtenerHoraServidor. Each contract appears
' twice, once in a Test namespace and once without it. The copies have identical operations,
' actions and faults but their own ConfigurationName, so configuration can point each copy at a
' different endpoint. A caller opens a channel for one interface, passes one request object and
' gets one response object back. Declared faults arrive as FaultException(Of T). The two trailing
' delegates type the completion events of asynchronous RecibeCFD calls on separate test and
' production proxies.
Option Strict Off
Option Explicit On

Imports System.Security.Permissions

Namespace Ecodex.Clientes
    
    ''' <summary>
    ''' WCF matches the ConfigurationName against the contract attribute of an endpoint in the
    ''' application configuration, so renaming it breaks endpoint lookup unless the configuration
    ''' changes too. Every request Action here uses the ServicioClientes path, while every
    ''' ReplyAction and fault Action uses Clientes. WCF sends the Action header verbatim and checks
    ''' replies against ReplyAction, so these strings must mirror the service exactly. Registrar is
    ''' the only operation of the three that declares FallaValidacion. A validation fault raised by
    ''' EstatusCuenta or TokenCertificado would therefore reach the caller as an untyped
    ''' FaultException, not as FaultException(Of FallaValidacion).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Clientes.Clientes")>  _
    Public Interface Clientes
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaServicioFault", Name:="FallaServicio")>  _
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/Registrar", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaSesionFault", Name:="FallaSesion")>  _
        Function Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaServicioFault", Name:="FallaServicio")>  _
        Function TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado
    End Interface
End Namespace

Namespace Ecodex.Timbrado
    
    ''' <summary>
    ''' The production contract for the XML operations. TimbraXML, CancelaTimbrado and
    ''' ObtenerTimbrado each declare the same three typed faults: FallaSesion, FallaServicio and
    ''' FallaValidacion. Callers can catch each of those separately. ObtenerHoraServidor declares
    ''' only FallaServicio, so any other fault it returns comes back as a plain FaultException. Its
    ''' request Action is the bare operation name, while its ReplyAction is a full URI. WCF places
    ''' that bare string in the outgoing SOAP Action header, so the server's dispatcher must accept
    ''' exactly that value. Fault contract order has no effect; only the detail type and Action
    ''' matter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Timbrado.Timbrado")>  _
    Public Interface Timbrado
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXML", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaValidacionFault", Name:="FallaValidacion")>  _
        Function TimbraXML(ByVal request As SolicitudTimbraXML) As RespuestaTimbraXML
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaServicioFault", Name:="FallaServicio")>  _
        Function CancelaTimbrado(ByVal request As SolicitudCancelaTimbrado) As RespuestaCancelaTimbrado
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaServicioFault", Name:="FallaServicio")>  _
        Function ObtenerTimbrado(ByVal request As SolicitudObtenerTimbrado) As RespuestaObtenerTimbrado
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="ObtenerHoraServidor", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorFallaServicioFault", Name:="FallaServicio")>  _
        Function ObtenerHoraServidor(ByVal request As SolicitudHora) As RespuestaHoraSistema
    End Interface
End Namespace

Namespace Ecodex.Test.Timbrado
    
    ''' <summary>
    ''' The test counterpart of the production Timbrado contract. It has the same service namespace,
    ''' operations, Actions, ReplyActions and fault declarations. Only its CLR namespace and
    ''' ConfigurationName differ, and that ConfigurationName is what lets a separate endpoint entry
    ''' bind it to another address. Any edit to an operation here should be made to the production
    ''' copy as well. Otherwise code that switches between the two interfaces would send different
    ''' messages, or catch different fault types, depending on which one is active.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Test.Timbrado.Timbrado")>  _
    Public Interface Timbrado
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXML", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/TimbraXMLFallaValidacionFault", Name:="FallaValidacion")>  _
        Function TimbraXML(ByVal request As SolicitudTimbraXML) As RespuestaTimbraXML
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/CancelaTimbradoFallaServicioFault", Name:="FallaServicio")>  _
        Function CancelaTimbrado(ByVal request As SolicitudCancelaTimbrado) As RespuestaCancelaTimbrado
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbrado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerTimbradoFallaServicioFault", Name:="FallaServicio")>  _
        Function ObtenerTimbrado(ByVal request As SolicitudObtenerTimbrado) As RespuestaObtenerTimbrado
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="ObtenerHoraServidor", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Timbrado/ObtenerHoraServidorFallaServicioFault", Name:="FallaServicio")>  _
        Function ObtenerHoraServidor(ByVal request As SolicitudHora) As RespuestaHoraSistema
    End Interface
End Namespace

Namespace Ecodex.Test.Clientes
    
    ''' <summary>
    ''' The test counterpart of the production Clientes contract. It has the same operations, the
    ''' same ServicioClientes request Actions paired with Clientes replies, and the same fault sets.
    ''' Registrar declares three faults, while EstatusCuenta and TokenCertificado declare two each.
    ''' The distinct ConfigurationName lets configuration hold test and production endpoints side by
    ''' side. Keep both Clientes interfaces in step when the service description changes, because
    ''' nothing in the code ties them together.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://Ecodex.WS.Model/2011/CFDI", ConfigurationName:="Ecodex.Test.Clientes.Clientes")>  _
    Public Interface Clientes
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/EstatusCuenta", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/EstatusCuentaFallaServicioFault", Name:="FallaServicio")>  _
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/Registrar", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaValidacion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaValidacionFault", Name:="FallaValidacion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaServicioFault", Name:="FallaServicio"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/RegistrarFallaSesionFault", Name:="FallaSesion")>  _
        Function Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="http://Ecodex.WS.Model/2011/CFDI/ServicioClientes/TokenCertificado", ReplyAction:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaSesion), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaSesionFault", Name:="FallaSesion"),  _
         System.ServiceModel.FaultContractAttribute(GetType(FallaServicio), Action:="http://Ecodex.WS.Model/2011/CFDI/Clientes/TokenCertificadoFallaServicioFault", Name:="FallaServicio")>  _
        Function TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado
    End Interface
End Namespace

Namespace WsDalvolioTest
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RecibeCFDCompletedEventHandler(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)
End Namespace

Namespace WsDalvolioProduccion
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RecibeCFDCompletedEventHandler(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)
End Namespace
