' Defines an ASMX SOAP client, wseDocRecibo, for a service with a single RecibeCFD operation that
' takes an XML string and returns a string. RecibeCFD can be called synchronously or
' asynchronously. The async path routes completion through a cached callback that raises
' RecibeCFDCompleted with a RecibeCFDCompletedEventArgs. The URL comes from application settings.
' The shadowed Url and UseDefaultCredentials properties share a flag, so that default credentials
' switched on for a localhost address are switched off again when the URL moves away from
' localhost, unless the caller set them.
Option Strict On
Option Explicit On


Namespace WsDalvolioProduccion
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wseDocReciboSoap", [Namespace]:="http://www.sci-grupo.com.mx/")>  _
    Partial Public Class wseDocRecibo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and then reused by every later call.
        ''' </summary>
        Private RecibeCFDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were turned on automatically for a localhost URL.
        ''' Any explicit set through the property makes it true and stops the Url setter from
        ''' touching credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed setter. The base Url has not been set to a
            ' local address yet, so the credential check in that setter does not fire.
            Me.Url = My.MySettings.Default.WelvoNia_WsDalvolioProduccion_wseDocRecibo
            ' A host of localhost on port 8080 counts as local, so default credentials are turned
            ' on.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the property set above, because that setter marks the flag
                ' true.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Turns default credentials off only when moving from a local URL to a non-local
                ' one while the automatic setting is still in force. For example, going from
                ' localhost:8080 to any other host clears them, but going from localhost:8080 to
                ' localhost:9000 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays false.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event RecibeCFDCompleted As RecibeCFDCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.sci-grupo.com.mx/RecibeCFD", RequestNamespace:="http://www.sci-grupo.com.mx/", ResponseNamespace:="http://www.sci-grupo.com.mx/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecibeCFD(ByVal XMLCFD As String) As String
            ' Invoke builds the SOAP request from the method's attribute and throws on a SOAP
            ' fault. Element 0 holds the method's return value.
            Dim results() As Object = Me.Invoke("RecibeCFD", New Object() {XMLCFD})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String)
            Me.RecibeCFDAsync(XMLCFD, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState tags this call so CancelAsync and the completion event can tell overlapping
        ''' calls apart.
        ''' </summary>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String, ByVal userState As Object)
            If (Me.RecibeCFDOperationCompleted Is Nothing) Then
                Me.RecibeCFDOperationCompleted = AddressOf Me.OnRecibeCFDOperationCompleted
            End If
            Me.InvokeAsync("RecibeCFD", New Object() {XMLCFD}, Me.RecibeCFDOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecibeCFDOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completed call's result and any error are dropped
            ' silently.
            If (Not (Me.RecibeCFDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecibeCFDCompleted(Me, New RecibeCFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Counts as local only when the host is localhost, in any letter case, and the port is
        ''' 1024 or higher. A plain localhost address with no port uses 80 for http, so it is not
        ''' local.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, and that exception
            ' escapes from the constructor or from the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RecibeCFDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the completion callback above, can create
        ''' it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, so Result is read only after a
                ' successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
