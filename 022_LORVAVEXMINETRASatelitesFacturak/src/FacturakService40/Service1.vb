' Calls a remote SOAP service over HTTP and exposes its fifteen operations as ordinary methods on
' one proxy class that inherits SoapHttpClientProtocol. Every operation comes in three forms: a
' blocking function that hands the operation name and an argument array to the base Invoke and
' casts the first returned value, a pair of Async overloads that start the same call through
' InvokeAsync, and a private callback that turns the finished call into a typed Completed event.
' The endpoint address is read from the application settings at construction. The shadowed Url and
' UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly field, so that
' moving from a local test address to a remote one can switch automatic credentials off unless the
' caller chose them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace FacturakService40
    
    ''' <summary>
    ''' The binding name and the tempuri namespace here, together with each method's
    ''' SoapDocumentMethod attribute, fix the SOAP action and element namespaces written on the
    ''' wire, so they must match what the server expects. DebuggerStepThrough makes the debugger
    ''' step over these members, and the designer category keeps the class opening in code view.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached SendOrPostCallback per operation. Each stays Nothing until the first Async
        ''' call for that operation assigns it, and it is then reused by every later call, so no new
        ''' delegate is built per request.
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
        ''' True once a caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local URL. While it is False, the Url setter may switch default credentials off by
        ''' itself when the address moves away from a local server.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the address from the application settings, then picks the credential mode. Local
        ''' test servers get the current Windows credentials automatically, and any other address
        ''' leaves the choice to the caller.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter below, so its credential check
            ' already runs here, with the flag still at its default False.
            Me.Url = My.MySettings.Default.eFacturasCore_v4_0_0_0_FacturakService40_Service1
            ' Example: a settings URL with host localhost and port 8080 counts as local, so
            ' default credentials are switched on. The same host on port 80, or any other host,
            ' takes the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed property, which sets the flag to True,
                ' so the reset on the next line must come after it or the automatic choice would
                ' look like the caller's.
                Me.UseDefaultCredentials = true
                ' Left False so that a later switch of Url to a remote host can undo the
                ' credentials that were turned on automatically just above.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote start address is treated as an explicit choice. Since only the
                ' constructor ever writes False, later Url changes never alter
                ' UseDefaultCredentials on this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that replacing the address can also undo the automatic local
        ''' credential choice. Reading it simply returns the base value.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local, the caller never
                ' set UseDefaultCredentials, and the new address is not local. For example, moving
                ' from localhost port 8080 to a remote host clears default credentials, while
                ' moving from one local port to another keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property rather than Me.UseDefaultCredentials, so the flag
                    ' stays False and this automatic change is not mistaken for a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check has to look at
                ' the old base value to know whether the current address was local.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment by a caller is remembered in the flag,
        ''' which then stops the Url setter from overriding that choice.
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
        ''' Each Completed event is raised at most once per finished Async call of its operation,
        ''' and only while a handler is attached. Handlers receive the results, any error, the
        ''' cancelled flag and the userState passed when the call started.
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
        ''' The SoapDocumentMethod attribute gives the SOAP action and namespaces. With the Literal
        ''' use and Wrapped style, the arguments are placed inside an element named after the
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array, because VB array bounds give the highest
            ' index and -1 leaves no elements, so the request carries no parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Invoke returns the response values in order. Index 0 holds the operation's return
            ' value, which is cast back to String here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that forwards Nothing as userState, so the completion event reports
        ''' Nothing as its UserState.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call without blocking the caller. The completion delegate is created on the
        ''' first call only and stored in the field for reuse.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' The name string must equal this class's method name, because Invoke and InvokeAsync
            ' look up the method's SOAP attributes by that name. Renaming the function without
            ' changing the string breaks the call.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion that InvokeAsync delivers. arg is the InvokeCompletedEventArgs
        ''' built by the base class.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden backing field VB creates for the event. It is
            ' Nothing when no handler is attached, and the outcome is then dropped without
            ' building event args.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed into the typed args, so a
                ' handler sees the reply together with any failure or cancellation.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With the Wrapped style, each parameter name becomes an XML element name in the request.
        ''' Renaming emisorRFC, numCertificado or fechaemisionCFD therefore changes what the server
        ''' receives, and the Date goes out as an XML dateTime value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CertificateIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date) As String
            ' Invoke pairs the array items with the method's parameters by position, so the order
            ' here must match the signature exactly.
            Dim results() As Object = Me.Invoke("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same as the overload below, with Nothing as userState.
        ''' </summary>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date)
            Me.CertificateIsValidAsync(emisorRFC, numCertificado, fechaemisionCFD, Nothing)
        End Sub
        
        ''' <summary>
        ''' The three arguments are captured in a new array for this call only, so later changes to
        ''' caller variables do not affect the request.
        ''' </summary>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date, ByVal userState As Object)
            If (Me.CertificateIsValidOperationCompleted Is Nothing) Then
                Me.CertificateIsValidOperationCompleted = AddressOf Me.OnCertificateIsValidOperationCompleted
            End If
            Me.InvokeAsync("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD}, Me.CertificateIsValidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Unpacks the base completion args and raises CertificateIsValidCompleted, but only when
        ''' at least one handler is attached.
        ''' </summary>
        Private Sub OnCertificateIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.CertificateIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CertificateIsValidCompleted(Me, New CertificateIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' All five values, including the approval year and folio, travel as strings, so this proxy
        ''' performs no numeric or format checking before sending them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FoliosIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
            ' The reply's first value is cast to String. A non-string value would make CType throw
            ' InvalidCastException here.
            Dim results() As Object = Me.Invoke("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the userState overload with Nothing.
        ''' </summary>
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String)
            Me.FoliosIsValidAsync(emisorRFC, numAprobac, anioAprobac, serie, folio, Nothing)
        End Sub
        
        ''' <summary>
        ''' Reuses the cached callback after the first call, so running many folio checks at once
        ''' shares one delegate.
        ''' </summary>
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String, ByVal userState As Object)
            If (Me.FoliosIsValidOperationCompleted Is Nothing) Then
                Me.FoliosIsValidOperationCompleted = AddressOf Me.OnFoliosIsValidOperationCompleted
            End If
            Me.InvokeAsync("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio}, Me.FoliosIsValidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the asynchronous folio check ends and raises FoliosIsValidCompleted only if
        ''' someone listens.
        ''' </summary>
        Private Sub OnFoliosIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.FoliosIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FoliosIsValidCompleted(Me, New FoliosIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a whole DataTable plus two enum values and a directory string. The table is
        ''' serialized as XML into the SOAP body, and the enums are written by member name, so
        ''' renaming an enum member changes the wire value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' The parameter named eCFDDirection shares its name with its enum type. Inside this
            ' method the name refers to the parameter value that goes into the array.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            ' The DataTable returned is rebuilt from the response XML, so it is a separate object
            ' from dtCFDIn even if the server echoes the same rows.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        ''' <summary>
        ''' Same as the overload below, with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsWebServiceAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the DataTable validation without blocking. The whole table is serialized when the
        ''' request is sent, so it should not be changed while the call is pending.
        ''' </summary>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateSATRequirementsWebServiceOperationCompleted
            End If
            Me.InvokeAsync("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ValidateSATRequirementsWebServiceCompleted with the rebuilt table, or with the
        ''' error if the call failed.
        ''' </summary>
        Private Sub OnValidateSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsWebServiceCompleted(Me, New ValidateSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same argument list and return type as ValidateSATRequirementsWebService, but bound to
        ''' its own SOAP action and operation name, so the two cannot be swapped by changing only
        ''' the string passed to Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsDetallado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' The argument order matches ValidateSATRequirementsWebService, which keeps callers of
            ' either method interchangeable at the call site.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsDetalladoAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches its own delegate, separate from the non-detailed variant, so each completion
        ''' reaches the matching event.
        ''' </summary>
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsDetalladoOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsDetalladoOperationCompleted = AddressOf Me.OnValidateSATRequirementsDetalladoOperationCompleted
            End If
            Me.InvokeAsync("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsDetalladoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ValidateSATRequirementsDetalladoCompleted only when handlers are attached.
        ''' </summary>
        Private Sub OnValidateSATRequirementsDetalladoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsDetalladoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsDetalladoCompleted(Me, New ValidateSATRequirementsDetalladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the XML document as one string. It is escaped as element text inside the SOAP
        ''' body, so markup in the string cannot break the envelope.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebService(ByVal CFDXMLString As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString})
            ' The reply is a DataTable rather than a string, rebuilt from the response XML.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String)
            Me.ValidateStringXMLSATRequirementsWebServiceAsync(CFDXMLString, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the XML string without blocking, with the same single-argument array as the
        ''' blocking form.
        ''' </summary>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceOperationCompleted
            End If
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString}, Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ValidateStringXMLSATRequirementsWebServiceCompleted with the table or the
        ''' failure.
        ''' </summary>
        Private Sub OnValidateStringXMLSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceCompleted(Me, New ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Total is sent as a string, so its formatting, such as the decimal separator and digit
        ''' count, is exactly what the caller supplies. Nothing here converts or checks it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaCFDI(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String) As String
            ' The four values are sent in the order issuer, receiver, total and UUID, matching the
            ' parameter list.
            Dim results() As Object = Me.Invoke("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String)
            Me.ConsultaCFDIAsync(EmisorRFC, ReceptorRFC, Total, UUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the query without blocking. The result arrives through ConsultaCFDICompleted.
        ''' </summary>
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String, ByVal userState As Object)
            If (Me.ConsultaCFDIOperationCompleted Is Nothing) Then
                Me.ConsultaCFDIOperationCompleted = AddressOf Me.OnConsultaCFDIOperationCompleted
            End If
            Me.InvokeAsync("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID}, Me.ConsultaCFDIOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConsultaCFDICompleted when handlers exist. Otherwise the reply is discarded.
        ''' </summary>
        Private Sub OnConsultaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaCFDICompleted(Me, New ConsultaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The argument is a plain String with no base64Binary mapping, so this proxy applies no
        ''' encoding of its own. Whatever text the caller passes is sent as is, and the reply is a
        ''' String rather than the DataTable of the non-B64 variant.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebServiceB64", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebServiceB64(ByVal CfdXmlB64 As String) As String
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64})
            ' The returned String is handed back unchanged. Any decoding it needs is left to the
            ' caller.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String)
            Me.ValidateStringXMLSATRequirementsWebServiceB64Async(CfdXmlB64, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the string validation without blocking, using its own cached delegate.
        ''' </summary>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted
            End If
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64}, Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ValidateStringXMLSATRequirementsWebServiceB64Completed only when handlers are
        ''' attached.
        ''' </summary>
        Private Sub OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceB64CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceB64Completed(Me, New ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a CLS_ImportResultInfo rebuilt by XmlSerializer from the response, so only its
        ''' serializable public members carry data back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportXML(ByVal ProjectId As Integer, ByVal CFDXMLString As String) As CLS_ImportResultInfo
            ' ProjectId is boxed into the argument array and written as an integer element before
            ' the XML string.
            Dim results() As Object = Me.Invoke("ImportXML", New Object() {ProjectId, CFDXMLString})
            Return CType(results(0),CLS_ImportResultInfo)
        End Function
        
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String)
            Me.ImportXMLAsync(ProjectId, CFDXMLString, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the import without blocking. The result object is delivered through
        ''' ImportXMLCompleted.
        ''' </summary>
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ImportXMLOperationCompleted Is Nothing) Then
                Me.ImportXMLOperationCompleted = AddressOf Me.OnImportXMLOperationCompleted
            End If
            Me.InvokeAsync("ImportXML", New Object() {ProjectId, CFDXMLString}, Me.ImportXMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ImportXMLCompleted with the rebuilt result object or the error.
        ''' </summary>
        Private Sub OnImportXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportXMLCompleted(Me, New ImportXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return-value attribute maps the reply to base64Binary, so the PDF bytes arrive
        ''' already decoded into a Byte array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComprobantePDF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComprobantePDF(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetComprobantePDF", New Object() {ProjectId, ComprobanteId})
            ' CType leaves a Nothing result as Nothing, so callers must handle a missing array
            ' before writing it anywhere.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer)
            Me.GetComprobantePDFAsync(ProjectId, ComprobanteId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the PDF download without blocking. Large documents then do not hold up the
        ''' calling thread.
        ''' </summary>
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer, ByVal userState As Object)
            If (Me.GetComprobantePDFOperationCompleted Is Nothing) Then
                Me.GetComprobantePDFOperationCompleted = AddressOf Me.OnGetComprobantePDFOperationCompleted
            End If
            Me.InvokeAsync("GetComprobantePDF", New Object() {ProjectId, ComprobanteId}, Me.GetComprobantePDFOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetComprobantePDFCompleted with the byte array or the error.
        ''' </summary>
        Private Sub OnGetComprobantePDFOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetComprobantePDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetComprobantePDFCompleted(Me, New GetComprobantePDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nine arguments in a fixed order. FileData is marked base64Binary, so the bytes are
        ''' Base64-encoded into the request, which grows the payload by about a third; for example,
        ''' 3,000 bytes become 4,000 characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadRPTFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadRPTFile(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer) As Integer
            Dim results() As Object = Me.Invoke("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec})
            ' If results(0) were Nothing, CType to Integer would yield 0 rather than throw, so a
            ' zero reply cannot be told apart from a missing one here.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer)
            Me.UploadRPTFileAsync(SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec, Nothing)
        End Sub
        
        ''' <summary>
        ''' The byte array goes into the argument list by reference and is encoded only when the
        ''' request is written, so it should stay unchanged until the call completes.
        ''' </summary>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal userState As Object)
            If (Me.UploadRPTFileOperationCompleted Is Nothing) Then
                Me.UploadRPTFileOperationCompleted = AddressOf Me.OnUploadRPTFileOperationCompleted
            End If
            Me.InvokeAsync("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec}, Me.UploadRPTFileOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UploadRPTFileCompleted with the returned integer or the error.
        ''' </summary>
        Private Sub OnUploadRPTFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadRPTFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadRPTFileCompleted(Me, New UploadRPTFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only the request id and returns the status as an Integer. No range check is made
        ''' on either side of the call here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStatusForRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            Dim results() As Object = Me.Invoke("GetStatusForRequest", New Object() {idRequest})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer)
            Me.GetStatusForRequestAsync(idRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the status query without blocking. Repeated polling reuses the same cached
        ''' delegate.
        ''' </summary>
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetStatusForRequestOperationCompleted Is Nothing) Then
                Me.GetStatusForRequestOperationCompleted = AddressOf Me.OnGetStatusForRequestOperationCompleted
            End If
            Me.InvokeAsync("GetStatusForRequest", New Object() {idRequest}, Me.GetStatusForRequestOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetStatusForRequestCompleted only when handlers are attached.
        ''' </summary>
        Private Sub OnGetStatusForRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStatusForRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStatusForRequestCompleted(Me, New GetStatusForRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a CLS_ReportInfo deserialized from the response for the given request id.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(ByVal idRequest As Integer) As CLS_ReportInfo
            Dim results() As Object = Me.Invoke("GetReportInfo", New Object() {idRequest})
            Return CType(results(0),CLS_ReportInfo)
        End Function
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer)
            Me.GetReportInfoAsync(idRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the report info query without blocking.
        ''' </summary>
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetReportInfoOperationCompleted Is Nothing) Then
                Me.GetReportInfoOperationCompleted = AddressOf Me.OnGetReportInfoOperationCompleted
            End If
            Me.InvokeAsync("GetReportInfo", New Object() {idRequest}, Me.GetReportInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetReportInfoCompleted with the rebuilt object or the error.
        ''' </summary>
        Private Sub OnGetReportInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetReportInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetReportInfoCompleted(Me, New GetReportInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The three arguments are sent in the order ProgramSec, IdSec and RFC. A Nothing reply
        ''' would cast to False, which looks the same as a negative answer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
            Dim results() As Object = Me.Invoke("ExistRequest", New Object() {ProgramSec, IdSec, RFC})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String)
            Me.ExistRequestAsync(ProgramSec, IdSec, RFC, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the existence check without blocking. The Boolean answer comes through
        ''' ExistRequestCompleted.
        ''' </summary>
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String, ByVal userState As Object)
            If (Me.ExistRequestOperationCompleted Is Nothing) Then
                Me.ExistRequestOperationCompleted = AddressOf Me.OnExistRequestOperationCompleted
            End If
            Me.InvokeAsync("ExistRequest", New Object() {ProgramSec, IdSec, RFC}, Me.ExistRequestOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ExistRequestCompleted only when handlers are attached.
        ''' </summary>
        Private Sub OnExistRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistRequestCompleted(Me, New ExistRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the issuer RFC and two Dates as dateTime values. Nothing here checks that
        ''' FechaInicio is not later than FechaFin, so an inverted range reaches the server
        ''' unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCFDIsXFechas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin})
            ' The rows come back as a DataTable rebuilt from the response XML.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date)
            Me.GetCFDIsXFechasAsync(EmisorRFC, FechaInicio, FechaFin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the date-range query without blocking, using the last of the cached delegates.
        ''' </summary>
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date, ByVal userState As Object)
            If (Me.GetCFDIsXFechasOperationCompleted Is Nothing) Then
                Me.GetCFDIsXFechasOperationCompleted = AddressOf Me.OnGetCFDIsXFechasOperationCompleted
            End If
            Me.InvokeAsync("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin}, Me.GetCFDIsXFechasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetCFDIsXFechasCompleted with the table or the error.
        ''' </summary>
        Private Sub OnGetCFDIsXFechasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCFDIsXFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCFDIsXFechasCompleted(Me, New GetCFDIsXFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes straight to the base class, which cancels the pending asynchronous call started
        ''' with this same userState object. That call's Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an address as a local test server only when its host is localhost in any letter
        ''' case and its port is 1024 or above. The constructor and the Url setter rely on this to
        ''' decide about default credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL returns False before any Uri parsing, because constructing a Uri from
            ' Nothing would throw.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address throws UriFormatException here. The exception
            ' reaches the constructor or the Url setter that asked.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: localhost on port 8080 gives 8080 >= 1024 and a matching host, so the
            ' result is True. localhost on the default HTTP port 80 gives False, as does a remote
            ' host on port 8080.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
