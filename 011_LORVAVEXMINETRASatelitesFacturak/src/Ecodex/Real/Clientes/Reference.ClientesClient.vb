' Client proxy for a remote service with three operations: account status lookup by RFC, client
' registration, and certificate token request. Each operation comes in three call styles:
' synchronous, Begin/End pairs, and an event-based XxxAsync method that raises an XxxCompleted
' event. The unwrapped overloads build a request message, call through the Clientes interface to
' the interface members, which forward to the ClientBase channel, and then pull the useful fields
' out of the response message. The event style passes arguments as object arrays between
' ClientBase.InvokeAsync and the private OnBegin/OnEnd/OnCompleted handlers, so the array
' positions on each side must agree.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Ecodex.Real.Clientes
    
    ''' <summary>
    ''' Implements Clientes itself so that unwrapped overloads can cast Me to the interface and
    ''' reach the message-level members, which in turn call MyBase.Channel, the channel proxy
    ''' ClientBase builds for the endpoint.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of Clientes)
        Implements Clientes
        
        ''' <summary>
        ''' Each operation has three delegates for the event-based path. They stay Nothing until
        ''' that operation's XxxAsync method first runs, and are then reused for every later call on
        ''' this instance.
        ''' </summary>
        Private onBeginEstatusCuentaDelegate As System.ServiceModel.ClientBase(Of Clientes).BeginOperationDelegate
        
        Private onEndEstatusCuentaDelegate As System.ServiceModel.ClientBase(Of Clientes).EndOperationDelegate
        
        ''' <summary>
        ''' Handed to InvokeAsync as the completion callback, which ClientBase posts to the
        ''' synchronization context captured when the call started, so the Completed event is raised
        ''' there rather than on the I/O thread.
        ''' </summary>
        Private onEstatusCuentaCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginRegistrarDelegate As System.ServiceModel.ClientBase(Of Clientes).BeginOperationDelegate
        
        Private onEndRegistrarDelegate As System.ServiceModel.ClientBase(Of Clientes).EndOperationDelegate
        
        Private onRegistrarCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginTokenCertificadoDelegate As System.ServiceModel.ClientBase(Of Clientes).BeginOperationDelegate
        
        Private onEndTokenCertificadoDelegate As System.ServiceModel.ClientBase(Of Clientes).EndOperationDelegate
        
        Private onTokenCertificadoCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Takes binding and address from the application configuration's endpoint for the Clientes
        ''' contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration endpoint but replaces its address with remoteAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file; binding and address are supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Raised only by the XxxAsync path, never by the synchronous or Begin/End methods. Errors
        ''' from the call arrive in the event args rather than as thrown exceptions.
        ''' </summary>
        Public Event EstatusCuentaCompleted As System.EventHandler(Of EstatusCuentaCompletedEventArgs)
        
        Public Event RegistrarCompleted As System.EventHandler(Of RegistrarCompletedEventArgs)
        
        Public Event TokenCertificadoCompleted As System.EventHandler(Of TokenCertificadoCompletedEventArgs)
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta Implements Clientes.EstatusCuenta
            Return MyBase.Channel.EstatusCuenta(request)
        End Function
        
        ''' <summary>
        ''' TransaccionID is both sent and returned: the caller's value goes into the request and is
        ''' then overwritten with the server's. For example, passing 0 and getting a response whose
        ''' TransaccionID is 57 leaves the caller's variable at 57. ListaCertificados carries no
        ''' input value.
        ''' </summary>
        Public Function EstatusCuenta(ByVal RFC As String, ByRef TransaccionID As Long, <System.Runtime.InteropServices.Out()> ByRef ListaCertificados As ListaCertificados) As CuentaEstatus
            Dim inValue As SolicitudEstatusCuenta = New SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' The cast routes to the interface member above. If the call throws, neither ByRef
            ' argument is assigned, so TransaccionID keeps the value the caller passed in.
            Dim retVal As RespuestaEstatusCuenta = CType(Me,Clientes).EstatusCuenta(inValue)
            ListaCertificados = retVal.ListaCertificados
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginEstatusCuenta(ByVal request As SolicitudEstatusCuenta, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements Clientes.BeginEstatusCuenta
            Return MyBase.Channel.BeginEstatusCuenta(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous overload, TransaccionID is passed by value here. The server's
        ''' transaction id reaches the caller only through EndEstatusCuenta.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginEstatusCuenta(ByVal RFC As String, ByVal TransaccionID As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As SolicitudEstatusCuenta = New SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            Return CType(Me,Clientes).BeginEstatusCuenta(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndEstatusCuenta(ByVal result As System.IAsyncResult) As RespuestaEstatusCuenta Implements Clientes.EndEstatusCuenta
            Return MyBase.Channel.EndEstatusCuenta(result)
        End Function
        
        ''' <summary>
        ''' Must be given the IAsyncResult returned by a matching BeginEstatusCuenta. The output
        ''' parameters come in the order list first, then id, the reverse of the synchronous
        ''' overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndEstatusCuenta(ByVal result As System.IAsyncResult, <System.Runtime.InteropServices.Out()> ByRef ListaCertificados As ListaCertificados, <System.Runtime.InteropServices.Out()> ByRef TransaccionID As Long) As CuentaEstatus
            Dim retVal As RespuestaEstatusCuenta = CType(Me,Clientes).EndEstatusCuenta(result)
            ListaCertificados = retVal.ListaCertificados
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync with the array built in EstatusCuentaAsync. Slot 0 must hold the
        ''' RFC string and slot 1 a boxed Long, or the casts fail.
        ''' </summary>
        Private Function OnBeginEstatusCuenta(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim RFC As String = CType(inValues(0),String)
            Dim TransaccionID As Long = CType(inValues(1),Long)
            Return Me.BeginEstatusCuenta(RFC, TransaccionID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The defaults (Nothing and 0) only give the ByRef variables a definite value before
        ''' EndEstatusCuenta overwrites them.
        ''' </summary>
        Private Function OnEndEstatusCuenta(ByVal result As System.IAsyncResult) As Object()
            Dim ListaCertificados As ListaCertificados = Me.GetDefaultValueForInitialization(Of ListaCertificados)()
            Dim TransaccionID As Long = Me.GetDefaultValueForInitialization(Of Long)()
            Dim retVal As CuentaEstatus = Me.EndEstatusCuenta(result, ListaCertificados, TransaccionID)
            ' Results order is list, id, status. Anything reading e.Results from the completed
            ' event depends on these positions, so reordering them changes what each result maps
            ' to.
            Return New Object() {ListaCertificados, TransaccionID, retVal}
        End Function
        
        Private Sub OnEstatusCuentaCompleted(ByVal state As Object)
            ' With no subscriber the completed results, including any error, are dropped without
            ' notice.
            If (Not (Me.EstatusCuentaCompletedEvent) Is Nothing) Then
                ' state is the completion object ClientBase built after running
                ' OnEndEstatusCuenta; its Results is the array returned there, or it carries Error
                ' if End threw.
                Dim e As System.ServiceModel.ClientBase(Of Clientes).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of Clientes).InvokeAsyncCompletedEventArgs)
                RaiseEvent EstatusCuentaCompleted(Me, New EstatusCuentaCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub EstatusCuentaAsync(ByVal RFC As String, ByVal TransaccionID As Long)
            Me.EstatusCuentaAsync(RFC, TransaccionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is handed back in the completed event args, letting a caller tell apart
        ''' several calls that are in flight at once.
        ''' </summary>
        Public Overloads Sub EstatusCuentaAsync(ByVal RFC As String, ByVal TransaccionID As Long, ByVal userState As Object)
            If (Me.onBeginEstatusCuentaDelegate Is Nothing) Then
                Me.onBeginEstatusCuentaDelegate = AddressOf Me.OnBeginEstatusCuenta
            End If
            If (Me.onEndEstatusCuentaDelegate Is Nothing) Then
                Me.onEndEstatusCuentaDelegate = AddressOf Me.OnEndEstatusCuenta
            End If
            If (Me.onEstatusCuentaCompletedDelegate Is Nothing) Then
                Me.onEstatusCuentaCompletedDelegate = AddressOf Me.OnEstatusCuentaCompleted
            End If
            ' Argument order RFC then TransaccionID must match the indices read in
            ' OnBeginEstatusCuenta.
            MyBase.InvokeAsync(Me.onBeginEstatusCuentaDelegate, New Object() {RFC, TransaccionID}, Me.onEndEstatusCuentaDelegate, Me.onEstatusCuentaCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' The interface member has a distinct name because the public Registrar name is taken by
        ''' the unwrapped overload, which takes a different parameter type.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente Implements Clientes.Registrar
            Return MyBase.Channel.Registrar(request)
        End Function
        
        ''' <summary>
        ''' Wraps the caller's registration data in the SolicitudRegistroCliente1 message and
        ''' returns only the Respuesta part of the response.
        ''' </summary>
        Public Function Registrar(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente) As ResultadoRegistroEmisor
            Dim inValue As SolicitudRegistroCliente1 = New SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            ' The cast is required here. Me.Registrar would resolve to this same unwrapped
            ' overload, which does not accept the wrapper type.
            Dim retVal As RespuestaRegistroCliente = CType(Me,Clientes).Registrar(inValue)
            Return retVal.Respuesta
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_BeginRegistrar(ByVal request As SolicitudRegistroCliente1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements Clientes.BeginRegistrar
            Return MyBase.Channel.BeginRegistrar(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the request the same way as Registrar and starts the call. The result must be
        ''' passed to EndRegistrar.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginRegistrar(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As SolicitudRegistroCliente1 = New SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            Return CType(Me,Clientes).BeginRegistrar(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_EndRegistrar(ByVal result As System.IAsyncResult) As RespuestaRegistroCliente Implements Clientes.EndRegistrar
            Return MyBase.Channel.EndRegistrar(result)
        End Function
        
        ''' <summary>
        ''' Returns only Respuesta. Any other data in the response wrapper is not exposed through
        ''' this overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndRegistrar(ByVal result As System.IAsyncResult) As ResultadoRegistroEmisor
            Dim retVal As RespuestaRegistroCliente = CType(Me,Clientes).EndRegistrar(result)
            Return retVal.Respuesta
        End Function
        
        ''' <summary>
        ''' Slot 0 of the InvokeAsync argument array must hold the SolicitudRegistroCliente passed
        ''' to RegistrarAsync.
        ''' </summary>
        Private Function OnBeginRegistrar(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SolicitudRegistroCliente As SolicitudRegistroCliente = CType(inValues(0),SolicitudRegistroCliente)
            Return Me.BeginRegistrar(SolicitudRegistroCliente, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' A one-element result array, so the completed event's Results(0) is the
        ''' ResultadoRegistroEmisor.
        ''' </summary>
        Private Function OnEndRegistrar(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ResultadoRegistroEmisor = Me.EndRegistrar(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Same pattern as the account status handler: it does nothing without a subscriber, and
        ''' otherwise copies result, error, cancellation and user state into the event args.
        ''' </summary>
        Private Sub OnRegistrarCompleted(ByVal state As Object)
            If (Not (Me.RegistrarCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of Clientes).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of Clientes).InvokeAsyncCompletedEventArgs)
                RaiseEvent RegistrarCompleted(Me, New RegistrarCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub RegistrarAsync(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente)
            Me.RegistrarAsync(SolicitudRegistroCliente, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegates are created once per client instance. Later calls reuse them, so
        ''' InvokeAsync always receives the same three handler instances.
        ''' </summary>
        Public Overloads Sub RegistrarAsync(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente, ByVal userState As Object)
            If (Me.onBeginRegistrarDelegate Is Nothing) Then
                Me.onBeginRegistrarDelegate = AddressOf Me.OnBeginRegistrar
            End If
            If (Me.onEndRegistrarDelegate Is Nothing) Then
                Me.onEndRegistrarDelegate = AddressOf Me.OnEndRegistrar
            End If
            If (Me.onRegistrarCompletedDelegate Is Nothing) Then
                Me.onRegistrarCompletedDelegate = AddressOf Me.OnRegistrarCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginRegistrarDelegate, New Object() {SolicitudRegistroCliente}, Me.onEndRegistrarDelegate, Me.onRegistrarCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Named this way for the same reason as the Registrar interface member: TokenCertificado
        ''' is used by the unwrapped overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado Implements Clientes.TokenCertificado
            Return MyBase.Channel.TokenCertificado(request)
        End Function
        
        ''' <summary>
        ''' Returns only ClaveCertificado from the response wrapper.
        ''' </summary>
        Public Function TokenCertificado(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado) As ClaveCertificado
            Dim inValue As SolicitudTokenCertificado1 = New SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            ' The cast reaches the interface member. Without it the call would bind to this
            ' overload, and the wrapper argument would not fit its parameter type.
            Dim retVal As RespuestaSolicitudTokenCertificado = CType(Me,Clientes).TokenCertificado(inValue)
            Return retVal.ClaveCertificado
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_BeginTokenCertificado(ByVal request As SolicitudTokenCertificado1, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements Clientes.BeginTokenCertificado
            Return MyBase.Channel.BeginTokenCertificado(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Begin half of the token request. EndTokenCertificado must later receive the returned
        ''' IAsyncResult.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginTokenCertificado(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As SolicitudTokenCertificado1 = New SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            Return CType(Me,Clientes).BeginTokenCertificado(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_EndTokenCertificado(ByVal result As System.IAsyncResult) As RespuestaSolicitudTokenCertificado Implements Clientes.EndTokenCertificado
            Return MyBase.Channel.EndTokenCertificado(result)
        End Function
        
        ''' <summary>
        ''' Unwraps ClaveCertificado from the response produced by the interface End member.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndTokenCertificado(ByVal result As System.IAsyncResult) As ClaveCertificado
            Dim retVal As RespuestaSolicitudTokenCertificado = CType(Me,Clientes).EndTokenCertificado(result)
            Return retVal.ClaveCertificado
        End Function
        
        ''' <summary>
        ''' Reads the single request object placed in slot 0 by TokenCertificadoAsync.
        ''' </summary>
        Private Function OnBeginTokenCertificado(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SolicitudTokenCertificado As SolicitudTokenCertificado = CType(inValues(0),SolicitudTokenCertificado)
            Return Me.BeginTokenCertificado(SolicitudTokenCertificado, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Results(0) in the completed event args is this ClaveCertificado.
        ''' </summary>
        Private Function OnEndTokenCertificado(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ClaveCertificado = Me.EndTokenCertificado(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises TokenCertificadoCompleted only if a handler is attached; the results are
        ''' discarded otherwise.
        ''' </summary>
        Private Sub OnTokenCertificadoCompleted(ByVal state As Object)
            If (Not (Me.TokenCertificadoCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of Clientes).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of Clientes).InvokeAsyncCompletedEventArgs)
                RaiseEvent TokenCertificadoCompleted(Me, New TokenCertificadoCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub TokenCertificadoAsync(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado)
            Me.TokenCertificadoAsync(SolicitudTokenCertificado, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates and caches the token operation's delegates, then hands the request to
        ''' InvokeAsync.
        ''' </summary>
        Public Overloads Sub TokenCertificadoAsync(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado, ByVal userState As Object)
            If (Me.onBeginTokenCertificadoDelegate Is Nothing) Then
                Me.onBeginTokenCertificadoDelegate = AddressOf Me.OnBeginTokenCertificado
            End If
            If (Me.onEndTokenCertificadoDelegate Is Nothing) Then
                Me.onEndTokenCertificadoDelegate = AddressOf Me.OnEndTokenCertificado
            End If
            If (Me.onTokenCertificadoCompletedDelegate Is Nothing) Then
                Me.onTokenCertificadoCompletedDelegate = AddressOf Me.OnTokenCertificadoCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginTokenCertificadoDelegate, New Object() {SolicitudTokenCertificado}, Me.onEndTokenCertificadoDelegate, Me.onTokenCertificadoCompletedDelegate, userState)
        End Sub
        
    End Class
End Namespace

Namespace Ecodex.Real.Clientes
    
' CuentaEstatus and ListaCertificados are declared in RFCData.vb; built once there.
#If False Then
    ''' <summary>
    ''' Data contract for account status with three string members, RFC, Codigo and Estatus, which
    ''' raises PropertyChanged when a member is set to a new instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class CuentaEstatus
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML elements the contract does not define, so they survive a read-then-write round
        ''' trip. It is kept out of binary serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept data in which this field is absent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodigoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' The comparison is by reference, not value. Assigning an equal string that is a
                ' distinct instance still stores it and raises PropertyChanged.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order fixes the element sequence: RFC (no order) comes first, then Codigo at 1 and
        ''' Estatus at 2.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Codigo() As String
            Get
                Return Me.CodigoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodigoField, value) <> true) Then
                    Me.CodigoField = value
                    Me.RaisePropertyChanged("Codigo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The handler is copied to a local first so that a handler removed between the check
            ' and the call cannot cause a null invocation.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Collection contract: serializes as a list whose item elements are named CertificadoCargado,
    ''' with behaviour inherited from List(Of CertificadoCargado).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.CollectionDataContractAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Name:="ListaCertificados", ItemName:="CertificadoCargado"),  _
     System.SerializableAttribute()>  _
    Public Class ListaCertificados
        Inherits System.Collections.Generic.List(Of CertificadoCargado)
        
    End Class
#End If
End Namespace
