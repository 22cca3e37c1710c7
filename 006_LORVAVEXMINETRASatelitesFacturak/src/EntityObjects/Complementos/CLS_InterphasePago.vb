' Holds one payment record, with its issuer, processing and receiver data, as mutable properties
' that start with non-null defaults, plus a nested class of string constants naming each field.
' Most values are kept as text, including amounts, dates and exchange rates, so parsing and
' validation are left to the code that fills or reads the object. Related documents are held in a
' list of CLS_InterphaseDoctoRelacionado that starts empty for each instance.
Namespace EntityObjects.Complementos
''' <summary>
''' String properties default to "" and Integer properties to 0, so a new instance returns no
''' Nothing for a scalar field until a caller assigns one.
''' </summary>
Public Class CLS_InterphasePago

    'Campos del documento
    Public Property ID As Integer = 0
    Public Property CuentaPago As String = ""
    ''' <summary>
    ''' The date is plain text with no format enforced, so it reaches any consumer exactly as it was
    ''' assigned.
    ''' </summary>
    Public Property FechaPago As String = ""
    Public Property FormaDePagoP As String = ""
    Public Property MonedaP As String = ""
    ''' <summary>
    ''' The exchange rate here and the amount in Monto are strings, so "1500.00" and "1,500.00" are
    ''' both kept unchanged and any numeric conversion happens in the caller.
    ''' </summary>
    Public Property TipoCambioP As String = ""
    Public Property Monto As String = ""
    Public Property NumOperacion As String = ""
    Public Property RfcEmisorCtaOrd As String = ""
    Public Property NomBancoOrdExt As String = ""
    Public Property CtaOrdenante As String = ""
    Public Property RfcEmisorCtaBen As String = ""
    Public Property CtaBeneficiario As String = ""
    Public Property TipoCadPago As String = ""
    Public Property CertPago As String = ""
    Public Property CadPago As String = ""
    Public Property SelloPago As String = ""
    ''' <summary>
    ''' The New initializer runs per instance, so each payment gets its own empty list. Adding
    ''' documents to one object leaves other objects untouched. The setter is public, so a caller
    ''' can still replace the list, including with Nothing.
    ''' </summary>
    Public Property Documentos As New List(Of CLS_InterphaseDoctoRelacionado)


    'Información del CFDI
    Public Property OperacionId As Integer = 0
    Public Property RFC As String = ""
    Public Property EmisorRFC As String = ""
    ''' <summary>
    ''' This flag is typed as String rather than Boolean, so its value is whatever text a caller
    ''' stores, and it starts empty.
    ''' </summary>
    Public Property IsGenerated As String = ""
    Public Property ComprobanteId As String = ""
    Public Property ComprobanteBookId As String = ""
    Public Property Version As String = ""
    Public Property NoDeControl As String = ""
    Public Property RazonSocial As String = ""
    Public Property ReceptorEmail As String = ""
    Public Property IdSucursal As Integer = 0
    Public Property Estatus As String = ""
    Public Property Observaciones As String = ""
    ''' <summary>
    ''' The numbered Observaciones slots are generic text fields with no meaning fixed by this
    ''' class.
    ''' </summary>
    Public Property Observaciones2 As String = ""
    Public Property Observaciones3 As String = ""
    Public Property Observaciones4 As String = ""
    Public Property Observaciones5 As String = ""
    Public Property Observaciones6 As String = ""
    Public Property Observaciones7 As String = ""
    Public Property Observaciones8 As String = ""
    Public Property Observaciones9 As String = ""
    Public Property Observaciones10 As String = ""
    ''' <summary>
    ''' Extranumerico through Extranumerico10 are generic integer slots that all default to 0.
    ''' </summary>
    Public Property Extranumerico As Integer = 0
    Public Property Extranumerico2 As Integer = 0
    Public Property Extranumerico3 As Integer = 0
    Public Property Extranumerico4 As Integer = 0
    Public Property Extranumerico5 As Integer = 0
    Public Property Extranumerico6 As Integer = 0
    Public Property Extranumerico7 As Integer = 0
    Public Property Extranumerico8 As Integer = 0
    Public Property Extranumerico9 As Integer = 0
    Public Property Extranumerico10 As Integer = 0

    ''' <summary>
    ''' These three String properties are initialized from the integer 0, which Visual Basic
    ''' converts to the text "0". Their default is therefore "0", unlike the "" of the other
    ''' strings.
    ''' </summary>
    Public Property ERPProcesado As String = 0
    Public Property FacturakProcesado As String = 0
    Public Property FacturakError As String = 0
    Public Property FacturakErrorMessage As String = ""
    ''' <summary>
    ''' The folio is an Integer, while the series and the combined series-folio are text. Nothing in
    ''' this class keeps FacturakSerieFolio in step with its two parts.
    ''' </summary>
    Public Property FacturakFolio As Integer = 0
    Public Property FacturakSerie As String = ""
    Public Property FacturakSerieFolio As String = ""
    Public Property FacturakXml As String = ""
    Public Property FacturakUUID As String = ""
    Public Property FacturakFhaHoraCFD As String = ""
    Public Property FacturakFileNameTXT As String = ""
    Public Property TipoRelacionCFDIRelacionado As String = ""
    Public Property UUIDCFDIRelacionado As String = ""


    'Información codificada
    Public Property IDCliente As Integer = 0
    ''' <summary>
    ''' New records default to not editable until a caller sets this to True.
    ''' </summary>
    Public Property esEditable As Boolean = False
    Public Property MotivoCancelacion As String = ""
    Public Property FolioSustitucion As String = ""
    Public Property RegimenFiscalReceptor As String = ""
    Public Property CodigoPostalReceptor As String = ""

    ''' <summary>
    ''' Each constant holds the name string for the matching scalar property, and almost every one
    ''' is identical to the property name. Renaming a property therefore does not change its
    ''' constant, and both must be edited together.
    ''' </summary>
    Public Class Fields

        ''' <summary>
        ''' ID is the one property whose constant text differs from its own name: it maps to
        ''' "NUM_DOC", not "ID".
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const CuentaPago As String = "CuentaPago"
        Public Const FechaPago As String = "FechaPago"
        Public Const FormaDePagoP As String = "FormaDePagoP"
        Public Const MonedaP As String = "MonedaP"
        Public Const TipoCambioP As String = "TipoCambioP"
        Public Const Monto As String = "Monto"
        Public Const NumOperacion As String = "NumOperacion"
        Public Const RfcEmisorCtaOrd As String = "RfcEmisorCtaOrd"
        Public Const NomBancoOrdExt As String = "NomBancoOrdExt"
        Public Const CtaOrdenante As String = "CtaOrdenante"
        Public Const RfcEmisorCtaBen As String = "RfcEmisorCtaBen"
        Public Const CtaBeneficiario As String = "CtaBeneficiario"
        Public Const TipoCadPago As String = "TipoCadPago"
        Public Const CertPago As String = "CertPago"
        Public Const CadPago As String = "CadPago"
        ''' <summary>
        ''' Documentos has no constant in this class, so only the scalar properties have named keys.
        ''' </summary>
        Public Const SelloPago As String = "SelloPago"
        Public Const OperacionId As String = "OperacionId"
        Public Const EmisorRFC As String = "EmisorRFC"
        Public Const RFC As String = "RFC"
        Public Const IsGenerated As String = "IsGenerated"
        Public Const ComprobanteId As String = "ComprobanteId"
        Public Const ComprobanteBookId As String = "ComprobanteBookId"
        ''' <summary>
        ''' The identifier is lowercase but its text is "Version", matching the property. Visual
        ''' Basic identifiers are case-insensitive, so Fields.Version refers to this same constant.
        ''' </summary>
        Public Const version As String = "Version"
        Public Const NoDeControl As String = "NoDeControl"
        Public Const RazonSocial As String = "RazonSocial"
        Public Const ReceptorEmail As String = "ReceptorEmail"
        Public Const IdSucursal As String = "IdSucursal"
        Public Const Estatus As String = "Estatus"
        Public Const Observaciones As String = "Observaciones"
        Public Const Observaciones2 As String = "Observaciones2"
        Public Const Observaciones3 As String = "Observaciones3"
        Public Const Observaciones4 As String = "Observaciones4"
        Public Const Observaciones5 As String = "Observaciones5"
        Public Const Observaciones6 As String = "Observaciones6"
        Public Const Observaciones7 As String = "Observaciones7"
        Public Const Observaciones8 As String = "Observaciones8"
        Public Const Observaciones9 As String = "Observaciones9"
        Public Const Observaciones10 As String = "Observaciones10"
        Public Const Extranumerico As String = "Extranumerico"
        Public Const Extranumerico2 As String = "Extranumerico2"
        Public Const Extranumerico3 As String = "Extranumerico3"
        Public Const Extranumerico4 As String = "Extranumerico4"
        Public Const Extranumerico5 As String = "Extranumerico5"
        Public Const Extranumerico6 As String = "Extranumerico6"
        Public Const Extranumerico7 As String = "Extranumerico7"
        Public Const Extranumerico8 As String = "Extranumerico8"
        Public Const Extranumerico9 As String = "Extranumerico9"
        Public Const Extranumerico10 As String = "Extranumerico10"

        Public Const ERPProcesado As String = "ERPProcesado"
        Public Const FacturakProcesado As String = "FacturakProcesado"
        Public Const FacturakError As String = "FacturakError"
        Public Const FacturakErrorMessage As String = "FacturakErrorMessage"
        Public Const FacturakFolio As String = "FacturakFolio"
        Public Const FacturakSerie As String = "FacturakSerie"
        Public Const FacturakSerieFolio As String = "FacturakSerieFolio"
        Public Const FacturakXml As String = "FacturakXml"
        Public Const FacturakUUID As String = "FacturakUUID"
        Public Const FacturakFhaHoraCFD As String = "FacturakFhaHoraCFD"
        Public Const FacturakFileNameTXT As String = "FacturakFileNameTXT"
        Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
        Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"

        Public Const IDCliente As String = "IDCliente"
        Public Const esEditable As String = "esEditable"
        Public Const MotivoCancelacion As String = "MotivoCancelacion"
        Public Const FolioSustitucion As String = "FolioSustitucion"
        Public Const RegimenFiscalReceptor As String = "RegimenFiscalReceptor"
        ''' <summary>
        ''' CodigoPostalReceptor is the last constant, mirroring the last property of the outer
        ''' class.
        ''' </summary>
        Public Const CodigoPostalReceptor As String = "CodigoPostalReceptor"

    End Class

End Class
End Namespace
