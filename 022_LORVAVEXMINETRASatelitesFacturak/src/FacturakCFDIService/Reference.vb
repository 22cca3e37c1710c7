' A SOAP client proxy for a remote web service with five operations: a greeting check, registering
' an invoice record, asking whether an issuer, series and folio may be stamped, cancelling by RFC
' and UUID, and looking up a string for an RFC. Each operation has a blocking method that sends
' its arguments through Invoke and casts the first element of the returned array. Each also has an
' asynchronous pair that posts the same request through InvokeAsync with a callback built on first
' use; the callback wraps the result in a typed event-args class and raises the matching event.
' CLS_CFDIInfo is the XML-serialized record passed to RegisterCFDI. Url and UseDefaultCredentials
' shadow the base properties so that default credentials switched on for a localhost endpoint are
' switched off again when the URL moves elsewhere, unless the caller chose the credentials
' setting.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakCFDIService
    
    ''' <summary>
    ''' The binding name and namespace in these attributes, together with each method's action and
    ''' namespaces, must match the service description, or the server will not recognise the
    ''' requests.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation gets one callback delegate, created on its first asynchronous call and
        ''' reused by every later call of that operation.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PuedeTimbrarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPACByCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor itself turned on default credentials for a local
        ''' endpoint. It becomes true when the URL is remote or the caller assigns
        ''' UseDefaultCredentials, and only the Url setter reads it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first, so the shadowed Url setter below acts on an
            ' initialised base object.
            MyBase.New
            ' The endpoint comes from the application settings and passes through the shadowed Url
            ' setter. The local-endpoint check parses it with System.Uri, so a value that is not
            ' an absolute URI throws here.
            Me.Url = My.MySettings.Default.eFacturasCore_FacturakCFDIService_Service
            ' For example, a URL on host localhost at port 8080 counts as local (8080 is at least
            ' 1024), so default credentials are turned on. The same host on port 80 does not count
            ' as local.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Left false so that a later move to a non-local URL can undo the automatic
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a remote URL at start, the Url setter will never change credentials
                ' afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadowed so that changing the endpoint can reverse the automatic local credentials from
        ''' the constructor.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The test reads MyBase.Url before the assignment below, so it sees the old
                ' endpoint. For example: the object is built with localhost:8080, no explicit
                ' credentials were set, and the URL then moves to another host; all three
                ' conditions hold and default credentials are cleared. If the assignment were
                ' moved above this test, the first condition would check the new URL instead.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, so the explicit flag stays false.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of False, counts as the caller's choice, and Url changes then leave
        ''' credentials alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Stored on the base object, which is what requests use. This field only records
                ' that the choice was made.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event RegisterCFDICompleted As RegisterCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event PuedeTimbrarCompleted As PuedeTimbrarCompletedEventHandler
        
        '''<remarks/>
        Public Event CancelaCFDICompleted As CancelaCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event GetPACByCFDICompleted As GetPACByCFDICompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' An empty array, because HelloWorld takes no parameters. Invoke blocks until the
            ' response arrives and throws on a SOAP fault or transport error; element 0 holds the
            ' return value.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Starts the call with no user state.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is built once and cached in the field, so repeated calls do not
            ' allocate a new one.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. When the call ends, the base class passes an
            ' InvokeCompletedEventArgs to the cached delegate.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the event's implicit backing field. When no handler is
            ' attached, nothing is built and the result is dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied as they are. On failure
                ' Results may be empty, but the typed Result property throws before it reads the
                ' array.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterCFDI(ByVal CFDIInfo As CLS_CFDIInfo) As Boolean
            ' In wrapped document style, the parameter name becomes the element name in the
            ' request, so renaming CFDIInfo changes the message sent. The whole object is
            ' serialized through its public properties.
            Dim results() As Object = Me.Invoke("RegisterCFDI", New Object() {CFDIInfo})
            ' The service's reply is read as a Boolean. A fault throws from Invoke before this
            ' cast runs.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo)
            ' Same operation with no user state.
            Me.RegisterCFDIAsync(CFDIInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo, ByVal userState As Object)
            If (Me.RegisterCFDIOperationCompleted Is Nothing) Then
                Me.RegisterCFDIOperationCompleted = AddressOf Me.OnRegisterCFDIOperationCompleted
            End If
            ' The argument array follows the same order as in the blocking RegisterCFDI.
            Me.InvokeAsync("RegisterCFDI", New Object() {CFDIInfo}, Me.RegisterCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler reads the Boolean outcome through
                ' RegisterCFDICompletedEventArgs.Result, which throws if the call failed or was
                ' cancelled.
                RaiseEvent RegisterCFDICompleted(Me, New RegisterCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PuedeTimbrar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PuedeTimbrar(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String) As String
            ' The three strings go out in this order, as elements named after the parameters.
            ' Folio is text here, while CLS_CFDIInfo holds it as an Integer, so callers convert it
            ' themselves.
            Dim results() As Object = Me.Invoke("PuedeTimbrar", New Object() {EmisorRFC, Serie, Folio})
            ' The answer is passed back as raw text; this client does not interpret it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PuedeTimbrarAsync(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String)
            Me.PuedeTimbrarAsync(EmisorRFC, Serie, Folio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PuedeTimbrarAsync(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String, ByVal userState As Object)
            If (Me.PuedeTimbrarOperationCompleted Is Nothing) Then
                Me.PuedeTimbrarOperationCompleted = AddressOf Me.OnPuedeTimbrarOperationCompleted
            End If
            ' Uses the same ordered three-element array as the blocking call.
            Me.InvokeAsync("PuedeTimbrar", New Object() {EmisorRFC, Serie, Folio}, Me.PuedeTimbrarOperationCompleted, userState)
        End Sub
        
        Private Sub OnPuedeTimbrarOperationCompleted(ByVal arg As Object)
            If (Not (Me.PuedeTimbrarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler reads the text answer through PuedeTimbrarCompletedEventArgs.Result.
                RaiseEvent PuedeTimbrarCompleted(Me, New PuedeTimbrarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelaCFDI(ByVal RFC As String, ByVal UUID As String) As Boolean
            ' Sends the RFC and UUID as two elements named after these parameters. Swapping their
            ' order in the array would send each value under the other name.
            Dim results() As Object = Me.Invoke("CancelaCFDI", New Object() {RFC, UUID})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelaCFDIAsync(ByVal RFC As String, ByVal UUID As String)
            Me.CancelaCFDIAsync(RFC, UUID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelaCFDIAsync(ByVal RFC As String, ByVal UUID As String, ByVal userState As Object)
            If (Me.CancelaCFDIOperationCompleted Is Nothing) Then
                Me.CancelaCFDIOperationCompleted = AddressOf Me.OnCancelaCFDIOperationCompleted
            End If
            ' Also passes RFC and UUID in this order.
            Me.InvokeAsync("CancelaCFDI", New Object() {RFC, UUID}, Me.CancelaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean outcome reaches the handler through
                ' CancelaCFDICompletedEventArgs.Result.
                RaiseEvent CancelaCFDICompleted(Me, New CancelaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPACByCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPACByCFDI(ByVal RFC As String) As String
            ' Sends only the RFC and returns the service's string reply as it is.
            Dim results() As Object = Me.Invoke("GetPACByCFDI", New Object() {RFC})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPACByCFDIAsync(ByVal RFC As String)
            Me.GetPACByCFDIAsync(RFC, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPACByCFDIAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.GetPACByCFDIOperationCompleted Is Nothing) Then
                Me.GetPACByCFDIOperationCompleted = AddressOf Me.OnGetPACByCFDIOperationCompleted
            End If
            ' Uses the same single-element array as the blocking GetPACByCFDI.
            Me.InvokeAsync("GetPACByCFDI", New Object() {RFC}, Me.GetPACByCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPACByCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPACByCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The string reply reaches the handler through
                ' GetPACByCFDICompletedEventArgs.Result.
                RaiseEvent GetPACByCFDICompleted(Me, New GetPACByCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call started with this same userState object. Its
            ' completed event then reports Cancelled, and reading Result on it throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether the endpoint counts as local for the automatic credentials logic.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' With no URL there is nothing to parse, so the endpoint is treated as not local.
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<comentarios/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_CFDIInfo
        
        ''' <summary>
        ''' Each public read/write property is serialized by XmlSerializer as an element of the
        ''' RegisterCFDI request. String fields left as Nothing are omitted, while value-type fields
        ''' are always sent, using their defaults when unset.
        ''' </summary>
        Private emisorRfcField As String
        
        Private emisorRazonSocialField As String
        
        Private receptorRfcField As String
        
        Private receptorRazonSocialField As String
        
        Private serieField As String
        
        ''' <summary>
        ''' Sent as 0 when not assigned, since Integer cannot be Nothing.
        ''' </summary>
        Private folioField As Integer
        
        Private tipoComprobanteField As String
        
        ''' <summary>
        ''' Serialized as an XML dateTime. An unassigned value goes out as DateTime.MinValue.
        ''' </summary>
        Private fechaTimbradoField As Date
        
        Private uUIDField As String
        
        ''' <summary>
        ''' The three amounts are stored exactly as assigned. Nothing in this class derives Total
        ''' from Subtotal and Iva or checks that they agree.
        ''' </summary>
        Private subtotalField As Decimal
        
        Private ivaField As Decimal
        
        Private totalField As Decimal
        
        ''' <summary>
        ''' Holds a whole XML document as a plain string. The serializer escapes its markup as
        ''' element text, so it reaches the service as text rather than as nested elements.
        ''' </summary>
        Private cFDXMLField As String
        
        ''' <summary>
        ''' Both identifiers default to 0 when not assigned and are always sent.
        ''' </summary>
        Private idLicenciaField As Long
        
        Private idProyectoField As Long
        
        ''' <summary>
        ''' Like the other strings, it is left out of the request while it is Nothing.
        ''' </summary>
        Private receptorEmailField As String
        
        Private pACField As String
        
        '''<comentarios/>
        Public Property EmisorRfc() As String
            Get
                Return Me.emisorRfcField
            End Get
            Set
                Me.emisorRfcField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property EmisorRazonSocial() As String
            Get
                Return Me.emisorRazonSocialField
            End Get
            Set
                Me.emisorRazonSocialField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property ReceptorRfc() As String
            Get
                Return Me.receptorRfcField
            End Get
            Set
                Me.receptorRfcField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property ReceptorRazonSocial() As String
            Get
                Return Me.receptorRazonSocialField
            End Get
            Set
                Me.receptorRazonSocialField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property Folio() As Integer
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property TipoComprobante() As String
            Get
                Return Me.tipoComprobanteField
            End Get
            Set
                Me.tipoComprobanteField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property FechaTimbrado() As Date
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                Me.fechaTimbradoField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property UUID() As String
            Get
                Return Me.uUIDField
            End Get
            Set
                Me.uUIDField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property Subtotal() As Decimal
            Get
                Return Me.subtotalField
            End Get
            Set
                Me.subtotalField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property Iva() As Decimal
            Get
                Return Me.ivaField
            End Get
            Set
                Me.ivaField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property CFDXML() As String
            Get
                Return Me.cFDXMLField
            End Get
            Set
                Me.cFDXMLField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property IdLicencia() As Long
            Get
                Return Me.idLicenciaField
            End Get
            Set
                Me.idLicenciaField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property IdProyecto() As Long
            Get
                Return Me.idProyectoField
            End Get
            Set
                Me.idProyectoField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property ReceptorEmail() As String
            Get
                Return Me.receptorEmailField
            End Get
            Set
                Me.receptorEmailField = value
            End Set
        End Property
        
        '''<comentarios/>
        Public Property PAC() As String
            Get
                Return Me.pACField
            End Get
            Set
                Me.pACField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response values from the base completion args. It may be empty when the call
        ''' failed or was cancelled.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, here the proxy's completion callback, creates
        ''' these objects.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws, wrapping Error, if the call failed, or throws if it was cancelled.
                ' Either way, a failed call never reaches the array read below.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the HelloWorld return value, read as a string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegisterCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled from the RegisterCFDI response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Checks the error and cancelled state before the Boolean is read.
                Me.RaiseExceptionIfNecessary
                ' A Boolean cast, matching the blocking RegisterCFDI return type.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PuedeTimbrarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled from the PuedeTimbrar response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' The same guard applies, so handlers should check Error or Cancelled first or
                ' catch the exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled from the CancelaCFDI response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws instead of returning False when the call failed or was cancelled, so
                ' False always means the service's own answer.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPACByCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled from the GetPACByCFDI response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Runs the error and cancellation guard before the string reply is returned.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
