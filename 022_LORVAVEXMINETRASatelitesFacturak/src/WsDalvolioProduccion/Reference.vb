' SOAP client for a document-receipt service whose single operation, RecibeCFD, sends a CFD XML
' string and returns the service's string reply. It can call synchronously through Invoke, or
' asynchronously with a completion event. The client remembers whether UseDefaultCredentials was
' chosen by a caller. When the endpoint moves from a localhost URL to a remote one, it drops
' credentials it turned on automatically. Async calls share one cached callback that wraps the raw
' results in RecibeCFDCompletedEventArgs, which holds back any call error until Result is read.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsDalvolioProduccion
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wseDocReciboSoap", [Namespace]:="http://www.sci-grupo.com.mx/")>  _
    Partial Public Class wseDocRecibo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and reused by later ones, so no new delegate is
        ''' allocated per call.
        ''' </summary>
        Private RecibeCFDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were enabled automatically for a local URL; while
        ''' False, the Url setter may switch them off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings. Assigning through Me.Url runs the
            ' shadowing setter, not the base property directly.
            Me.Url = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings.Default.eFacturasCore_WsDalvolioProduccion_wseDocRecibo
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowing setter, which marks the choice
                ' explicit. The next line must come after it to mark the choice automatic again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote URL the flag is set here, so later Url changes never alter the
                ' credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Switches off default credentials only when the current URL is local, credentials
                ' were enabled automatically, and the new URL is not local. Example: going from
                ' localhost port 8080 to a remote host turns them off; going from localhost to
                ' localhost leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the check, because the check must see the old URL still held in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows hides the base property only for references typed as this class. Setting it
        ''' through a SoapHttpClientProtocol-typed reference skips the flag update.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even one to the current value, marks the setting explicit, so
                ' later Url changes leave it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event RecibeCFDCompleted As RecibeCFDCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.sci-grupo.com.mx/RecibeCFD", RequestNamespace:="http://www.sci-grupo.com.mx/", ResponseNamespace:="http://www.sci-grupo.com.mx/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecibeCFD(ByVal XMLCFD As String) As String
            ' Invoke serializes the argument into the SOAP request and returns the response values
            ' in order; the single return value is at index 0.
            Dim results() As Object = Me.Invoke("RecibeCFD", New Object() {XMLCFD})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String)
            ' Passes Nothing as userState, so completion events from several calls made through
            ' this overload can't be told apart.
            Me.RecibeCFDAsync(XMLCFD, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String, ByVal userState As Object)
            ' Lazily binds the completion method once; every later async call reuses the same
            ' delegate.
            If (Me.RecibeCFDOperationCompleted Is Nothing) Then
                Me.RecibeCFDOperationCompleted = AddressOf Me.OnRecibeCFDOperationCompleted
            End If
            ' Returns at once. The cached callback runs when the response arrives, posted through
            ' the asynchronous operation that InvokeAsync creates.
            Me.InvokeAsync("RecibeCFD", New Object() {XMLCFD}, Me.RecibeCFDOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecibeCFDOperationCompleted(ByVal arg As Object)
            ' RecibeCFDCompletedEvent is the hidden backing field VB generates for the event.
            ' Testing it avoids building arguments when no handler is attached.
            If (Not (Me.RecibeCFDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failure or cancellation is not thrown here. It travels inside the arguments
                ' and surfaces when a handler reads Result.
                RaiseEvent RecibeCFDCompleted(Me, New RecibeCFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Delegates to the base, which cancels the pending async call started with the same
            ' userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only when the host is localhost, compared without regard to case, and the port is
        ''' 1024 or higher. Example: localhost on port 8080 gives True; localhost with no port takes
        ''' the http default 80 and gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Guards the Uri constructor, which throws for Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException, so the
            ' setting must hold an absolute URL.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RecibeCFDCompletedEventHandler(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RecibeCFDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response values from the invoke; index 0 holds the string reply.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' If the call failed, rethrows its error wrapped in TargetInvocationException; if
                ' it was cancelled, throws InvalidOperationException. Either way this happens
                ' before results is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
