' Defines a WCF client proxy for the Timbrado service contract and two message contracts,
' SolicitudHora and RespuestaHoraSistema, which carry a transaction number out and a date-time
' string back. TimbradoClient inherits ClientBase, so it gets its channel either from application
' configuration or from a binding and address passed to its constructor. Each operation has two
' forms. One form passes a complete request message straight to the channel. The other builds that
' request from loose parameters, sends it through the interface form, copies ByRef values back
' from the response and returns a single response field.
Option Strict On
Option Explicit On


Namespace Ecodex.Timbrado
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class SolicitudHora
        
        '''<summary>
        '''Número único que indica la transacción.
        '''</summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Leaves TransaccionID at 0; ObtenerHoraServidor uses this constructor and assigns the
        ''' number afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal TransaccionID As Long)
            MyBase.New
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    '''<summary>
    '''Regresa la respuesta de obtener la hora del sistema
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class RespuestaHoraSistema
        
        '''<summary>
        '''Fecha y hora de del sistema
        '''</summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public FechaHora As String
        
        ''' <summary>
        ''' Leaves FechaHora as Nothing until the response body is read into it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal FechaHora As String)
            MyBase.New
            Me.FechaHora = FechaHora
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class TimbradoClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado)
        Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado
        
        ''' <summary>
        ''' ClientBase takes the binding and address for the Timbrado contract from the application
        ''' configuration, so that file must define a usable client endpoint for it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file, because the binding and address come entirely from the
        ''' caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function TimbraXML(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudTimbraXML) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaTimbraXML Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado.TimbraXML
            ' ClientBase opens the channel on first use, and communication errors and service
            ' faults surface here as exceptions.
            Return MyBase.Channel.TimbraXML(request)
        End Function
        
        ''' <summary>
        ''' ComprobanteXML and TransaccionID are ByRef because the service's values replace the
        ''' caller's. For example, a caller who sends TransaccionID 10 holds whatever number the
        ''' response carries once the call returns.
        ''' </summary>
        Public Function TimbraXML(ByVal ClaveEmisor As String, ByRef ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML, ByVal RFC As String, ByRef TransaccionID As Long) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.AdvertenciasValidacion
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudTimbraXML = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudTimbraXML()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.ComprobanteXML = ComprobanteXML
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' The cast sends the call through the interface member above, which is the only path
            ' to the channel, so both forms share one send path.
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaTimbraXML = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado).TimbraXML(inValue)
            ' Both caller variables are overwritten even if the response leaves them empty. A
            ' Nothing response would throw here, before either variable changes.
            ComprobanteXML = retVal.ComprobanteXML
            TransaccionID = retVal.TransaccionID
            Return retVal.Advertencias
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CancelaTimbrado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudCancelaTimbrado) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaCancelaTimbrado Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado.CancelaTimbrado
            Return MyBase.Channel.CancelaTimbrado(request)
        End Function
        
        ''' <summary>
        ''' The Guid array goes out unchanged and nothing from it is copied back. Only TransaccionID
        ''' returns ByRef, and the per-item outcome comes back as ListaResultadoCancelacion.
        ''' </summary>
        Public Function CancelaTimbrado(ByVal ClaveEmisor As String, ByVal ListadoCancelar() As System.Guid, ByVal RFC As String, ByRef TransaccionID As Long) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ListaResultadoCancelacion
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudCancelaTimbrado = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudCancelaTimbrado()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.ListadoCancelar = ListadoCancelar
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaCancelaTimbrado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado).CancelaTimbrado(inValue)
            TransaccionID = retVal.TransaccionID
            Return retVal.Resultado
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ObtenerTimbrado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudObtenerTimbrado) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaObtenerTimbrado Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado.ObtenerTimbrado
            Return MyBase.Channel.ObtenerTimbrado(request)
        End Function
        
        ''' <summary>
        ''' TransaccionOriginal and UUID only select what to fetch. Only TransaccionID is updated
        ''' from the response.
        ''' </summary>
        Public Function ObtenerTimbrado(ByVal ClaveEmisor As String, ByVal RFC As String, ByRef TransaccionID As Long, ByVal TransaccionOriginal As Long, ByVal UUID As String) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudObtenerTimbrado = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudObtenerTimbrado()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            inValue.TransaccionOriginal = TransaccionOriginal
            inValue.UUID = UUID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaObtenerTimbrado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado).ObtenerTimbrado(inValue)
            TransaccionID = retVal.TransaccionID
            Return retVal.ComprobanteXML
        End Function
        
        ''' <summary>
        ''' This member implements ObtenerHoraServidor under another name, so it is callable by that
        ''' name only through the Timbrado interface. On the class itself, that name belongs to the
        ''' Long overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Timbrado_Timbrado_ObtenerHoraServidor(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudHora) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaHoraSistema Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado.ObtenerHoraServidor
            Return MyBase.Channel.ObtenerHoraServidor(request)
        End Function
        
        ''' <summary>
        ''' Returns the server's FechaHora exactly as received, with no parsing, so callers must
        ''' convert the text themselves.
        ''' </summary>
        Public Function ObtenerHoraServidor(ByVal TransaccionID As Long) As String
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudHora = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.SolicitudHora()
            inValue.TransaccionID = TransaccionID
            ' The interface cast is required because the class member with this contract name
            ' takes a Long and not a SolicitudHora.
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.RespuestaHoraSistema = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.Timbrado).ObtenerHoraServidor(inValue)
            Return retVal.FechaHora
        End Function
    End Class
End Namespace
