' SOAP client for the same document-receipt operation as the class in WsDalvolioProduccion, with
' the same credential and async logic, but its endpoint comes from a separate test setting.
' RecibeCFD posts a CFD XML string and returns the service's string answer, directly or via the
' RecibeCFDCompleted event. The flag useDefaultCredentialsSetExplicitly ties the constructor, the
' Url setter and the UseDefaultCredentials setter together. It decides whether moving away from a
' localhost endpoint drops automatically enabled credentials. Since both classes share a name,
' code using both must qualify them by namespace.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsDalvolioTest
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wseDocReciboSoap", [Namespace]:="http://www.sci-grupo.com.mx/")>  _
    Partial Public Class wseDocRecibo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Bound to OnRecibeCFDOperationCompleted on first use and kept, so every async call shares
        ''' one delegate.
        ''' </summary>
        Private RecibeCFDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While False, default credentials count as automatically enabled, and a move to a
        ''' non-local URL may turn them off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Reads the test endpoint setting and assigns it through the shadowing Url property.
            Me.Url = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings.Default.eFacturasCore_WsDalvolioTest_wseDocRecibo
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowing setter sets the flag to True as a side effect; the reset below
                ' must follow it, or the automatic choice would look explicit.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL locks the credential choice, so the Url setter leaves
                ' it unchanged from now on.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold to clear credentials: old URL local, choice
                ' automatic, new URL not local. A move between two localhost ports of 1024 or
                ' higher keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the comparison, which needs the previous value from
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Hidden only for references of this class type; a base-typed reference writes the base
        ''' property without touching the flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any caller assignment counts as explicit, including setting the value it already
                ' had.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event RecibeCFDCompleted As RecibeCFDCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.sci-grupo.com.mx/RecibeCFD", RequestNamespace:="http://www.sci-grupo.com.mx/", ResponseNamespace:="http://www.sci-grupo.com.mx/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecibeCFD(ByVal XMLCFD As String) As String
            ' Element 0 of the invoke results is the operation's string return value.
            Dim results() As Object = Me.Invoke("RecibeCFD", New Object() {XMLCFD})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String)
            ' Forwards with userState Nothing, leaving handlers no way to match the event to a
            ' particular call.
            Me.RecibeCFDAsync(XMLCFD, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String, ByVal userState As Object)
            ' Creates the callback only when absent, so concurrent async calls share it.
            If (Me.RecibeCFDOperationCompleted Is Nothing) Then
                Me.RecibeCFDOperationCompleted = AddressOf Me.OnRecibeCFDOperationCompleted
            End If
            ' Non-blocking; completion is delivered later through the cached callback.
            Me.InvokeAsync("RecibeCFD", New Object() {XMLCFD}, Me.RecibeCFDOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecibeCFDOperationCompleted(ByVal arg As Object)
            ' Reads the compiler-generated event backing field; with no subscriber nothing is
            ' created or raised.
            If (Not (Me.RecibeCFDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error and cancellation state from the invoke pass into the arguments
                ' unchanged, and are thrown only when Result is read.
                RaiseEvent RecibeCFDCompleted(Me, New RecibeCFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base cancellation for the call tied to this userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Local means host localhost, in any letter case, on a port of 1024 or more; port 80 or
        ''' 443 on localhost returns False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Stops Nothing from reaching the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws UriFormatException for a relative or malformed URL.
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
        ''' Response values captured at completion; Result reads the first one.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed call, with the error wrapped in TargetInvocationException,
                ' or for a cancelled one, with InvalidOperationException, before the cast below.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
