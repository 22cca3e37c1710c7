' Client-side proxy that turns calls on Service1 into SOAP document/literal requests to a remote
' web service and turns the replies back into .NET values. Each remote operation has a blocking
' method that calls Invoke and casts element 0 of the returned array. Each also has a pair of
' Async overloads that call InvokeAsync with a cached callback, which repackages the
' InvokeCompletedEventArgs into an operation-specific Completed event. The constructor reads the
' endpoint from application settings. The shadowed Url and UseDefaultCredentials properties share
' the useDefaultCredentialsSetExplicitly flag. Through it, default credentials switched on
' automatically for a localhost endpoint are switched off again when the URL moves elsewhere,
' unless a caller set them. Results, errors and the caller's userState from an Async call come
' back only through those events.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakMxService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field caches the SendOrPostCallback for one operation. It stays
        ''' Nothing until the first Async call of that operation, which points it at the matching
        ''' private On...OperationCompleted method; later calls reuse that delegate.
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
        ''' True once a caller has assigned UseDefaultCredentials, and also when the constructor's
        ''' starting URL is not local. While it is False, the Url setter may switch default
        ''' credentials off when the endpoint leaves localhost.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter, not MyBase.Url. The base URL is still unset
            ' here, so the setter's local-to-remote check fails on its first condition and the
            ' value is simply stored.
            Me.Url = My.MySettings.Default.eFacturasCore_FacturakMxService_Service1
            ' A malformed settings value throws UriFormatException here, during construction.
            ' Example: a localhost endpoint on port 8080 takes this branch; the same host on port
            ' 80, or any other host, takes the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed property, which sets the flag to True. The next
                ' line must therefore reset it to False; swapping the two lines would leave the
                ' flag True, and the Url setter would never undo this automatic choice.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting URL the flag is marked True, so later Url changes never
                ' touch UseDefaultCredentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than Overrides: the credential logic runs only when the property is
        ''' reached through a Service1-typed reference. Code holding the object as
        ''' SoapHttpClientProtocol or WebClientProtocol sets the base URL directly and skips it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credentials were
                ' switched on by the constructor rather than by a caller, and the new URL is not
                ' local. AndAlso stops early, so the new value is only parsed here when the first
                ' two are True. Example: moving from localhost:8080 to a remote host turns default
                ' credentials off; moving between two localhost high ports keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so the flag stays False; going through the shadowed
                    ' property would mark the choice as explicit. Nothing turns credentials back
                    ' on, so moving back to localhost afterwards leaves them off.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the check, because the check has to read the
                ' old one from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the choice as the caller's and disables
        ''' the automatic switch-off in the Url setter from then on.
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
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event CertificateIsValidCompleted As CertificateIsValidCompletedEventHandler
        
        '''<remarks/>
        Public Event FoliosIsValidCompleted As FoliosIsValidCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateSATRequirementsWebServiceCompleted As ValidateSATRequirementsWebServiceCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateSATRequirementsDetalladoCompleted As ValidateSATRequirementsDetalladoCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateStringXMLSATRequirementsWebServiceCompleted As ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultaCFDICompleted As ConsultaCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateStringXMLSATRequirementsWebServiceB64Completed As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler
        
        '''<remarks/>
        Public Event ImportXMLCompleted As ImportXMLCompletedEventHandler
        
        '''<remarks/>
        Public Event GetComprobantePDFCompleted As GetComprobantePDFCompletedEventHandler
        
        '''<remarks/>
        Public Event UploadRPTFileCompleted As UploadRPTFileCompletedEventHandler
        
        '''<remarks/>
        Public Event GetStatusForRequestCompleted As GetStatusForRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event GetReportInfoCompleted As GetReportInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event ExistRequestCompleted As ExistRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event GetCFDIsXFechasCompleted As GetCFDIsXFechasCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty argument array, since this operation takes no
            ' parameters. Invoke looks up the SOAP metadata by the method-name string, so that
            ' string must equal the name of this .NET method. The call blocks until the reply
            ' arrives and throws a SoapException on a SOAP fault.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Element 0 of the results array is the return value; further elements would hold
            ' ByRef parameters, which none of these operations declare.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Passing Nothing means the Completed event reports a Nothing UserState, so handlers
            ' cannot tell apart concurrent calls started through this overload.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created on first use and kept in the field, so every later
            ' HelloWorld call shares one callback instead of allocating a new one.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call finishes, the callback is posted through
            ' the synchronization context that was current here, so a caller on a UI thread
            ' receives its event on that thread.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Takes the InvokeCompletedEventArgs as Object because SendOrPostCallback passes a single
        ''' Object argument.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the delegate field Visual Basic declares behind the
            ' HelloWorldCompleted event. When no handler is attached, the result, including any
            ' error, is dropped without being raised.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the
                ' operation-specific args. Nothing here inspects Error or Cancelled, so a handler
                ' must check them before using the result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CertificateIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date) As String
            ' Invoke maps array elements to this method's parameters by position, so the order
            ' emisorRFC, numCertificado, fechaemisionCFD must match the parameter list. The Date
            ' is written as an XML dateTime value.
            Dim results() As Object = Me.Invoke("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date)
            ' Delegates to the four-argument overload with a Nothing userState, so both overloads
            ' share one dispatch path.
            Me.CertificateIsValidAsync(emisorRFC, numCertificado, fechaemisionCFD, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date, ByVal userState As Object)
            If (Me.CertificateIsValidOperationCompleted Is Nothing) Then
                Me.CertificateIsValidOperationCompleted = AddressOf Me.OnCertificateIsValidOperationCompleted
            End If
            ' Uses the same positional array as the synchronous call. InvokeAsync reads the same
            ' SoapDocumentMethod metadata by name, so the two arrays must stay in step.
            Me.InvokeAsync("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD}, Me.CertificateIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnCertificateIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.CertificateIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CertificateIsValidCompleted(Me, New CertificateIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FoliosIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
            ' All five parameters travel as Strings, so anioAprobac and folio are sent exactly as
            ' the caller formats them; no trimming or checking happens on this side.
            Dim results() As Object = Me.Invoke("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String)
            Me.FoliosIsValidAsync(emisorRFC, numAprobac, anioAprobac, serie, folio, Nothing)
        End Sub
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' eCFDDirection and ImportStatusCFD are enums, which the XML serializer writes by
            ' member name. dtCFDIn is a DataTable, which is written with its schema; it must have
            ' a TableName set, or serialization fails before anything is sent.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            ' The returned table is deserialized from the reply, so its columns come from the
            ' schema the service sends back.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsWebServiceAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateSATRequirementsWebServiceOperationCompleted
            End If
            ' Same four arguments in the same order as the synchronous call; the Completed event
            ' delivers the resulting DataTable or the error.
            Me.InvokeAsync("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsWebServiceCompleted(Me, New ValidateSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsDetallado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' Same argument list and types as ValidateSATRequirementsWebService but a separate
            ' SOAP action. Only the attribute's action name and the Invoke string differ, so each
            ' pair must be renamed together.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsDetalladoAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebService(ByVal CFDXMLString As String) As System.Data.DataTable
            ' The XML travels as an ordinary string element, so the serializer escapes its markup
            ' rather than embedding it as XML; callers pass the text, not a parsed document.
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String)
            Me.ValidateStringXMLSATRequirementsWebServiceAsync(CFDXMLString, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceOperationCompleted
            End If
            ' The callback is cached on first use, and the String argument is sent as-is.
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString}, Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceCompleted(Me, New ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaCFDI(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String) As String
            ' Total is a String, so its decimal format is whatever the caller produces; the proxy
            ' does not normalize it.
            Dim results() As Object = Me.Invoke("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String)
            Me.ConsultaCFDIAsync(EmisorRFC, ReceptorRFC, Total, UUID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String, ByVal userState As Object)
            If (Me.ConsultaCFDIOperationCompleted Is Nothing) Then
                Me.ConsultaCFDIOperationCompleted = AddressOf Me.OnConsultaCFDIOperationCompleted
            End If
            ' Four positional arguments, in the same order as the synchronous call.
            Me.InvokeAsync("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID}, Me.ConsultaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaCFDICompleted(Me, New ConsultaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebServiceB64", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebServiceB64(ByVal CfdXmlB64 As String) As String
            ' The parameter is a plain String, not a Byte() marked base64Binary, so the proxy does
            ' no encoding of its own and sends the text unchanged. The reply is a String, unlike
            ' the DataTable returned by ValidateStringXMLSATRequirementsWebService.
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String)
            Me.ValidateStringXMLSATRequirementsWebServiceB64Async(CfdXmlB64, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted
            End If
            ' The Completed event for this operation carries the String result.
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64}, Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceB64CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceB64Completed(Me, New ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportXML(ByVal ProjectId As Integer, ByVal CFDXMLString As String) As CLS_ImportResultInfo
            ' ProjectId is written as an integer element. The reply is deserialized into a
            ' CLS_ImportResultInfo, whose serialized shape must match the reply element for its
            ' members to be filled.
            Dim results() As Object = Me.Invoke("ImportXML", New Object() {ProjectId, CFDXMLString})
            Return CType(results(0),CLS_ImportResultInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String)
            Me.ImportXMLAsync(ProjectId, CFDXMLString, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ImportXMLOperationCompleted Is Nothing) Then
                Me.ImportXMLOperationCompleted = AddressOf Me.OnImportXMLOperationCompleted
            End If
            ' Two positional arguments; ProjectId comes first, as in the synchronous call.
            Me.InvokeAsync("ImportXML", New Object() {ProjectId, CFDXMLString}, Me.ImportXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnImportXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportXMLCompleted(Me, New ImportXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComprobantePDF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComprobantePDF(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The return value is marked base64Binary, so the PDF arrives Base64-encoded inside
            ' the XML and is decoded into a Byte(). Every 3 bytes travel as 4 characters, so a
            ' 300,000-byte file takes 400,000 characters on the wire.
            Dim results() As Object = Me.Invoke("GetComprobantePDF", New Object() {ProjectId, ComprobanteId})
            ' The whole file is held in the returned array at once.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer)
            Me.GetComprobantePDFAsync(ProjectId, ComprobanteId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer, ByVal userState As Object)
            If (Me.GetComprobantePDFOperationCompleted Is Nothing) Then
                Me.GetComprobantePDFOperationCompleted = AddressOf Me.OnGetComprobantePDFOperationCompleted
            End If
            ' The Async overloads carry no base64Binary attribute. Decoding still happens because
            ' InvokeAsync uses the metadata of the synchronous GetComprobantePDF method, found by
            ' the same name.
            Me.InvokeAsync("GetComprobantePDF", New Object() {ProjectId, ComprobanteId}, Me.GetComprobantePDFOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetComprobantePDFOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetComprobantePDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetComprobantePDFCompleted(Me, New GetComprobantePDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadRPTFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadRPTFile(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer) As Integer
            ' FileData is marked base64Binary, so its bytes are encoded into the request body. The
            ' nine arguments are positional: swapping two Strings such as RFC and FileName would
            ' still serialize, putting each value under the other's element name.
            Dim results() As Object = Me.Invoke("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec})
            ' The Integer reply is unboxed with CType and returned as received.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer)
            ' FileData here has no XmlElement attribute; its encoding comes from the UploadRPTFile
            ' method's metadata, which InvokeAsync looks up by name.
            Me.UploadRPTFileAsync(SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal userState As Object)
            If (Me.UploadRPTFileOperationCompleted Is Nothing) Then
                Me.UploadRPTFileOperationCompleted = AddressOf Me.OnUploadRPTFileOperationCompleted
            End If
            Me.InvokeAsync("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec}, Me.UploadRPTFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadRPTFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadRPTFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadRPTFileCompleted(Me, New UploadRPTFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStatusForRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            ' The Integer status is returned as received; this code attaches no meaning to
            ' particular values.
            Dim results() As Object = Me.Invoke("GetStatusForRequest", New Object() {idRequest})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer)
            Me.GetStatusForRequestAsync(idRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetStatusForRequestOperationCompleted Is Nothing) Then
                Me.GetStatusForRequestOperationCompleted = AddressOf Me.OnGetStatusForRequestOperationCompleted
            End If
            ' A single Integer argument; the event's result carries the status Integer.
            Me.InvokeAsync("GetStatusForRequest", New Object() {idRequest}, Me.GetStatusForRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStatusForRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStatusForRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStatusForRequestCompleted(Me, New GetStatusForRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(ByVal idRequest As Integer) As CLS_ReportInfo
            ' The reply is deserialized into a CLS_ReportInfo, whose serialized members must match
            ' the reply element.
            Dim results() As Object = Me.Invoke("GetReportInfo", New Object() {idRequest})
            Return CType(results(0),CLS_ReportInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer)
            Me.GetReportInfoAsync(idRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetReportInfoOperationCompleted Is Nothing) Then
                Me.GetReportInfoOperationCompleted = AddressOf Me.OnGetReportInfoOperationCompleted
            End If
            ' Same single idRequest argument as the synchronous call.
            Me.InvokeAsync("GetReportInfo", New Object() {idRequest}, Me.GetReportInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetReportInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetReportInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetReportInfoCompleted(Me, New GetReportInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
            ' ProgramSec, IdSec and RFC are also parameters of UploadRPTFile, but there RFC comes
            ' before them and here it comes last. Check the order when moving values between the
            ' two calls.
            Dim results() As Object = Me.Invoke("ExistRequest", New Object() {ProgramSec, IdSec, RFC})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String)
            Me.ExistRequestAsync(ProgramSec, IdSec, RFC, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String, ByVal userState As Object)
            If (Me.ExistRequestOperationCompleted Is Nothing) Then
                Me.ExistRequestOperationCompleted = AddressOf Me.OnExistRequestOperationCompleted
            End If
            ' Three positional arguments in the order ProgramSec, IdSec, RFC.
            Me.InvokeAsync("ExistRequest", New Object() {ProgramSec, IdSec, RFC}, Me.ExistRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistRequestCompleted(Me, New ExistRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCFDIsXFechas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As System.Data.DataTable
            ' Both dates are sent as full XML dateTime values including their time part. A caller
            ' that wants whole days must set the times itself before calling.
            Dim results() As Object = Me.Invoke("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date)
            Me.GetCFDIsXFechasAsync(EmisorRFC, FechaInicio, FechaFin, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date, ByVal userState As Object)
            If (Me.GetCFDIsXFechasOperationCompleted Is Nothing) Then
                Me.GetCFDIsXFechasOperationCompleted = AddressOf Me.OnGetCFDIsXFechasOperationCompleted
            End If
            ' Same three arguments as the synchronous call; the event delivers the resulting
            ' DataTable.
            Me.InvokeAsync("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin}, Me.GetCFDIsXFechasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCFDIsXFechasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCFDIsXFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCFDIsXFechasCompleted(Me, New GetCFDIsXFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' HttpWebClientProtocol declares CancelAsync as Protected, and this Public Shadows
            ' wrapper exposes it. It targets the pending call started with the same userState
            ' object, so each concurrent call needs its own userState to be cancelled on its own.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local only when its host name is localhost, in any letter case, and its
        ''' port is 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before any parsing, which lets the constructor and the Url
            ' setter pass in a base URL that has not been set yet.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string, so a bad value
            ' fails here before any request is sent.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
