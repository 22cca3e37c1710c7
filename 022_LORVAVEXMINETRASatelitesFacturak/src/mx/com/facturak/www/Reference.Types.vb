' Holds the data types and asynchronous completion plumbing of the mx.com.facturak.www service.
' Each XML-typed class is a property bag over private backing fields that XmlSerializer fills and
' reads through its public properties, one child element per property in the service's XML
' namespace. For each operation a delegate names an AsyncCompletedEventArgs subclass that keeps
' the raw reply array. Reading its Result first calls RaiseExceptionIfNecessary, which throws if
' the call failed or was cancelled, then casts element 0 to the operation's return type.
' ImportXML, GetReportInfo and the Articulo69 Ex lookups return classes declared here.
Option Strict Off
Option Explicit On

''' The rest of the mx.com.facturak.www web service proxy that the web reference tool generates beside the client
''' class: its completion delegates and event arguments, and the service's own types.
Namespace mx.com.facturak.www

    ''' <summary>The document direction the service takes (same members as CLS_ComprobanteInfo.eCFDDirection).</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Enum eCFDDirection
        ''' <summary>
        ''' With no explicit values the members convert to 0, 1 and 2 in this order. XmlSerializer
        ''' sends the member name, so a rename changes the message, while a reorder changes only
        ''' Integer conversions.
        ''' </summary>
        FacturasEmitidas
        FacturasRecibidas
        RecibosEmitidos
    End Enum

    ''' <summary>
    ''' Reply type of ImportXML, which ImportXMLCompletedEventArgs.Result casts to.
    ''' SerializableAttribute allows runtime serialization of the fields, and DebuggerStepThrough
    ''' makes the debugger step over the accessors. XmlType places the type in the service's
    ''' namespace so XmlSerializer matches the response elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ImportResultInfo

        Inherits Object

        ''' <summary>
        ''' Each backing field starts at its type's default, so an element missing from the response
        ''' leaves False, Nothing or 0. For example, a reply without ComprobanteId reads as
        ''' ComprobanteId = 0.
        ''' </summary>
        Private resultField As Boolean

        Private errorMessageField As String

        ''' <summary>
        ''' HasError and Result are independent flags; nothing in this class ties one to the other,
        ''' so each holds exactly what the reply carried.
        ''' </summary>
        Private hasErrorField As Boolean

        Private comprobanteIdField As Integer

        ''' <summary>
        ''' XmlSerializer maps only public read-write properties, one child element per property
        ''' named exactly as the property. A property without a setter would not be filled from the
        ''' response.
        ''' </summary>
        Public Property Result() As Boolean
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing when the response carries no ErrorMessage element.
        ''' </summary>
        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property

        Public Property HasError() As Boolean
            Get
                Return Me.hasErrorField
            End Get
            Set
                Me.hasErrorField = value
            End Set
        End Property

        Public Property ComprobanteId() As Integer
            Get
                Return Me.comprobanteIdField
            End Get
            Set
                Me.comprobanteIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply type of GetReportInfo, which GetReportInfoCompletedEventArgs.Result casts to. The
    ''' lowercase property names are the element names, so renaming them to Pascal case would stop
    ''' the response from binding to them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ReportInfo

        Inherits Object

        Private fileNameField As String

        Private fileDataField() As Byte

        Public Property fileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType base64Binary makes XmlSerializer write the bytes as base64 text and decode them
        ''' back; a three-byte array becomes four characters. When fileData is Nothing, no element
        ''' is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property fileData() As Byte()
            Get
                Return Me.fileDataField
            End Get
            Set
                Me.fileDataField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Single lookup reply of ValidateArticulo69Ex and, as an array, of ValidateArticulo69ByListEx.
    ''' It mixes Date members, which XmlSerializer reads as xs:dateTime, with String members such as
    ''' Fha_Cambio_SAT that pass the text through unparsed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Articulo69response

        Inherits Object

        Private rFCField As String

        Private razonSocialField As String

        Private tipoField As String

        Private personaField As String

        ''' <summary>
        ''' Holds Date.MinValue until set, so a response without FechaInicial leaves that value,
        ''' which a caller can tell apart from a real date.
        ''' </summary>
        Private fechaInicialField As Date

        Private fechaPublicacionField As Date

        ''' <summary>
        ''' IsArticulo69 and HasError both default to False, so a reply that carries neither element
        ''' reads as not flagged and without error.
        ''' </summary>
        Private isArticulo69Field As Boolean

        Private hasErrorField As Boolean

        Private messageField As String

        ''' <summary>
        ''' Kept as String, unlike FechaInicial and FechaPublicacion, so whatever format the service
        ''' sends arrives as is and any parsing is left to the caller.
        ''' </summary>
        Private fha_Cambio_SATField As String

        Private fha_Cambio_DocField As String

        ''' <summary>
        ''' The element name follows the property, so this maps to an RFC element, not to the field
        ''' name rFCField.
        ''' </summary>
        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set
                Me.rFCField = value
            End Set
        End Property

        Public Property RazonSocial() As String
            Get
                Return Me.razonSocialField
            End Get
            Set
                Me.razonSocialField = value
            End Set
        End Property

        Public Property Tipo() As String
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property

        Public Property Persona() As String
            Get
                Return Me.personaField
            End Get
            Set
                Me.personaField = value
            End Set
        End Property

        Public Property FechaInicial() As Date
            Get
                Return Me.fechaInicialField
            End Get
            Set
                Me.fechaInicialField = value
            End Set
        End Property

        Public Property FechaPublicacion() As Date
            Get
                Return Me.fechaPublicacionField
            End Get
            Set
                Me.fechaPublicacionField = value
            End Set
        End Property

        Public Property IsArticulo69() As Boolean
            Get
                Return Me.isArticulo69Field
            End Get
            Set
                Me.isArticulo69Field = value
            End Set
        End Property

        Public Property HasError() As Boolean
            Get
                Return Me.hasErrorField
            End Get
            Set
                Me.hasErrorField = value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property

        Public Property Fha_Cambio_SAT() As String
            Get
                Return Me.fha_Cambio_SATField
            End Get
            Set
                Me.fha_Cambio_SATField = value
            End Set
        End Property

        Public Property Fha_Cambio_Doc() As String
            Get
                Return Me.fha_Cambio_DocField
            End Get
            Set
                Me.fha_Cambio_DocField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Detailed reply of ValidateArticulo69BEx and ValidateArticulo69BByListEx. It holds Info texts
    ''' and SAT/DOF Date pairs for presunto, desvirtuaron and definitivo, with the
    ''' sentenciafavorable members held as strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Articulo69Bresponse

        Inherits Object

        Private rFCField As String

        Private razonSocialField As String

        Private tipoField As String

        Private infoSATpresuntoField As String

        Private infoDOFpresuntoField As String

        Private infoDesvirtuaronField As String

        Private infoDefinitivoField As String

        ''' <summary>
        ''' Each of the six Date fields stays Date.MinValue when its element is missing. For
        ''' example, a reply with only the presunto dates leaves FechaSATdefinitivo at MinValue.
        ''' </summary>
        Private fechaSATpresuntoField As Date

        Private fechaDOFpresuntoField As Date

        Private fechaSATdesvirtuaronField As Date

        Private fechaDOFdesvirtuaronField As Date

        Private fechaSATdefinitivoField As Date

        Private fechaDOFdefinitivoField As Date

        Private isArticulo69Field As Boolean

        Private hasErrorField As Boolean

        Private messageField As String

        Private infosentenciafavorableField As String

        ''' <summary>
        ''' Unlike the Date pairs above, the sentenciafavorable date members are String. An empty or
        ''' free-form value therefore deserializes without the format error a Date member would
        ''' raise.
        ''' </summary>
        Private fechaSATsentenciafavorableField As String

        Private infosentenciafavorable2Field As String

        Private fechaDOFsentenciafavorableField As String

        Private fha_Cambio_SATField As String

        Private fha_Cambio_DocField As String

        ''' <summary>
        ''' XmlSerializer writes the properties as elements in the order they are declared here, so
        ''' moving a property changes the order of the elements sent.
        ''' </summary>
        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set
                Me.rFCField = value
            End Set
        End Property

        Public Property RazonSocial() As String
            Get
                Return Me.razonSocialField
            End Get
            Set
                Me.razonSocialField = value
            End Set
        End Property

        Public Property Tipo() As String
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property

        Public Property InfoSATpresunto() As String
            Get
                Return Me.infoSATpresuntoField
            End Get
            Set
                Me.infoSATpresuntoField = value
            End Set
        End Property

        Public Property InfoDOFpresunto() As String
            Get
                Return Me.infoDOFpresuntoField
            End Get
            Set
                Me.infoDOFpresuntoField = value
            End Set
        End Property

        Public Property InfoDesvirtuaron() As String
            Get
                Return Me.infoDesvirtuaronField
            End Get
            Set
                Me.infoDesvirtuaronField = value
            End Set
        End Property

        Public Property InfoDefinitivo() As String
            Get
                Return Me.infoDefinitivoField
            End Get
            Set
                Me.infoDefinitivoField = value
            End Set
        End Property

        Public Property FechaSATpresunto() As Date
            Get
                Return Me.fechaSATpresuntoField
            End Get
            Set
                Me.fechaSATpresuntoField = value
            End Set
        End Property

        Public Property FechaDOFpresunto() As Date
            Get
                Return Me.fechaDOFpresuntoField
            End Get
            Set
                Me.fechaDOFpresuntoField = value
            End Set
        End Property

        Public Property FechaSATdesvirtuaron() As Date
            Get
                Return Me.fechaSATdesvirtuaronField
            End Get
            Set
                Me.fechaSATdesvirtuaronField = value
            End Set
        End Property

        Public Property FechaDOFdesvirtuaron() As Date
            Get
                Return Me.fechaDOFdesvirtuaronField
            End Get
            Set
                Me.fechaDOFdesvirtuaronField = value
            End Set
        End Property

        Public Property FechaSATdefinitivo() As Date
            Get
                Return Me.fechaSATdefinitivoField
            End Get
            Set
                Me.fechaSATdefinitivoField = value
            End Set
        End Property

        Public Property FechaDOFdefinitivo() As Date
            Get
                Return Me.fechaDOFdefinitivoField
            End Get
            Set
                Me.fechaDOFdefinitivoField = value
            End Set
        End Property

        Public Property IsArticulo69() As Boolean
            Get
                Return Me.isArticulo69Field
            End Get
            Set
                Me.isArticulo69Field = value
            End Set
        End Property

        Public Property HasError() As Boolean
            Get
                Return Me.hasErrorField
            End Get
            Set
                Me.hasErrorField = value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property

        Public Property Infosentenciafavorable() As String
            Get
                Return Me.infosentenciafavorableField
            End Get
            Set
                Me.infosentenciafavorableField = value
            End Set
        End Property

        Public Property FechaSATsentenciafavorable() As String
            Get
                Return Me.fechaSATsentenciafavorableField
            End Get
            Set
                Me.fechaSATsentenciafavorableField = value
            End Set
        End Property

        Public Property Infosentenciafavorable2() As String
            Get
                Return Me.infosentenciafavorable2Field
            End Get
            Set
                Me.infosentenciafavorable2Field = value
            End Set
        End Property

        Public Property FechaDOFsentenciafavorable() As String
            Get
                Return Me.fechaDOFsentenciafavorableField
            End Get
            Set
                Me.fechaDOFsentenciafavorableField = value
            End Set
        End Property

        Public Property Fha_Cambio_SAT() As String
            Get
                Return Me.fha_Cambio_SATField
            End Get
            Set
                Me.fha_Cambio_SATField = value
            End Set
        End Property

        Public Property Fha_Cambio_Doc() As String
            Get
                Return Me.fha_Cambio_DocField
            End Get
            Set
                Me.fha_Cambio_DocField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Handler type for the HelloWorld completion; its e carries the outcome of the call and, once
    ''' that outcome is checked, the returned string.
    ''' </summary>
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

    ''' <summary>
    ''' The constructor is Friend, so only code in this assembly builds these arguments, handing
    ''' over the raw reply array together with the error, the cancel flag and the caller's state.
    ''' </summary>
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' Raw reply values; element 0 is the operation's return value, and Result is the only
        ''' member that reads it.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, and an InvalidOperationException when it was cancelled, so the
                ' cast below runs only for a completed call.
                Me.RaiseExceptionIfNecessary
                ' Converting a Nothing element to String yields Nothing, so a reply without the
                ' value gives Result = Nothing rather than an exception.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    Public Delegate Sub CertificateIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As CertificateIsValidCompletedEventArgs)

    Public Class CertificateIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The check is returned as the service's text, not as a Boolean, so a caller
                ' compares the string itself.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    Public Delegate Sub FoliosIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As FoliosIsValidCompletedEventArgs)

    Public Class FoliosIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Same String conversion as CertificateIsValid: a reply without the value gives
                ' Nothing.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsWebServiceCompletedEventArgs)

    Public Class ValidateSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The DataTable is rebuilt from the reply by the serializer. If element 0 holds another
        ''' type, the conversion throws InvalidCastException.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateSATRequirementsDetalladoCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsDetalladoCompletedEventArgs)

    Public Class ValidateSATRequirementsDetalladoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Same reading as ValidateSATRequirementsWebService, from the detailed variant's
                ' reply.
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs)

    Public Class ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the table built from the reply to the string-based validation; it is
                ' Nothing when element 0 is Nothing.
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs)

    Public Class ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike the other validations, this variant's result is a String.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    Public Delegate Sub ImportXMLCompletedEventHandler(ByVal sender As Object, ByVal e As ImportXMLCompletedEventArgs)

    Public Class ImportXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Error on these arguments covers only the call itself. CLS_ImportResultInfo.HasError and
        ''' ErrorMessage carry a failure the service reported inside a reply that arrived normally,
        ''' so both need checking.
        ''' </summary>
        Public ReadOnly Property Result() As CLS_ImportResultInfo
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0), CLS_ImportResultInfo)
            End Get
        End Property
    End Class

    Public Delegate Sub GetComprobantePDFCompletedEventHandler(ByVal sender As Object, ByVal e As GetComprobantePDFCompletedEventArgs)

    Public Class GetComprobantePDFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The bytes were decoded from base64 by the serializer. The property hands back
                ' the array held in results, so changes a handler makes to it are seen by later
                ' reads of Result.
                Return CType(Me.results(0), Byte())
            End Get
        End Property
    End Class

    Public Delegate Sub UploadRPTFileCompletedEventHandler(ByVal sender As Object, ByVal e As UploadRPTFileCompletedEventArgs)

    Public Class UploadRPTFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting to Integer unboxes element 0; under Visual Basic conversion rules a
                ' Nothing element becomes 0, so 0 can also mean the value was absent.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    Public Delegate Sub GetStatusForRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetStatusForRequestCompletedEventArgs)

    Public Class GetStatusForRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Integer conversion as UploadRPTFile, so a missing value reads as 0.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    Public Delegate Sub GetReportInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetReportInfoCompletedEventArgs)

    Public Class GetReportInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As CLS_ReportInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the CLS_ReportInfo declared above, with fileName and the decoded
                ' fileData.
                Return CType(Me.results(0), CLS_ReportInfo)
            End Get
        End Property
    End Class

    Public Delegate Sub ExistRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ExistRequestCompletedEventArgs)

    Public Class ExistRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element converts to False under Visual Basic rules, so a missing value
                ' reads the same as a reply of False.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    Public Delegate Sub GetCFDIsXFechasCompletedEventHandler(ByVal sender As Object, ByVal e As GetCFDIsXFechasCompletedEventArgs)

    Public Class GetCFDIsXFechasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the DataTable from the reply; if element 0 holds another type, the
                ' conversion throws InvalidCastException.
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69CompletedEventArgs)

    Public Class ValidateArticulo69CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Boolean reading as ExistRequest: an absent value converts to False.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69ExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69ExCompletedEventArgs)

    Public Class ValidateArticulo69ExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Articulo69response
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns a single Articulo69response. Its HasError and Message carry failures the
                ' service reports, separate from Error on these arguments.
                Return CType(Me.results(0), Articulo69response)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69ByListExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69ByListExCompletedEventArgs)

    Public Class ValidateArticulo69ByListExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Articulo69response()
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting a Nothing element gives Nothing, so check Result before looping over
                ' its Articulo69response entries.
                Return CType(Me.results(0), Articulo69response())
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69ByDTCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69ByDTCompletedEventArgs)

    Public Class ValidateArticulo69ByDTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the reply's table as a DataTable; a Nothing element yields Nothing.
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub GetFull69CompletedEventHandler(ByVal sender As Object, ByVal e As GetFull69CompletedEventArgs)

    Public Class GetFull69CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the full table of the plain lookup as a DataTable.
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub GetFull69BCompletedEventHandler(ByVal sender As Object, ByVal e As GetFull69BCompletedEventArgs)

    Public Class GetFull69BCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the full table of the B lookup, in the same way as GetFull69.
                Return CType(Me.results(0), System.Data.DataTable)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69BCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69BCompletedEventArgs)

    Public Class ValidateArticulo69BCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element converts to False here as well.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69BExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69BExCompletedEventArgs)

    Public Class ValidateArticulo69BExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Articulo69Bresponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the detailed Articulo69Bresponse, whose missing Date members hold
                ' Date.MinValue.
                Return CType(Me.results(0), Articulo69Bresponse)
            End Get
        End Property
    End Class

    Public Delegate Sub ValidateArticulo69BByListExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69BByListExCompletedEventArgs)

    Public Class ValidateArticulo69BByListExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Articulo69Bresponse()
            Get
                Me.RaiseExceptionIfNecessary
                ' An array of Articulo69Bresponse; as with the plain list variant, check Result
                ' for Nothing before iterating.
                Return CType(Me.results(0), Articulo69Bresponse())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler type for the history query of the plain lookup. Its argument class is
    ''' GetHistorialArticulo69ExCompletedEventArgs, so it cannot be swapped with the B variant
    ''' below.
    ''' </summary>
    Public Delegate Sub GetHistorialArticulo69ExCompletedEventHandler(ByVal sender As Object, ByVal e As GetHistorialArticulo69ExCompletedEventArgs)

    ''' <summary>
    ''' Handler type for the history query of the B lookup, typed by
    ''' GetHistorialArticulo69BExCompletedEventArgs.
    ''' </summary>
    Public Delegate Sub GetHistorialArticulo69BExCompletedEventHandler(ByVal sender As Object, ByVal e As GetHistorialArticulo69BExCompletedEventArgs)
End Namespace
