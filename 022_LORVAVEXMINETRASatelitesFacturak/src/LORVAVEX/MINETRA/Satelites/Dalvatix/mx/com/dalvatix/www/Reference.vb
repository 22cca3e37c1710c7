' Declares the data shapes and completion results for asynchronous calls to a SOAP web service.
' Four plain classes hold response data, and XmlSerializer maps their public read/write properties
' to and from XML elements. A set of AsyncCompletedEventArgs subclasses carries the outcome of
' each asynchronous call: each receives an object array of results with any exception, a cancelled
' flag and caller state, and its read-only properties cast fixed positions of that array to typed
' values. Every typed read first calls RaiseExceptionIfNecessary, so a failed or cancelled call
' surfaces as an exception when a property is read, not as a default value. Several event-args
' types hand back instances of the data classes declared first, by casting a slot to that class or
' to an array of it.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.LORVAVEX.MINETRA.Satelites.Dalvatix.mx.com.dalvatix.www

    ''' <summary>
    ''' Outcome record with a success flag, error text, an error flag and an integer id.
    ''' XmlSerializer writes and reads each public property as a child element named after the
    ''' property, in the XML namespace given by XmlTypeAttribute. Renaming a property therefore
    ''' changes the element it expects, and the serializer skips unknown elements by default, so the
    ''' value would quietly stay at its default. SerializableAttribute also lets runtime serializers
    ''' copy the private backing fields directly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ImportResultInfo

        Inherits Object

        ''' <summary>
        ''' Boolean defaults to False, so when the XML omits this element Result reads False, and
        ''' that cannot be told apart from an explicit False.
        ''' </summary>
        Private resultField As Boolean

        ''' <summary>
        ''' Stays Nothing when the element is absent; no empty-string substitution happens here, so
        ''' callers must allow for Nothing before using string members.
        ''' </summary>
        Private errorMessageField As String

        ''' <summary>
        ''' HasError, Result and ErrorMessage are separate values, and nothing in this class keeps
        ''' them consistent with each other; each has to be checked on its own.
        ''' </summary>
        Private hasErrorField As Boolean

        ''' <summary>
        ''' Integer defaults to 0, so a response that lacks this element yields ComprobanteId 0, the
        ''' same as an explicit zero.
        ''' </summary>
        Private comprobanteIdField As Integer

        Public Property Result() As Boolean
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property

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

        ''' <summary>
        ''' Element names come from property names and XML matching is case-sensitive, so an element
        ''' spelled comprobanteId would not fill this property.
        ''' </summary>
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
    ''' Flat record of 22 values: identity text, four info strings, six Date values, two flags, a
    ''' message, four sentence-related strings and two change strings. It follows the same
    ''' serialization rules as CLS_ImportResultInfo. ValidateArticulo69BExCompletedEventArgs casts
    ''' its first slot to this type, and ValidateArticulo69BByListExCompletedEventArgs casts to an
    ''' array of it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Articulo69Bresponse

        Inherits Object

        ''' <summary>
        ''' Only the backing field lowercases the first letter; the public property RFC is what sets
        ''' the element name, so the XML must use RFC in capitals.
        ''' </summary>
        Private rFCField As String

        Private razonSocialField As String

        Private tipoField As String

        Private infoSATpresuntoField As String

        Private infoDOFpresuntoField As String

        Private infoDesvirtuaronField As String

        Private infoDefinitivoField As String

        ''' <summary>
        ''' The six Date fields are parsed by XmlSerializer as xs:dateTime text; malformed text
        ''' makes the whole deserialization throw. Date cannot be Nothing, so an absent element
        ''' leaves Date.MinValue (midnight, 1 January 0001), and callers see that minimum value
        ''' rather than an empty date.
        ''' </summary>
        Private fechaSATpresuntoField As Date

        Private fechaDOFpresuntoField As Date

        Private fechaSATdesvirtuaronField As Date

        Private fechaDOFdesvirtuaronField As Date

        Private fechaSATdefinitivoField As Date

        Private fechaDOFdefinitivoField As Date

        ''' <summary>
        ''' IsArticulo69 and HasError are not tied together here; both default to False when absent,
        ''' so a response missing both elements reads as a negative result with no error.
        ''' </summary>
        Private isArticulo69Field As Boolean

        Private hasErrorField As Boolean

        ''' <summary>
        ''' Free text alongside HasError; the class does not require Message to be filled when
        ''' HasError is True.
        ''' </summary>
        Private messageField As String

        Private infosentenciafavorableField As String

        ''' <summary>
        ''' Unlike the six Date fields, this and the other sentence and change dates are String, so
        ''' XmlSerializer passes their text through unparsed. Any format checking or conversion
        ''' falls to the caller, and changing them to Date would make non-conforming text fail
        ''' deserialization instead.
        ''' </summary>
        Private fechaSATsentenciafavorableField As String

        Private infosentenciafavorable2Field As String

        Private fechaDOFsentenciafavorableField As String

        ''' <summary>
        ''' Text, not Date, in both response classes; the two Fha_Cambio values keep whatever format
        ''' the service sends.
        ''' </summary>
        Private fha_Cambio_SATField As String

        Private fha_Cambio_DocField As String

        ''' <summary>
        ''' Getters and setters pass values straight through with no validation or trimming, so a
        ''' null or empty RFC is stored exactly as received.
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
    ''' Smaller record of 11 values: RFC, name, type, persona, two Date values, two flags, a message
    ''' and two change strings. ValidateArticulo69ExCompletedEventArgs casts its first slot to this
    ''' type and ValidateArticulo69ByListExCompletedEventArgs to an array of it. It has the same
    ''' defaults as Articulo69Bresponse: Nothing for strings, False for flags, Date.MinValue for
    ''' dates.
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
        ''' FechaInicial and FechaPublicacion are Date, so an absent element reads as Date.MinValue,
        ''' and unparsable text fails deserialization.
        ''' </summary>
        Private fechaInicialField As Date

        Private fechaPublicacionField As Date

        Private isArticulo69Field As Boolean

        Private hasErrorField As Boolean

        Private messageField As String

        ''' <summary>
        ''' Kept as String, matching the same-named fields in Articulo69Bresponse, so the two
        ''' response classes can be compared text to text.
        ''' </summary>
        Private fha_Cambio_SATField As String

        Private fha_Cambio_DocField As String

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
    ''' Carries a file as a name plus its raw bytes; GetReportInfoCompletedEventArgs casts its
    ''' result slot to this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ReportInfo

        Inherits Object

        Private fileNameField As String

        ''' <summary>
        ''' Holds the whole file in memory as one array; its size is bounded only by what the
        ''' service sends.
        ''' </summary>
        Private fileDataField() As Byte

        ''' <summary>
        ''' The lowercase property names fileName and fileData become lowercase element names. XML
        ''' names are case-sensitive, so recasing these to match the other classes would stop them
        ''' from matching the service's elements.
        ''' </summary>
        Public Property fileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType base64Binary makes XmlSerializer write the bytes as base64 text and decode that
        ''' text on read. Every 3 bytes become 4 characters, so a 300-byte file travels as 400
        ''' characters.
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
    ''' The simplest completion type: the return value sits in slot 0 of results. The constructor is
    ''' Friend, so only code in this assembly can build instances. The base class keeps exception,
    ''' cancelled and userState and exposes them as Error, Cancelled and UserState, which can be
    ''' read without throwing. DebuggerStepThroughAttribute makes the debugger step over these
    ''' members when stepping through code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Stored by reference, not copied, since arrays are reference types; later changes by
        ''' whoever built the array show through every property read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' No check is made on results: a Nothing or too-short array is accepted here and only
        ''' fails when a property indexes it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws TargetInvocationException wrapping Error when
                ' Error is set, or InvalidOperationException when Cancelled is True. Only when
                ' neither holds does the cast below run.
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot returns Nothing. A Nothing results array throws
                ' NullReferenceException, and an empty array throws IndexOutOfRangeException at
                ' this index.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result is String, not Boolean, so callers receive whatever text sits in slot 0 and must
    ''' interpret it themselves.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same single-slot String pattern as the two classes above; the only difference is the type
    ''' name that handlers bind to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Slot 0 is cast to DataTable, which for a class type is a reference cast. An object of any
    ''' other type throws InvalidCastException, and Nothing passes through as Nothing, so callers
    ''' should check before reading Rows or Columns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidateSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same DataTable pattern as ValidateSATRequirementsWebServiceCompletedEventArgs; the table's
    ''' columns are whatever slot 0 holds and are not checked here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' DataTable result again; this type and the one above differ only in name, so handlers must be
    ''' attached to the matching event-args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike the DataTable variants, this one returns slot 0 as String; no table is built from
    ''' that text here, so any decoding is left to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Slot 0 is cast to CLS_ImportResultInfo. Once the cast succeeds, callers read Result,
    ''' HasError, ErrorMessage and ComprobanteId, which carry the defaults described on that class
    ''' when their elements were missing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ImportXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As CLS_ImportResultInfo
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_ImportResultInfo)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns the byte array held in slot 0 itself, not a copy, so a caller that changes it alters
    ''' what later reads of Result return.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' CType(Nothing, Integer) gives 0, so an empty slot cannot be told apart from a real zero. A
    ''' boxed non-Integer value goes through Visual Basic's runtime conversion: a boxed Long 7
    ''' yields 7, while a non-numeric string throws InvalidCastException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Integer result like UploadRPTFileCompletedEventArgs, with the same rule that a Nothing slot
    ''' reads as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Slot 0 is cast to CLS_ReportInfo; a Nothing slot returns Nothing, so check before reading
    ''' fileName or fileData.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),CLS_ReportInfo)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' CType(Nothing, Boolean) gives False, so an empty slot reads the same as a negative answer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' DataTable result; the same reference-cast rules apply as for
    ''' ValidateSATRequirementsWebServiceCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike the single-value types, this one reads eleven positions of results. The order is:
    ''' Result 0, RazonSocial 1, Tipo 2, Persona 3, FechaInicial 4, FechaPublicacion 5, IsArticulo69
    ''' 6, HasError 7, Message 8, Fha_Cambio_SAT 9, Fha_Cambio_Doc 10. The array must hold values in
    ''' exactly this order. It mirrors Articulo69response without an RFC slot and with a leading
    ''' Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidateArticulo69CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Must have at least 11 entries, indices 0 to 10, for every property to be readable; each
        ''' property indexes it independently.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Slot 0 is a Boolean kept separately from IsArticulo69 in slot 6; this class does not
        ''' relate the two.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        ''' <summary>
        ''' Every property repeats RaiseExceptionIfNecessary, so on a failed or cancelled call even
        ''' this secondary value throws instead of returning Nothing.
        ''' </summary>
        Public ReadOnly Property RazonSocial() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        Public ReadOnly Property Tipo() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property

        Public ReadOnly Property Persona() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),String)
            End Get
        End Property

        ''' <summary>
        ''' CType(Nothing, Date) gives Date.MinValue, so an empty slot 4 reads as 1 January 0001,
        ''' not as a missing date.
        ''' </summary>
        Public ReadOnly Property FechaInicial() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),Date)
            End Get
        End Property

        Public ReadOnly Property FechaPublicacion() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),Date)
            End Get
        End Property

        ''' <summary>
        ''' Slot 6; an empty slot reads False, the same as a negative answer.
        ''' </summary>
        Public ReadOnly Property IsArticulo69() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(6),Boolean)
            End Get
        End Property

        Public ReadOnly Property HasError() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(7),Boolean)
            End Get
        End Property

        ''' <summary>
        ''' Slot 8 text; there is no check that it is filled when HasError is True.
        ''' </summary>
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(8),String)
            End Get
        End Property

        Public ReadOnly Property Fha_Cambio_SAT() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(9),String)
            End Get
        End Property

        ''' <summary>
        ''' Slot 10 is the last; with a 10-entry array this read alone throws
        ''' IndexOutOfRangeException while the earlier properties still work.
        ''' </summary>
        Public ReadOnly Property Fha_Cambio_Doc() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(10),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same data as the multi-slot ValidateArticulo69 result, but delivered as one
    ''' Articulo69response object in slot 0, and this form includes RFC.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Articulo69response)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The cast succeeds only if the runtime array type is Articulo69response(); an Object()
    ''' holding those items throws InvalidCastException even though each element would cast. A
    ''' Nothing slot returns Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Articulo69response())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' DataTable result; rows and columns are whatever slot 0 holds, with no check here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' DataTable result; this type and GetFull69BCompletedEventArgs below share the same body and
    ''' differ only in name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' DataTable result, read the same way as GetFull69CompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reads 22 positions of results, indices 0 to 21. The slot order does not follow the property
    ''' order of Articulo69Bresponse: Tipo reads slot 15, after Message in 14, while the response
    ''' class lists Tipo third. The Boolean Result takes slot 0 where the response class has RFC.
    ''' Anyone matching the two must go by index, not by declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidateArticulo69BCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Must hold at least 22 entries for every property to be readable; a shorter array fails
        ''' only on the properties whose index lies past its end.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property RazonSocial() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        ''' <summary>
        ''' Slots 2 to 5 hold the four info strings in the same relative order as the response
        ''' class.
        ''' </summary>
        Public ReadOnly Property InfoSATpresunto() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property

        Public ReadOnly Property InfoDOFpresunto() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),String)
            End Get
        End Property

        Public ReadOnly Property InfoDesvirtuaron() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),String)
            End Get
        End Property

        Public ReadOnly Property InfoDefinitivo() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property

        ''' <summary>
        ''' Slots 6 to 11 are Dates; a Nothing slot reads as Date.MinValue, the same default as an
        ''' absent element in Articulo69Bresponse.
        ''' </summary>
        Public ReadOnly Property FechaSATpresunto() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(6),Date)
            End Get
        End Property

        Public ReadOnly Property FechaDOFpresunto() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(7),Date)
            End Get
        End Property

        Public ReadOnly Property FechaSATdesvirtuaron() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(8),Date)
            End Get
        End Property

        Public ReadOnly Property FechaDOFdesvirtuaron() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(9),Date)
            End Get
        End Property

        Public ReadOnly Property FechaSATdefinitivo() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(10),Date)
            End Get
        End Property

        Public ReadOnly Property FechaDOFdefinitivo() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(11),Date)
            End Get
        End Property

        ''' <summary>
        ''' Slot 12; like slot 0 it is a Boolean, and an empty slot reads False.
        ''' </summary>
        Public ReadOnly Property IsArticulo69() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(12),Boolean)
            End Get
        End Property

        Public ReadOnly Property HasError() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(13),Boolean)
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(14),String)
            End Get
        End Property

        ''' <summary>
        ''' Tipo is out of sequence at slot 15; moving it to match the response class would shift
        ''' every later index.
        ''' </summary>
        Public ReadOnly Property Tipo() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(15),String)
            End Get
        End Property

        Public ReadOnly Property Infosentenciafavorable() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(16),String)
            End Get
        End Property

        ''' <summary>
        ''' Slots 17 and 19 hold dates as String, unlike the Date slots 6 to 11, matching the String
        ''' types of the same names in Articulo69Bresponse.
        ''' </summary>
        Public ReadOnly Property FechaSATsentenciafavorable() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(17),String)
            End Get
        End Property

        Public ReadOnly Property Infosentenciafavorable2() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(18),String)
            End Get
        End Property

        Public ReadOnly Property FechaDOFsentenciafavorable() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(19),String)
            End Get
        End Property

        Public ReadOnly Property Fha_Cambio_SAT() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(20),String)
            End Get
        End Property

        ''' <summary>
        ''' Slot 21 is the highest index read; it sets the minimum array length of 22.
        ''' </summary>
        Public ReadOnly Property Fha_Cambio_Doc() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(21),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-object form of the ValidateArticulo69B result: slot 0 is cast to Articulo69Bresponse,
    ''' which includes RFC, so there are no positional slots to keep in order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Articulo69Bresponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same runtime-array-type rule as ValidateArticulo69ByListExCompletedEventArgs: the slot must
    ''' hold an Articulo69Bresponse() array, not an Object() array, or the cast throws
    ''' InvalidCastException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
                Return CType(Me.results(0),Articulo69Bresponse())
            End Get
        End Property
    End Class

End Namespace
