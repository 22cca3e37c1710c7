' Wraps a remote SOAP web service in a client class so the WinForms program can call its
' operations either as blocking functions or as event-based asynchronous calls. Each operation
' follows one path: a synchronous function packs its arguments into an object array and hands it
' to the base Invoke, which serializes the request and returns the deserialized results. An Async
' pair hands the same array to InvokeAsync together with a cached callback that later raises the
' matching Completed event. The endpoint URL is read from application settings at construction. A
' private flag shared by the constructor and the shadowed Url and UseDefaultCredentials properties
' decides whether leaving a localhost endpoint on a high port turns default credentials back off,
' and CancelAsync stops a pending call by the userState token given to its Async method.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService
    
    ''' <summary>
    ''' The attributes tie this class to the service binding named ServiceSoap, make the debugger
    ''' step over its members, and open the file in the code view rather than a designer. Inheriting
    ''' SoapHttpClientProtocol supplies Invoke, InvokeAsync, CancelAsync, Url and credential
    ''' handling, and every member below relies on these.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' There is one completion callback field per operation. Each field stays Nothing until the
        ''' first Async call of that operation, which stores a delegate to the matching private
        ''' On...OperationCompleted method. Later Async calls on this instance reuse that delegate
        ''' instead of allocating a new one.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSerialTableOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateVerificationDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetClientTableForLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectTableForSerialOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectAllInfoTableOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectDatabaseUsesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExisteCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TieneFoliosActivosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PuedeTibrarCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecuperaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObtenCategoriasDeBibliotecasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObtenLicenciasBibliotecasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObtenProyectosBibliotecasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials counts as the caller's own choice. While it is
        ''' False, the Url setter may switch default credentials off when the endpoint moves from a
        ''' local high-port host to another host. Once it is True, the Url setter leaves credentials
        ''' as they are.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The constructor takes the endpoint from the application settings, so changing the
        ''' service address needs no code change. It then decides whether the process's default
        ''' credentials are sent automatically.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter below rather than straight to
            ' the base property, so the settings value passes through the same credential rule as
            ' any later change.
            Me.Url = My.MySettings.Default.CHK_NETWinForms_LicenseService_Service
            ' Only an endpoint that IsLocalFileSystemWebService accepts, meaning host localhost
            ' with a port of 1024 or more, gets default credentials turned on here without the
            ' caller asking.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting the public property runs its shadowed setter, which sets the flag to
                ' True. The next line must follow it to put the flag back to False. Swapping the
                ' two lines would leave the flag True and stop the Url setter from ever
                ' withdrawing these implicit credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, UseDefaultCredentials keeps whatever value the base
                ' class starts with. The flag is marked True so the Url setter will not change
                ' credentials later either.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can undo credentials the constructor
        ''' turned on only because the first endpoint was local.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Worked example: built with a localhost URL on port 8080, the flag is False.
                ' Setting Url to a host other than localhost then passes all three tests and
                ' default credentials are cleared, while moving to localhost on port 9000 keeps
                ' them. If a caller has assigned UseDefaultCredentials, the flag is True and this
                ' branch is skipped.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly rather than Me.UseDefaultCredentials.
                    ' Going through the shadowed property would mark the choice as explicit and
                    ' disable this automatic reset for good.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the tests above, because they need the
                ' previous endpoint value in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment, True or False, marks the credential
        ''' choice as the caller's own. The only exception is the constructor's local branch, which
        ''' resets the flag right after.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on, the Url setter no longer overrides the value the caller chose.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' The Completed events are raised only for Async calls; the synchronous functions return
        ''' their value directly and raise nothing. Each event's args object is built from the base
        ''' class's InvokeCompletedEventArgs and carries the results array, any error, the cancelled
        ''' flag and the userState passed to the Async call.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event GetSerialTableCompleted As GetSerialTableCompletedEventHandler
        
        Public Event UpdateVerificationDataCompleted As UpdateVerificationDataCompletedEventHandler
        
        Public Event GetClientTableForLicenseCompleted As GetClientTableForLicenseCompletedEventHandler
        
        Public Event GetProjectTableForSerialCompleted As GetProjectTableForSerialCompletedEventHandler
        
        Public Event GetProjectAllInfoTableCompleted As GetProjectAllInfoTableCompletedEventHandler
        
        Public Event GetProjectDatabaseUsesCompleted As GetProjectDatabaseUsesCompletedEventHandler
        
        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler
        
        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler
        
        Public Event RegisterCFDICompleted As RegisterCFDICompletedEventHandler
        
        Public Event ExisteCFDICompleted As ExisteCFDICompletedEventHandler
        
        Public Event TieneFoliosActivosCompleted As TieneFoliosActivosCompletedEventHandler
        
        Public Event PuedeTibrarCFDICompleted As PuedeTibrarCFDICompletedEventHandler
        
        Public Event RecuperaCFDICompleted As RecuperaCFDICompletedEventHandler
        
        Public Event ObtenCategoriasDeBibliotecasCompleted As ObtenCategoriasDeBibliotecasCompletedEventHandler
        
        Public Event ObtenLicenciasBibliotecasCompleted As ObtenLicenciasBibliotecasCompletedEventHandler
        
        Public Event ObtenProyectosBibliotecasCompleted As ObtenProyectosBibliotecasCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action, request and response namespaces, literal use and wrapped parameter
        ''' style fix the XML on the wire. Arguments are placed inside one element named after the
        ''' operation, and each VB parameter name becomes a child element name. Renaming the method
        ''' or a parameter therefore changes the request the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty array, upper bound -1 and zero elements, because this
            ' operation takes no arguments. Invoke blocks until the response arrives or throws on
            ' failure. The string must equal this method's name, because the base class finds the
            ' serialization settings attached to the method by that name.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Index 0 of the results array holds the return value, which CType converts to String.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. Completions of calls made this
        ''' way all carry Nothing in UserState, so handlers cannot tell them apart by that value.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The callback delegate is created on the first asynchronous HelloWorld call only and
            ' cached in the field for reuse.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns at once. When the exchange finishes, the base class calls the
            ' cached callback with an InvokeCompletedEventArgs, posted through the synchronization
            ' context captured at this call. Started from the WinForms UI thread, the Completed
            ' handlers therefore run on that thread.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing delegate field VB creates for the
            ' HelloWorldCompleted event. When no handler is attached it is Nothing, and the args
            ' object is never built.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The cast holds because the base class passes an InvokeCompletedEventArgs to
                ' every callback given to InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged, so a
                ' failed or cancelled call still raises the event, and handlers must check Error
                ' and Cancelled before reading a result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding settings as the other operations. The single argument travels as an element
        ''' named SerialKey.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSerialTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSerialTable(ByVal SerialKey As String) As System.Data.DataTable
            ' The base class pairs array elements with the method's parameters by position. Each
            ' argument array below must list its values in signature order.
            Dim results() As Object = Me.Invoke("GetSerialTable", New Object() {SerialKey})
            ' The response body is deserialized into a DataTable and returned by the cast. A SOAP
            ' fault from the server surfaces as an exception thrown out of Invoke, not as a
            ' returned value.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so this call cannot be singled out later by a token.
        ''' </summary>
        Public Overloads Sub GetSerialTableAsync(ByVal SerialKey As String)
            Me.GetSerialTableAsync(SerialKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is any caller object. It comes back unchanged in the Completed event and is
        ''' the key CancelAsync uses to find this pending call.
        ''' </summary>
        Public Overloads Sub GetSerialTableAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetSerialTableOperationCompleted Is Nothing) Then
                Me.GetSerialTableOperationCompleted = AddressOf Me.OnGetSerialTableOperationCompleted
            End If
            ' The asynchronous request uses the same one-element argument array as the synchronous
            ' GetSerialTable.
            Me.InvokeAsync("GetSerialTable", New Object() {SerialKey}, Me.GetSerialTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSerialTableOperationCompleted(ByVal arg As Object)
            ' Skips building args when GetSerialTableCompleted has no subscribers.
            If (Not (Me.GetSerialTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetSerialTableCompletedEventArgs receives the raw results array; the typed table
                ' is taken from it by that class, not here.
                RaiseEvent GetSerialTableCompleted(Me, New GetSerialTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The integer LicenseId is written as an element of that name inside the
        ''' UpdateVerificationData wrapper.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateVerificationData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateVerificationData(ByVal LicenseId As Integer) As Boolean
            ' LicenseId is boxed into the Object array; the serializer writes it according to its
            ' runtime type, Integer.
            Dim results() As Object = Me.Invoke("UpdateVerificationData", New Object() {LicenseId})
            ' The Boolean result sits at index 0. CType unboxes it, and it is returned without any
            ' further checking here.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateVerificationDataAsync(ByVal LicenseId As Integer)
            Me.UpdateVerificationDataAsync(LicenseId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy-callback pattern as the other operations: the delegate is created on the first
        ''' call and reused.
        ''' </summary>
        Public Overloads Sub UpdateVerificationDataAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.UpdateVerificationDataOperationCompleted Is Nothing) Then
                Me.UpdateVerificationDataOperationCompleted = AddressOf Me.OnUpdateVerificationDataOperationCompleted
            End If
            ' Returns before the server answers. The Boolean outcome reaches callers only through
            ' UpdateVerificationDataCompleted.
            Me.InvokeAsync("UpdateVerificationData", New Object() {LicenseId}, Me.UpdateVerificationDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateVerificationDataOperationCompleted(ByVal arg As Object)
            ' Without any subscribed handler, the completion is dropped silently and the result is
            ' lost.
            If (Not (Me.UpdateVerificationDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateVerificationDataCompleted(Me, New UpdateVerificationDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a license number and returns a DataTable. The binding settings match the other
        ''' operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientTableForLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetClientTableForLicense(ByVal LicenseId As Integer) As System.Data.DataTable
            ' A one-element argument array holds the boxed LicenseId.
            Dim results() As Object = Me.Invoke("GetClientTableForLicense", New Object() {LicenseId})
            ' The cast to DataTable depends on the server returning a table for this operation.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetClientTableForLicenseAsync(ByVal LicenseId As Integer)
            Me.GetClientTableForLicenseAsync(LicenseId, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels with the request and comes back in GetClientTableForLicenseCompleted,
        ''' letting one handler match several concurrent calls to their callers.
        ''' </summary>
        Public Overloads Sub GetClientTableForLicenseAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetClientTableForLicenseOperationCompleted Is Nothing) Then
                Me.GetClientTableForLicenseOperationCompleted = AddressOf Me.OnGetClientTableForLicenseOperationCompleted
            End If
            ' Nothing is sent until InvokeAsync runs; the callback field is already set by the
            ' check above.
            Me.InvokeAsync("GetClientTableForLicense", New Object() {LicenseId}, Me.GetClientTableForLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetClientTableForLicenseOperationCompleted(ByVal arg As Object)
            ' Handlers attached after the call starts still receive the event, because the check
            ' reads the field only when the completion arrives.
            If (Not (Me.GetClientTableForLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetClientTableForLicenseCompleted(Me, New GetClientTableForLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The string SerialKey is the only argument, sent as an element of that name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectTableForSerial", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectTableForSerial(ByVal SerialKey As String) As System.Data.DataTable
            ' Uses the same argument shape as GetSerialTable, but a different operation name,
            ' which selects a different SOAP action.
            Dim results() As Object = Me.Invoke("GetProjectTableForSerial", New Object() {SerialKey})
            ' The response is returned as a DataTable.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetProjectTableForSerialAsync(ByVal SerialKey As String)
            Me.GetProjectTableForSerialAsync(SerialKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Registers OnGetProjectTableForSerialOperationCompleted on first use only.
        ''' </summary>
        Public Overloads Sub GetProjectTableForSerialAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetProjectTableForSerialOperationCompleted Is Nothing) Then
                Me.GetProjectTableForSerialOperationCompleted = AddressOf Me.OnGetProjectTableForSerialOperationCompleted
            End If
            ' The completion is posted back through the context captured here.
            Me.InvokeAsync("GetProjectTableForSerial", New Object() {SerialKey}, Me.GetProjectTableForSerialOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectTableForSerialOperationCompleted(ByVal arg As Object)
            ' Builds args only when a handler is subscribed.
            If (Not (Me.GetProjectTableForSerialCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectTableForSerialCompleted(Me, New GetProjectTableForSerialCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up by an integer ProjectId and returns a DataTable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectAllInfoTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectAllInfoTable(ByVal ProjectId As Integer) As System.Data.DataTable
            ' The boxed ProjectId is placed at index 0, matching its single parameter position.
            Dim results() As Object = Me.Invoke("GetProjectAllInfoTable", New Object() {ProjectId})
            ' Index 0 of the results holds the deserialized table.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetProjectAllInfoTableAsync(ByVal ProjectId As Integer)
            Me.GetProjectAllInfoTableAsync(ProjectId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback for GetProjectAllInfoTable calls on this instance.
        ''' </summary>
        Public Overloads Sub GetProjectAllInfoTableAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectAllInfoTableOperationCompleted Is Nothing) Then
                Me.GetProjectAllInfoTableOperationCompleted = AddressOf Me.OnGetProjectAllInfoTableOperationCompleted
            End If
            ' The same ProjectId argument array is sent asynchronously.
            Me.InvokeAsync("GetProjectAllInfoTable", New Object() {ProjectId}, Me.GetProjectAllInfoTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectAllInfoTableOperationCompleted(ByVal arg As Object)
            ' Event args are constructed only for attached handlers.
            If (Not (Me.GetProjectAllInfoTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectAllInfoTableCompleted(Me, New GetProjectAllInfoTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns an Integer rather than a table.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectDatabaseUses", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectDatabaseUses(ByVal ProjectId As Integer) As Integer
            ' A single boxed ProjectId argument is sent.
            Dim results() As Object = Me.Invoke("GetProjectDatabaseUses", New Object() {ProjectId})
            ' CType unboxes the returned number. Under Option Strict Off a mismatched runtime type
            ' would fail here at run time, not at compile time.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetProjectDatabaseUsesAsync(ByVal ProjectId As Integer)
            Me.GetProjectDatabaseUsesAsync(ProjectId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback delegate is stored once and reused.
        ''' </summary>
        Public Overloads Sub GetProjectDatabaseUsesAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectDatabaseUsesOperationCompleted Is Nothing) Then
                Me.GetProjectDatabaseUsesOperationCompleted = AddressOf Me.OnGetProjectDatabaseUsesOperationCompleted
            End If
            ' The Integer result is delivered later in GetProjectDatabaseUsesCompleted.
            Me.InvokeAsync("GetProjectDatabaseUses", New Object() {ProjectId}, Me.GetProjectDatabaseUsesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectDatabaseUsesOperationCompleted(ByVal arg As Object)
            ' The completion is ignored when no handler is subscribed.
            If (Not (Me.GetProjectDatabaseUsesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectDatabaseUsesCompleted(Me, New GetProjectDatabaseUsesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a ProjectId and receives a Boolean reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' The argument array has one element, matching the one parameter.
            Dim results() As Object = Me.Invoke("DeleteProject", New Object() {ProjectId})
            ' Returns the server's Boolean as is; this client does not interpret it.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates and caches the DeleteProject callback.
        ''' </summary>
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.DeleteProjectOperationCompleted Is Nothing) Then
                Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' The request is queued asynchronously; callers must handle DeleteProjectCompleted to
            ' learn the outcome.
            Me.InvokeAsync("DeleteProject", New Object() {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            ' When nothing is subscribed, the result is discarded.
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nine string parameters, each serialized as an element named after its VB parameter, go
        ''' inside the CreateProject wrapper. The reply is an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateProject(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String) As Integer
            ' Elements are named in signature order and filled from the array by index. Swapping
            ' EbookDatabase and PasswordDatabase in this array, for example, would send each value
            ' under the other's element name without any compile-time error.
            Dim results() As Object = Me.Invoke("CreateProject", New Object() {SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase})
            ' The Integer return value is unboxed from index 0.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Forwards all nine values plus Nothing as userState, in the same order.
        ''' </summary>
        Public Overloads Sub CreateProjectAsync(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String)
            Me.CreateProjectAsync(SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase, Nothing)
        End Sub
        
        ''' <summary>
        ''' The ten-parameter overload places userState last, after the nine operation arguments.
        ''' </summary>
        Public Overloads Sub CreateProjectAsync(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String, ByVal userState As Object)
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' This argument array must keep the same order as the one in the synchronous
            ' CreateProject.
            Me.InvokeAsync("CreateProject", New Object() {SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase}, Me.CreateProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            ' Args are built only when CreateProjectCompleted has subscribers.
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes one CLS_CFDIInfo object. XmlSerializer writes its public members as child elements
        ''' of the CFDIInfo element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterCFDI(ByVal CFDIInfo As CLS_CFDIInfo) As Boolean
            ' The object reference is placed in the array and serialized when Invoke builds the
            ' request.
            Dim results() As Object = Me.Invoke("RegisterCFDI", New Object() {CFDIInfo})
            ' The Boolean reply is returned directly.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo)
            Me.RegisterCFDIAsync(CFDIInfo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the RegisterCFDI completion delegate on first use.
        ''' </summary>
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo, ByVal userState As Object)
            If (Me.RegisterCFDIOperationCompleted Is Nothing) Then
                Me.RegisterCFDIOperationCompleted = AddressOf Me.OnRegisterCFDIOperationCompleted
            End If
            ' The CLS_CFDIInfo object is serialized when the request is sent.
            Me.InvokeAsync("RegisterCFDI", New Object() {CFDIInfo}, Me.RegisterCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterCFDIOperationCompleted(ByVal arg As Object)
            ' The event is raised only if someone listens.
            If (Not (Me.RegisterCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterCFDICompleted(Me, New RegisterCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' EmisorRfc, Serie and Folio are sent in that order. Folio is a Long, so the serializer
        ''' writes it as a 64-bit integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExisteCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExisteCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As Boolean
            ' The three-element array follows the parameter order: two strings, then the Long.
            Dim results() As Object = Me.Invoke("ExisteCFDI", New Object() {EmisorRfc, Serie, Folio})
            ' Returns the server's Boolean answer.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ExisteCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.ExisteCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Four parameters, with userState last and the three query values before it.
        ''' </summary>
        Public Overloads Sub ExisteCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.ExisteCFDIOperationCompleted Is Nothing) Then
                Me.ExisteCFDIOperationCompleted = AddressOf Me.OnExisteCFDIOperationCompleted
            End If
            ' Sends the same three values asynchronously.
            Me.InvokeAsync("ExisteCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.ExisteCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnExisteCFDIOperationCompleted(ByVal arg As Object)
            ' Skips the work when ExisteCFDICompleted has no handlers.
            If (Not (Me.ExisteCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExisteCFDICompleted(Me, New ExisteCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same three-argument shape and Boolean reply as ExisteCFDI, but a different SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TieneFoliosActivos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TieneFoliosActivos(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As Boolean
            ' The order of EmisorRfc, Serie and Folio must match the signature.
            Dim results() As Object = Me.Invoke("TieneFoliosActivos", New Object() {EmisorRfc, Serie, Folio})
            ' Unboxes the Boolean result.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub TieneFoliosActivosAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.TieneFoliosActivosAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily sets the TieneFoliosActivos callback.
        ''' </summary>
        Public Overloads Sub TieneFoliosActivosAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.TieneFoliosActivosOperationCompleted Is Nothing) Then
                Me.TieneFoliosActivosOperationCompleted = AddressOf Me.OnTieneFoliosActivosOperationCompleted
            End If
            ' Queues the request and returns at once.
            Me.InvokeAsync("TieneFoliosActivos", New Object() {EmisorRfc, Serie, Folio}, Me.TieneFoliosActivosOperationCompleted, userState)
        End Sub
        
        Private Sub OnTieneFoliosActivosOperationCompleted(ByVal arg As Object)
            ' The completion is raised only to existing subscribers.
            If (Not (Me.TieneFoliosActivosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TieneFoliosActivosCompleted(Me, New TieneFoliosActivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a String rather than a Boolean. Its content is whatever the server sends; this
        ''' client does not parse it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PuedeTibrarCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PuedeTibrarCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As String
            ' Three-element argument array in signature order.
            Dim results() As Object = Me.Invoke("PuedeTibrarCFDI", New Object() {EmisorRfc, Serie, Folio})
            ' The String at index 0 is returned unchanged.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub PuedeTibrarCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.PuedeTibrarCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the PuedeTibrarCFDI completion delegate.
        ''' </summary>
        Public Overloads Sub PuedeTibrarCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.PuedeTibrarCFDIOperationCompleted Is Nothing) Then
                Me.PuedeTibrarCFDIOperationCompleted = AddressOf Me.OnPuedeTibrarCFDIOperationCompleted
            End If
            ' The String result arrives later through PuedeTibrarCFDICompleted.
            Me.InvokeAsync("PuedeTibrarCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.PuedeTibrarCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnPuedeTibrarCFDIOperationCompleted(ByVal arg As Object)
            ' Nothing happens when no handler is attached.
            If (Not (Me.PuedeTibrarCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PuedeTibrarCFDICompleted(Me, New PuedeTibrarCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same inputs as the other three-argument operations, and it also returns a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecuperaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecuperaCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As String
            ' Arguments are sent in the order EmisorRfc, Serie, Folio.
            Dim results() As Object = Me.Invoke("RecuperaCFDI", New Object() {EmisorRfc, Serie, Folio})
            ' Returns the server's String as received.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecuperaCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.RecuperaCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Registers the RecuperaCFDI callback once per instance.
        ''' </summary>
        Public Overloads Sub RecuperaCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.RecuperaCFDIOperationCompleted Is Nothing) Then
                Me.RecuperaCFDIOperationCompleted = AddressOf Me.OnRecuperaCFDIOperationCompleted
            End If
            ' Sends the request asynchronously with the caller's token.
            Me.InvokeAsync("RecuperaCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.RecuperaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecuperaCFDIOperationCompleted(ByVal arg As Object)
            ' Args are built only for subscribed handlers.
            If (Not (Me.RecuperaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecuperaCFDICompleted(Me, New RecuperaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments and returns an array of CLS_LibraryInfo objects, deserialized from
        ''' the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenCategoriasDeBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenCategoriasDeBibliotecas() As CLS_LibraryInfo()
            ' Empty argument array, since the operation has no parameters.
            Dim results() As Object = Me.Invoke("ObtenCategoriasDeBibliotecas", New Object(-1) {})
            ' The cast is to the array type, not a single item. An empty array and Nothing are
            ' both possible returns, depending on the server's reply.
            Return CType(results(0),CLS_LibraryInfo())
        End Function
        
        Public Overloads Sub ObtenCategoriasDeBibliotecasAsync()
            Me.ObtenCategoriasDeBibliotecasAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The only parameter is the caller's userState token.
        ''' </summary>
        Public Overloads Sub ObtenCategoriasDeBibliotecasAsync(ByVal userState As Object)
            If (Me.ObtenCategoriasDeBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenCategoriasDeBibliotecasOperationCompleted = AddressOf Me.OnObtenCategoriasDeBibliotecasOperationCompleted
            End If
            ' Sends the parameterless request asynchronously.
            Me.InvokeAsync("ObtenCategoriasDeBibliotecas", New Object(-1) {}, Me.ObtenCategoriasDeBibliotecasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObtenCategoriasDeBibliotecasOperationCompleted(ByVal arg As Object)
            ' The event fires only with attached handlers.
            If (Not (Me.ObtenCategoriasDeBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenCategoriasDeBibliotecasCompleted(Me, New ObtenCategoriasDeBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two Integer parameters, CategoryId then LicenseId, return a CLS_LibraryInfo array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenLicenciasBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenLicenciasBibliotecas(ByVal CategoryId As Integer, ByVal LicenseId As Integer) As CLS_LibraryInfo()
            ' The two-element array keeps CategoryId at index 0 and LicenseId at index 1.
            ' Reversing them would send each number under the other element name.
            Dim results() As Object = Me.Invoke("ObtenLicenciasBibliotecas", New Object() {CategoryId, LicenseId})
            ' The result is cast to the CLS_LibraryInfo array type.
            Return CType(results(0),CLS_LibraryInfo())
        End Function
        
        Public Overloads Sub ObtenLicenciasBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer)
            Me.ObtenLicenciasBibliotecasAsync(CategoryId, LicenseId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the ObtenLicenciasBibliotecas callback.
        ''' </summary>
        Public Overloads Sub ObtenLicenciasBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.ObtenLicenciasBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenLicenciasBibliotecasOperationCompleted = AddressOf Me.OnObtenLicenciasBibliotecasOperationCompleted
            End If
            ' Uses the same two-element argument order as the synchronous call.
            Me.InvokeAsync("ObtenLicenciasBibliotecas", New Object() {CategoryId, LicenseId}, Me.ObtenLicenciasBibliotecasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObtenLicenciasBibliotecasOperationCompleted(ByVal arg As Object)
            ' Skips the event when unsubscribed.
            If (Not (Me.ObtenLicenciasBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenLicenciasBibliotecasCompleted(Me, New ObtenLicenciasBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same two Integer inputs as ObtenLicenciasBibliotecas, but it returns an array of
        ''' CLS_ProjectInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenProyectosBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenProyectosBibliotecas(ByVal CategoryId As Integer, ByVal LicenseId As Integer) As CLS_ProjectInfo()
            ' CategoryId comes first and LicenseId second, matching the signature.
            Dim results() As Object = Me.Invoke("ObtenProyectosBibliotecas", New Object() {CategoryId, LicenseId})
            ' The result is cast to the CLS_ProjectInfo array type.
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        Public Overloads Sub ObtenProyectosBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer)
            Me.ObtenProyectosBibliotecasAsync(CategoryId, LicenseId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates the callback for this operation.
        ''' </summary>
        Public Overloads Sub ObtenProyectosBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.ObtenProyectosBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenProyectosBibliotecasOperationCompleted = AddressOf Me.OnObtenProyectosBibliotecasOperationCompleted
            End If
            ' Queues the request with the caller's userState.
            Me.InvokeAsync("ObtenProyectosBibliotecas", New Object() {CategoryId, LicenseId}, Me.ObtenProyectosBibliotecasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObtenProyectosBibliotecasOperationCompleted(ByVal arg As Object)
            ' The completion is raised only when a handler exists.
            If (Not (Me.ObtenProyectosBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenProyectosBibliotecasCompleted(Me, New ObtenProyectosBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which finds the pending Async call started with this same
        ''' userState object. Callers who want to cancel must pass a token of their own to the Async
        ''' overload, not use the overload that supplies Nothing.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URL whose host is localhost, compared
        ''' case-insensitively, and whose port is 1024 or higher. The constructor and the Url setter
        ''' use it to decide on default credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Returns False early for Nothing, so the Uri constructor below is not reached with a
            ' null string.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws for a relative or malformed string. That exception
            ' propagates to whichever of the constructor or the Url setter made the call.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Worked example: a localhost URL with port 8080 gives 8080 >= 1024 and a host match,
            ' so the result is True. A localhost URL without a port number takes the scheme
            ' default, 80 for HTTP, so the result is False, as it is for any other host on any
            ' port.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
