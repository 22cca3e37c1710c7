' Holds one payment record as a plain data object: payment details, bookkeeping and status values,
' generic spare fields, and a list of related document objects. Every property starts with a
' default, so a new instance never holds Nothing in a scalar property. The nested Fields class
' holds a string key for each scalar property, so code that moves values in or out of this object
' can use a constant instead of a literal. The record itself has no behaviour and does not check
' its values.
Namespace EntityObjects.Complementos
Public Class CLS_InterphasePago
  ''' <summary>
  ''' Record key, 0 until assigned; its Fields key is "NUM_DOC", not "ID".
  ''' </summary>
  Public Property ID() As Integer = 0
  ''' <summary>
  ''' Payment values, amounts and exchange rate included, are kept as strings with "" meaning unset,
  ''' so callers must parse Monto or TipoCambioP themselves before doing arithmetic.
  ''' </summary>
  Public Property CuentaPago() As String = ""
  Public Property FechaPago() As String = ""
  Public Property FormaDePagoP() As String = ""
  Public Property MonedaP() As String = ""
  Public Property TipoCambioP() As String = ""
  Public Property Monto() As String = ""
  Public Property NumOperacion() As String = ""
  Public Property RfcEmisorCtaOrd() As String = ""
  Public Property NomBancoOrdExt() As String = ""
  Public Property CtaOrdenante() As String = ""
  Public Property RfcEmisorCtaBen() As String = ""
  Public Property CtaBeneficiario() As String = ""
  Public Property TipoCadPago() As String = ""
  Public Property CertPago() As String = ""
  Public Property CadPago() As String = ""
  Public Property SelloPago() As String = ""
  ''' <summary>
  ''' Each instance creates its own empty list, so Documentos is not Nothing on a new object and
  ''' adding to it never touches another record; Fields has no key for it, so it travels apart from
  ''' the keyed values.
  ''' </summary>
  Public Property Documentos As New List(Of CLS_InterphaseDoctoRelacionado)

  ''' <summary>
  ''' Identifiers, recipient data and status of the record, kept separate from the payment values
  ''' above.
  ''' </summary>
  Public Property OperacionId() As Integer = 0
  Public Property RFC() As String = ""
  Public Property EmisorRFC() As String = ""
  Public Property IsGenerated() As String = ""
  Public Property ComprobanteId() As String = ""
  Public Property ComprobanteBookId() As String = ""
  Public Property Version() As String = ""
  Public Property NoDeControl() As String = ""
  Public Property RazonSocial() As String = ""
  Public Property ReceptorEmail() As String = ""
  Public Property IdSucursal() As Integer = 0
  Public Property Estatus() As String = ""
  ''' <summary>
  ''' Ten spare text slots and ten spare integer slots, defaulting to "" and 0, with matching keys
  ''' in Fields.
  ''' </summary>
  Public Property Observaciones() As String = ""
  Public Property Observaciones2() As String = ""
  Public Property Observaciones3() As String = ""
  Public Property Observaciones4() As String = ""
  Public Property Observaciones5() As String = ""
  Public Property Observaciones6() As String = ""
  Public Property Observaciones7() As String = ""
  Public Property Observaciones8() As String = ""
  Public Property Observaciones9() As String = ""
  Public Property Observaciones10() As String = ""
  Public Property Extranumerico() As Integer = 0
  Public Property Extranumerico2() As Integer = 0
  Public Property Extranumerico3() As Integer = 0
  Public Property Extranumerico4() As Integer = 0
  Public Property Extranumerico5() As Integer = 0
  Public Property Extranumerico6() As Integer = 0
  Public Property Extranumerico7() As Integer = 0
  Public Property Extranumerico8() As Integer = 0
  Public Property Extranumerico9() As Integer = 0
  Public Property Extranumerico10() As Integer = 0
  ''' <summary>
  ''' An integer literal is assigned to a String here, so VB converts it and these three start as
  ''' "0" rather than ""; a test for an empty string will not match a new instance.
  ''' </summary>
  Public Property ERPProcesado() As String = 0
  Public Property FacturakProcesado() As String = 0
  Public Property FacturakError() As String = 0
  Public Property FacturakErrorMessage() As String = ""
  ''' <summary>
  ''' FacturakFolio is the only Integer in this group; the serie, the combined serie-folio and the
  ''' other result fields are strings.
  ''' </summary>
  Public Property FacturakFolio() As Integer = 0
  Public Property FacturakSerie() As String = ""
  Public Property FacturakSerieFolio() As String = ""
  Public Property FacturakXml() As String = ""
  Public Property FacturakUUID() As String = ""
  Public Property FacturakFhaHoraCFD() As String = ""
  Public Property FacturakFileNameTXT() As String = ""

  ''' <summary>
  ''' Relation type and UUID for a linked record, both "" until set.
  ''' </summary>
  Public Property TipoRelacionCFDIRelacionado() As String = ""


  Public Property UUIDCFDIRelacionado() As String = ""
  Public Property IDCliente() As Integer = 0
  ''' <summary>
  ''' Boolean flag that starts False; its key in Fields is "esEditable".
  ''' </summary>
  Public Overloads Property esEditable As Boolean = False
  Public Property MotivoCancelacion() As String = ""
  Public Property FolioSustitucion() As String = ""
  ''' <summary>
  ''' String keys for the scalar properties, one constant per property and named after it, except
  ''' that ID maps to "NUM_DOC" and the version constant is written in lower case; VB names ignore
  ''' case, so Fields.Version still finds it.
  ''' </summary>
  Public Class Fields
    ''' <summary>
    ''' Anything looked up through Fields.ID uses "NUM_DOC", so renaming this value changes the key
    ''' for the record ID everywhere it is used.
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
    Public Const SelloPago As String = "SelloPago"
    ''' <summary>
    ''' Keys for the bookkeeping, status and spare-slot properties, in the same order as the
    ''' properties above.
    ''' </summary>
    Public Const OperacionId As String = "OperacionId"
    Public Const EmisorRFC As String = "EmisorRFC"
    Public Const RFC As String = "RFC"
    Public Const IsGenerated As String = "IsGenerated"
    Public Const ComprobanteId As String = "ComprobanteId"
    Public Const ComprobanteBookId As String = "ComprobanteBookId"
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
    ''' <summary>
    ''' Keys for the processing flags and result values; their values are the exact property names.
    ''' </summary>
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

    ''' <summary>
    ''' Keys for the relation and client fields.
    ''' </summary>
    Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
    Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"
    Public Const IDCliente As String = "IDCliente"

    ''' <summary>
    ''' Last keys, for the editable flag and the cancellation and substitution values; Documentos
    ''' has no key here.
    ''' </summary>
    Public Const esEditable As String = "esEditable"
    Public Const MotivoCancelacion As String = "MotivoCancelacion"
    Public Const FolioSustitucion As String = "FolioSustitucion"

  End Class

End Class

End Namespace
