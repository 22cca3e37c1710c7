' Client-side proxy for a SOAP web service with five operations, plus the data type and result
' types those operations use. Service sends each call through the base SoapHttpClientProtocol,
' either blocking with Invoke or non-blocking with InvokeAsync. The non-blocking form reports back
' through a private callback that raises a public Completed event carrying a typed event-args
' object. Service also shadows Url and UseDefaultCredentials so that default credentials switched
' on for a localhost endpoint are switched off again when the endpoint moves elsewhere, unless the
' caller set them explicitly. CLS_CFDIInfo is the XML-serialized payload for RegisterCFDI.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakCFDIService
    
    ''' <summary>
    ''' Each public Function below is a blocking SOAP call; each Async overload starts the same call
    ''' without blocking and reports through the matching Completed event. The binding name and the
    ''' namespace in these attributes must match the service description, or requests will not be
    ''' routed to the right operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One completion callback per operation, created on the first Async call and reused by
        ''' later ones. These fields share the instance, so concurrent Async calls on one instance
        ''' are told apart only by their userState.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PuedeTimbrarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPACByCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials was chosen by the caller (True) or switched on
        ''' automatically for a localhost endpoint (False). The Url setter reads it to decide
        ''' whether it may switch default credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter. If the base URL is still Nothing or empty at
            ' this point, IsLocalFileSystemWebService returns False, so the setter only stores the
            ' value.
            Me.Url = My.MySettings.Default.eFacturasCore_FacturakCFDIService_Service
            ' A localhost endpoint on port 1024 or above gets default credentials automatically.
            ' This is marked as not explicit so that a later move to a remote Url can undo it.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the line above: the shadowed UseDefaultCredentials setter has just
                ' set the flag to True, and this line puts it back to False. Swapping the two
                ' lines would make the automatic choice look explicit.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is True from the start, so later Url changes
                ' never touch the credentials setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Resets credentials only when all three conditions hold: the old URL is local,
                ' the credentials were set automatically, and the new URL is not local. Example:
                ' built with a localhost URL on port 8080, then Url is set to a remote host, so
                ' UseDefaultCredentials becomes False. If the caller had assigned
                ' UseDefaultCredentials in between, the flag is True and nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to the base property directly, because the shadowed setter would mark
                    ' the value as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property counts as an explicit choice and stops the Url
        ''' setter from changing it later.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event below is raised only when its operation was started with the Async overload.
        ''' Handlers run through the callback that InvokeAsync was given.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event RegisterCFDICompleted As RegisterCFDICompletedEventHandler
        
        Public Event PuedeTimbrarCompleted As PuedeTimbrarCompletedEventHandler
        
        Public Event CancelaCFDICompleted As CancelaCFDICompletedEventHandler
        
        Public Event GetPACByCFDICompleted As GetPACByCFDICompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' The operation takes no parameters, so the argument array is empty. Invoke returns
            ' the deserialized response parts, and the return value is at index 0.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' The cast works because Option Strict is Off; a response element of another type
            ' fails here at run time.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            ' Passes Nothing as userState. Two such calls in flight at once cannot be told apart
            ' in the Completed handler or cancelled one by one.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the callback delegate once; later calls reuse the same instance.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. Failure or cancellation is not thrown here but arrives later in the
            ' event args' Error and Cancelled.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing field Visual Basic creates for the event.
            ' Checking it skips building event args when no handler is attached, so with no
            ' handler the result is dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The base class always calls this callback with an InvokeCompletedEventArgs, so
                ' the cast holds for any call started by HelloWorldAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterCFDI(ByVal CFDIInfo As CLS_CFDIInfo) As Boolean
            ' The single argument is serialized with XmlSerializer according to CLS_CFDIInfo's
            ' public properties. Properties left unset go out as Nothing or as default values.
            Dim results() As Object = Me.Invoke("RegisterCFDI", New Object() {CFDIInfo})
            ' The service's Boolean answer; any SOAP fault is thrown by Invoke before this line
            ' runs.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo)
            Me.RegisterCFDIAsync(CFDIInfo, Nothing)
        End Sub
        
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo, ByVal userState As Object)
            If (Me.RegisterCFDIOperationCompleted Is Nothing) Then
                Me.RegisterCFDIOperationCompleted = AddressOf Me.OnRegisterCFDIOperationCompleted
            End If
            ' The array order here must match RegisterCFDI's parameter list, because InvokeAsync
            ' maps arguments by position.
            Me.InvokeAsync("RegisterCFDI", New Object() {CFDIInfo}, Me.RegisterCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterCFDIOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the Boolean result of an async RegisterCFDI is discarded.
            If (Not (Me.RegisterCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterCFDICompleted(Me, New RegisterCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PuedeTimbrar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PuedeTimbrar(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String) As String
            ' Arguments are sent in this order, which must match the service's parameter order.
            ' Folio is a String here, while CLS_CFDIInfo holds Folio as an Integer, so callers
            ' convert between the two.
            Dim results() As Object = Me.Invoke("PuedeTimbrar", New Object() {EmisorRFC, Serie, Folio})
            ' The service's answer comes back as a String; this proxy does not interpret it.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub PuedeTimbrarAsync(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String)
            Me.PuedeTimbrarAsync(EmisorRFC, Serie, Folio, Nothing)
        End Sub
        
        Public Overloads Sub PuedeTimbrarAsync(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String, ByVal userState As Object)
            If (Me.PuedeTimbrarOperationCompleted Is Nothing) Then
                Me.PuedeTimbrarOperationCompleted = AddressOf Me.OnPuedeTimbrarOperationCompleted
            End If
            ' Same three arguments, in the same order, as the blocking PuedeTimbrar call.
            Me.InvokeAsync("PuedeTimbrar", New Object() {EmisorRFC, Serie, Folio}, Me.PuedeTimbrarOperationCompleted, userState)
        End Sub
        
        Private Sub OnPuedeTimbrarOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the String result of an async PuedeTimbrar is discarded.
            If (Not (Me.PuedeTimbrarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PuedeTimbrarCompleted(Me, New PuedeTimbrarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelaCFDI(ByVal RFC As String, ByVal UUID As String) As Boolean
            ' Sends the two strings in the order RFC, UUID, and returns the service's Boolean
            ' result.
            Dim results() As Object = Me.Invoke("CancelaCFDI", New Object() {RFC, UUID})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CancelaCFDIAsync(ByVal RFC As String, ByVal UUID As String)
            Me.CancelaCFDIAsync(RFC, UUID, Nothing)
        End Sub
        
        Public Overloads Sub CancelaCFDIAsync(ByVal RFC As String, ByVal UUID As String, ByVal userState As Object)
            If (Me.CancelaCFDIOperationCompleted Is Nothing) Then
                Me.CancelaCFDIOperationCompleted = AddressOf Me.OnCancelaCFDIOperationCompleted
            End If
            ' Same argument order as CancelaCFDI. The outcome is read from
            ' CancelaCFDICompletedEventArgs.Result, which throws if the call failed or was
            ' cancelled.
            Me.InvokeAsync("CancelaCFDI", New Object() {RFC, UUID}, Me.CancelaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelaCFDIOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the Boolean result of an async CancelaCFDI is discarded.
            If (Not (Me.CancelaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelaCFDICompleted(Me, New CancelaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPACByCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPACByCFDI(ByVal RFC As String) As String
            ' Single-argument call; the String result is passed back unchanged.
            Dim results() As Object = Me.Invoke("GetPACByCFDI", New Object() {RFC})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetPACByCFDIAsync(ByVal RFC As String)
            Me.GetPACByCFDIAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub GetPACByCFDIAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.GetPACByCFDIOperationCompleted Is Nothing) Then
                Me.GetPACByCFDIOperationCompleted = AddressOf Me.OnGetPACByCFDIOperationCompleted
            End If
            ' The callback is shared by every GetPACByCFDIAsync call on this instance; userState
            ' tells them apart.
            Me.InvokeAsync("GetPACByCFDI", New Object() {RFC}, Me.GetPACByCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPACByCFDIOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the String result of an async GetPACByCFDI is discarded.
            If (Not (Me.GetPACByCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPACByCFDICompleted(Me, New GetPACByCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending Async call that was started with this same userState object. Calls
        ''' started with Nothing as userState cannot be targeted one by one.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local for the credentials logic. It returns True
        ''' only when the host is "localhost" (in any letter case) and the port is 1024 or higher.
        ''' Example: localhost with port 8080 gives True; localhost with port 80 gives False; a
        ''' loopback IP address with port 8080 gives False, because the host is compared as text.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' An unset URL counts as non-local, which is what lets the constructor's first Url
                ' assignment pass through without a reset.
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string, so a bad Url
            ' value fails in the Url setter and in the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Serializable data object sent as the RegisterCFDI argument. XmlSerializer writes each public
    ''' property as an element in the declared namespace, so renaming a property changes the message
    ''' the service receives. The class holds values only and enforces no rule between them.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_CFDIInfo
        
        Private emisorRfcField As String
        
        Private emisorRazonSocialField As String
        
        Private receptorRfcField As String
        
        Private receptorRazonSocialField As String
        
        Private serieField As String
        
        ''' <summary>
        ''' Integer, unlike the String Folio parameter of PuedeTimbrar.
        ''' </summary>
        Private folioField As Integer
        
        Private tipoComprobanteField As String
        
        ''' <summary>
        ''' A value type, so it is always serialized; if never assigned it goes out as
        ''' Date.MinValue.
        ''' </summary>
        Private fechaTimbradoField As Date
        
        Private uUIDField As String
        
        ''' <summary>
        ''' Subtotal, Iva and Total are stored independently; nothing here keeps Total equal to
        ''' Subtotal plus Iva.
        ''' </summary>
        Private subtotalField As Decimal
        
        Private ivaField As Decimal
        
        Private totalField As Decimal
        
        ''' <summary>
        ''' Sent as a string, so any markup inside it is escaped as text in the SOAP body rather
        ''' than embedded as XML elements.
        ''' </summary>
        Private cFDXMLField As String
        
        ''' <summary>
        ''' IdLicencia and IdProyecto are Long value types; when unassigned they are serialized as 0
        ''' rather than omitted.
        ''' </summary>
        Private idLicenciaField As Long
        
        Private idProyectoField As Long
        
        Private receptorEmailField As String
        
        Private pACField As String
        
        Public Property EmisorRfc() As String
            Get
                Return Me.emisorRfcField
            End Get
            Set
                Me.emisorRfcField = value
            End Set
        End Property
        
        Public Property EmisorRazonSocial() As String
            Get
                Return Me.emisorRazonSocialField
            End Get
            Set
                Me.emisorRazonSocialField = value
            End Set
        End Property
        
        Public Property ReceptorRfc() As String
            Get
                Return Me.receptorRfcField
            End Get
            Set
                Me.receptorRfcField = value
            End Set
        End Property
        
        Public Property ReceptorRazonSocial() As String
            Get
                Return Me.receptorRazonSocialField
            End Get
            Set
                Me.receptorRazonSocialField = value
            End Set
        End Property
        
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property
        
        Public Property Folio() As Integer
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property
        
        Public Property TipoComprobante() As String
            Get
                Return Me.tipoComprobanteField
            End Get
            Set
                Me.tipoComprobanteField = value
            End Set
        End Property
        
        Public Property FechaTimbrado() As Date
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                Me.fechaTimbradoField = value
            End Set
        End Property
        
        Public Property UUID() As String
            Get
                Return Me.uUIDField
            End Get
            Set
                Me.uUIDField = value
            End Set
        End Property
        
        Public Property Subtotal() As Decimal
            Get
                Return Me.subtotalField
            End Get
            Set
                Me.subtotalField = value
            End Set
        End Property
        
        Public Property Iva() As Decimal
            Get
                Return Me.ivaField
            End Get
            Set
                Me.ivaField = value
            End Set
        End Property
        
        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property
        
        Public Property CFDXML() As String
            Get
                Return Me.cFDXMLField
            End Get
            Set
                Me.cFDXMLField = value
            End Set
        End Property
        
        Public Property IdLicencia() As Long
            Get
                Return Me.idLicenciaField
            End Get
            Set
                Me.idLicenciaField = value
            End Set
        End Property
        
        Public Property IdProyecto() As Long
            Get
                Return Me.idProyectoField
            End Get
            Set
                Me.idProyectoField = value
            End Set
        End Property
        
        Public Property ReceptorEmail() As String
            Get
                Return Me.receptorEmailField
            End Get
            Set
                Me.receptorEmailField = value
            End Set
        End Property
        
        Public Property PAC() As String
            Get
                Return Me.pACField
            End Get
            Set
                Me.pACField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for an async HelloWorld call. It keeps the raw response array and exposes
    ''' element 0 as a String only when the call succeeded.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array as received; nothing reads it until Result is accessed.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws if the call was cancelled or failed, the
                ' failure being wrapped in a TargetInvocationException. Read Error and Cancelled
                ' first to avoid the throw.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for an async RegisterCFDI call, exposing the service's Boolean answer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegisterCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after a successful call, when index 0 holds the deserialized
                ' Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for an async PuedeTimbrar call, exposing the service's String answer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PuedeTimbrarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Same guard-then-cast pattern as the other Result properties; a failed or
                ' cancelled call throws before the array is touched.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for an async CancelaCFDI call, exposing the service's Boolean answer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after a successful call, when index 0 holds the deserialized
                ' Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for an async GetPACByCFDI call, exposing the service's String answer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPACByCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after a successful call, when index 0 holds the deserialized
                ' String.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
