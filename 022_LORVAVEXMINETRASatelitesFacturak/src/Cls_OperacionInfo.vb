' Holds one invoice-like operation in memory as plain state: header data, the issuing branch and
' two customer records, a list of detail lines, tax and discount amounts, generation, payment and
' cancellation flags, and numbered free-text and numeric extra slots. Nearly every property reads
' and writes a protected field directly, so subclasses and callers see the same values, and no
' property validates input or recalculates another. The nested FieldName classes only hold string
' keys for header and line values. The constructor sets defaults, but the series, complement and
' foreign-trade list stay Nothing until a caller assigns them.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class CLS_OperacionInfo

#Region "Campos"

    ''' <summary>
    ''' Numeric identity of the operation; the constructor sets it to 0, so a new instance reads 0
    ''' until something assigns a real id.
    ''' </summary>
    Protected m_ID As Integer
    Protected m_FechaFactura As Date
    Protected m_FormaPago As String
    Protected m_CondicionesPago As String
    Protected m_MetodoPago As String
    Protected m_MotivoDescuento As String
    ''' <summary>
    ''' The only initializer Moneda gets: the constructor does not assign it again, so a new
    ''' instance reads an empty string, never Nothing.
    ''' </summary>
    Protected m_Moneda As String = ""
    ''' <summary>
    ''' Starts at 1, not the Decimal default of zero, both here and again in the constructor;
    ''' Paridad's setter accepts any value, zero or negative included.
    ''' </summary>
    Protected m_Paridad As Decimal = 1
    Protected m_NumeroOrden As String
    Protected m_NumeroControl As String
    ''' <summary>
    ''' Stored as String although the NumeroRemision property is typed Object, so values pass
    ''' through VB's implicit conversion to String on every assignment.
    ''' </summary>
    Protected m_NumeroRemision As String
    Protected m_Departamento As String
    Protected m_Pedimento As String
    ''' <summary>
    ''' Held as text, not Date, so no date parsing or checking happens when it is set; the
    ''' constructor starts it empty.
    ''' </summary>
    Protected m_FechaPedimento As String
    Protected m_Aduana As String
    ''' <summary>
    ''' The receiver and the deliver-to party share the CLS_ClienteInfo type but the constructor
    ''' gives each its own instance, so changing one does not change the other.
    ''' </summary>
    Protected m_RECEPTOR As CLS_ClienteInfo
    Protected m_ENTREGARa As CLS_ClienteInfo
    ''' <summary>
    ''' Backs both Sucursal and ExpedidoEn; the two properties read and write this one field, so
    ''' they always return the same object.
    ''' </summary>
    Protected m_SUCURSAL As CLS_SurcursalInfo
    Protected m_SubTotal As Decimal
    Protected m_DescuentoPorciento As Decimal
    Protected m_DescuentoImporte As Decimal
    Protected m_IepsPorciento As Decimal
    Protected m_IepsImporte As Decimal
    Protected m_IvaRetenido As Decimal
    Protected m_IsrRetenido As Decimal
    Protected m_IvaPorciento As Decimal
    Protected m_IvaImporte As Decimal
    ''' <summary>
    ''' The one amount kept as Double while every other amount here is Decimal; TotalImporte
    ''' converts on each read and write.
    ''' </summary>
    Protected m_Total As Double
    Protected m_ISHPorciento As Decimal
    Protected m_ISHImporte As Decimal
    ''' <summary>
    ''' These local-tax fields use an underscore prefix instead of m_; the constructor sets both
    ''' description fields to String.Empty and the rates and amounts to zero.
    ''' </summary>
    Protected _ImpLocRetenidoDesc As String
    Protected _ImpLocRetenidoTasa As Decimal
    Protected _ImpLocRetenidoImporte As Decimal
    Protected m_Propina As Decimal
    Protected _ImpLocTrasladoDescripcion As String
    Protected _ImpLocTrasladoTasa As Decimal
    Protected _ImpLocTrasladoImporte As Decimal
    ''' <summary>
    ''' Backing list for Detalle; the constructor creates an empty list, so a new operation has zero
    ''' lines rather than Nothing.
    ''' </summary>
    Protected m_DETALLE As List(Of CLS_OperacionDetalleInfo)
    Protected m_PDFFile As String
    Protected m_Pago As String
    Protected m_cvectacontable As String
    ''' <summary>
    ''' Left Nothing by the constructor, so CCE returns Nothing until a list is assigned; iterating
    ''' it before then raises a null reference error.
    ''' </summary>
    Protected m_CCE As List(Of CLS_ComercioExteriorInfo)
    ''' <summary>
    ''' Saldo and Liquidado are not set in the constructor and start at the Decimal default of zero;
    ''' nothing here keeps them consistent with the totals.
    ''' </summary>
    Protected m_Saldo As Decimal
    Protected m_Liquidado As Decimal
    Protected m_GenPago As Boolean
    Protected m_GenNotaAnticipo As Boolean
    Protected m_ImpSanAmbientalPorciento As Decimal
    Protected m_ImpSanAmbientalImporte As Decimal
    Protected m_ImpuestosLocales As String
    ''' <summary>
    ''' Gravable amounts are split by the numbers 0, 10 and 15 in the name; the matching properties
    ''' are TotalGravado0, TotalGravado10 and TotalGravado15, and each starts at zero.
    ''' </summary>
    Protected m_TotalGravable_0 As Decimal
    Protected m_TotalGravable_10 As Decimal
    Protected m_TotalGravable_15 As Decimal
    ''' <summary>
    ''' Paired with the 10 and 15 gravable fields above and exposed as TotalIva10 and TotalIva15; no
    ''' code here derives one from the other.
    ''' </summary>
    Protected m_TotalIva_10 As Decimal
    Protected m_TotalIva_15 As Decimal
    ''' <summary>
    ''' Special discount, castigo and falso manejo each keep an amount and a percentage as separate
    ''' fields; setting a percentage never recomputes its amount.
    ''' </summary>
    Protected m_DescuentoEspecialImporte As Decimal
    Protected m_DescuentoEspecialPorciento As Decimal
    Protected m_CastigoImporte As Decimal
    Protected m_CastigoPorciento As Decimal
    Protected m_FalsoManejoImporte As Decimal
    Protected m_FalsoManejoPorciento As Decimal
    ''' <summary>
    ''' SumaOferta is exposed as SumaOfertas (plural); neither sum is assigned in the constructor,
    ''' so both start at zero.
    ''' </summary>
    Protected m_SumaOferta As Decimal
    Protected m_SumaHoja As Decimal
    ''' <summary>
    ''' The constructor gives this a fresh CLS_TipoComprobanteInfo, so TipoComprobante is non-null
    ''' on a new instance.
    ''' </summary>
    Protected m_TYPEdoc As CLS_TipoComprobanteInfo
    Protected m_IMPUESTOS As List(Of CLS_ImpuestoInfo)
    ''' <summary>
    ''' Set to Nothing explicitly in the constructor, so Serie must be assigned before any member of
    ''' it is read.
    ''' </summary>
    Protected m_SERIE As CLS_SerieInfo


    'Extras
    Protected m_Observaciones1 As String
    ''' <summary>
    ''' The observation text slots run from 1 to 25; the constructor sets every one to an empty
    ''' string so reads never return Nothing.
    ''' </summary>
    Protected m_Observaciones2 As String
    Protected m_Observaciones3 As String
    Protected m_Observaciones4 As String
    Protected m_Observaciones5 As String
    'Nuevo 2013-04-30 para observaciones del 6 al 10 en el documento
    Protected m_Observaciones6 As String
    Protected m_Observaciones7 As String
    Protected m_Observaciones8 As String
    Protected m_Observaciones9 As String
    Protected m_Observaciones10 As String
    Protected m_Observaciones11 As String
    Protected m_Observaciones12 As String
    Protected m_Observaciones13 As String
    Protected m_Observaciones14 As String
    Protected m_Observaciones15 As String
    Protected m_Observaciones16 As String
    Protected m_Observaciones17 As String
    Protected m_Observaciones18 As String
    Protected m_Observaciones19 As String
    Protected m_Observaciones20 As String
    Protected m_Observaciones21 As String
    Protected m_Observaciones22 As String
    Protected m_Observaciones23 As String
    Protected m_Observaciones24 As String
    Protected m_Observaciones25 As String
    ''' <summary>
    ''' Ten numeric extra slots, all set to zero by the constructor; properties 1 to 5 sit in the
    ''' Documents Extras region and 6 to 10 further down.
    ''' </summary>
    Protected m_ExtraNumerico1 As Decimal
    Protected m_ExtraNumerico2 As Decimal
    Protected m_ExtraNumerico3 As Decimal
    Protected m_ExtraNumerico4 As Decimal
    Protected m_ExtraNumerico5 As Decimal
    Protected m_ExtraNumerico6 As Decimal
    Protected m_ExtraNumerico7 As Decimal
    Protected m_ExtraNumerico8 As Decimal
    Protected m_ExtraNumerico9 As Decimal
    Protected m_ExtraNumerico10 As Decimal
    ''' <summary>
    ''' Flag with FolioSerie, FolioNumber and InvoiceDate below; the constructor starts it False
    ''' with an empty series and a folio number of "0".
    ''' </summary>
    Protected m_IsGenerated As Boolean
    Protected m_FolioSerie As String
    ''' <summary>
    ''' Text field, but the constructor assigns the Integer 0, which VB converts to the string "0";
    ''' a new instance therefore reads "0", not an empty string.
    ''' </summary>
    Protected m_FolioNumber As String
    Protected m_InvoiceDate As Date
    Protected m_BookId As Integer
    Protected m_BookName As String
    Protected m_SerieId As Integer
    ''' <summary>
    ''' CfdBookId and CfdId are not set by the constructor and start at the Integer default of zero.
    ''' </summary>
    Protected m_CfdBookId As Integer
    Protected m_CfdId As Integer
    ''' <summary>
    ''' Starts as an empty string; FechaTimbrado beside it starts at the Date default, since the
    ''' constructor assigns it Nothing.
    ''' </summary>
    Protected m_UUID As String
    Protected m_FechaTimbrado As Date
    Protected m_IsProgramado As Boolean
    Protected m_IsPaid As Boolean
    Protected m_PaidOn As Date
    Protected m_IsCancelled As Boolean
    ''' <summary>
    ''' Cancellation moments are kept as text, not Date, both here and in m_CancelledonSAT; the
    ''' constructor starts both empty.
    ''' </summary>
    Protected m_CancelledOn As String
    Protected m_IsCancelledonSAT As Boolean
    Protected m_CancelledonSAT As String
    Protected m_Ruta As String
    Protected m_AgenteNombre As String
    Protected m_AgenteClave As String
    ''' <summary>
    ''' Integer field behind the String property Impresiones, so reads return the count as text and
    ''' writes go through VB's String-to-Integer conversion, which fails on non-numeric text.
    ''' </summary>
    Protected m_Impresiones As Integer
    Protected m_IsEspecial As Boolean

    ''' <summary>
    ''' Left Nothing by the constructor; Complemento returns Nothing until a complement object is
    ''' assigned.
    ''' </summary>
    Protected m_Complemento As CLS_ComplementoInfo
    ''' <summary>
    ''' The related-document fields, ResidenciaFiscal, NumRegIdTrib and UsoCFDI are set to Nothing
    ''' in the constructor, except UsoCFDI, which a later line in the constructor turns into an
    ''' empty string.
    ''' </summary>
    Protected m_TipoRelacionCFDIRelacionado As String
    Protected m_UUIDCFDIRelacionado As String
    Protected m_ResidenciaFiscal As String
    Protected m_NumRegIdTrib As String
    Protected m_UsoCFDI As String
    ''' <summary>
    ''' Version and Confirmacion are not touched by the constructor, so they start as Nothing rather
    ''' than empty.
    ''' </summary>
    Protected m_Version As String
    Protected m_Confirmacion As String
    Protected m_ClaveProdServ As String
    Protected m_ClaveUnidad As String
    ''' <summary>
    ''' Separate from m_Total; the class holds both and never derives one from the other.
    ''' </summary>
    Protected m_GranTotal As Decimal
    ''' <summary>
    ''' EstadoPagado is an Integer status the constructor sets to 0, separate from the Boolean
    ''' m_IsPaid.
    ''' </summary>
    Protected m_EstadoPagado As Integer
    Protected m_IDCliente As Integer
    Protected m_quienvende As String
    Protected m_IdEmpresa As Integer
    Protected m_IDFacturaFija As Integer

    ''' <summary>
    ''' These SAT-related text fields, the year and the company and fixed-invoice ids are not set in
    ''' the constructor: strings start as Nothing and integers as zero.
    ''' </summary>
    Protected m_PeriodicidadSAT As String
    Protected m_MesesSAT As String
    Protected m_Anio As Integer
    Protected m_ExportacionSAT As String
    Protected m_FacAtrAdquirente As String

    Protected m_NumCtaPago As String

    ''' <summary>
    ''' Four fields describing an original fiscal folio; the constructor starts the texts empty, the
    ''' amount at zero and the date at the Date default.
    ''' </summary>
    Protected m_FolioFiscalOriginal As String
    Protected m_SerieFolioFiscalOriginal As String
    Protected m_FechaFolioFiscalOriginal As Date
    Protected m_MontoFolioFiscalOriginal As Decimal

    ''' <summary>
    ''' Auto-properties with no backing m_ field; cxcFolioPoliza and cxcFolioPolizaCanc start as
    ''' Nothing while CveCtaContablePago starts empty.
    ''' </summary>
    Public Property cxcFolioPoliza As String
    ''' <summary>
    ''' Initialized to an empty string at declaration, so it reads "" on a new instance even though
    ''' the constructor never touches it.
    ''' </summary>
    Public Property CveCtaContablePago As String = ""
    Public Property cxcFolioPolizaCanc As String

    'se agrego observaciones 11 al 25 inclusive en los documentos
    Public Property Observaciones11 As String
        Get
            Return m_Observaciones11
        End Get
        Set(ByVal value As String)
            m_Observaciones11 = value
        End Set
    End Property
    Public Property Observaciones12 As String
        Get
            Return m_Observaciones12
        End Get
        Set(ByVal value As String)
            m_Observaciones12 = value
        End Set
    End Property
    Public Property Observaciones13 As String
        Get
            Return m_Observaciones13
        End Get
        Set(ByVal value As String)
            m_Observaciones13 = value
        End Set
    End Property
    Public Property Observaciones14 As String
        Get
            Return m_Observaciones14
        End Get
        Set(ByVal value As String)
            m_Observaciones14 = value
        End Set
    End Property
    Public Property Observaciones15 As String
        Get
            Return m_Observaciones15
        End Get
        Set(ByVal value As String)
            m_Observaciones15 = value
        End Set
    End Property
    Public Property Observaciones16 As String
        Get
            Return m_Observaciones16
        End Get
        Set(ByVal value As String)
            m_Observaciones16 = value
        End Set
    End Property
    Public Property Observaciones17 As String
        Get
            Return m_Observaciones17
        End Get
        Set(ByVal value As String)
            m_Observaciones17 = value
        End Set
    End Property
    Public Property Observaciones18 As String
        Get
            Return m_Observaciones18
        End Get
        Set(ByVal value As String)
            m_Observaciones18 = value
        End Set
    End Property
    Public Property Observaciones19 As String
        Get
            Return m_Observaciones19
        End Get
        Set(ByVal value As String)
            m_Observaciones19 = value
        End Set
    End Property
    Public Property Observaciones20 As String
        Get
            Return m_Observaciones20
        End Get
        Set(ByVal value As String)
            m_Observaciones20 = value
        End Set
    End Property
    Public Property Observaciones21 As String
        Get
            Return m_Observaciones21
        End Get
        Set(ByVal value As String)
            m_Observaciones21 = value
        End Set
    End Property
    Public Property Observaciones22 As String
        Get
            Return m_Observaciones22
        End Get
        Set(ByVal value As String)
            m_Observaciones22 = value
        End Set
    End Property
    Public Property Observaciones23 As String
        Get
            Return m_Observaciones23
        End Get
        Set(ByVal value As String)
            m_Observaciones23 = value
        End Set
    End Property
    Public Property Observaciones24 As String
        Get
            Return m_Observaciones24
        End Get
        Set(ByVal value As String)
            m_Observaciones24 = value
        End Set
    End Property
    Public Property Observaciones25 As String
        Get
            Return m_Observaciones25
        End Get
        Set(ByVal value As String)
            m_Observaciones25 = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-property with no constructor assignment, so a new operation reads False.
    ''' </summary>
    Public Property IsDraft As Boolean

    ''' <summary>
    ''' Holds only string constants, grouped into Header for the operation and Detail for its lines;
    ''' code that reads or writes values by key must use these exact spellings.
    ''' </summary>
    Public Class FieldName

        ''' <summary>
        ''' Header keys; several constant names differ from the strings they hold, so match on the
        ''' value, not the constant name.
        ''' </summary>
        Public Class Header
            'Extras para obtener sus valores en la serializacion
            Public Const Id As String = "NUM_DOC"
            ''' <summary>
            ''' Keys for where the document was issued, kept apart from the receiver's address keys
            ''' below by the Exp prefix.
            ''' </summary>
            Public Const ExpedidoEn As String = "ExpedidoEn"
            Public Const ExpCalle As String = "ExpCalle"
            Public Const ExpNoExterior As String = "ExpNoExterior"
            Public Const ExpNoInterior As String = "ExpNoInterior"
            Public Const ExpReferencia As String = "ExpReferencia"
            Public Const ExpColonia As String = "ExpColonia"
            Public Const ExpLocalidad As String = "ExpLocalidad"
            Public Const ExpMunicipio As String = "ExpMunicipio"
            Public Const ExpEstado As String = "ExpEstado"
            Public Const ExpPais As String = "ExpPais"
            Public Const ExpCodigoPostal As String = "ExpCodigoPostal"

            ''' <summary>
            ''' Receiver identity and address keys; unlike the Exp group above, these carry no
            ''' prefix.
            ''' </summary>
            Public Const RFC As String = "RFC"
            Public Const ClaveCliente As String = "ClaveCliente"
            Public Const NombreComercial As String = "NombreComercial"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const Calle As String = "Calle"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Referencia As String = "Referencia"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Email As String = "Email"

            Public Const FormaDePago As String = "FormaDePago"
            Public Const CondicionesPago As String = "CondicionesPago"
            Public Const MetodoDePago As String = "MetodoDePago"
            Public Const FolioSerie As String = "FolioSerie"
            Public Const FolioNumber As String = "FolioNumber"
            Public Const InvoiceDate As String = "InvoiceDate"
            Public Const Moneda As String = "Moneda"
            Public Const Paridad As String = "Paridad"
            Public Const NoControl As String = "NoControl"
            Public Const NoDeOrden As String = "NoDeOrden"
            Public Const NoRemision As String = "NoRemision"
            Public Const MotivoDescuento As String = "MotivoDescuento"
            Public Const Departamento As String = "Departamento"
            ''' <summary>
            ''' The first observation key has no digit, unlike the later keys, so the value held by
            ''' Observaciones1 is keyed as "Observaciones".
            ''' </summary>
            Public Const Observaciones As String = "Observaciones"

            Public Const Observaciones2 As String = "Observaciones2"
            Public Const Observaciones3 As String = "Observaciones3"
            Public Const Observaciones4 As String = "Observaciones4"
            Public Const Observaciones5 As String = "Observaciones5"
            'Nuevo 2013-04-30 para observaciones del 6 al 10 en el documento
            Public Const Observaciones6 As String = "Observaciones6"
            Public Const Observaciones7 As String = "Observaciones7"
            Public Const Observaciones8 As String = "Observaciones8"
            Public Const Observaciones9 As String = "Observaciones9"
            Public Const Observaciones10 As String = "Observaciones10"
            ''' <summary>
            ''' Discount-related header keys; the Detail class uses different strings for its own
            ''' discount keys, such as "DescuentoDET" and "PorcDstoDet".
            ''' </summary>
            Public Const deDescuento As String = "deDescuento"

            Public Const Descuento As String = "Descuento"
            Public Const TotalAPagar As String = "TotalAPagar"
            Public Const numIVA As String = "numIVA"
            Public Const TOT_Importe As String = "TOT_Importe"
            Public Const IvaCalculado As String = "IvaCalculado"
            ''' <summary>
            ''' Gravable and Iva keys for the 0, 10 and 15 groupings line up with the TotalGravado
            ''' and TotalIva properties.
            ''' </summary>
            Public Const Gravable0 As String = "Gravable0"
            Public Const Gravable10 As String = "Gravable10"
            Public Const Gravable15 As String = "Gravable15"
            Public Const Iva10 As String = "Iva10"
            Public Const Iva15 As String = "Iva15"

            ''' <summary>
            ''' Same string as IepsPorciento further down; both constants select the same key.
            ''' </summary>
            Public Const IepsPorcentaje As String = "IepsPorcentaje"
            Public Const IepsImporte As String = "IepsImporte"

            Public Const RetencionIVA As String = "RetencionIVA"
            Public Const RetencionISR As String = "RetencionISR"
            Public Const ISHPorciento As String = "ISHPorciento"
            Public Const ISHImporte As String = "ISHImporte"
            ''' <summary>
            ''' The constant is named ...Descripcion but its value ends in "Desc"; the traslado pair
            ''' below follows the same pattern.
            ''' </summary>
            Public Const ImpLocRetenidoDescripcion As String = "ImpLocRetenidoDesc"
            Public Const ImpLocRetenidoTasa As String = "ImpLocRetenidoTasa"
            Public Const ImpLocRetenidoImporte As String = "ImpLocRetenidoImporte"
            Public Const ImpLocTrasladoDescripcion As String = "ImpLocTrasladoDesc"
            Public Const ImpLocTrasladoTasa As String = "ImpLocTrasladoTasa"
            Public Const ImpLocTrasladoImporte As String = "ImpLocTrasladoImporte"
            Public Const EntregarAClave As String = "EntregarAClave"
            Public Const EntregarANombre As String = "EntregarANombre"
            Public Const EntregarARazonSocial As String = "EntregarARazonSocial"
            Public Const EntregarAColonia As String = "EntregarAColonia"
            Public Const EntregarAEstado As String = "EntregarAEstado"

            ''' <summary>
            ''' Header totals drawn from detail values carry a TOT_ prefix, which keeps them apart
            ''' from the detail keys "CantIVADet" and "DescuentoDET".
            ''' </summary>
            Public Const TOT_CantIVADet As String = "TOT_CantIVADet"
            Public Const TOT_CantDstoDet As String = "TOT_CantDstoDet"
            Public Const ExtraNumerico1 As String = "ExtraNumerico1"
            Public Const ExtraNumerico2 As String = "ExtraNumerico2"
            Public Const ExtraNumerico3 As String = "ExtraNumerico3"
            Public Const ExtraNumerico4 As String = "ExtraNumerico4"
            Public Const ExtraNumerico5 As String = "ExtraNumerico5"
            Public Const ExtraNumerico6 As String = "ExtraNumerico6"
            Public Const ExtraNumerico7 As String = "ExtraNumerico7"
            Public Const ExtraNumerico8 As String = "ExtraNumerico8"
            Public Const ExtraNumerico9 As String = "ExtraNumerico9"
            Public Const ExtraNumerico10 As String = "ExtraNumerico10"
            ''' <summary>
            ''' ComprobanteBookId and ComprobanteId are key strings whose names differ from the
            ''' CfdBookId and CfdId properties.
            ''' </summary>
            Public Const ComprobanteBookId As String = "ComprobanteBookId"
            Public Const ComprobanteId As String = "ComprobanteId"
            Public Const IsGenerated As String = "IsGenerated"
            Public Const UUID As String = "UUID"
            Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
            Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
            Public Const NumRegIdTrib As String = "NumRegIdTrib"
            Public Const UsoCFDI As String = "UsoCFDI"
            Public Const Saldo As String = "Saldo"
            Public Const Liquidado As String = "Liquidado"
            Public Const FechaTimbrado As String = "FechaTimbrado"
            Public Const IsProgramado As String = "IsProgramado"
            Public Const IsPaid As String = "IsPaid"
            Public Const PaidOn As String = "PaidOn"
            ''' <summary>
            ''' Pre-cancellation and SAT cancellation each get a flag key and a moment key; the
            ''' moment keys differ in case ("CancelledOn" and "CancelledOnSAT").
            ''' </summary>
            Public Const IsCancelled As String = "IsCancelled"
            Public Const CancelledOn As String = "CancelledOn"
            Public Const IsCancelledonSAT As String = "IsCancelledonSAT"
            Public Const CancelledOnSAT As String = "CancelledOnSAT"
            Public Const NumCtaPago As String = "NumCtaPago"
            ''' <summary>
            ''' The keys shorten "Original" to "Orig", while the properties use the full word, as in
            ''' FolioFiscalOriginal.
            ''' </summary>
            Public Const FolioFiscalOrig As String = "FolioFiscalOrig"
            Public Const SerieFolioFiscalOrig As String = "SerieFolioFiscalOrig"
            Public Const FechaFolioFiscalOrig As String = "FechaFolioFiscalOrig"
            Public Const MontoFolioFiscalOrig As String = "MontoFolioFiscalOrig"


            Public Const cxcFolioPoliza As String = "cxcFolioPoliza"
            Public Const cxcFolioPolizaCanc As String = "cxcFolioPolizaCanc"

            'Nuevos xD
            Public Const Periodicidad As String = "Periodicidad"
            Public Const SiguienteFecha As String = "SiguienteFecha"
            Public Const UltimaEjecucion As String = "UltimaEjecucion"

            ''' <summary>
            ''' Duplicate value of IepsPorcentaje above; either constant gives "IepsPorcentaje".
            ''' </summary>
            Public Const IepsPorciento As String = "IepsPorcentaje"
            Public Const SumaHoja As String = "SumaHoja"

            Public Const PDFFile As String = "PDFFile"
            Public Const Propina As String = "Propina"
            Public Const Pago As String = "Pago"
            Public Const CveCtaContable As String = "CveCtaContable"
            Public Const Version As String = "Version"

            Public Const CveCtaContablePago As String = "CveCtaContablePago"
            ''' <summary>
            ''' The constant name abbreviates but the value is "TOT_IvaImporteDET"; TOT_DescDET
            ''' likewise maps to "TOT_DescuentoDET".
            ''' </summary>
            Public Const TOT_IvaImpDET As String = "TOT_IvaImporteDET"
            Public Const TOT_DescDET As String = "TOT_DescuentoDET"
            ''' <summary>
            ''' Same string as Detail.GranTotal, the only key whose exact value appears in both the
            ''' Header and Detail groups.
            ''' </summary>
            Public Const GranTotal As String = "GranTotal"

            'se agrego observaciones 11 al 25 inclusive en los documentos
            Public Const Observaciones11 As String = "Observaciones11"
            Public Const Observaciones12 As String = "Observaciones12"
            Public Const Observaciones13 As String = "Observaciones13"
            Public Const Observaciones14 As String = "Observaciones14"
            Public Const Observaciones15 As String = "Observaciones15"
            Public Const Observaciones16 As String = "Observaciones16"
            Public Const Observaciones17 As String = "Observaciones17"
            Public Const Observaciones18 As String = "Observaciones18"
            Public Const Observaciones19 As String = "Observaciones19"
            Public Const Observaciones20 As String = "Observaciones20"
            Public Const Observaciones21 As String = "Observaciones21"
            Public Const Observaciones22 As String = "Observaciones22"
            Public Const Observaciones23 As String = "Observaciones23"
            Public Const Observaciones24 As String = "Observaciones24"
            Public Const Observaciones25 As String = "Observaciones25"

            ''' <summary>
            ''' Keys for flags and local-tax fields that have properties on this class.
            ''' </summary>
            Public Const GenNotaAnticipo As String = "GenNotaAnticipo"
            Public Const EstadoPagado As String = "EstadoPagado"
            Public Const IDCliente As String = "IDCliente"
            Public Const ImpSanAmbientalPorciento As String = "ImpSanAmbientalPorciento"
            Public Const ImpSanAmbientalImporte As String = "ImpSanAmbientalImporte"
            Public Const ImpuestosLocales As String = "ImpuestosLocales"

            Public Const FHAFacturaOriginalRefact As String = "FHAFacturaOriginalRefact"
            ''' <summary>
            ''' Key for the IsDraft auto-property.
            ''' </summary>
            Public Const IsDraft As String = "IsDraft"

            ''' <summary>
            ''' Keys for the SAT, year, seller and company fields declared near the end of the field
            ''' list.
            ''' </summary>
            Public Const PeriodicidadSAT As String = "PeriodicidadSAT"
            Public Const MesesSAT As String = "MesesSAT"
            Public Const Anio As String = "Anio"
            Public Const ExportacionSAT As String = "ExportacionSAT"
            Public Const FacAtrAdquirente As String = "FacAtrAdquirente"
            Public Const quienvende As String = "quienvende"
            Public Const IdEmpresa As String = "IdEmpresa"
            Public Const IDFacturaFija As String = "IDFacturaFija"
        End Class

        ''' <summary>
        ''' Line-level keys; most end in DET or Det so that they do not share a string with a header
        ''' key of the same constant name.
        ''' </summary>
        Public Class Detail
            ''' <summary>
            ''' Differs from Header.Id only in letter case.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const ClaveProducto As String = "ClaveProducto"
            Public Const Medida As String = "Medida"
            Public Const Codigo As String = "Codigo"
            Public Const Descripcion As String = "Descripcion"
            Public Const Cantidad As String = "Cantidad"
            Public Const IVA As String = "IVA"
            ''' <summary>
            ''' CantIVADet and CantidadIVACalculado hold the same string, so both refer to one key.
            ''' </summary>
            Public Const CantIVADet As String = "CantIVADet"
            Public Const ValorUnitario As String = "ValorUnitario"
            ''' <summary>
            ''' Value is "PorcDstoDet", not the constant's own name.
            ''' </summary>
            Public Const PorcentajeDescuento As String = "PorcDstoDet"
            Public Const CantidadIVACalculado As String = "CantIVADet"
            Public Const Importe As String = "Importe"
            ''' <summary>
            ''' The first line-observation key is "ObservacionesDET" with no digit; keys 2 to 10
            ''' append the digit after DET.
            ''' </summary>
            Public Const Observaciones As String = "ObservacionesDET"
            Public Const ExcluirDelCFD As String = "ExcluirDelCFD"
            Public Const ExcluirDeImpresion As String = "ExcluirDeImpresion"
            Public Const Pedimento As String = "Pedimento"
            Public Const FhaPedimento As String = "FhaPedimento"
            Public Const AduanaPedimento As String = "Aduana"
            Public Const CuentaPredial As String = "CuentaPredial"
            Public Const DescripcionLarga As String = "DescripcionLarga"

            ''' <summary>
            ''' Line observation keys insert DET before the number, so Detail.Observaciones2 is
            ''' "ObservacionesDET2" while Header.Observaciones2 is "Observaciones2".
            ''' </summary>
            Public Const Observaciones2 As String = "ObservacionesDET2"
            Public Const Observaciones3 As String = "ObservacionesDET3"
            Public Const Observaciones4 As String = "ObservacionesDET4"
            Public Const Observaciones5 As String = "ObservacionesDET5"
            Public Const Observaciones6 As String = "ObservacionesDET6"
            Public Const Observaciones7 As String = "ObservacionesDET7"
            Public Const Observaciones8 As String = "ObservacionesDET8"
            Public Const Observaciones9 As String = "ObservacionesDET9"
            Public Const Observaciones10 As String = "ObservacionesDET10"

            ''' <summary>
            ''' Line numeric extras follow the same DET-before-number pattern, keeping them apart
            ''' from the header's "ExtraNumerico1" to "ExtraNumerico10".
            ''' </summary>
            Public Const ExtraNumerico1 As String = "ExtraNumericoDET1"
            Public Const ExtraNumerico2 As String = "ExtraNumericoDET2"
            Public Const ExtraNumerico3 As String = "ExtraNumericoDET3"
            Public Const ExtraNumerico4 As String = "ExtraNumericoDET4"
            Public Const ExtraNumerico5 As String = "ExtraNumericoDET5"
            Public Const ExtraNumerico6 As String = "ExtraNumericoDET6"
            Public Const ExtraNumerico7 As String = "ExtraNumericoDET7"
            Public Const ExtraNumerico8 As String = "ExtraNumericoDET8"
            Public Const ExtraNumerico9 As String = "ExtraNumericoDET9"
            Public Const ExtraNumerico10 As String = "ExtraNumericoDET10"

            ''' <summary>
            ''' Values use abbreviated forms with a Det suffix ("NoCajaTarimaDet",
            ''' "CodBarraCajaDet", "SucDistribDet").
            ''' </summary>
            Public Const NumeroCajaTarimas As String = "NoCajaTarimaDet"
            Public Const CodigoBarrasCaja As String = "CodBarraCajaDet"
            Public Const SucursalDistribuir As String = "SucDistribDet"
            Public Const NumeroDeSerie As String = "NumeroDeSerie"
            Public Const PrecioOferta As String = "PrecioOferta"
            Public Const PrecioDescuento As String = "PrecioDescuento" 'Precio Con "PD Como Descuento" Calculado

            ''' <summary>
            ''' Line-level IEPS keys end in DET, unlike the header's "IepsPorcentaje" and
            ''' "IepsImporte".
            ''' </summary>
            Public Const IepsPorcentaje As String = "IepsPorcentajeDET"
            Public Const IepsImporte As String = "IepsImporteDET"

            ''' <summary>
            ''' Each retention has a percentage key and an amount key per line; the header has its
            ''' own "RetencionIVA" and "RetencionISR".
            ''' </summary>
            Public Const IVARetPorcentaje As String = "IVARetPorcentajeDET"
            Public Const IVARetImporte As String = "IVARetImporteDET"
            Public Const IsrRetPorcentaje As String = "IsrRetPorcentajeDET"
            Public Const IsrRetImporte As String = "IsrRetImporteDET"
            Public Const IepsRetPorcentaje As String = "IepsRetPorcentajeDET"
            Public Const IepsRetImporte As String = "IepsRetImporteDET"

            ''' <summary>
            ''' ClaveProdServ and ClaveUnidad carry no DET suffix; the class also has header-level
            ''' properties with the same names.
            ''' </summary>
            Public Const ClaveProdServ As String = "ClaveProdServ"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const Descuento As String = "DescuentoDET"
            Public Const IvaPorciento As String = "IvaPorcientoDET"
            Public Const IvaImporte As String = "IvaImporteDET"
            Public Const TipoIVATrasladado As String = "TipoIVATrasladado"
            Public Const TipoIEPSTrasladado As String = "TipoIEPSTrasladado"
            ''' <summary>
            ''' Same value as Header.GranTotal.
            ''' </summary>
            Public Const GranTotal As String = "GranTotal"
            Public Const BaseGravada As String = "BaseGravada"
            Public Const GeneraISH As String = "GeneraISH"

            'Nueva referencia
            Public Const ObjetoImpuesto As String = "ObjetoImpuesto"
        End Class

    End Class

#Region "Documento"

#Region "Cabecera"

    ''' <summary>
    ''' Plain pass-through; nothing checks for zero or duplicates, and a new instance reads 0.
    ''' </summary>
    Public Property Id As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at the Date default because the constructor assigns Nothing to a Date, which VB turns
    ''' into Date.MinValue rather than a null.
    ''' </summary>
    Public Property FechaFactura As Date
        Get
            Return m_FechaFactura
        End Get
        Set(ByVal value As Date)
            m_FechaFactura = value
        End Set
    End Property
    ''' <summary>
    ''' FormaPago, CondicionesPago, MotivoDescuento and MetodoPago all start as empty strings and
    ''' take any text without checking.
    ''' </summary>
    Public Property FormaPago As String
        Get
            Return m_FormaPago
        End Get
        Set(ByVal value As String)
            m_FormaPago = value
        End Set
    End Property
    Public Property CondicionesPago As String
        Get
            Return m_CondicionesPago
        End Get
        Set(ByVal value As String)
            m_CondicionesPago = value
        End Set
    End Property
    Public Property MotivoDescuento As String
        Get
            Return m_MotivoDescuento
        End Get
        Set(ByVal value As String)
            m_MotivoDescuento = value
        End Set
    End Property
    Public Property MetodoPago As String
        Get
            Return m_MetodoPago
        End Get
        Set(ByVal value As String)
            m_MetodoPago = value
        End Set
    End Property
    ''' <summary>
    ''' Reference numbers kept as text, so leading zeros are preserved; each starts empty.
    ''' </summary>
    Public Property NumeroOrden As String
        Get
            Return m_NumeroOrden
        End Get
        Set(ByVal value As String)
            m_NumeroOrden = value
        End Set
    End Property
    Public Property NumeroControl As String
        Get
            Return m_NumeroControl
        End Get
        Set(ByVal value As String)
            m_NumeroControl = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object but stored in a String field, so assigning a number such as 15 stores "15" and
    ''' reading returns that string, not the original value.
    ''' </summary>
    Public Property NumeroRemision As Object
        Get
            Return m_NumeroRemision
        End Get
        Set(ByVal value As Object)
            m_NumeroRemision = value
        End Set
    End Property
    ''' <summary>
    ''' The pedimento, its date and the aduana are free text at header level; the Detail keys
    ''' "Pedimento", "FhaPedimento" and "Aduana" exist separately for lines.
    ''' </summary>
    Public Property Pedimento As String
        Get
            Return m_Pedimento
        End Get
        Set(ByVal value As String)
            m_Pedimento = value
        End Set
    End Property
    Public Property FechaPedimento As String
        Get
            Return m_FechaPedimento
        End Get
        Set(ByVal value As String)
            m_FechaPedimento = value
        End Set
    End Property
    Public Property Aduana As String
        Get
            Return m_Aduana
        End Get
        Set(ByVal value As String)
            m_Aduana = value
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty string on a new instance because of the field initializer, not the
    ''' constructor.
    ''' </summary>
    Public Property Moneda As String
        Get
            Return m_Moneda
        End Get
        Set(ByVal value As String)
            m_Moneda = value
        End Set
    End Property
    ''' <summary>
    ''' Returns 1 on a new instance; the setter stores any Decimal unchanged.
    ''' </summary>
    Public Property Paridad As Decimal
        Get
            Return m_Paridad
        End Get
        Set(ByVal value As Decimal)
            m_Paridad = value
        End Set
    End Property

    ''' <summary>
    ''' A new instance reads "50", set in the constructor; any other text can replace it.
    ''' </summary>
    Public Property Departamento As String
        Get
            Return m_Departamento
        End Get
        Set(ByVal value As String)
            m_Departamento = value
        End Set
    End Property
    ''' <summary>
    ''' Stored amount only; setting Saldo does not change Liquidado or any total.
    ''' </summary>
    Public Property Saldo As Decimal
        Get
            Return m_Saldo
        End Get
        Set(ByVal value As Decimal)
            m_Saldo = value
        End Set
    End Property
    Public Property Liquidado As Decimal
        Get
            Return m_Liquidado
        End Get
        Set(ByVal value As Decimal)
            m_Liquidado = value
        End Set
    End Property



    ''' <summary>
    ''' Related-document and receiver tax fields start as Nothing, except UsoCFDI, which starts as
    ''' an empty string.
    ''' </summary>
    Public Property TipoRelacionCFDIRelacionado As String
        Get
            Return m_TipoRelacionCFDIRelacionado
        End Get
        Set(ByVal value As String)
            m_TipoRelacionCFDIRelacionado = value
        End Set
    End Property

    Public Property UUIDCFDIRelacionado As String
        Get
            Return m_UUIDCFDIRelacionado
        End Get
        Set(ByVal value As String)
            m_UUIDCFDIRelacionado = value
        End Set
    End Property

    Public Property ResidenciaFiscal As String
        Get
            Return m_ResidenciaFiscal
        End Get
        Set(ByVal value As String)
            m_ResidenciaFiscal = value
        End Set
    End Property

    Public Property NumRegIdTrib As String
        Get
            Return m_NumRegIdTrib
        End Get
        Set(ByVal value As String)
            m_NumRegIdTrib = value
        End Set
    End Property
    Public Property UsoCFDI As String
        Get
            Return m_UsoCFDI
        End Get
        Set(ByVal value As String)
            m_UsoCFDI = value
        End Set
    End Property
    ''' <summary>
    ''' Alias of ExpedidoEn: both use m_SUCURSAL, so after ExpedidoEn = b, Sucursal returns b as
    ''' well.
    ''' </summary>
    Public Property Sucursal As CLS_SurcursalInfo
        Get
            Return m_SUCURSAL
        End Get
        Set(ByVal value As CLS_SurcursalInfo)
            m_SUCURSAL = value
        End Set
    End Property

    ''' <summary>
    ''' Same field as Sucursal; the constructor creates one CLS_SurcursalInfo shared by both names.
    ''' </summary>
    Public Property ExpedidoEn As CLS_SurcursalInfo
        Get
            Return m_SUCURSAL
        End Get
        Set(ByVal value As CLS_SurcursalInfo)
            m_SUCURSAL = value
        End Set
    End Property

    ''' <summary>Carta Porte data of the operation and the free text fields a credit note carries over from its original invoice.</summary>
    Public Property CartaPorte As New EntityObjects.CLS_CartaPorteInfo
    ''' <summary>
    ''' Auto-properties that the constructor never assigns, so all four start as Nothing, unlike the
    ''' Observaciones slots, which start empty.
    ''' </summary>
    Public Property ExtraVarchar4 As String
    Public Property ExtraVarchar4Origen As String
    Public Property ExtraVarchar18 As String
    Public Property ExtraVarchar18PeridoAnterior As String

    ''' <summary>
    ''' Returns the instance built in the constructor, so members can be set on it right away;
    ''' assigning Nothing is accepted and later member access then fails.
    ''' </summary>
    Public Property Receptor As CLS_ClienteInfo
        Get
            Return m_RECEPTOR
        End Get
        Set(ByVal value As CLS_ClienteInfo)
            m_RECEPTOR = value
        End Set
    End Property
    ''' <summary>
    ''' A separate CLS_ClienteInfo from Receptor; copying the receiver into it takes an explicit
    ''' assignment.
    ''' </summary>
    Public Property EntregarA As CLS_ClienteInfo
        Get
            Return m_ENTREGARa
        End Get
        Set(ByVal value As CLS_ClienteInfo)
            m_ENTREGARa = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the list itself, not a copy, so adding or removing lines through it
    ''' changes this operation; the setter replaces the whole list.
    ''' </summary>
    Public Property Detalle As List(Of CLS_OperacionDetalleInfo)
        Get
            Return m_DETALLE
        End Get
        Set(ByVal value As List(Of CLS_OperacionDetalleInfo))
            m_DETALLE = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as a fresh instance; assigning Nothing is accepted.
    ''' </summary>
    Public Property TipoComprobante As CLS_TipoComprobanteInfo
        Get
            Return m_TYPEdoc
        End Get
        Set(ByVal value As CLS_TipoComprobanteInfo)
            m_TYPEdoc = value
        End Set
    End Property
    ''' <summary>
    ''' Like Detalle, returns the live list built in the constructor, empty at first.
    ''' </summary>
    Public Property Impuestos As List(Of CLS_ImpuestoInfo)
        Get
            Return m_IMPUESTOS
        End Get
        Set(ByVal value As List(Of CLS_ImpuestoInfo))
            m_IMPUESTOS = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing on a new instance; read Serie's members only after a series has been assigned.
    ''' </summary>
    Public Property Serie As CLS_SerieInfo
        Get
            Return m_SERIE
        End Get
        Set(ByVal value As CLS_SerieInfo)
            m_SERIE = value
        End Set
    End Property

#End Region

#Region "Detalle"

    ''' <summary>
    ''' Stored value; nothing in this class sums Detalle to produce it, so it changes only when set.
    ''' </summary>
    Public Property Subtotal As Decimal
        Get
            Return m_SubTotal
        End Get
        Set(ByVal value As Decimal)
            m_SubTotal = value
        End Set
    End Property
    ''' <summary>
    ''' TotalGravado0, 10 and 15 read the m_TotalGravable fields; each is a stored figure, not
    ''' computed from the lines.
    ''' </summary>
    Public Property TotalGravado0 As Decimal
        Get
            Return m_TotalGravable_0
        End Get
        Set(ByVal value As Decimal)
            m_TotalGravable_0 = value
        End Set
    End Property
    Public Property TotalGravado10 As Decimal
        Get
            Return m_TotalGravable_10
        End Get
        Set(ByVal value As Decimal)
            m_TotalGravable_10 = value
        End Set
    End Property
    Public Property TotalGravado15 As Decimal
        Get
            Return m_TotalGravable_15
        End Get
        Set(ByVal value As Decimal)
            m_TotalGravable_15 = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes m_IvaPorciento; the rate is held apart from TotalIva, and setting it does
    ''' not recompute the amount.
    ''' </summary>
    Public Property TasaIva As Decimal
        Get
            Return m_IvaPorciento
        End Get
        Set(ByVal value As Decimal)
            m_IvaPorciento = value
        End Set
    End Property

    ''' <summary>
    ''' TotalIva10 and TotalIva15 are stored independently of TotalIva; nothing keeps their sum
    ''' equal to it.
    ''' </summary>
    Public Property TotalIva10 As Decimal
        Get
            Return m_TotalIva_10
        End Get
        Set(ByVal value As Decimal)
            m_TotalIva_10 = value
        End Set
    End Property
    Public Property TotalIva15 As Decimal
        Get
            Return m_TotalIva_15
        End Get
        Set(ByVal value As Decimal)
            m_TotalIva_15 = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by m_IvaImporte; a new instance reads zero.
    ''' </summary>
    Public Property TotalIva As Decimal
        Get
            Return m_IvaImporte
        End Get
        Set(ByVal value As Decimal)
            m_IvaImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Converts the Double field to Decimal on read and Decimal to Double on write, so precision
    ''' can change on a round trip: CDec of a Double keeps at most 15 significant digits, so setting
    ''' 12345678901234.5678 reads back about 12345678901234.6.
    ''' </summary>
    Public Property TotalImporte As Decimal
        Get
            Dim total As New Decimal
            total = CDec(m_Total)
            Return total
        End Get
        Set(ByVal value As Decimal)
            m_Total = CDbl(value)
        End Set
    End Property
    ''' <summary>
    ''' IEPS rate and amount are stored separately; neither setter changes the other.
    ''' </summary>
    Public Property IepsPorciento As Decimal
        Get
            Return m_IepsPorciento
        End Get
        Set(ByVal value As Decimal)
            m_IepsPorciento = value
        End Set
    End Property
    Public Property IepsImporte As Decimal
        Get
            Return m_IepsImporte
        End Get
        Set(ByVal value As Decimal)
            m_IepsImporte = value
        End Set
    End Property

    ''' <summary>
    ''' Not assigned in the constructor; it starts at the Decimal default of zero.
    ''' </summary>
    Public Property IsrRetenido As Decimal 'Se agrega la propiedad para el impuesto retenido de Isr
        Get
            Return m_IsrRetenido
        End Get
        Set(ByVal value As Decimal)
            m_IsrRetenido = value
        End Set
    End Property

    ''' <summary>
    ''' Also starts at zero without a constructor assignment.
    ''' </summary>
    Public Property IvaRetenido As Decimal 'Se agrega la propiedad para el impuesto retenido de IVA
        Get
            Return m_IvaRetenido
        End Get
        Set(ByVal value As Decimal)
            m_IvaRetenido = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the amount leaves DescuentoPorciento untouched: with Subtotal 500 and
    ''' DescuentoPorciento 10, DescuentoImporte stays at whatever was last set, not 50.
    ''' </summary>
    Public Property DescuentoImporte As Decimal
        Get
            Return m_DescuentoImporte
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given, with no range check, so values above 100 or below zero are accepted.
    ''' </summary>
    Public Property DescuentoPorciento As Decimal
        Get
            Return m_DescuentoPorciento
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoPorciento = value
        End Set
    End Property
    'Descuento Especial
    Public Property DescuentoEspecialImporte As Decimal
        Get
            Return m_DescuentoEspecialImporte
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoEspecialImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Percentage counterpart of the special discount amount; both start at zero.
    ''' </summary>
    Public Property DescuentoEspecialPorciento As Decimal
        Get
            Return m_DescuentoEspecialPorciento
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoEspecialPorciento = value
        End Set
    End Property

    'Castigo
    Public Property CastigoImporte As Decimal
        Get
            Return m_CastigoImporte
        End Get
        Set(ByVal value As Decimal)
            m_CastigoImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Percentage counterpart of CastigoImporte; the two are kept in step only by whoever sets
    ''' them.
    ''' </summary>
    Public Property CastigoPorciento As Decimal
        Get
            Return m_CastigoPorciento
        End Get
        Set(ByVal value As Decimal)
            m_CastigoPorciento = value
        End Set
    End Property
    'Falso Manejo
    Public Property FalsoManejoImporte As Decimal
        Get
            Return m_FalsoManejoImporte
        End Get
        Set(ByVal value As Decimal)
            m_FalsoManejoImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Percentage counterpart of FalsoManejoImporte; both start at zero.
    ''' </summary>
    Public Property FalsoManejoPorciento As Decimal
        Get
            Return m_FalsoManejoPorciento
        End Get
        Set(ByVal value As Decimal)
            m_FalsoManejoPorciento = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the singular field m_SumaOferta; Header keys include "SumaHoja" but no key for this
    ''' sum.
    ''' </summary>
    Public Property SumaOfertas As Decimal
        Get
            Return m_SumaOferta
        End Get
        Set(ByVal value As Decimal)
            m_SumaOferta = value
        End Set
    End Property
    ''' <summary>
    ''' Stored sum with no constructor assignment; it starts at zero.
    ''' </summary>
    Public Property SumaHoja As Decimal
        Get
            Return m_SumaHoja
        End Get
        Set(ByVal value As Decimal)
            m_SumaHoja = value
        End Set
    End Property

#End Region

#Region "Observaciones"

    ''' <summary>
    ''' Observaciones1 to 5 are grouped here, while 6 to 10 and 11 to 25 are declared elsewhere in
    ''' the class; all behave the same way.
    ''' </summary>
    Public Property Observaciones1 As String
        Get
            Return m_Observaciones1
        End Get
        Set(ByVal value As String)
            m_Observaciones1 = value
        End Set
    End Property
    Public Property Observaciones2 As String
        Get
            Return m_Observaciones2
        End Get
        Set(ByVal value As String)
            m_Observaciones2 = value
        End Set
    End Property
    Public Property Observaciones3 As String
        Get
            Return m_Observaciones3
        End Get
        Set(ByVal value As String)
            m_Observaciones3 = value
        End Set
    End Property
    Public Property Observaciones4 As String
        Get
            Return m_Observaciones4
        End Get
        Set(ByVal value As String)
            m_Observaciones4 = value
        End Set
    End Property
    Public Property Observaciones5 As String
        Get
            Return m_Observaciones5
        End Get
        Set(ByVal value As String)
            m_Observaciones5 = value
        End Set
    End Property

#End Region

#Region "Documents Extras"

    ''' <summary>
    ''' ExtraNumerico1 to 5 are here and 6 to 10 near the end; every slot is a plain Decimal that
    ''' starts at zero.
    ''' </summary>
    Public Property ExtraNumerico1 As Decimal
        Get
            Return m_ExtraNumerico1
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico1 = value
        End Set
    End Property

    Public Property ExtraNumerico2 As Decimal
        Get
            Return m_ExtraNumerico2
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico2 = value
        End Set
    End Property

    Public Property ExtraNumerico3 As Decimal
        Get
            Return m_ExtraNumerico3
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico3 = value
        End Set
    End Property
    Public Property ExtraNumerico4 As Decimal
        Get
            Return m_ExtraNumerico4
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico4 = value
        End Set
    End Property
    Public Property ExtraNumerico5 As Decimal
        Get
            Return m_ExtraNumerico5
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico5 = value
        End Set
    End Property

#End Region

#Region "Documento Generado"
    ''' <summary>
    ''' Stored flag only; setting it does not fill FolioSerie, FolioNumber or InvoiceDate.
    ''' </summary>
    Public Property IsGenerated As Boolean
        Get
            Return m_IsGenerated
        End Get
        Set(ByVal value As Boolean)
            m_IsGenerated = value
        End Set
    End Property
    Public Property FolioSerie As String
        Get
            Return m_FolioSerie
        End Get
        Set(ByVal value As String)
            m_FolioSerie = value
        End Set
    End Property
    ''' <summary>
    ''' A new instance reads "0", because the constructor assigns the number 0 to this String field.
    ''' </summary>
    Public Property FolioNumber As String
        Get
            Return m_FolioNumber
        End Get
        Set(ByVal value As String)
            m_FolioNumber = value
        End Set
    End Property
    ''' <summary>
    ''' A separate date from FechaFactura; both start at the Date default and neither is copied into
    ''' the other.
    ''' </summary>
    Public Property InvoiceDate As Date
        Get
            Return m_InvoiceDate
        End Get
        Set(ByVal value As Date)
            m_InvoiceDate = value
        End Set
    End Property

    ''' <summary>
    ''' BookId and BookName start at 0 and empty; CfdBookId and CfdId below are distinct ids with no
    ''' constructor assignment.
    ''' </summary>
    Public Property BookId As Integer
        Get
            Return m_BookId
        End Get
        Set(ByVal value As Integer)
            m_BookId = value
        End Set
    End Property
    Public Property BookName As String
        Get
            Return m_BookName
        End Get
        Set(ByVal value As String)
            m_BookName = value
        End Set
    End Property
    Public Property CfdBookId As Integer
        Get
            Return m_CfdBookId
        End Get
        Set(ByVal value As Integer)
            m_CfdBookId = value
        End Set
    End Property
    Public Property CfdId As Integer
        Get
            Return m_CfdId
        End Get
        Set(ByVal value As Integer)
            m_CfdId = value
        End Set
    End Property

    ''' <summary>
    ''' Text, starting empty.
    ''' </summary>
    Public Property Ruta As String
        Get
            Return m_Ruta
        End Get
        Set(ByVal value As String)
            m_Ruta = value 'Ruta
        End Set
    End Property

    ''' <summary>
    ''' Agent key and name start empty and are stored independently.
    ''' </summary>
    Public Property AgenteClave As String
        Get
            Return m_AgenteClave
        End Get
        Set(ByVal value As String)
            m_AgenteClave = value
        End Set
    End Property
    Public Property AgenteNombre As String
        Get
            Return m_AgenteNombre
        End Get
        Set(ByVal value As String)
            m_AgenteNombre = value
        End Set
    End Property
    ''' <summary>
    ''' A new instance reads "0"; setting "3" stores the Integer 3, and setting non-numeric text
    ''' such as "abc" throws an InvalidCastException from the conversion.
    ''' </summary>
    Public Property Impresiones As String
        Get
            Return m_Impresiones
        End Get
        Set(ByVal value As String)
            m_Impresiones = value
        End Set
    End Property

    ''' <summary>
    ''' Not set in the constructor; it starts False.
    ''' </summary>
    Public Property IsEspecial As Boolean
        Get
            Return m_IsEspecial
        End Get
        Set(ByVal value As Boolean)
            m_IsEspecial = value
        End Set
    End Property

    ''' <summary>
    ''' ISH rate and amount start at zero and are independent stored values.
    ''' </summary>
    Public Property ISHPorciento As Decimal
        Get
            Return m_ISHPorciento
        End Get
        Set(ByVal value As Decimal)
            m_ISHPorciento = value
        End Set
    End Property
    Public Property ISHImporte As Decimal
        Get
            Return m_ISHImporte
        End Get
        Set(ByVal value As Decimal)
            m_ISHImporte = value
        End Set
    End Property

    ''' <summary>
    ''' Retained local tax is described by three values; the constructor starts the description as
    ''' String.Empty and the rate and amount at zero.
    ''' </summary>
    Public Property ImpLocRetenidoDescripcion As String
        Get
            Return _ImpLocRetenidoDesc
        End Get
        Set(value As String)
            _ImpLocRetenidoDesc = value
        End Set
    End Property
    Public Property ImpLocRetenidoTasa As Decimal
        Get
            Return _ImpLocRetenidoTasa
        End Get
        Set(value As Decimal)
            _ImpLocRetenidoTasa = value
        End Set
    End Property
    Public Property ImpLocRetenidoImporte As Decimal
        Get
            Return _ImpLocRetenidoImporte
        End Get
        Set(value As Decimal)
            _ImpLocRetenidoImporte = value
        End Set
    End Property

    ''' <summary>
    ''' Transferred local tax mirrors the retained trio above, with the same defaults.
    ''' </summary>
    Public Property ImpLocTrasladoDescripcion As String
        Get
            Return _ImpLocTrasladoDescripcion
        End Get
        Set(value As String)
            _ImpLocTrasladoDescripcion = value
        End Set
    End Property
    Public Property ImpLocTrasladoTasa As Decimal
        Get
            Return _ImpLocTrasladoTasa
        End Get
        Set(value As Decimal)
            _ImpLocTrasladoTasa = value
        End Set
    End Property
    Public Property ImpLocTrasladoImporte As Decimal
        Get
            Return _ImpLocTrasladoImporte
        End Get
        Set(value As Decimal)
            _ImpLocTrasladoImporte = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty; nothing here checks its format.
    ''' </summary>
    Public Property UUID As String
        Get
            Return m_UUID
        End Get
        Set(ByVal value As String)
            m_UUID = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at Date.MinValue because the constructor assigns Nothing to a Date.
    ''' </summary>
    Public Property FechaTimbrado As Date
        Get
            Return m_FechaTimbrado
        End Get
        Set(ByVal value As Date)
            m_FechaTimbrado = value
        End Set
    End Property
    ''' <summary>
    ''' IsProgramado and IsPaid start False; PaidOn starts at the Date default and is not tied to
    ''' IsPaid.
    ''' </summary>
    Public Property IsProgramado As Boolean
        Get
            Return m_IsProgramado
        End Get
        Set(ByVal value As Boolean)
            m_IsProgramado = value
        End Set
    End Property
    Public Property IsPaid As Boolean
        Get
            Return m_IsPaid
        End Get
        Set(ByVal value As Boolean)
            m_IsPaid = value
        End Set
    End Property
    Public Property PaidOn As Date
        Get
            Return m_PaidOn
        End Get
        Set(ByVal value As Date)
            m_PaidOn = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, unlike most text properties, which the constructor empties.
    ''' </summary>
    Public Property Version As String
        Get
            Return m_Version
        End Get
        Set(ByVal value As String)
            m_Version = value
        End Set
    End Property

    Public Property Confirmacion As String
        Get
            Return m_Confirmacion
        End Get
        Set(ByVal value As String)
            m_Confirmacion = value
        End Set
    End Property

    ''' <summary>
    ''' Header-level ClaveProdServ and ClaveUnidad start empty.
    ''' </summary>
    Public Property ClaveProdServ As String
        Get
            Return m_ClaveProdServ
        End Get
        Set(ByVal value As String)
            m_ClaveProdServ = value
        End Set
    End Property

    Public Property ClaveUnidad As String
        Get
            Return m_ClaveUnidad
        End Get
        Set(ByVal value As String)
            m_ClaveUnidad = value
        End Set
    End Property

#End Region

#Region "Cancellations"

    ''' <summary>
    ''' The flag and CancelledOn text are stored separately, so one can be set without the other.
    ''' </summary>
    Public Property IsCancelled As Boolean 'Pre cancelado
        Get
            Return m_IsCancelled
        End Get
        Set(ByVal value As Boolean)
            m_IsCancelled = value
        End Set
    End Property
    Public Property CancelledOn As String 'Pre cancelado
        Get
            Return m_CancelledOn
        End Get
        Set(ByVal value As String)
            m_CancelledOn = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of IsCancelled; the class enforces no order between the two cancellation flags,
    ''' and both start False.
    ''' </summary>
    Public Property IsCancelledonSAT As Boolean
        Get
            Return m_IsCancelledonSAT
        End Get
        Set(ByVal value As Boolean)
            m_IsCancelledonSAT = value
        End Set
    End Property

    ''' <summary>
    ''' Text, starting empty; reads m_CancelledonSAT even though the property spells it
    ''' CancelledOnSAT.
    ''' </summary>
    Public Property CancelledOnSAT As String
        Get
            Return m_CancelledonSAT
        End Get
        Set(ByVal value As String)
            m_CancelledonSAT = value
        End Set
    End Property

#End Region
#End Region

    ''' <summary>
    ''' Starts as an empty string.
    ''' </summary>
    Public Property NumCtaPago As String
        Get
            Return m_NumCtaPago
        End Get
        Set(ByVal value As String)
            m_NumCtaPago = value
        End Set
    End Property

    ''' <summary>
    ''' The original-folio group holds texts that start empty, a date at the Date default and an
    ''' amount at zero.
    ''' </summary>
    Public Property FolioFiscalOriginal As String
        Get
            Return m_FolioFiscalOriginal
        End Get
        Set(ByVal value As String)
            m_FolioFiscalOriginal = value
        End Set
    End Property

    Public Property SerieFolioFiscalOriginal As String
        Get
            Return m_SerieFolioFiscalOriginal
        End Get
        Set(ByVal value As String)
            m_SerieFolioFiscalOriginal = value
        End Set
    End Property

    Public Property FechaFolioFiscalOriginal As Date
        Get
            Return m_FechaFolioFiscalOriginal
        End Get
        Set(ByVal value As Date)
            m_FechaFolioFiscalOriginal = value
        End Set
    End Property

    Public Property MontoFolioFiscalOriginal As Decimal
        Get
            Return m_MontoFolioFiscalOriginal
        End Get
        Set(ByVal value As Decimal)
            m_MontoFolioFiscalOriginal = value
        End Set
    End Property

    'Nuevo 2013-04-30 para observaciones del 6 al 10 en el documento
    Public Property Observaciones6 As String
        Get
            Return m_Observaciones6
        End Get
        Set(ByVal value As String)
            m_Observaciones6 = value
        End Set
    End Property
    ''' <summary>
    ''' Observaciones7 to 10 follow the same pass-through pattern and start empty.
    ''' </summary>
    Public Property Observaciones7 As String
        Get
            Return m_Observaciones7
        End Get
        Set(ByVal value As String)
            m_Observaciones7 = value
        End Set
    End Property
    Public Property Observaciones8 As String
        Get
            Return m_Observaciones8
        End Get
        Set(ByVal value As String)
            m_Observaciones8 = value
        End Set
    End Property
    Public Property Observaciones9 As String
        Get
            Return m_Observaciones9
        End Get
        Set(ByVal value As String)
            m_Observaciones9 = value
        End Set
    End Property
    Public Property Observaciones10 As String
        Get
            Return m_Observaciones10
        End Get
        Set(ByVal value As String)
            m_Observaciones10 = value
        End Set
    End Property

    ''' <summary>
    ''' ExtraNumerico6 to 10 complete the ten numeric slots, each starting at zero.
    ''' </summary>
    Public Property ExtraNumerico6 As Decimal
        Get
            Return m_ExtraNumerico6
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico6 = value
        End Set
    End Property
    Public Property ExtraNumerico7 As Decimal
        Get
            Return m_ExtraNumerico7
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico7 = value
        End Set
    End Property
    Public Property ExtraNumerico8 As Decimal
        Get
            Return m_ExtraNumerico8
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico8 = value
        End Set
    End Property
    Public Property ExtraNumerico9 As Decimal
        Get
            Return m_ExtraNumerico9
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico9 = value
        End Set
    End Property
    Public Property ExtraNumerico10 As Decimal
        Get
            Return m_ExtraNumerico10
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico10 = value
        End Set
    End Property

    ''' <summary>
    ''' File path or name held as text, starting empty; this class does no file access.
    ''' </summary>
    Public Property PDFFile As String
        Get
            Return m_PDFFile
        End Get
        Set(ByVal value As String)
            m_PDFFile = value
        End Set
    End Property


    ''' <summary>
    ''' Text, starting empty; it is separate from the Boolean GenPago and the Integer EstadoPagado.
    ''' </summary>
    Public Property Pago As String
        Get
            Return m_Pago
        End Get
        Set(ByVal value As String)
            m_Pago = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until a complement is assigned, since the constructor leaves it unset.
    ''' </summary>
    Public Property Complemento As CLS_ComplementoInfo
        Get
            Return m_Complemento
        End Get
        Set(ByVal value As CLS_ComplementoInfo)
            m_Complemento = value
        End Set
    End Property

    ''' <summary>
    ''' Reads m_cvectacontable, which starts empty; CveCtaContablePago is a separate auto-property.
    ''' </summary>
    Public Property CveCtaContable As String
        Get
            Return m_cvectacontable
        End Get
        Set(ByVal value As String)
            m_cvectacontable = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing on a new instance; check for Nothing before adding to or looping over it.
    ''' </summary>
    Public Property CCE As List(Of CLS_ComercioExteriorInfo)
        Get
            Return m_CCE
        End Get
        Set(ByVal value As List(Of CLS_ComercioExteriorInfo))
            m_CCE = value
        End Set
    End Property
    ''' <summary>
    ''' GenPago starts False through the constructor, while GenNotaAnticipo further down gets no
    ''' constructor assignment and is False by default.
    ''' </summary>
    Public Property GenPago As Boolean
        Get
            Return m_GenPago
        End Get
        Set(ByVal value As Boolean)
            m_GenPago = value
        End Set
    End Property

    ''' <summary>
    ''' Tip amount, starting at zero and not added to any total here.
    ''' </summary>
    Public Property Propina As Decimal
        Get
            Return m_Propina
        End Get
        Set(ByVal value As Decimal)
            m_Propina = value
        End Set
    End Property
    ''' <summary>
    ''' Independent of TotalImporte; setting one leaves the other unchanged.
    ''' </summary>
    Public Property GranTotal As Decimal
        Get
            Return m_GranTotal
        End Get
        Set(ByVal value As Decimal)
            m_GranTotal = value
        End Set
    End Property
    Public Property EstadoPagado As Integer
        Get
            Return m_EstadoPagado
        End Get
        Set(ByVal value As Integer)
            m_EstadoPagado = value
        End Set
    End Property

    ''' <summary>
    ''' Rate and amount stored separately; both start at zero without constructor assignments.
    ''' </summary>
    Public Property ImpSanAmbientalPorciento As Decimal
        Get
            Return m_ImpSanAmbientalPorciento
        End Get
        Set(ByVal value As Decimal)
            m_ImpSanAmbientalPorciento = value
        End Set
    End Property
    Public Property ImpSanAmbientalImporte As Decimal
        Get
            Return m_ImpSanAmbientalImporte
        End Get
        Set(ByVal value As Decimal)
            m_ImpSanAmbientalImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Text with no constructor assignment, so it starts as Nothing.
    ''' </summary>
    Public Property ImpuestosLocales As String
        Get
            Return m_ImpuestosLocales
        End Get
        Set(ByVal value As String)
            m_ImpuestosLocales = value
        End Set
    End Property

    Public Property GenNotaAnticipo As Boolean
        Get
            Return m_GenNotaAnticipo
        End Get
        Set(ByVal value As Boolean)
            m_GenNotaAnticipo = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0; the Receptor object is kept apart, and nothing links this id to it.
    ''' </summary>
    Public Property IDCliente As Integer
        Get
            Return m_IDCliente
        End Get
        Set(ByVal value As Integer)
            m_IDCliente = value
        End Set
    End Property

    ''' <summary>
    ''' PeriodicidadSAT, MesesSAT, ExportacionSAT and FacAtrAdquirente start as Nothing; Anio starts
    ''' at zero.
    ''' </summary>
    Public Property PeriodicidadSAT As String
        Get
            Return m_PeriodicidadSAT
        End Get
        Set(value As String)
            m_PeriodicidadSAT = value
        End Set
    End Property
    Public Property MesesSAT As String
        Get
            Return m_MesesSAT
        End Get
        Set(value As String)
            m_MesesSAT = value
        End Set
    End Property
    Public Property Anio As Integer
        Get
            Return m_Anio
        End Get
        Set(value As Integer)
            m_Anio = value
        End Set
    End Property
    Public Property ExportacionSAT As String
        Get
            Return m_ExportacionSAT
        End Get
        Set(value As String)
            m_ExportacionSAT = value
        End Set
    End Property
    Public Property FacAtrAdquirente As String
        Get
            Return m_FacAtrAdquirente
        End Get
        Set(value As String)
            m_FacAtrAdquirente = value
        End Set
    End Property
    ''' <summary>
    ''' Lower-case name, text starting as Nothing.
    ''' </summary>
    Public Property quienvende As String
        Get
            Return m_quienvende
        End Get
        Set(value As String)
            m_quienvende = value
        End Set
    End Property

    ''' <summary>
    ''' IdEmpresa and IDFacturaFija start at zero through the Integer default.
    ''' </summary>
    Public Property IdEmpresa As Integer
        Get
            Return m_IdEmpresa
        End Get
        Set(value As Integer)
            m_IdEmpresa = value
        End Set
    End Property

    Public Property IDFacturaFija As Integer
        Get
            Return m_IDFacturaFija
        End Get
        Set(value As Integer)
            m_IDFacturaFija = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Puts each field it assigns into a known state: strings empty, amounts zero, flags False,
    ''' dates at Date.MinValue and owned objects freshly created, except Serie, Complemento and CCE,
    ''' which stay Nothing.
    ''' </summary>
    Public Sub New()
        m_ID = 0
        ' Assigning Nothing to a Date gives Date.MinValue, not a null.
        m_FechaFactura = Nothing
        m_FormaPago = ""
        m_CondicionesPago = ""
        m_MotivoDescuento = ""
        m_MetodoPago = ""
        ' Repeats the declaration's value of 1.
        m_Paridad = 1
        m_NumeroOrden = ""
        m_NumeroControl = ""
        ' Empty string, so NumeroRemision returns "" rather than Nothing.
        m_NumeroRemision = ""
        m_Pedimento = ""
        m_FechaPedimento = ""
        m_Aduana = ""
        ' Default department text for every new operation.
        m_Departamento = "50"
        m_SubTotal = 0
        m_TotalGravable_0 = 0
        m_TotalGravable_10 = 0
        m_TotalGravable_15 = 0
        m_TotalIva_10 = 0
        m_TotalIva_15 = 0
        m_IepsPorciento = 0
        m_IepsImporte = 0
        m_IvaPorciento = 0
        m_IvaImporte = 0
        m_Total = 0
        m_DescuentoImporte = 0
        m_DescuentoPorciento = 0
        m_DescuentoEspecialImporte = 0
        m_DescuentoEspecialPorciento = 0
        m_CastigoImporte = 0
        m_CastigoPorciento = 0
        m_FalsoManejoImporte = 0
        m_FalsoManejoPorciento = 0
        m_ISHPorciento = 0
        m_ISHImporte = 0
        _ImpLocRetenidoDesc = String.Empty
        _ImpLocRetenidoTasa = 0
        _ImpLocRetenidoImporte = 0
        m_Propina = 0
        _ImpLocTrasladoDescripcion = String.Empty
        _ImpLocTrasladoTasa = 0
        _ImpLocTrasladoImporte = 0
        ' Fresh branch, receiver and deliver-to objects, so their members can be set without first
        ' creating them; the branch object is the one shared by Sucursal and ExpedidoEn.
        m_SUCURSAL = New CLS_SurcursalInfo
        m_RECEPTOR = New CLS_ClienteInfo
        m_ENTREGARa = New CLS_ClienteInfo
        ' Empty lists rather than Nothing, so callers can add lines and taxes at once.
        m_DETALLE = New List(Of CLS_OperacionDetalleInfo)
        m_TYPEdoc = New CLS_TipoComprobanteInfo
        m_IMPUESTOS = New List(Of CLS_ImpuestoInfo)
        ' Left empty on purpose, to be assigned before use.
        m_SERIE = Nothing
        m_Observaciones1 = ""
        m_Observaciones2 = ""
        m_Observaciones3 = ""
        m_Observaciones4 = ""
        m_Observaciones5 = ""
        m_Observaciones6 = ""
        m_Observaciones7 = ""
        m_Observaciones8 = ""
        m_Observaciones9 = ""
        m_Observaciones10 = ""
        m_Observaciones11 = ""
        m_Observaciones12 = ""
        m_Observaciones13 = ""
        m_Observaciones14 = ""
        m_Observaciones15 = ""
        m_Observaciones16 = ""
        m_Observaciones17 = ""
        m_Observaciones18 = ""
        m_Observaciones19 = ""
        m_Observaciones20 = ""
        m_Observaciones21 = ""
        m_Observaciones22 = ""
        m_Observaciones23 = ""
        m_Observaciones24 = ""
        m_Observaciones25 = ""
        m_ExtraNumerico1 = 0
        m_ExtraNumerico2 = 0
        m_ExtraNumerico3 = 0
        m_ExtraNumerico4 = 0
        m_ExtraNumerico5 = 0
        m_ExtraNumerico6 = 0
        m_ExtraNumerico7 = 0
        m_ExtraNumerico8 = 0
        m_ExtraNumerico9 = 0
        m_ExtraNumerico10 = 0
        m_IsGenerated = False
        m_FolioSerie = ""
        ' The Integer 0 becomes the string "0" here.
        m_FolioNumber = 0
        m_InvoiceDate = Nothing
        m_BookId = 0
        m_BookName = ""
        m_SerieId = 0
        m_UUID = ""

        ' These start as Nothing rather than empty strings.
        m_TipoRelacionCFDIRelacionado = Nothing
        m_UUIDCFDIRelacionado = Nothing
        m_ResidenciaFiscal = Nothing
        m_NumRegIdTrib = Nothing
        m_UsoCFDI = Nothing

        m_FechaTimbrado = Nothing
        m_IsProgramado = False
        m_IsPaid = False
        m_PaidOn = Nothing
        m_IsCancelled = False
        m_CancelledOn = ""
        m_IsCancelledonSAT = False
        m_CancelledonSAT = ""
        m_Ruta = "" 'Ruta

        m_AgenteNombre = ""
        m_AgenteClave = ""
        ' Stores 0, which the String property returns as "0".
        m_Impresiones = 0
        m_NumCtaPago = ""
        m_MontoFolioFiscalOriginal = 0
        m_SerieFolioFiscalOriginal = ""
        m_FolioFiscalOriginal = ""
        m_FechaFolioFiscalOriginal = Nothing

        m_PDFFile = ""
        m_Pago = ""
        m_cvectacontable = ""
        ' Complement and foreign-trade list stay unset until a caller assigns them.
        m_Complemento = Nothing
        m_CCE = Nothing
        m_ClaveProdServ = ""
        m_ClaveUnidad = ""
        ' Overrides the Nothing set for m_UsoCFDI above, so UsoCFDI ends up as an empty string.
        m_UsoCFDI = ""
        m_GenPago = False
        m_EstadoPagado = 0
        ' Fields not assigned here, such as the retentions, Saldo, Liquidado, GranTotal, Version
        ' and the SAT-related fields, keep their type defaults: zero, False or Nothing.
        m_IDCliente = 0
    End Sub
End Class
