' Calls a SOAP web service over HTTP for a greeting, product lists, installation details and
' version history, and defines the XML-serialized types those calls send and receive. Service
' wraps SoapHttpClientProtocol. Each operation has a blocking method that returns element 0 of the
' Invoke result array. It also has a pair of Async overloads that start InvokeAsync and route
' completion through a lazily created SendOrPostCallback into a public event carrying a typed
' CompletedEventArgs. Every operation attaches the AuthSoapHd object held in AuthSoapHdValue as a
' SOAP header, so callers set that property before calling. The shadowed Url and
' UseDefaultCredentials properties share one flag that decides whether leaving a localhost
' endpoint turns default credentials back off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ProductsService
    
    ''' <summary>
    ''' Client proxy for the service. One instance keeps its Url, credentials setting, header object
    ''' and pending asynchronous calls. The blocking methods wait for the HTTP response on the
    ''' calling thread, so a WinForms caller that wants the UI to stay responsive should use the
    ''' Async overloads and their events instead.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the authentication header sent with every operation. The setter stores
        ''' the reference it is given, so changes made to that same AuthSoapHd object after
        ''' assignment appear in later calls.
        ''' </summary>
        Private authSoapHdValueField As AuthSoapHd
        
        ''' <summary>
        ''' Each completion callback below is created on the first asynchronous call of its
        ''' operation and reused afterwards, so repeated calls allocate no new delegate.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProductosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLastProductsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetInstalacionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHistorialVersionesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor found a localhost URL and switched default credentials
        ''' on itself, and nobody has assigned UseDefaultCredentials since. The Url setter reads it
        ''' to decide whether it may undo that automatic choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Takes the endpoint from application settings, then applies the localhost credentials
        ''' rule before any call can be made.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter below, so its credential check
            ' runs before the flag is decided in the next statement.
            Me.Url = My.MySettings.Default.CHK_NETWinForms_v5_1_ProductsService_Service
            ' A localhost URL on port 1024 or higher switches default credentials on and leaves
            ' the flag False, so that moving to a remote URL later can switch them off again. Any
            ' other URL sets the flag True, which means the Url setter never touches credentials
            ' afterwards.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The property name must match the string in every SoapHeaderAttribute on the operations
        ''' below; renaming it without updating those strings breaks header binding.
        ''' </summary>
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                Return Me.authSoapHdValueField
            End Get
            Set
                Me.authSoapHdValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property to add the credentials rule. Code holding this object as
        ''' SoapHttpClientProtocol calls the base property directly and skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Worked case: the constructor gets a localhost URL on port 8080, so default
                ' credentials are on and the flag is False. Setting Url to a remote host then
                ' passes all three tests and switches credentials off. Setting another localhost
                ' URL fails the third test and leaves them on. After any explicit
                ' UseDefaultCredentials assignment, the second test fails and nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property marks the choice as explicit, so later Url changes
        ''' never override it.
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
        ''' Raised from the completion callbacks below. A completion with no subscriber is dropped
        ''' silently, including its error, so handlers must be attached before the Async call
        ''' finishes.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event GetProductosCompleted As GetProductosCompletedEventHandler
        
        Public Event GetLastProductsCompleted As GetLastProductsCompletedEventHandler
        
        Public Event GetInstalacionCompleted As GetInstalacionCompletedEventHandler
        
        Public Event GetHistorialVersionesCompleted As GetHistorialVersionesCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped style: the request element is named after the operation, and
        ''' the header attribute ties the call to the AuthSoapHdValue property by name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' No parameters, so an empty argument array is sent. Invoke returns the response
            ' values in order, and element 0 is the return value. SOAP faults and transport
            ' failures surface as exceptions from this call.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so the completion cannot be told apart from other
        ''' pending calls by that value, and CancelAsync cannot target it by state.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back unchanged in the event arguments and is the key CancelAsync uses to
        ''' find this pending call.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Lazily creates the shared completion delegate described at the field declarations.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync calls this through the SendOrPostCallback. The base protocol posts it to the
        ''' synchronization context captured when the call started, so in a WinForms app started
        ''' from the UI thread the event is raised on that thread. The event backing field is tested
        ''' first, so without subscribers nothing is allocated or raised.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array is handed over without being read; an error or cancellation is
                ' only thrown when the handler reads Result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the product array; the XmlArrayItem setting means items in the response are
        ''' never serialized as nil elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProductos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProductos(ByVal licencia As String, ByVal proyecto As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> CLS_ProductoInfo()
            ' The argument array order must match the parameter order of this method, because the
            ' serializer maps values to request elements by position against the reflected
            ' signature.
            Dim results() As Object = Me.Invoke("GetProductos", New Object() {licencia, proyecto})
            Return CType(results(0),CLS_ProductoInfo())
        End Function
        
        ''' <summary>
        ''' Convenience overload with no user state; see HelloWorldAsync for the consequences.
        ''' </summary>
        Public Overloads Sub GetProductosAsync(ByVal licencia As String, ByVal proyecto As Integer)
            Me.GetProductosAsync(licencia, proyecto, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as HelloWorldAsync: the delegate is created once, then the two parameters
        ''' are sent in declaration order.
        ''' </summary>
        Public Overloads Sub GetProductosAsync(ByVal licencia As String, ByVal proyecto As Integer, ByVal userState As Object)
            If (Me.GetProductosOperationCompleted Is Nothing) Then
                Me.GetProductosOperationCompleted = AddressOf Me.OnGetProductosOperationCompleted
            End If
            Me.InvokeAsync("GetProductos", New Object() {licencia, proyecto}, Me.GetProductosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Casts the callback argument to InvokeCompletedEventArgs and wraps it in the typed
        ''' arguments whose Result yields the product array.
        ''' </summary>
        Private Sub OnGetProductosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProductosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProductosCompleted(Me, New GetProductosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same signature and return shape as GetProductos; only the operation name and SOAP action
        ''' differ, so the server decides which products come back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastProducts", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastProducts(ByVal licencia As String, ByVal proyecto As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> CLS_ProductoInfo()
            ' Element 0 holds the deserialized array. A cast failure here would mean the response
            ' did not match the declared return type.
            Dim results() As Object = Me.Invoke("GetLastProducts", New Object() {licencia, proyecto})
            Return CType(results(0),CLS_ProductoInfo())
        End Function
        
        Public Overloads Sub GetLastProductsAsync(ByVal licencia As String, ByVal proyecto As Integer)
            Me.GetLastProductsAsync(licencia, proyecto, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses its own callback field, so a pending GetLastProducts completion is never routed to
        ''' the GetProductos event.
        ''' </summary>
        Public Overloads Sub GetLastProductsAsync(ByVal licencia As String, ByVal proyecto As Integer, ByVal userState As Object)
            If (Me.GetLastProductsOperationCompleted Is Nothing) Then
                Me.GetLastProductsOperationCompleted = AddressOf Me.OnGetLastProductsOperationCompleted
            End If
            Me.InvokeAsync("GetLastProducts", New Object() {licencia, proyecto}, Me.GetLastProductsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetLastProductsCompleted only when there are subscribers.
        ''' </summary>
        Private Sub OnGetLastProductsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLastProductsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastProductsCompleted(Me, New GetLastProductsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a product and version string and returns one installation record with its file
        ''' list and rule list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstalacion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInstalacion(ByVal Producto As String, ByVal Version As String) As CLS_InstalacionInfo
            ' Producto goes first and Version second, matching the method signature that the
            ' serializer reflects.
            Dim results() As Object = Me.Invoke("GetInstalacion", New Object() {Producto, Version})
            Return CType(results(0),CLS_InstalacionInfo)
        End Function
        
        Public Overloads Sub GetInstalacionAsync(ByVal Producto As String, ByVal Version As String)
            Me.GetInstalacionAsync(Producto, Version, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call without blocking. The result arrives through GetInstalacionCompleted,
        ''' and userState lets the handler match it to this request.
        ''' </summary>
        Public Overloads Sub GetInstalacionAsync(ByVal Producto As String, ByVal Version As String, ByVal userState As Object)
            If (Me.GetInstalacionOperationCompleted Is Nothing) Then
                Me.GetInstalacionOperationCompleted = AddressOf Me.OnGetInstalacionOperationCompleted
            End If
            Me.InvokeAsync("GetInstalacion", New Object() {Producto, Version}, Me.GetInstalacionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the completion data so that Result returns a single CLS_InstalacionInfo rather
        ''' than an array.
        ''' </summary>
        Private Sub OnGetInstalacionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetInstalacionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetInstalacionCompleted(Me, New GetInstalacionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a product plus two version strings and returns an array of version bulletin
        ''' entries.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistorialVersiones", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHistorialVersiones(ByVal Producto As String, ByVal OldVersion As String, ByVal NewVersion As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> CLS_VersionBoletinInfo()
            ' Sends the three strings in the order Producto, OldVersion, NewVersion. Swapping the
            ' two versions changes which range the server receives.
            Dim results() As Object = Me.Invoke("GetHistorialVersiones", New Object() {Producto, OldVersion, NewVersion})
            Return CType(results(0),CLS_VersionBoletinInfo())
        End Function
        
        Public Overloads Sub GetHistorialVersionesAsync(ByVal Producto As String, ByVal OldVersion As String, ByVal NewVersion As String)
            Me.GetHistorialVersionesAsync(Producto, OldVersion, NewVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy-callback pattern as the other Async methods, with three positional arguments.
        ''' </summary>
        Public Overloads Sub GetHistorialVersionesAsync(ByVal Producto As String, ByVal OldVersion As String, ByVal NewVersion As String, ByVal userState As Object)
            If (Me.GetHistorialVersionesOperationCompleted Is Nothing) Then
                Me.GetHistorialVersionesOperationCompleted = AddressOf Me.OnGetHistorialVersionesOperationCompleted
            End If
            Me.InvokeAsync("GetHistorialVersiones", New Object() {Producto, OldVersion, NewVersion}, Me.GetHistorialVersionesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetHistorialVersionesCompleted, whose Result yields the bulletin array.
        ''' </summary>
        Private Sub OnGetHistorialVersionesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHistorialVersionesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHistorialVersionesCompleted(Me, New GetHistorialVersionesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call started with the same userState. Its completion
        ''' event still fires, with Cancelled set to True, and reading Result then throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides the localhost rule used by the constructor and the Url setter. Worked cases: a
        ''' URL with host localhost and port 8080 returns True. The same host with no port resolves
        ''' to port 80 and returns False. Any other host returns False whatever the port. The host
        ''' comparison ignores case.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string, so such a
            ' value fails in the constructor or in the Url setter before it is stored.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' SOAP header carrying the user name and password sent with every Service operation.
    ''' XmlSerializer writes it as a header element with UserName and Password child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private userNameField As String
        
        Private passwordField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAnyAttribute collects any attributes on the header element that have no matching
        ''' property, and writes them back when the header is serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One entry of the version history array returned by GetHistorialVersiones. All four values
    ''' are filled by XmlSerializer from response elements of the same names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_VersionBoletinInfo
        
        Private versionField As String
        
        ''' <summary>
        ''' Date is a value type, so if the response omits this element it keeps the default Date
        ''' value instead of Nothing.
        ''' </summary>
        Private fechaField As Date
        
        Private boletinField As String
        
        Private uRLBoletinField As String
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set
                Me.fechaField = value
            End Set
        End Property
        
        Public Property Boletin() As String
            Get
                Return Me.boletinField
            End Get
            Set
                Me.boletinField = value
            End Set
        End Property
        
        Public Property URLBoletin() As String
            Get
                Return Me.uRLBoletinField
            End Get
            Set
                Me.uRLBoletinField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One rule entry inside an installation record. Its operator, value, integer action and
    ''' parameter string are carried as received; nothing in this class interprets them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ReglaInfo
        
        Private operadorField As String
        
        Private valorField As String
        
        ''' <summary>
        ''' Integer element in the response. A missing element leaves 0, which cannot be told apart
        ''' from a real 0.
        ''' </summary>
        Private accionField As Integer
        
        Private parametrosField As String
        
        Public Property Operador() As String
            Get
                Return Me.operadorField
            End Get
            Set
                Me.operadorField = value
            End Set
        End Property
        
        Public Property Valor() As String
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
        
        Public Property Accion() As Integer
            Get
                Return Me.accionField
            End Get
            Set
                Me.accionField = value
            End Set
        End Property
        
        Public Property Parametros() As String
            Get
                Return Me.parametrosField
            End Get
            Set
                Me.parametrosField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One file entry in an installation record, holding a name and a version string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ArchivoInfo
        
        Private nombreField As String
        
        Private versionField As String
        
        Public Property Nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property

        ''' <summary>
        ''' Auto-implemented public read/write property. XmlSerializer treats it like the other
        ''' properties, as an element named Replace that defaults to False when absent.
        ''' </summary>
        Public Property Replace As Boolean
    End Class
    
    ''' <summary>
    ''' Installation record returned by GetInstalacion. Besides the product, version, date and
    ''' links, it holds the file list and the rule list as nested arrays.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_InstalacionInfo
        
        Private productoField As String
        
        Private versionField As String
        
        Private fechaField As Date
        
        Private uRLDescargaField As String
        
        Private boletinField As String
        
        Private uRLBoletinField As String
        
        ''' <summary>
        ''' Array fields stay Nothing when the response has no corresponding element, so callers
        ''' should check them before looping.
        ''' </summary>
        Private archivosField() As CLS_ArchivoInfo
        
        Private reglasField() As CLS_ReglaInfo
        
        Public Property Producto() As String
            Get
                Return Me.productoField
            End Get
            Set
                Me.productoField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set
                Me.fechaField = value
            End Set
        End Property
        
        Public Property URLDescarga() As String
            Get
                Return Me.uRLDescargaField
            End Get
            Set
                Me.uRLDescargaField = value
            End Set
        End Property
        
        Public Property Boletin() As String
            Get
                Return Me.boletinField
            End Get
            Set
                Me.boletinField = value
            End Set
        End Property
        
        Public Property URLBoletin() As String
            Get
                Return Me.uRLBoletinField
            End Get
            Set
                Me.uRLBoletinField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as a wrapper element containing one item element per file; IsNullable False
        ''' means no item is written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property Archivos() As CLS_ArchivoInfo()
            Get
                Return Me.archivosField
            End Get
            Set
                Me.archivosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same wrapper and item layout as Archivos, for the rule entries.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property Reglas() As CLS_ReglaInfo()
            Get
                Return Me.reglasField
            End Get
            Set
                Me.reglasField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One product entry in the arrays returned by GetProductos and GetLastProducts. Boolean fields
    ''' default to False when their elements are missing from the response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProductoInfo
        
        Private nombreField As String
        
        Private versionField As String
        
        Private descripcionField As String
        
        Private uRLField As String
        
        Private automaticoField As Boolean
        
        Private aplicarReglasField As Boolean
        
        Private eXEField As String
        
        ''' <summary>
        ''' Kept as received text; nothing in this class decodes it.
        ''' </summary>
        Private imageBase64Field As String
        
        Private bloqueadaField As Boolean
        
        Public Property Nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property
        
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
        
        Public Property Automatico() As Boolean
            Get
                Return Me.automaticoField
            End Get
            Set
                Me.automaticoField = value
            End Set
        End Property
        
        Public Property AplicarReglas() As Boolean
            Get
                Return Me.aplicarReglasField
            End Get
            Set
                Me.aplicarReglasField = value
            End Set
        End Property
        
        Public Property EXE() As String
            Get
                Return Me.eXEField
            End Get
            Set
                Me.eXEField = value
            End Set
        End Property
        
        Public Property ImageBase64() As String
            Get
                Return Me.imageBase64Field
            End Get
            Set
                Me.imageBase64Field = value
            End Set
        End Property
        
        Public Property Bloqueada() As Boolean
            Get
                Return Me.bloqueadaField
            End Get
            Set
                Me.bloqueadaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion arguments for HelloWorldAsync. They keep the raw Invoke results and expose
    ''' element 0 as a String only after checking for an error or cancellation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so only code in this assembly creates these arguments, as the
        ''' Service completion callbacks do.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException when the call was
                ' cancelled, and TargetInvocationException wrapping Error when it failed. Results
                ' is only indexed after both checks pass.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetProductosAsync; Result casts element 0 to the product array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the Invoke results; base-class state holds the error, cancellation flag and user
        ''' state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProductoInfo()
            Get
                ' Throws for a cancelled or failed call before touching the results.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_ProductoInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetLastProductsAsync, laid out the same way as those for
    ''' GetProductos.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLastProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProductoInfo()
            Get
                ' Same error and cancellation check as the other Result getters.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_ProductoInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetInstalacionAsync; Result yields a single installation record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetInstalacionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_InstalacionInfo
            Get
                ' Throws first when the call failed or was cancelled, so the cast below only runs
                ' on a successful response.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_InstalacionInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetHistorialVersionesAsync; Result yields the version bulletin
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetHistorialVersionesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_VersionBoletinInfo()
            Get
                ' Checks for an error or cancellation, then returns element 0 cast to the bulletin
                ' array.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_VersionBoletinInfo())
            End Get
        End Property
    End Class
    
End Namespace
