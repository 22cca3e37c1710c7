' Calls a remote service contract named Clientes with three operations (EstatusCuenta, Registrar
' and TokenCertificado), and offers each one as a blocking call, a Begin/End pair and an
' event-based ...Async method. Every style ends in the interface members, which pass a request
' message object to the ClientBase channel. The public overloads only build that request from
' plain arguments and unwrap the matching response object. The ...Async methods go through
' ClientBase.InvokeAsync, which runs a cached OnBegin delegate, then an OnEnd delegate that packs
' the results into an object array, then posts an OnCompleted delegate that raises the matching
' ...Completed event. The only state the class keeps is nine lazily created delegate fields, three
' per operation.
Option Strict On
Option Explicit On


Namespace Ecodex.Test.Clientes
    
    ''' <summary>
    ''' Proxy class: a caller uses one instance per endpoint, and ClientBase owns the underlying
    ''' channel, opening it on first use and closing it when the instance is closed or disposed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes)
        Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes
        
        ''' <summary>
        ''' Reads the endpoint for the Clientes contract from the application configuration, so that
        ''' configuration must hold exactly one matching client endpoint, or ClientBase throws.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the configured client endpoint by its name, which lets one configuration file hold
        ''' several endpoints for the same contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes binding settings from the named configuration endpoint but sends calls to the
        ''' given address, overriding the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, but the address arrives as an EndpointAddress, which can
        ''' also carry identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint entirely in code, so no configuration entry is read; the caller must
        ''' supply a binding that the service accepts.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Created on the first EstatusCuentaAsync call and reused by every later one; InvokeAsync
        ''' calls it to start the Begin half of the operation.
        ''' </summary>
        Private onBeginEstatusCuentaDelegate As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).BeginOperationDelegate
        
        ''' <summary>
        ''' Called by InvokeAsync once the operation finishes; it turns the End result into the
        ''' object array that ends up in e.Results.
        ''' </summary>
        Private onEndEstatusCuentaDelegate As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EndOperationDelegate
        
        ''' <summary>
        ''' Posted by InvokeAsync once the End delegate has run, or with the error if it failed; it
        ''' raises EstatusCuentaCompleted.
        ''' </summary>
        Private onEstatusCuentaCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazy Begin delegate as for EstatusCuenta, here for Registrar; it stays Nothing
        ''' until RegistrarAsync first runs.
        ''' </summary>
        Private onBeginRegistrarDelegate As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate for Registrar; its array has a single slot holding the registration result.
        ''' </summary>
        Private onEndRegistrarDelegate As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EndOperationDelegate
        
        ''' <summary>
        ''' Completion callback for Registrar, posted by InvokeAsync with the results or the
        ''' exception.
        ''' </summary>
        Private onRegistrarCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for TokenCertificado, created on the first TokenCertificadoAsync call.
        ''' </summary>
        Private onBeginTokenCertificadoDelegate As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate for TokenCertificado; its array has a single slot holding the certificate
        ''' key object.
        ''' </summary>
        Private onEndTokenCertificadoDelegate As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EndOperationDelegate
        
        ''' <summary>
        ''' Completion callback for TokenCertificado, which raises TokenCertificadoCompleted.
        ''' </summary>
        Private onTokenCertificadoCompletedDelegate As System.Threading.SendOrPostCallback
        
        '''<summary>
        '''Se produce cuando se completa la operación EstatusCuenta.
        '''</summary>
        Public Event EstatusCuentaCompleted As System.EventHandler(Of EstatusCuentaCompletedEventArgs)
        
        '''<summary>
        '''Se produce cuando se completa la operación Registrar.
        '''</summary>
        Public Event RegistrarCompleted As System.EventHandler(Of RegistrarCompletedEventArgs)
        
        '''<summary>
        '''Se produce cuando se completa la operación TokenCertificado.
        '''</summary>
        Public Event TokenCertificadoCompleted As System.EventHandler(Of TokenCertificadoCompletedEventArgs)
        
        ''' <summary>
        ''' Interface implementation that sends the whole request message over the channel and
        ''' blocks until the response arrives; service faults and transport errors surface here as
        ''' exceptions.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function EstatusCuenta(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudEstatusCuenta) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaEstatusCuenta Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.EstatusCuenta
            Return MyBase.Channel.EstatusCuenta(request)
        End Function
        
        ''' <summary>
        ''' Blocking convenience overload. TransaccionID is both sent and overwritten: a caller
        ''' passing 5 gets back whatever TransaccionID the response carries, for example 7.
        ''' ListaCertificados is output only.
        ''' </summary>
        Public Function EstatusCuenta(ByVal RFC As String, ByRef TransaccionID As Long, <System.Runtime.InteropServices.OutAttribute()> ByRef ListaCertificados As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ListaCertificados) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.CuentaEstatus
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudEstatusCuenta = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' Casting to the interface routes the call to the Implements member above, which does
            ' the actual channel send.
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaEstatusCuenta = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EstatusCuenta(inValue)
            ListaCertificados = retVal.ListaCertificados
            ' The response values are copied back only after the call returns; if it throws, both
            ' ByRef arguments keep the values they had on entry.
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        ''' <summary>
        ''' Starts the call without blocking; the IAsyncResult it returns must later go to
        ''' EndEstatusCuenta on this same client.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function BeginEstatusCuenta(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudEstatusCuenta, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.BeginEstatusCuenta
            Return MyBase.Channel.BeginEstatusCuenta(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Builds the request from plain arguments and starts it through the interface.
        ''' TransaccionID is ByVal here, so the caller only sees the returned value through the End
        ''' overload with out parameters.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginEstatusCuenta(ByVal RFC As String, ByVal TransaccionID As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudEstatusCuenta = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            Return CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).BeginEstatusCuenta(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the call started by BeginEstatusCuenta, if it has not finished, and returns
        ''' the whole response message; any error from the call is rethrown here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function EndEstatusCuenta(ByVal result As System.IAsyncResult) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaEstatusCuenta Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.EndEstatusCuenta
            Return MyBase.Channel.EndEstatusCuenta(result)
        End Function
        
        ''' <summary>
        ''' Unwraps the response from the End call: the certificate list and transaction id come
        ''' back through the out parameters, and the status comes back as the return value.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function EndEstatusCuenta(ByVal result As System.IAsyncResult, <System.Runtime.InteropServices.OutAttribute()> ByRef ListaCertificados As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ListaCertificados, <System.Runtime.InteropServices.OutAttribute()> ByRef TransaccionID As Long) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.CuentaEstatus
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaEstatusCuenta = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EndEstatusCuenta(result)
            ListaCertificados = retVal.ListaCertificados
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        ''' <summary>
        ''' InvokeAsync passes the array that EstatusCuentaAsync built, so slot 0 must be the RFC
        ''' string and slot 1 the boxed Long; any other layout throws InvalidCastException here.
        ''' </summary>
        Private Function OnBeginEstatusCuenta(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim RFC As String = CType(inValues(0),String)
            ' CType unboxes the Long that was boxed when the argument array was built.
            Dim TransaccionID As Long = CType(inValues(1),Long)
            Return Me.BeginEstatusCuenta(RFC, TransaccionID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Runs inside InvokeAsync after the service answers; whatever it returns, or throws,
        ''' becomes e.Results or e.Error in OnEstatusCuentaCompleted.
        ''' </summary>
        Private Function OnEndEstatusCuenta(ByVal result As System.IAsyncResult) As Object()
            ' GetDefaultValueForInitialization gives the default value, Nothing for the list and 0
            ' for the Long; this only satisfies definite assignment before the ByRef call fills
            ' both.
            Dim ListaCertificados As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ListaCertificados = Me.GetDefaultValueForInitialization(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ListaCertificados)()
            Dim TransaccionID As Long = Me.GetDefaultValueForInitialization(Of Long)()
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.CuentaEstatus = Me.EndEstatusCuenta(result, ListaCertificados, TransaccionID)
            ' Slot order is fixed: 0 the certificate list, 1 the transaction id, 2 the status. The
            ' completed event args receive this array unchanged, so the order must match what
            ' reads them.
            Return New Object() {ListaCertificados, TransaccionID, retVal}
        End Function
        
        ''' <summary>
        ''' Runs on the synchronization context captured when EstatusCuentaAsync was called, so in a
        ''' WinForms app handlers run on the UI thread that started the call.
        ''' </summary>
        Private Sub OnEstatusCuentaCompleted(ByVal state As Object)
            ' EstatusCuentaCompletedEvent is the event's backing field; when nobody has
            ' subscribed, the result is dropped without building event args.
            If (Not (Me.EstatusCuentaCompletedEvent) Is Nothing) Then
                ' state is always the InvokeAsyncCompletedEventArgs that ClientBase built for this
                ' call; on failure or cancellation its Error or Cancelled field is set instead of
                ' usable Results.
                Dim e As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).InvokeAsyncCompletedEventArgs)
                RaiseEvent EstatusCuentaCompleted(Me, New EstatusCuentaCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<summary>
        '''Empieza una operación asincrónica para llamar a EstatusCuenta.
        '''</summary>
        Public Overloads Sub EstatusCuentaAsync(ByVal RFC As String, ByVal TransaccionID As Long)
            ' Passing Nothing as userState means handlers cannot tell apart several EstatusCuenta
            ' calls that are in flight at once.
            Me.EstatusCuentaAsync(RFC, TransaccionID, Nothing)
        End Sub
        
        '''<summary>
        '''Empieza una operación asincrónica para llamar a EstatusCuenta.
        '''</summary>
        Public Overloads Sub EstatusCuentaAsync(ByVal RFC As String, ByVal TransaccionID As Long, ByVal userState As Object)
            ' Each delegate is created only on first use and then cached in its field, so repeated
            ' async calls allocate no new delegates.
            If (Me.onBeginEstatusCuentaDelegate Is Nothing) Then
                Me.onBeginEstatusCuentaDelegate = AddressOf Me.OnBeginEstatusCuenta
            End If
            If (Me.onEndEstatusCuentaDelegate Is Nothing) Then
                Me.onEndEstatusCuentaDelegate = AddressOf Me.OnEndEstatusCuenta
            End If
            If (Me.onEstatusCuentaCompletedDelegate Is Nothing) Then
                Me.onEstatusCuentaCompletedDelegate = AddressOf Me.OnEstatusCuentaCompleted
            End If
            ' The argument array is built here and unpacked in OnBeginEstatusCuenta. userState
            ' travels through untouched and comes back as e.UserState.
            MyBase.InvokeAsync(Me.onBeginEstatusCuentaDelegate, New Object() {RFC, TransaccionID}, Me.onEndEstatusCuentaDelegate, Me.onEstatusCuentaCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Named differently from the public Registrar wrappers because it implements the interface
        ''' member explicitly; callers reach it only through the Clientes interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_Registrar(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente1) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaRegistroCliente Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.Registrar
            Return MyBase.Channel.Registrar(request)
        End Function
        
        ''' <summary>
        ''' Wraps the caller's request in the message type SolicitudRegistroCliente1 and returns
        ''' only the Respuesta part of the reply.
        ''' </summary>
        Public Function Registrar(ByVal SolicitudRegistroCliente As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ResultadoRegistroEmisor
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            ' Goes through the interface so the renamed implementation above sends the message;
            ' calling Registrar by name here would pick this wrapper again.
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaRegistroCliente = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).Registrar(inValue)
            Return retVal.Respuesta
        End Function
        
        ''' <summary>
        ''' Explicit implementation of the interface's BeginRegistrar, which takes the wrapped
        ''' message type; it only forwards to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_BeginRegistrar(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.BeginRegistrar
            Return MyBase.Channel.BeginRegistrar(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the plain request in the message type and starts it; the IAsyncResult must go to
        ''' EndRegistrar on this client.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function BeginRegistrar(ByVal SolicitudRegistroCliente As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            Return CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).BeginRegistrar(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Has to carry a different name because the public EndRegistrar below takes the same
        ''' single IAsyncResult parameter, and VB cannot overload on return type alone.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_EndRegistrar(ByVal result As System.IAsyncResult) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaRegistroCliente Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.EndRegistrar
            Return MyBase.Channel.EndRegistrar(result)
        End Function
        
        ''' <summary>
        ''' Finishes the call, rethrowing any error from it, and returns just the Respuesta field of
        ''' the response message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function EndRegistrar(ByVal result As System.IAsyncResult) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ResultadoRegistroEmisor
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaRegistroCliente = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EndRegistrar(result)
            Return retVal.Respuesta
        End Function
        
        ''' <summary>
        ''' Slot 0 of the argument array built in RegistrarAsync must hold the
        ''' SolicitudRegistroCliente request.
        ''' </summary>
        Private Function OnBeginRegistrar(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SolicitudRegistroCliente As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente = CType(inValues(0),LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente)
            Return Me.BeginRegistrar(SolicitudRegistroCliente, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Packs the single result into a one-element array, which reaches the RegistrarCompleted
        ''' handlers as e.Results.
        ''' </summary>
        Private Function OnEndRegistrar(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ResultadoRegistroEmisor = Me.EndRegistrar(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises RegistrarCompleted on the captured synchronization context, but only when at
        ''' least one handler is attached.
        ''' </summary>
        Private Sub OnRegistrarCompleted(ByVal state As Object)
            If (Not (Me.RegistrarCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).InvokeAsyncCompletedEventArgs)
                RaiseEvent RegistrarCompleted(Me, New RegistrarCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<summary>
        '''Empieza una operación asincrónica para llamar a Registrar.
        '''</summary>
        Public Overloads Sub RegistrarAsync(ByVal SolicitudRegistroCliente As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente)
            ' Forwards with no user state, so the completed event carries Nothing in UserState.
            Me.RegistrarAsync(SolicitudRegistroCliente, Nothing)
        End Sub
        
        '''<summary>
        '''Empieza una operación asincrónica para llamar a Registrar.
        '''</summary>
        Public Overloads Sub RegistrarAsync(ByVal SolicitudRegistroCliente As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudRegistroCliente, ByVal userState As Object)
            ' Delegates are cached on first use, the same as for EstatusCuenta.
            If (Me.onBeginRegistrarDelegate Is Nothing) Then
                Me.onBeginRegistrarDelegate = AddressOf Me.OnBeginRegistrar
            End If
            If (Me.onEndRegistrarDelegate Is Nothing) Then
                Me.onEndRegistrarDelegate = AddressOf Me.OnEndRegistrar
            End If
            If (Me.onRegistrarCompletedDelegate Is Nothing) Then
                Me.onRegistrarCompletedDelegate = AddressOf Me.OnRegistrarCompleted
            End If
            ' Starts the event-based call; this method returns at once, and the outcome, including
            ' any exception, arrives only through RegistrarCompleted.
            MyBase.InvokeAsync(Me.onBeginRegistrarDelegate, New Object() {SolicitudRegistroCliente}, Me.onEndRegistrarDelegate, Me.onRegistrarCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Explicit implementation for TokenCertificado, renamed so it does not clash with the
        ''' public wrappers of the same operation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_TokenCertificado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado1) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaSolicitudTokenCertificado Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.TokenCertificado
            Return MyBase.Channel.TokenCertificado(request)
        End Function
        
        ''' <summary>
        ''' Wraps the request in SolicitudTokenCertificado1, blocks until the reply arrives, and
        ''' returns only its ClaveCertificado field.
        ''' </summary>
        Public Function TokenCertificado(ByVal SolicitudTokenCertificado As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ClaveCertificado
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaSolicitudTokenCertificado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).TokenCertificado(inValue)
            Return retVal.ClaveCertificado
        End Function
        
        ''' <summary>
        ''' Forwards the wrapped message to the channel's asynchronous begin call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_BeginTokenCertificado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.BeginTokenCertificado
            Return MyBase.Channel.BeginTokenCertificado(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Builds the wrapped message from the plain request before starting the call through the
        ''' interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function BeginTokenCertificado(ByVal SolicitudTokenCertificado As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            Return CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).BeginTokenCertificado(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Renamed because the public EndTokenCertificado has the same IAsyncResult-only parameter
        ''' list and differs only in return type.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_EndTokenCertificado(ByVal result As System.IAsyncResult) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaSolicitudTokenCertificado Implements LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes.EndTokenCertificado
            Return MyBase.Channel.EndTokenCertificado(result)
        End Function
        
        ''' <summary>
        ''' Completes the call started by BeginTokenCertificado and unwraps ClaveCertificado from
        ''' the response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function EndTokenCertificado(ByVal result As System.IAsyncResult) As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ClaveCertificado
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.RespuestaSolicitudTokenCertificado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).EndTokenCertificado(result)
            Return retVal.ClaveCertificado
        End Function
        
        ''' <summary>
        ''' Expects the request object in slot 0 of the array built by TokenCertificadoAsync; a
        ''' different type there throws InvalidCastException.
        ''' </summary>
        Private Function OnBeginTokenCertificado(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SolicitudTokenCertificado As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado = CType(inValues(0),LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado)
            Return Me.BeginTokenCertificado(SolicitudTokenCertificado, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The single-slot array it returns becomes e.Results for TokenCertificadoCompleted.
        ''' </summary>
        Private Function OnEndTokenCertificado(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.ClaveCertificado = Me.EndTokenCertificado(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' When no handler is subscribed, the completed result is discarded.
        ''' </summary>
        Private Sub OnTokenCertificadoCompleted(ByVal state As Object)
            If (Not (Me.TokenCertificadoCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.Clientes).InvokeAsyncCompletedEventArgs)
                RaiseEvent TokenCertificadoCompleted(Me, New TokenCertificadoCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<summary>
        '''Empieza una operación asincrónica para llamar a TokenCertificado.
        '''</summary>
        Public Overloads Sub TokenCertificadoAsync(ByVal SolicitudTokenCertificado As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado)
            ' Forwards with Nothing as userState.
            Me.TokenCertificadoAsync(SolicitudTokenCertificado, Nothing)
        End Sub
        
        '''<summary>
        '''Empieza una operación asincrónica para llamar a TokenCertificado.
        '''</summary>
        Public Overloads Sub TokenCertificadoAsync(ByVal SolicitudTokenCertificado As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Test.Clientes.SolicitudTokenCertificado, ByVal userState As Object)
            ' Lazily creates and caches the three TokenCertificado delegates that InvokeAsync
            ' needs.
            If (Me.onBeginTokenCertificadoDelegate Is Nothing) Then
                Me.onBeginTokenCertificadoDelegate = AddressOf Me.OnBeginTokenCertificado
            End If
            If (Me.onEndTokenCertificadoDelegate Is Nothing) Then
                Me.onEndTokenCertificadoDelegate = AddressOf Me.OnEndTokenCertificado
            End If
            If (Me.onTokenCertificadoCompletedDelegate Is Nothing) Then
                Me.onTokenCertificadoCompletedDelegate = AddressOf Me.OnTokenCertificadoCompleted
            End If
            ' InvokeAsync runs the begin delegate, then the end delegate, and then posts the
            ' completion delegate; this method itself never reports errors.
            MyBase.InvokeAsync(Me.onBeginTokenCertificadoDelegate, New Object() {SolicitudTokenCertificado}, Me.onEndTokenCertificadoDelegate, Me.onTokenCertificadoCompletedDelegate, userState)
        End Sub
        
    End Class
    
End Namespace
