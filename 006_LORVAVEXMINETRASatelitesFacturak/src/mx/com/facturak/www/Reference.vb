' Wraps a remote SOAP service as a .NET client class. Each remote operation gets a blocking method
' that passes its arguments to the base SoapHttpClientProtocol Invoke and casts the returned
' object array, plus a pair of Async overloads that start the same call through InvokeAsync and
' later raise a matching Completed event. The endpoint is read from application settings in the
' constructor and can be changed through Url. Url, UseDefaultCredentials and the private
' IsLocalFileSystemWebService check share one flag. Default credentials that the constructor
' switched on for a local development endpoint are switched off again when the client is pointed
' elsewhere, unless a caller set them explicitly.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.com.facturak.www
    
    ''' <summary>
    ''' The binding attribute ties the class to the named SOAP binding and to the namespace that
    ''' every operation below repeats. DebuggerStepThrough makes the debugger step over these
    ''' members instead of into them. DesignerCategory("code") makes the IDE open the file in the
    ''' code editor rather than on a design surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FacturakServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class FacturakService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback passed to InvokeAsync for HelloWorld. It stays Nothing until the first
        ''' HelloWorldAsync call and is then reused for every later call, so it is created at most
        ''' once per instance.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each remaining SendOrPostCallback field belongs to the operation in its name and is
        ''' filled lazily by that operation's Async overload. None is shared between operations, so
        ''' each completion is routed to its own handler.
        ''' </summary>
        Private CertificateIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FoliosIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateSATRequirementsDetalladoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStringXMLSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ImportXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetComprobantePDFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadRPTFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStatusForRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetReportInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExistRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCFDIsXFechasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69ExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69ByListExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69ByDTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFull69OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFull69BOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69BOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69BExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69BByListExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHistorialArticulo69ExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHistorialArticulo69BExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has chosen UseDefaultCredentials, or once the constructor found a
        ''' non-local endpoint. False only while the credentials setting is the one the constructor
        ''' applied automatically for a local endpoint. The Url setter reads it to decide whether
        ''' that automatic choice may be undone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Chooses the endpoint and the initial credentials mode before any operation can be
        ''' called, so every call made on a new instance already targets the configured URL.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment runs the shadowing Url setter below. The setter's reset test needs
            ' the current base URL to be local, and IsLocalFileSystemWebService returns False for
            ' an unset URL, so this first assignment only stores the value. A settings value that
            ' is not an absolute URI makes the next line throw UriFormatException, and no instance
            ' is created.
            Me.Url = My.MySettings.Default.eFacturasCore_mx_com_facturak_www_FacturakService
            ' Example: a settings URL with host localhost and port 8080 passes this test. The same
            ' host on the default port 80, or any other host, does not.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing UseDefaultCredentials setter, which also sets
                ' the flag to True. The next line therefore has to come after it, to mark the
                ' choice as automatic. Swapping the two lines would leave the flag True, and the
                ' Url setter would never switch the credentials off again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the credentials keep the base class's starting value.
                ' The flag is set so that later Url changes never touch them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url rather than overriding it. Code that holds this object through a
        ''' base-typed reference sets the URL directly and skips the credentials reset below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are turned off only when all three tests hold: the current
                ' URL is local, the credentials were switched on automatically, and the new URL is
                ' not local. Example: constructed with localhost on port 8080 and then given a
                ' remote host, UseDefaultCredentials becomes False; given localhost on port 9000
                ' instead, it stays True. The new value is parsed by System.Uri only when the
                ' first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly rather than through Me.UseDefaultCredentials, so the
                    ' flag stays False. Moving back to a local URL later does not switch the
                    ' credentials on again; only the constructor turns them on automatically.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The value is stored after the test because the test has to compare the old value
                ' in MyBase.Url with the incoming one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also shadows the base member. Setting it here records the caller's choice, so the Url
        ''' setter leaves the credentials alone from then on, even when the client moves from a
        ''' local to a remote endpoint.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Runs for a False assignment as well, so any explicit assignment, not only
                ' turning credentials on, stops the automatic reset.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised when a HelloWorldAsync call finishes, fails or is cancelled. The base class posts
        ''' the callback through the synchronization context captured when the call started, so a
        ''' call started on a UI thread reports back on that thread.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        ''' <summary>
        ''' Each Completed event below follows the same contract for its own operation. If an event
        ''' has no subscribers, the outcome of the matching Async call is dropped, because the
        ''' completion handlers then build no event args.
        ''' </summary>
        Public Event CertificateIsValidCompleted As CertificateIsValidCompletedEventHandler
        
        Public Event FoliosIsValidCompleted As FoliosIsValidCompletedEventHandler
        
        Public Event ValidateSATRequirementsWebServiceCompleted As ValidateSATRequirementsWebServiceCompletedEventHandler
        
        Public Event ValidateSATRequirementsDetalladoCompleted As ValidateSATRequirementsDetalladoCompletedEventHandler
        
        Public Event ValidateStringXMLSATRequirementsWebServiceCompleted As ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler
        
        Public Event ValidateStringXMLSATRequirementsWebServiceB64Completed As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler
        
        Public Event ImportXMLCompleted As ImportXMLCompletedEventHandler
        
        Public Event GetComprobantePDFCompleted As GetComprobantePDFCompletedEventHandler
        
        Public Event UploadRPTFileCompleted As UploadRPTFileCompletedEventHandler
        
        Public Event GetStatusForRequestCompleted As GetStatusForRequestCompletedEventHandler
        
        Public Event GetReportInfoCompleted As GetReportInfoCompletedEventHandler
        
        Public Event ExistRequestCompleted As ExistRequestCompletedEventHandler
        
        Public Event GetCFDIsXFechasCompleted As GetCFDIsXFechasCompletedEventHandler
        
        ''' <summary>
        ''' Handlers of this event get the values that the synchronous ValidateArticulo69 returns
        ''' through ByRef parameters only inside the results passed to the event args, because the
        ''' Async overloads take those parameters ByVal.
        ''' </summary>
        Public Event ValidateArticulo69Completed As ValidateArticulo69CompletedEventHandler
        
        Public Event ValidateArticulo69ExCompleted As ValidateArticulo69ExCompletedEventHandler
        
        Public Event ValidateArticulo69ByListExCompleted As ValidateArticulo69ByListExCompletedEventHandler
        
        Public Event ValidateArticulo69ByDTCompleted As ValidateArticulo69ByDTCompletedEventHandler
        
        Public Event GetFull69Completed As GetFull69CompletedEventHandler
        
        Public Event GetFull69BCompleted As GetFull69BCompletedEventHandler
        
        Public Event ValidateArticulo69BCompleted As ValidateArticulo69BCompletedEventHandler
        
        Public Event ValidateArticulo69BExCompleted As ValidateArticulo69BExCompletedEventHandler
        
        Public Event ValidateArticulo69BByListExCompleted As ValidateArticulo69BByListExCompletedEventHandler
        
        Public Event GetHistorialArticulo69ExCompleted As GetHistorialArticulo69ExCompletedEventHandler
        
        Public Event GetHistorialArticulo69BExCompleted As GetHistorialArticulo69BExCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal, wrapped: the request body is one element named after the operation,
        ''' holding one child element per parameter, named exactly like the VB parameter. The first
        ''' argument is sent as the SOAPAction header. Renaming a parameter or the method changes
        ''' what goes on the wire, and XML element names are case-sensitive.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array, since -1 is its upper bound. The name
            ' string must match this method's own name, because Invoke looks up the method's
            ' serialization metadata by that name on this class. A SOAP fault is thrown to the
            ' caller as SoapException, and a transport failure as WebException.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Invoke returns the return value at index 0, followed by any ByRef values. There are
            ' none here, so only index 0 is read.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the call without a user state. The result is only available through
        ''' HelloWorldCompleted.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState identifies this call in the Completed event and in CancelAsync. The base class
        ''' rejects a new call whose state object is still held by a pending one, so concurrent
        ''' calls each need their own state.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created on first use and cached, so repeated calls do not allocate a
            ' new callback.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns as soon as the request is started. The cached callback runs later with an
            ' InvokeCompletedEventArgs that carries the results, the error, the cancellation flag
            ' and the user state.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden field behind the HelloWorldCompleted event.
            ' When no handler is attached it is Nothing, and the completion is ignored, including
            ' any error it carries.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class passing an InvokeCompletedEventArgs to every
                ' callback given to InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four values are copied into the operation's own args type so that handlers
                ' get a typed result. When Error is set or Cancelled is True, the call produced no
                ' usable results.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the issuer identifier, the certificate number and the emission date. The string
        ''' reply is returned exactly as received; nothing here parses it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CertificateIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date) As String
            ' fechaemisionCFD is written as an xsd:dateTime whose offset depends on its Kind. A
            ' Local value carries the machine's UTC offset, a Utc value ends in Z, and an
            ' Unspecified value has no offset, so the same clock time can be read differently by
            ' the receiver.
            Dim results() As Object = Me.Invoke("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so a call started this way cannot be told apart from
        ''' other calls made the same way.
        ''' </summary>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date)
            Me.CertificateIsValidAsync(emisorRFC, numCertificado, fechaemisionCFD, Nothing)
        End Sub
        
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date, ByVal userState As Object)
            If (Me.CertificateIsValidOperationCompleted Is Nothing) Then
                Me.CertificateIsValidOperationCompleted = AddressOf Me.OnCertificateIsValidOperationCompleted
            End If
            ' The array must list the arguments in the same order as the synchronous method's
            ' parameters, because the base class pairs array entries with those parameters by
            ' position.
            Me.InvokeAsync("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD}, Me.CertificateIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnCertificateIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.CertificateIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The outcome is handed only to the event's handlers. Nothing is stored on this
                ' instance for a later read.
                RaiseEvent CertificateIsValidCompleted(Me, New CertificateIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' All five arguments are strings, including the year, series and folio. Any number
        ''' formatting, such as leading zeros, is the caller's and is sent unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FoliosIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
            ' Invoke pairs array entries with the declared parameters by position. Swapping two of
            ' these strings would still compile, and each value would then be sent under the
            ' other's element name.
            Dim results() As Object = Me.Invoke("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String)
            Me.FoliosIsValidAsync(emisorRFC, numAprobac, anioAprobac, serie, folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same five arguments as FoliosIsValid, plus the state object that tags this call in
        ''' FoliosIsValidCompleted.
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
        ''' Sends a DataTable and receives one back. A DataTable serializes itself as an inline
        ''' schema followed by its rows, so the returned table is rebuilt with the columns the reply
        ''' defines, not those of dtCFDIn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' dtCFDIn must have a TableName. A DataTable without one cannot be serialized, and the
            ' call fails before any request is sent.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsWebServiceAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        ''' <summary>
        ''' The table is serialized when the request is written, so changing dtCFDIn right after
        ''' this call returns may affect what is sent.
        ''' </summary>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateSATRequirementsWebServiceOperationCompleted
            End If
            Me.InvokeAsync("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs through the callback cached in ValidateSATRequirementsWebServiceOperationCompleted.
        ''' It raises the event only when a handler is attached.
        ''' </summary>
        Private Sub OnValidateSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsWebServiceCompleted(Me, New ValidateSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same four arguments as ValidateSATRequirementsWebService and differs only in
        ''' the operation name sent, so one prepared table can be passed to either.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsDetallado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' The same TableName rule applies to dtCFDIn here.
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
            ' As with the synchronous form, the returned table reaches the handler only through
            ' the results passed to ValidateSATRequirementsDetalladoCompletedEventArgs.
            Me.InvokeAsync("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsDetalladoOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsDetalladoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsDetalladoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsDetalladoCompleted(Me, New ValidateSATRequirementsDetalladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the whole document as one String argument and returns a DataTable rather than a
        ''' string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebService(ByVal CFDXMLString As String) As System.Data.DataTable
            ' The whole XML document travels as the text of one element, so its markup is escaped
            ' in the request, with "<" sent as "&lt;".
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString})
            ' No local check is made on CFDXMLString. A Nothing or empty value is passed to Invoke
            ' as is.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String)
            Me.ValidateStringXMLSATRequirementsWebServiceAsync(CFDXMLString, Nothing)
        End Sub
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceOperationCompleted
            End If
            ' The one-element array carries the document text. Its escaping happens when the base
            ' class writes the request, not here.
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString}, Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceCompleted(Me, New ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the plain-string variant, this one expects the document already Base64-encoded by
        ''' the caller, and it returns a string instead of a DataTable. The parameter is typed as
        ''' String rather than as a byte array, so the serializer does no Base64 encoding of its
        ''' own.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebServiceB64", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebServiceB64(ByVal CfdXmlB64 As String) As String
            ' CfdXmlB64 is sent as ordinary element text. Base64 uses no markup characters, so,
            ' unlike the plain XML string, it needs no escaping.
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
        ''' Returns a CLS_ImportResultInfo that the XML serializer builds from the response element.
        ''' Its shape is defined by that class, not here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportXML(ByVal ProjectId As Integer, ByVal CFDXMLString As String) As CLS_ImportResultInfo
            ' ProjectId is written as its decimal text. CFDXMLString is escaped the same way as in
            ' ValidateStringXMLSATRequirementsWebService.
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
            ' Same argument order as ImportXML, ProjectId first. Swapping the two would not
            ' compile, because one is an Integer and the other a String.
            Me.InvokeAsync("ImportXML", New Object() {ProjectId, CFDXMLString}, Me.ImportXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnImportXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportXMLCompleted(Me, New ImportXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base64Binary type on the return value makes the serializer decode the response text
        ''' into bytes. Base64 grows data by a third, so a 300,000-byte PDF travels as about 400,000
        ''' characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComprobantePDF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComprobantePDF(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetComprobantePDF", New Object() {ProjectId, ComprobanteId})
            ' The decoded array is returned as is. Nothing here checks that the bytes form a PDF.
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
        ''' FileData is sent as Base64 text inside the request, so every 3 bytes become 4
        ''' characters. A 3,000,000-byte file adds about 4,000,000 characters to the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadRPTFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadRPTFile(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer) As Integer
            Dim results() As Object = Me.Invoke("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec})
            ' The reply is a single Integer at index 0. Its meaning is defined by the service and
            ' is not interpreted here.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' This overload has no attribute on FileData. The encoding still follows the synchronous
        ''' method, because InvokeAsync uses the metadata of the method named in its first argument.
        ''' </summary>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer)
            Me.UploadRPTFileAsync(SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec, Nothing)
        End Sub
        
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal userState As Object)
            If (Me.UploadRPTFileOperationCompleted Is Nothing) Then
                Me.UploadRPTFileOperationCompleted = AddressOf Me.OnUploadRPTFileOperationCompleted
            End If
            ' The nine arguments are listed in the same order as in UploadRPTFile. Every one is
            ' positional, so a reordering on either side has to be made in all three places.
            Me.InvokeAsync("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec}, Me.UploadRPTFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadRPTFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadRPTFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadRPTFileCompleted(Me, New UploadRPTFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an integer status for idRequest. The codes come from the service and are not
        ''' interpreted here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStatusForRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            Dim results() As Object = Me.Invoke("GetStatusForRequest", New Object() {idRequest})
            ' Option Strict requires the explicit CType. It unboxes the Integer that the
            ' serializer produced.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer)
            Me.GetStatusForRequestAsync(idRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetStatusForRequestOperationCompleted Is Nothing) Then
                Me.GetStatusForRequestOperationCompleted = AddressOf Me.OnGetStatusForRequestOperationCompleted
            End If
            Me.InvokeAsync("GetStatusForRequest", New Object() {idRequest}, Me.GetStatusForRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStatusForRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStatusForRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStatusForRequestCompleted(Me, New GetStatusForRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request shape as GetStatusForRequest, but the reply is deserialized into
        ''' CLS_ReportInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(ByVal idRequest As Integer) As CLS_ReportInfo
            Dim results() As Object = Me.Invoke("GetReportInfo", New Object() {idRequest})
            Return CType(results(0),CLS_ReportInfo)
        End Function
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer)
            Me.GetReportInfoAsync(idRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetReportInfoOperationCompleted Is Nothing) Then
                Me.GetReportInfoOperationCompleted = AddressOf Me.OnGetReportInfoOperationCompleted
            End If
            ' Several report or status lookups can be pending at once, as long as each one passes
            ' its own state object.
            Me.InvokeAsync("GetReportInfo", New Object() {idRequest}, Me.GetReportInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetReportInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetReportInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetReportInfoCompleted(Me, New GetReportInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes three of the values that UploadRPTFile also sends, in a different order: here
        ''' ProgramSec comes first and RFC last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
            Dim results() As Object = Me.Invoke("ExistRequest", New Object() {ProgramSec, IdSec, RFC})
            ' The reply is converted to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String)
            Me.ExistRequestAsync(ProgramSec, IdSec, RFC, Nothing)
        End Sub
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String, ByVal userState As Object)
            If (Me.ExistRequestOperationCompleted Is Nothing) Then
                Me.ExistRequestOperationCompleted = AddressOf Me.OnExistRequestOperationCompleted
            End If
            Me.InvokeAsync("ExistRequest", New Object() {ProgramSec, IdSec, RFC}, Me.ExistRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistRequestCompleted(Me, New ExistRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both dates are sent as xsd:dateTime, time of day included. A FechaFin given as a bare
        ''' date is therefore sent as 00:00:00 of that day.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCFDIsXFechas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As System.Data.DataTable
            ' The Kind of FechaInicio and FechaFin decides the offset each one carries, as with
            ' CertificateIsValid.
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
            Me.InvokeAsync("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin}, Me.GetCFDIsXFechasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCFDIsXFechasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCFDIsXFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCFDIsXFechasCompleted(Me, New GetCFDIsXFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a Boolean plus ten output values through ByRef parameters. Whatever the ByRef
        ''' variables hold before the call is also sent in the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69(ByVal RFC As String, ByRef RazonSocial As String, ByRef Tipo As String, ByRef Persona As String, ByRef FechaInicial As Date, ByRef FechaPublicacion As Date, ByRef IsArticulo69 As Boolean, ByRef HasError As Boolean, ByRef Message As String, ByRef Fha_Cambio_SAT As String, ByRef Fha_Cambio_Doc As String) As Boolean
            ' Invoke returns eleven entries: index 0 is the Boolean result, and indexes 1 to 10
            ' are the ByRef values in declaration order. RFC is input only and has no slot.
            ' Example: Message is the ninth parameter, but with RFC skipped it is read from
            ' results(8).
            Dim results() As Object = Me.Invoke("ValidateArticulo69", New Object() {RFC, RazonSocial, Tipo, Persona, FechaInicial, FechaPublicacion, IsArticulo69, HasError, Message, Fha_Cambio_SAT, Fha_Cambio_Doc})
            ' The outputs are copied only after Invoke has returned. If Invoke throws, none of the
            ' caller's variables is changed.
            RazonSocial = CType(results(1),String)
            Tipo = CType(results(2),String)
            Persona = CType(results(3),String)
            ' The two Date outputs are unboxed from the values the serializer produced. With
            ' Option Strict, an entry of another type would raise InvalidCastException.
            FechaInicial = CType(results(4),Date)
            FechaPublicacion = CType(results(5),Date)
            IsArticulo69 = CType(results(6),Boolean)
            HasError = CType(results(7),Boolean)
            Message = CType(results(8),String)
            Fha_Cambio_SAT = CType(results(9),String)
            Fha_Cambio_Doc = CType(results(10),String)
            ' The Boolean result is read last, after every output has been copied.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The Async overloads take every parameter ByVal, so the caller's variables are never
        ''' updated. The outputs reach only the ValidateArticulo69Completed handler.
        ''' </summary>
        Public Overloads Sub ValidateArticulo69Async(ByVal RFC As String, ByVal RazonSocial As String, ByVal Tipo As String, ByVal Persona As String, ByVal FechaInicial As Date, ByVal FechaPublicacion As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String)
            Me.ValidateArticulo69Async(RFC, RazonSocial, Tipo, Persona, FechaInicial, FechaPublicacion, IsArticulo69, HasError, Message, Fha_Cambio_SAT, Fha_Cambio_Doc, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69Async(ByVal RFC As String, ByVal RazonSocial As String, ByVal Tipo As String, ByVal Persona As String, ByVal FechaInicial As Date, ByVal FechaPublicacion As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String, ByVal userState As Object)
            If (Me.ValidateArticulo69OperationCompleted Is Nothing) Then
                Me.ValidateArticulo69OperationCompleted = AddressOf Me.OnValidateArticulo69OperationCompleted
            End If
            ' The initial values of all ten output parameters are still sent, just as in the
            ' synchronous call.
            Me.InvokeAsync("ValidateArticulo69", New Object() {RFC, RazonSocial, Tipo, Persona, FechaInicial, FechaPublicacion, IsArticulo69, HasError, Message, Fha_Cambio_SAT, Fha_Cambio_Doc}, Me.ValidateArticulo69OperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69OperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69Completed(Me, New ValidateArticulo69CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only RFC and returns one Articulo69response object instead of filling ByRef
        ''' variables.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69Ex", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69Ex(ByVal RFC As String) As Articulo69response
            Dim results() As Object = Me.Invoke("ValidateArticulo69Ex", New Object() {RFC})
            Return CType(results(0),Articulo69response)
        End Function
        
        Public Overloads Sub ValidateArticulo69ExAsync(ByVal RFC As String)
            Me.ValidateArticulo69ExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69ExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69ExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69ExOperationCompleted = AddressOf Me.OnValidateArticulo69ExOperationCompleted
            End If
            Me.InvokeAsync("ValidateArticulo69Ex", New Object() {RFC}, Me.ValidateArticulo69ExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69ExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69ExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69ExCompleted(Me, New ValidateArticulo69ExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an array of Articulo69response for one RFC. Because IsNullable is False, array
        ''' items are mapped as plain elements with no xsi:nil form.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69ByListEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69ByListEx(ByVal RFC As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Articulo69response()
            Dim results() As Object = Me.Invoke("ValidateArticulo69ByListEx", New Object() {RFC})
            Return CType(results(0),Articulo69response())
        End Function
        
        Public Overloads Sub ValidateArticulo69ByListExAsync(ByVal RFC As String)
            Me.ValidateArticulo69ByListExAsync(RFC, Nothing)
        End Sub
        
        ''' <summary>
        ''' The array result reaches only ValidateArticulo69ByListExCompleted. Nothing is kept on
        ''' this instance.
        ''' </summary>
        Public Overloads Sub ValidateArticulo69ByListExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69ByListExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69ByListExOperationCompleted = AddressOf Me.OnValidateArticulo69ByListExOperationCompleted
            End If
            Me.InvokeAsync("ValidateArticulo69ByListEx", New Object() {RFC}, Me.ValidateArticulo69ByListExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69ByListExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69ByListExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69ByListExCompleted(Me, New ValidateArticulo69ByListExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments and returns a DataTable. For concurrent async calls, only the user
        ''' state tells them apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69ByDT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69ByDT() As System.Data.DataTable
            Dim results() As Object = Me.Invoke("ValidateArticulo69ByDT", New Object(-1) {})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateArticulo69ByDTAsync()
            Me.ValidateArticulo69ByDTAsync(Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69ByDTAsync(ByVal userState As Object)
            If (Me.ValidateArticulo69ByDTOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69ByDTOperationCompleted = AddressOf Me.OnValidateArticulo69ByDTOperationCompleted
            End If
            Me.InvokeAsync("ValidateArticulo69ByDT", New Object(-1) {}, Me.ValidateArticulo69ByDTOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69ByDTOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69ByDTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69ByDTCompleted(Me, New ValidateArticulo69ByDTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameterless, like GetFull69B below. The table is rebuilt from the schema and rows in
        ''' the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFull69", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFull69() As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetFull69", New Object(-1) {})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetFull69Async()
            Me.GetFull69Async(Nothing)
        End Sub
        
        Public Overloads Sub GetFull69Async(ByVal userState As Object)
            If (Me.GetFull69OperationCompleted Is Nothing) Then
                Me.GetFull69OperationCompleted = AddressOf Me.OnGetFull69OperationCompleted
            End If
            ' With no arguments, only the state object and the cached callback are passed to the
            ' base class.
            Me.InvokeAsync("GetFull69", New Object(-1) {}, Me.GetFull69OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFull69OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFull69CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFull69Completed(Me, New GetFull69CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request and reply shape as GetFull69. The two differ only in the operation name
        ''' sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFull69B", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFull69B() As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetFull69B", New Object(-1) {})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetFull69BAsync()
            Me.GetFull69BAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetFull69BAsync(ByVal userState As Object)
            If (Me.GetFull69BOperationCompleted Is Nothing) Then
                Me.GetFull69BOperationCompleted = AddressOf Me.OnGetFull69BOperationCompleted
            End If
            Me.InvokeAsync("GetFull69B", New Object(-1) {}, Me.GetFull69BOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFull69BOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFull69BCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFull69BCompleted(Me, New GetFull69BCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Twenty-one ByRef outputs plus a Boolean result. FechaSATsentenciafavorable and
        ''' FechaDOFsentenciafavorable are Strings, while the other Fecha outputs are Dates, so each
        ''' must be declared with its own type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69B", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69B(ByVal RFC As String, ByRef RazonSocial As String, ByRef InfoSATpresunto As String, ByRef InfoDOFpresunto As String, ByRef InfoDesvirtuaron As String, ByRef InfoDefinitivo As String, ByRef FechaSATpresunto As Date, ByRef FechaDOFpresunto As Date, ByRef FechaSATdesvirtuaron As Date, ByRef FechaDOFdesvirtuaron As Date, ByRef FechaSATdefinitivo As Date, ByRef FechaDOFdefinitivo As Date, ByRef IsArticulo69 As Boolean, ByRef HasError As Boolean, ByRef Message As String, ByRef Tipo As String, ByRef Infosentenciafavorable As String, ByRef FechaSATsentenciafavorable As String, ByRef Infosentenciafavorable2 As String, ByRef FechaDOFsentenciafavorable As String, ByRef Fha_Cambio_SAT As String, ByRef Fha_Cambio_Doc As String) As Boolean
            ' Invoke returns twenty-two entries: index 0 for the result and 1 to 21 for the ByRef
            ' parameters in order. Example: FechaSATdefinitivo is the eleventh parameter, so with
            ' RFC skipped it sits at results(10). Fha_Cambio_Doc, the last, is at results(21).
            Dim results() As Object = Me.Invoke("ValidateArticulo69B", New Object() {RFC, RazonSocial, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATpresunto, FechaDOFpresunto, FechaSATdesvirtuaron, FechaDOFdesvirtuaron, FechaSATdefinitivo, FechaDOFdefinitivo, IsArticulo69, HasError, Message, Tipo, Infosentenciafavorable, FechaSATsentenciafavorable, Infosentenciafavorable2, FechaDOFsentenciafavorable, Fha_Cambio_SAT, Fha_Cambio_Doc})
            ' Each index equals the parameter's position minus one. Adding or reordering a
            ' parameter shifts every index after it.
            RazonSocial = CType(results(1),String)
            InfoSATpresunto = CType(results(2),String)
            InfoDOFpresunto = CType(results(3),String)
            InfoDesvirtuaron = CType(results(4),String)
            InfoDefinitivo = CType(results(5),String)
            FechaSATpresunto = CType(results(6),Date)
            FechaDOFpresunto = CType(results(7),Date)
            FechaSATdesvirtuaron = CType(results(8),Date)
            FechaDOFdesvirtuaron = CType(results(9),Date)
            FechaSATdefinitivo = CType(results(10),Date)
            FechaDOFdefinitivo = CType(results(11),Date)
            ' IsArticulo69 and HasError are separate Boolean outputs, distinct from the Boolean
            ' returned at index 0.
            IsArticulo69 = CType(results(12),Boolean)
            HasError = CType(results(13),Boolean)
            Message = CType(results(14),String)
            ' Tipo is at results(15) here but at results(2) in ValidateArticulo69, because its
            ' position in the parameter list differs.
            Tipo = CType(results(15),String)
            Infosentenciafavorable = CType(results(16),String)
            ' Read as String, unlike the Date fields above, so no date conversion happens for
            ' these values.
            FechaSATsentenciafavorable = CType(results(17),String)
            Infosentenciafavorable2 = CType(results(18),String)
            FechaDOFsentenciafavorable = CType(results(19),String)
            Fha_Cambio_SAT = CType(results(20),String)
            Fha_Cambio_Doc = CType(results(21),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The ByVal form again. Every output reaches only the ValidateArticulo69BCompleted
        ''' handler, and the caller's variables stay untouched.
        ''' </summary>
        Public Overloads Sub ValidateArticulo69BAsync(ByVal RFC As String, ByVal RazonSocial As String, ByVal InfoSATpresunto As String, ByVal InfoDOFpresunto As String, ByVal InfoDesvirtuaron As String, ByVal InfoDefinitivo As String, ByVal FechaSATpresunto As Date, ByVal FechaDOFpresunto As Date, ByVal FechaSATdesvirtuaron As Date, ByVal FechaDOFdesvirtuaron As Date, ByVal FechaSATdefinitivo As Date, ByVal FechaDOFdefinitivo As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Tipo As String, ByVal Infosentenciafavorable As String, ByVal FechaSATsentenciafavorable As String, ByVal Infosentenciafavorable2 As String, ByVal FechaDOFsentenciafavorable As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String)
            Me.ValidateArticulo69BAsync(RFC, RazonSocial, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATpresunto, FechaDOFpresunto, FechaSATdesvirtuaron, FechaDOFdesvirtuaron, FechaSATdefinitivo, FechaDOFdefinitivo, IsArticulo69, HasError, Message, Tipo, Infosentenciafavorable, FechaSATsentenciafavorable, Infosentenciafavorable2, FechaDOFsentenciafavorable, Fha_Cambio_SAT, Fha_Cambio_Doc, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69BAsync(ByVal RFC As String, ByVal RazonSocial As String, ByVal InfoSATpresunto As String, ByVal InfoDOFpresunto As String, ByVal InfoDesvirtuaron As String, ByVal InfoDefinitivo As String, ByVal FechaSATpresunto As Date, ByVal FechaDOFpresunto As Date, ByVal FechaSATdesvirtuaron As Date, ByVal FechaDOFdesvirtuaron As Date, ByVal FechaSATdefinitivo As Date, ByVal FechaDOFdefinitivo As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Tipo As String, ByVal Infosentenciafavorable As String, ByVal FechaSATsentenciafavorable As String, ByVal Infosentenciafavorable2 As String, ByVal FechaDOFsentenciafavorable As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String, ByVal userState As Object)
            If (Me.ValidateArticulo69BOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69BOperationCompleted = AddressOf Me.OnValidateArticulo69BOperationCompleted
            End If
            ' All twenty-two values are sent positionally, including the current values of the
            ' outputs.
            Me.InvokeAsync("ValidateArticulo69B", New Object() {RFC, RazonSocial, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATpresunto, FechaDOFpresunto, FechaSATdesvirtuaron, FechaDOFdesvirtuaron, FechaSATdefinitivo, FechaDOFdefinitivo, IsArticulo69, HasError, Message, Tipo, Infosentenciafavorable, FechaSATsentenciafavorable, Infosentenciafavorable2, FechaDOFsentenciafavorable, Fha_Cambio_SAT, Fha_Cambio_Doc}, Me.ValidateArticulo69BOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69BOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69BCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69BCompleted(Me, New ValidateArticulo69BCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-RFC form that returns one Articulo69Bresponse object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69BEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69BEx(ByVal RFC As String) As Articulo69Bresponse
            Dim results() As Object = Me.Invoke("ValidateArticulo69BEx", New Object() {RFC})
            Return CType(results(0),Articulo69Bresponse)
        End Function
        
        Public Overloads Sub ValidateArticulo69BExAsync(ByVal RFC As String)
            Me.ValidateArticulo69BExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69BExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69BExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69BExOperationCompleted = AddressOf Me.OnValidateArticulo69BExOperationCompleted
            End If
            Me.InvokeAsync("ValidateArticulo69BEx", New Object() {RFC}, Me.ValidateArticulo69BExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69BExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69BExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69BExCompleted(Me, New ValidateArticulo69BExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Array form. Items are mapped the same way as in ValidateArticulo69ByListEx.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69BByListEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69BByListEx(ByVal RFC As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Articulo69Bresponse()
            Dim results() As Object = Me.Invoke("ValidateArticulo69BByListEx", New Object() {RFC})
            Return CType(results(0),Articulo69Bresponse())
        End Function
        
        Public Overloads Sub ValidateArticulo69BByListExAsync(ByVal RFC As String)
            Me.ValidateArticulo69BByListExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69BByListExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69BByListExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69BByListExOperationCompleted = AddressOf Me.OnValidateArticulo69BByListExOperationCompleted
            End If
            Me.InvokeAsync("ValidateArticulo69BByListEx", New Object() {RFC}, Me.ValidateArticulo69BByListExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69BByListExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69BByListExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69BByListExCompleted(Me, New ValidateArticulo69BByListExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is spelled RFc, and that spelling becomes the child element name in the
        ''' request. XML names are case-sensitive, so this element differs from the RFC element that
        ''' other operations send.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistorialArticulo69Ex", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHistorialArticulo69Ex(ByVal RFc As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetHistorialArticulo69Ex", New Object() {RFc})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetHistorialArticulo69ExAsync(ByVal RFc As String)
            Me.GetHistorialArticulo69ExAsync(RFc, Nothing)
        End Sub
        
        Public Overloads Sub GetHistorialArticulo69ExAsync(ByVal RFc As String, ByVal userState As Object)
            If (Me.GetHistorialArticulo69ExOperationCompleted Is Nothing) Then
                Me.GetHistorialArticulo69ExOperationCompleted = AddressOf Me.OnGetHistorialArticulo69ExOperationCompleted
            End If
            ' The element keeps the RFc spelling in the async path too, because its names come
            ' from the synchronous method.
            Me.InvokeAsync("GetHistorialArticulo69Ex", New Object() {RFc}, Me.GetHistorialArticulo69ExOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHistorialArticulo69ExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHistorialArticulo69ExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHistorialArticulo69ExCompleted(Me, New GetHistorialArticulo69ExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same RFc spelling and returns a DataTable, like GetHistorialArticulo69Ex.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistorialArticulo69BEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHistorialArticulo69BEx(ByVal RFc As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetHistorialArticulo69BEx", New Object() {RFc})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetHistorialArticulo69BExAsync(ByVal RFc As String)
            Me.GetHistorialArticulo69BExAsync(RFc, Nothing)
        End Sub
        
        Public Overloads Sub GetHistorialArticulo69BExAsync(ByVal RFc As String, ByVal userState As Object)
            If (Me.GetHistorialArticulo69BExOperationCompleted Is Nothing) Then
                Me.GetHistorialArticulo69BExOperationCompleted = AddressOf Me.OnGetHistorialArticulo69BExOperationCompleted
            End If
            Me.InvokeAsync("GetHistorialArticulo69BEx", New Object() {RFc}, Me.GetHistorialArticulo69BExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The last per-operation handler. Like the others, it does nothing when
        ''' GetHistorialArticulo69BExCompleted has no subscriber.
        ''' </summary>
        Private Sub OnGetHistorialArticulo69BExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHistorialArticulo69BExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHistorialArticulo69BExCompleted(Me, New GetHistorialArticulo69BExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Makes the base class's cancel method public. Only a pending call started with the same
        ''' userState object is cancelled, and its Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Counts an endpoint as local only when it parses as an absolute URI whose host is
        ''' localhost, in any letter case, and whose port is 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            ' Nothing and String.Empty return False before parsing, so the check can be run on an
            ' unset base URL.
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. The
            ' exception propagates to whichever constructor or Url setter asked.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            ' Port is the explicit port or the scheme's default, so a localhost URL with no port
            ' (80 for http, 443 for https) fails the test. The host is compared as text, so a
            ' numeric loopback address does not count as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
