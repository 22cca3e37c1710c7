' Declares the enums the FacturakService40 proxy exchanges with its service in the service's XML
' namespace, and one completion delegate per asynchronous operation. Each delegate has the
' (sender, e) event shape and its own completed-event argument type. Option Strict Off in this
' file allows late binding and implicit narrowing conversions.
Option Strict Off
Option Explicit On

''' The rest of the FacturakService40 web service proxy that the web reference tool generates beside the client
''' class: its completion delegates and event arguments, and the service's own types.
Namespace FacturakService40

    ''' <summary>
    ''' XmlSerializer writes an enum member by its name, so renaming Pendientes or ConError changes
    ''' the text sent to the service. The explicit 0 and 1 only fix what a conversion to Integer
    ''' yields.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Enum eImportStatusCFD
        Pendientes = 0
        ConError = 1
    End Enum

    ''' <summary>The document direction the service takes (same members as CLS_ComprobanteInfo.eCFDDirection).</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Enum eCFDDirection
        ''' <summary>
        ''' Without explicit values these take 0, 1 and 2 in declaration order, so reordering them
        ''' changes their Integer values but not their XML names.
        ''' </summary>
        FacturasEmitidas
        FacturasRecibidas
        RecibosEmitidos
    End Enum

    ''' <summary>
    ''' Each handler type takes only its own operation's argument class, so a handler written for
    ''' one operation cannot be attached to another operation's completion.
    ''' </summary>
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

    Public Delegate Sub CertificateIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As CertificateIsValidCompletedEventArgs)

    Public Delegate Sub FoliosIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As FoliosIsValidCompletedEventArgs)

    Public Delegate Sub ValidateSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsWebServiceCompletedEventArgs)

    Public Delegate Sub ValidateSATRequirementsDetalladoCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsDetalladoCompletedEventArgs)

    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs)

    Public Delegate Sub ConsultaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaCFDICompletedEventArgs)

    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs)

    Public Delegate Sub ImportXMLCompletedEventHandler(ByVal sender As Object, ByVal e As ImportXMLCompletedEventArgs)

    Public Delegate Sub GetComprobantePDFCompletedEventHandler(ByVal sender As Object, ByVal e As GetComprobantePDFCompletedEventArgs)

    Public Delegate Sub UploadRPTFileCompletedEventHandler(ByVal sender As Object, ByVal e As UploadRPTFileCompletedEventArgs)

    Public Delegate Sub GetStatusForRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetStatusForRequestCompletedEventArgs)

    Public Delegate Sub GetReportInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetReportInfoCompletedEventArgs)

    Public Delegate Sub ExistRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ExistRequestCompletedEventArgs)

    Public Delegate Sub GetCFDIsXFechasCompletedEventHandler(ByVal sender As Object, ByVal e As GetCFDIsXFechasCompletedEventArgs)
End Namespace
