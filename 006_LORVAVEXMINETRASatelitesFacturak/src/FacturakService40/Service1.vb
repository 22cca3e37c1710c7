' Calls a remote SOAP service from this client. It exposes each of fifteen operations as a
' blocking function plus two event-based asynchronous overloads. A blocking call packs its
' arguments into an object array in declaration order, hands it to the base Invoke, and casts
' element 0 of the reply to the declared return type. An asynchronous call creates one callback
' delegate per operation on first use, caches it in a field, and passes it to InvokeAsync; that
' callback later turns the base completion arguments into the operation's typed event. The
' endpoint comes from application settings. The Url and UseDefaultCredentials members share one
' flag, so that default credentials switched on automatically for a local endpoint are switched
' off again when the endpoint moves elsewhere, unless the caller chose them.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakService40
    
    ''' <summary>
    ''' The binding attribute ties every SoapDocumentMethod below to the Service1Soap binding.
    ''' DebuggerStepThrough makes stepping into a proxy call pass over these members. Inheriting
    ''' SoapHttpClientProtocol supplies Invoke, InvokeAsync, CancelAsync, Url and
    ''' UseDefaultCredentials, which this class builds on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field caches the SendOrPostCallback for one operation. It stays
        ''' Nothing until that operation's first asynchronous call, is reused for every later call
        ''' on this proxy, and always points at the matching On...OperationCompleted method.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CertificateIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FoliosIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateSATRequirementsDetalladoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStringXMLSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImportXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetComprobantePDFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadRPTFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStatusForRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetReportInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExistRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCFDIsXFechasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Is False only while default credentials were switched on by the constructor for a local
        ''' endpoint and the caller has not touched them. It becomes True once the caller assigns
        ''' UseDefaultCredentials through this class, or when the constructor finds a non-local
        ''' endpoint. The Url setter reads it to decide whether it may reset credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Runs the shadowed Url setter, not the base one, so the credential rule below applies
        ''' from the first assignment.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint is read from application settings each time a proxy is constructed.
            ' Assigning Url afterwards redirects only this instance and leaves the setting
            ' unchanged.
            Me.Url = My.MySettings.Default.eFacturasCore_v4_0_0_0_FacturakService40_Service1
            ' A localhost endpoint on port 1024 or above switches on the current process's default
            ' credentials. The flag is set False to record that this choice was automatic and may
            ' be undone by a later Url change.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, credentials are left at the base default. The flag is
                ' marked True, so no later Url assignment on this proxy will ever reset
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared Shadows, so the credential check only runs when the proxy is used through this
        ''' class. Code holding it as a SoapHttpClientProtocol reaches the base Url directly and
        ''' skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. Example: constructed on localhost port 8080,
                ' credentials are on and the flag is False. Assigning a URL on another host turns
                ' credentials off. Assigning localhost port 9000 keeps them on. If the caller had
                ' set UseDefaultCredentials, the flag is True and nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase, so the shadowed setter does not run and the flag
                    ' stays False. Nothing here turns credentials back on if Url later returns to
                    ' a local host.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the check, because the check compares the
                ' old value still in MyBase.Url with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment through this class, even of the value already in effect,
        ''' marks credentials as the caller's choice and stops the Url setter from clearing them.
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
        ''' Each Completed event is raised only from its operation's completion handler after an
        ''' asynchronous call, never by the blocking functions. InvokeAsync posts completion through
        ''' the synchronization context captured when the call started, so in a UI application
        ''' handlers run on the calling thread.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event CertificateIsValidCompleted As CertificateIsValidCompletedEventHandler
        
        Public Event FoliosIsValidCompleted As FoliosIsValidCompletedEventHandler
        
        Public Event ValidateSATRequirementsWebServiceCompleted As ValidateSATRequirementsWebServiceCompletedEventHandler
        
        Public Event ValidateSATRequirementsDetalladoCompleted As ValidateSATRequirementsDetalladoCompletedEventHandler
        
        Public Event ValidateStringXMLSATRequirementsWebServiceCompleted As ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler
        
        Public Event ConsultaCFDICompleted As ConsultaCFDICompletedEventHandler
        
        Public Event ValidateStringXMLSATRequirementsWebServiceB64Completed As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler
        
        Public Event ImportXMLCompleted As ImportXMLCompletedEventHandler
        
        Public Event GetComprobantePDFCompleted As GetComprobantePDFCompletedEventHandler
        
        Public Event UploadRPTFileCompleted As UploadRPTFileCompletedEventHandler
        
        Public Event GetStatusForRequestCompleted As GetStatusForRequestCompletedEventHandler
        
        Public Event GetReportInfoCompleted As GetReportInfoCompletedEventHandler
        
        Public Event ExistRequestCompleted As ExistRequestCompletedEventHandler
        
        Public Event GetCFDIsXFechasCompleted As GetCFDIsXFechasCompletedEventHandler
        
        ''' <summary>
        ''' Takes no arguments and returns the reply as a string. The action and namespaces in the
        ''' attribute must match the server's binding exactly, or the server will not recognise the
        ''' request. A SOAP fault or transport failure is thrown from Invoke to the caller here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array: an upper bound of -1 means no elements,
            ' which is what Invoke needs for an operation without parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Invoke returns the return value first, followed by any out or ByRef values. No
            ' operation in this class has those, so only element 0 is ever read.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so a handler cannot tell concurrent HelloWorld calls
        ''' apart and CancelAsync cannot single one out.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is built only on the first asynchronous call and stored, so every later
            ' call reuses the same instance instead of allocating a new one.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs created by the base class. When no handler is
        ''' attached, the result and any error are dropped and nothing is rethrown to the caller.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing delegate field Visual Basic creates for the
            ' event. Testing it first skips the cast and the event-args allocation when nobody
            ' listens.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends an RFC, a certificate number and a Date; the Date is serialized as an XML
        ''' dateTime. The string reply is returned exactly as received, with no parsing or
        ''' validation in this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CertificateIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date) As String
            ' The array order must match the parameter order of the method whose name is passed,
            ' because the serializer maps array positions to that method's parameters, not to
            ' variable names.
            Dim results() As Object = Me.Invoke("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload with no user state. It forwards the same three values, in the same
        ''' order, to the overload below.
        ''' </summary>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date)
            Me.CertificateIsValidAsync(emisorRFC, numCertificado, fechaemisionCFD, Nothing)
        End Sub
        
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date, ByVal userState As Object)
            If (Me.CertificateIsValidOperationCompleted Is Nothing) Then
                Me.CertificateIsValidOperationCompleted = AddressOf Me.OnCertificateIsValidOperationCompleted
            End If
            ' Uses the metadata of the CertificateIsValid function named in the string to build
            ' the message, so the async path always sends the same shape as the blocking call.
            Me.InvokeAsync("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD}, Me.CertificateIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnCertificateIsValidOperationCompleted(ByVal arg As Object)
            ' The typed event args receive the raw results array and the error. A failed call
            ' still raises the event, carrying the error instead of a result.
            If (Not (Me.CertificateIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CertificateIsValidCompleted(Me, New CertificateIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' All five values travel as text, including the approval year. Any number or date
        ''' formatting is the caller's responsibility before the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FoliosIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
            ' The five-element array follows the signature exactly: emisorRFC, numAprobac,
            ' anioAprobac, serie, folio.
            Dim results() As Object = Me.Invoke("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String)
            Me.FoliosIsValidAsync(emisorRFC, numAprobac, anioAprobac, serie, folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' The user state given here is handed back unchanged in the completion event and is also
        ''' the key CancelAsync uses to find this call.
        ''' </summary>
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String, ByVal userState As Object)
            If (Me.FoliosIsValidOperationCompleted Is Nothing) Then
                Me.FoliosIsValidOperationCompleted = AddressOf Me.OnFoliosIsValidOperationCompleted
            End If
            Me.InvokeAsync("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio}, Me.FoliosIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnFoliosIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.FoliosIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FoliosIsValidCompleted(Me, New FoliosIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends two values of eCFDDirection and eImportStatusCFD, a directory string and a
        ''' DataTable. It returns another DataTable. The serializer writes a table together with its
        ''' schema, and a table without a TableName cannot be serialized. The returned table is
        ''' rebuilt from the reply, so dtCFDIn itself is never updated by the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' dtCFDIn is serialized in full into the request, so the message grows with its row
            ' count.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsWebServiceAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateSATRequirementsWebServiceOperationCompleted
            End If
            ' Passes the same four-value array as the blocking call; any change to the parameter
            ' list has to be made in all three overloads together.
            Me.InvokeAsync("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsWebServiceCompleted(Me, New ValidateSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same parameters and return type as ValidateSATRequirementsWebService and differs
        ''' only in the operation name and action. Switching between the two therefore changes only
        ''' which operation the server runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsDetallado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' As with the non-detailed variant, the table sent and the table returned are separate
            ' objects.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsDetalladoAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsDetalladoOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsDetalladoOperationCompleted = AddressOf Me.OnValidateSATRequirementsDetalladoOperationCompleted
            End If
            Me.InvokeAsync("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsDetalladoOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsDetalladoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsDetalladoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsDetalladoCompleted(Me, New ValidateSATRequirementsDetalladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole XML document travels as the text of one string element, so it is escaped
        ''' inside the SOAP envelope rather than embedded as XML. The reply is deserialized into a
        ''' new DataTable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebService(ByVal CFDXMLString As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String)
            Me.ValidateStringXMLSATRequirementsWebServiceAsync(CFDXMLString, Nothing)
        End Sub
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceOperationCompleted
            End If
            ' A large document is held in memory twice here: once as the string and once in the
            ' outgoing message.
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString}, Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceCompleted(Me, New ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Total is passed as a String, so the amount's format, such as decimal separator and
        ''' number of digits, is exactly what the caller supplies; nothing is converted here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaCFDI(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String) As String
            ' The order is EmisorRFC, ReceptorRFC, Total, UUID; swapping the two RFC arguments
            ' would still compile, since all four are strings.
            Dim results() As Object = Me.Invoke("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String)
            Me.ConsultaCFDIAsync(EmisorRFC, ReceptorRFC, Total, UUID, Nothing)
        End Sub
        
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String, ByVal userState As Object)
            If (Me.ConsultaCFDIOperationCompleted Is Nothing) Then
                Me.ConsultaCFDIOperationCompleted = AddressOf Me.OnConsultaCFDIOperationCompleted
            End If
            Me.InvokeAsync("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID}, Me.ConsultaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaCFDICompleted(Me, New ConsultaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both the argument and the reply are plain strings, so any base64 encoding and decoding
        ''' is left to the caller. GetComprobantePDF differs: its byte array is encoded by the
        ''' serializer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebServiceB64", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebServiceB64(ByVal CfdXmlB64 As String) As String
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String)
            Me.ValidateStringXMLSATRequirementsWebServiceB64Async(CfdXmlB64, Nothing)
        End Sub
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted
            End If
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64}, Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceB64CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceB64Completed(Me, New ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a project number and the XML text. The reply is deserialized into a
        ''' CLS_ImportResultInfo, whose members must match the server's response elements for values
        ''' to be filled.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportXML(ByVal ProjectId As Integer, ByVal CFDXMLString As String) As CLS_ImportResultInfo
            ' ProjectId is boxed as an Integer, so it is written as an XML int.
            Dim results() As Object = Me.Invoke("ImportXML", New Object() {ProjectId, CFDXMLString})
            Return CType(results(0),CLS_ImportResultInfo)
        End Function
        
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String)
            Me.ImportXMLAsync(ProjectId, CFDXMLString, Nothing)
        End Sub
        
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ImportXMLOperationCompleted Is Nothing) Then
                Me.ImportXMLOperationCompleted = AddressOf Me.OnImportXMLOperationCompleted
            End If
            Me.InvokeAsync("ImportXML", New Object() {ProjectId, CFDXMLString}, Me.ImportXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnImportXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportXMLCompleted(Me, New ImportXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base64Binary attribute on the return value makes the serializer decode the reply
        ''' straight into a Byte array. The entire document is held in memory at once, and an empty
        ''' array or Nothing is passed through as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComprobantePDF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComprobantePDF(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetComprobantePDF", New Object() {ProjectId, ComprobanteId})
            ' With Option Strict Off, CType still checks the type at run time; a reply element of
            ' another type fails here with an InvalidCastException.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer)
            Me.GetComprobantePDFAsync(ProjectId, ComprobanteId, Nothing)
        End Sub
        
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer, ByVal userState As Object)
            If (Me.GetComprobantePDFOperationCompleted Is Nothing) Then
                Me.GetComprobantePDFOperationCompleted = AddressOf Me.OnGetComprobantePDFOperationCompleted
            End If
            Me.InvokeAsync("GetComprobantePDF", New Object() {ProjectId, ComprobanteId}, Me.GetComprobantePDFOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetComprobantePDFOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetComprobantePDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetComprobantePDFCompleted(Me, New GetComprobantePDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nine values are sent. FileData is encoded as base64Binary by its attribute, and the
        ''' Integer reply is returned unchanged. The asynchronous overloads carry no such attribute.
        ''' InvokeAsync reuses the metadata of the function named UploadRPTFile, so that function's
        ''' name and attributes must stay in step with the string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadRPTFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadRPTFile(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer) As Integer
            ' IdSec is last and ProgramSec just before it; the array must keep that order for the
            ' nine positions to line up with the function's parameters.
            Dim results() As Object = Me.Invoke("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer)
            Me.UploadRPTFileAsync(SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec, Nothing)
        End Sub
        
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal userState As Object)
            If (Me.UploadRPTFileOperationCompleted Is Nothing) Then
                Me.UploadRPTFileOperationCompleted = AddressOf Me.OnUploadRPTFileOperationCompleted
            End If
            ' FileData goes into the array by reference and is only serialized once the request is
            ' written. Changing the byte array before completion may therefore change what is
            ' sent.
            Me.InvokeAsync("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec}, Me.UploadRPTFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadRPTFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadRPTFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadRPTFileCompleted(Me, New UploadRPTFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a request number and returns an Integer status whose meaning is defined by the
        ''' server, not by this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStatusForRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            Dim results() As Object = Me.Invoke("GetStatusForRequest", New Object() {idRequest})
            ' The reply element is read as Integer; a missing or non-numeric element fails during
            ' deserialization, before this cast.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer)
            Me.GetStatusForRequestAsync(idRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetStatusForRequestOperationCompleted Is Nothing) Then
                Me.GetStatusForRequestOperationCompleted = AddressOf Me.OnGetStatusForRequestOperationCompleted
            End If
            ' Several status checks for different requests can run at once if each passes its own
            ' user state, so handlers can match replies to requests.
            Me.InvokeAsync("GetStatusForRequest", New Object() {idRequest}, Me.GetStatusForRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStatusForRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStatusForRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStatusForRequestCompleted(Me, New GetStatusForRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up a request by number and deserializes the reply into CLS_ReportInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(ByVal idRequest As Integer) As CLS_ReportInfo
            Dim results() As Object = Me.Invoke("GetReportInfo", New Object() {idRequest})
            ' If the server returns no element for the result, the cast yields Nothing rather than
            ' throwing, so callers should test for it.
            Return CType(results(0),CLS_ReportInfo)
        End Function
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer)
            Me.GetReportInfoAsync(idRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetReportInfoOperationCompleted Is Nothing) Then
                Me.GetReportInfoOperationCompleted = AddressOf Me.OnGetReportInfoOperationCompleted
            End If
            Me.InvokeAsync("GetReportInfo", New Object() {idRequest}, Me.GetReportInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetReportInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetReportInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetReportInfoCompleted(Me, New GetReportInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Asks whether a request already exists for the given program, number and RFC, and returns
        ''' the server's Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
            Dim results() As Object = Me.Invoke("ExistRequest", New Object() {ProgramSec, IdSec, RFC})
            ' The reply is converted to a Boolean by the serializer; CType then only unboxes it.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String)
            Me.ExistRequestAsync(ProgramSec, IdSec, RFC, Nothing)
        End Sub
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String, ByVal userState As Object)
            If (Me.ExistRequestOperationCompleted Is Nothing) Then
                Me.ExistRequestOperationCompleted = AddressOf Me.OnExistRequestOperationCompleted
            End If
            ' The order here is ProgramSec, IdSec, RFC, which differs from UploadRPTFile, where
            ' RFC comes before ProgramSec and IdSec.
            Me.InvokeAsync("ExistRequest", New Object() {ProgramSec, IdSec, RFC}, Me.ExistRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistRequestCompleted(Me, New ExistRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends an RFC and two Dates serialized as XML dateTime values, and returns the matching
        ''' rows as a DataTable. Whether the range bounds are inclusive is decided by the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCFDIsXFechas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As System.Data.DataTable
            ' The Date values keep their time of day, so a date with a non-midnight time shifts
            ' the range the server sees.
            Dim results() As Object = Me.Invoke("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date)
            Me.GetCFDIsXFechasAsync(EmisorRFC, FechaInicio, FechaFin, Nothing)
        End Sub
        
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date, ByVal userState As Object)
            If (Me.GetCFDIsXFechasOperationCompleted Is Nothing) Then
                Me.GetCFDIsXFechasOperationCompleted = AddressOf Me.OnGetCFDIsXFechasOperationCompleted
            End If
            ' The event args built later hold the results array, the error, the cancelled state
            ' and this user state, which is the only way a handler can tell which date range a
            ' reply belongs to.
            Me.InvokeAsync("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin}, Me.GetCFDIsXFechasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCFDIsXFechasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCFDIsXFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCFDIsXFechasCompleted(Me, New GetCFDIsXFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base method, which cancels the pending asynchronous call started with
        ''' this same user state. Calls started through the overloads without a state passed Nothing
        ''' and cannot be singled out.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns False for Nothing, or for the String.Empty instance, before any parsing. Any
        ''' other string goes to New Uri, which throws UriFormatException for text that is not an
        ''' absolute URI; that exception surfaces from the constructor or the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must pass. Example: host "localhost" on port 8080 gives True. The same
            ' host on port 80 gives False. Any other host name gives False whatever the port. The
            ' host comparison ignores case, so "LOCALHOST" also matches.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
