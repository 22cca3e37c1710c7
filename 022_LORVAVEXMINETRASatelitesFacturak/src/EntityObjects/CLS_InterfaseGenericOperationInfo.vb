' Holds one invoice operation as a flat record that extends CLS_OperacionInfo, together with the
' column names used to read or write it. The nested FieldName.Header and FieldName.Detail classes
' map identifiers to the exact column strings of the header and line records. The constructor
' fills both inherited fields and the fields declared here with neutral defaults: empty strings,
' zeros and fresh child objects. A new instance can therefore be populated property by property.
' Properties backed by an m_ field start as "", while auto-properties keep their language defaults
' of Nothing or False.
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_OperacionInfo
Imports System
Imports System.Data

Namespace EntityObjects
    ''' <summary>
    ''' Adds Facturak* result fields to the inherited operation data: folio, series, XML, UUID, file
    ''' name, date and error message. It also adds observation slots 11 to 25 and several string
    ''' properties. Every other m_ field the constructor sets is inherited from the base class.
    ''' </summary>
    Public Class CLS_InterfaseGenericOperationInfo
        Inherits CLS_OperacionInfo

#Region " Constants "
        ''' <summary>
        ''' Holds only string constants and needs no instance; they are referred to as
        ''' FieldName.Header.X or FieldName.Detail.X. The identifier is not always the column text,
        ''' so when a column is renamed, change the string value and keep the identifier so callers
        ''' still compile.
        ''' </summary>
        Public Class FieldName

#Region "Header"
            ''' <summary>
            ''' Column names for the header-level record. Several strings repeat in Detail, such as
            ''' "Id", "DescuentoPorcentaje", "IvaImporte", "IepsImporte", "ClaveProdServ",
            ''' "Observaciones2" to "Observaciones10" and "ExtraNumerico1" to "ExtraNumerico10". A
            ''' name alone therefore does not tell which level a column belongs to; take it from the
            ''' class that matches the table being read.
            ''' </summary>
            Public Class Header
                Public Const Id As String = "Id"
                ''' <summary>
                ''' Identifier and value differ: RfcEmisor maps to the column "RFC", which also
                ''' feeds the RfcEmisor property below.
                ''' </summary>
                Public Const RfcEmisor As String = "RFC"
                Public Const TipoDocumento As String = "TipoDocumento"
                Public Const NoFacturaFolio As String = "NoFacturaFolio"
                Public Const Serie As String = "Serie"
                Public Const ClaveSucursal As String = "ClaveSucursal"
                Public Const Fecha As String = "Fecha"
                Public Const FormaDePago As String = "FormaDePago"
                Public Const CondicionesDePago As String = "CondicionesDePago"
                Public Const MetodoDePago As String = "MetodoDePago"
                Public Const MotivoDeDescuento As String = "MotivoDeDescuento"
                Public Const Moneda As String = "Moneda"
                Public Const TipoDeCambio As String = "TipoDeCambio"
                Public Const NoDeControl As String = "NoDeControl"
                Public Const NoDeOrden As String = "NoDeOrden"
                Public Const NoDeRemision As String = "NoDeRemision"
                Public Const ReceptorClave As String = "ReceptorClave"
                Public Const ReceptorRFC As String = "ReceptorRFC"
                Public Const ReceptorNombreComercial As String = "ReceptorNombreComercial"
                Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
                Public Const ReceptorCalle As String = "ReceptorCalle"
                Public Const ReceptorNoExterior As String = "ReceptorNoExterior"
                Public Const ReceptorNoInterior As String = "ReceptorNoInterior"
                Public Const ReceptorReferencia As String = "ReceptorReferencia"
                Public Const ReceptorColonia As String = "ReceptorColonia"
                Public Const ReceptorLocalidad As String = "ReceptorLocalidad"
                Public Const ReceptorMunicipio As String = "ReceptorMunicipio"
                Public Const ReceptorEstado As String = "ReceptorEstado"
                Public Const ReceptorPais As String = "ReceptorPais"
                Public Const ReceptorCodigoPostal As String = "ReceptorCodigoPostal"
                Public Const ReceptorEmail As String = "ReceptorEmail"
                Public Const ReceptorEntregarANombre As String = "ReceptorEntregarANombre"
                Public Const ReceptorEntregarARazonSocial As String = "ReceptorEntregarARazonSocial"
                Public Const ReceptorEntregarADireccion As String = "ReceptorEntregarADireccion"
                Public Const ReceptorEntregarAEstado As String = "ReceptorEntregarAEstado"
                Public Const SubTotal As String = "SubTotal"
                Public Const DescuentoPorcentaje As String = "DescuentoPorcentaje"
                Public Const DescuentoImporte As String = "DescuentoImporte"
                Public Const IvaRetenido As String = "IvaRetenido"
                Public Const IsrRetenido As String = "IsrRetenido"
                Public Const IvaPorcentaje As String = "IvaPorcentaje"
                Public Const IvaImporte As String = "IvaImporte"
                Public Const IepsPorcentaje As String = "IepsPorcentaje"
                Public Const IepsImporte As String = "IepsImporte"
                ''' <summary>
                ''' The identifier ends in Porciento but the column text is "IshPorcentaje"; match
                ''' columns by the string, not the identifier.
                ''' </summary>
                Public Const IshPorciento As String = "IshPorcentaje"
                Public Const IshImporte As String = "IshImporte"
                Public Const TotalFactura As String = "TotalFactura"
                ''' <summary>
                ''' Matches the Estatus auto-property, which has no default and reads Nothing until
                ''' set.
                ''' </summary>
                Public Const Estatus As String = "Estatus"
                Public Const Observaciones1 As String = "Observaciones1"
                Public Const Observaciones2 As String = "Observaciones2"
                Public Const Observaciones3 As String = "Observaciones3"
                Public Const Observaciones4 As String = "Observaciones4"
                Public Const Observaciones5 As String = "Observaciones5"
                Public Const Observaciones6 As String = "Observaciones6"
                Public Const Observaciones7 As String = "Observaciones7"
                Public Const Observaciones8 As String = "Observaciones8"
                Public Const Observaciones9 As String = "Observaciones9"
                Public Const Observaciones10 As String = "Observaciones10"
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
                Public Const NumCtaPago As String = "NumCtaPago"
                ''' <summary>
                ''' The four FolioFiscalOriginal columns correspond by name to inherited fields that
                ''' the constructor resets. m_FolioFiscalOriginal and m_SerieFolioFiscalOriginal
                ''' become "", m_MontoFolioFiscalOriginal becomes 0 and m_FechaFolioFiscalOriginal
                ''' becomes Nothing.
                ''' </summary>
                Public Const FolioFiscalOriginal As String = "FolioFiscalOriginal"
                Public Const SerieFolioFiscalOriginal As String = "SerieFolioFiscalOriginal"
                Public Const FechaFolioFiscalOriginal As String = "FechaFolioFiscalOriginal"
                Public Const MontoFolioFiscalOriginal As String = "MontoFolioFiscalOriginal"
                ''' <summary>
                ''' Most of these columns have a property of the same name declared below.
                ''' FacturakError has no property by that name, and ERPProcesado and PDFFile have
                ''' none declared in this class.
                ''' </summary>
                Public Const FacturakProcesado As String = "FacturakProcesado"
                Public Const FacturakFolio As String = "FacturakFolio"
                Public Const FacturakSerie As String = "FacturakSerie"
                Public Const FacturakSerieFolio As String = "FacturakSerieFolio"
                Public Const FacturakXml As String = "FacturakXml"
                Public Const FacturakUUID As String = "FacturakUUID"
                Public Const FacturakFhaHoraCFD As String = "FacturakFhaHoraCFD"
                Public Const ERPProcesado As String = "ERPProcesado"
                Public Const esEditable As String = "esEditable"
                Public Const FacturakFileNameTXT As String = "FacturakFileNameTXT"
                Public Const FacturakError As String = "FacturakError"
                Public Const FacturakErrorMessage As String = "FacturakErrorMessage"
                Public Const PDFFile As String = "PDFFile"
                Public Const Version As String = "Version"
                Public Const Confirmacion As String = "Confirmacion"
                ''' <summary>
                ''' These two identifiers carry a CFDIRelacionado suffix that the column strings
                ''' lack; the columns are "TipoRelacion" and "CFDIsRelacionados".
                ''' </summary>
                Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacion"
                Public Const UUIDCFDIRelacionado As String = "CFDIsRelacionados"
                Public Const MontoCFDisRelacionados As String = "MontoCFDisRelacionados"
                ''' <summary>
                ''' The identifiers drop the Receptor prefix that the column strings keep:
                ''' "ReceptorResidenciaFiscal" and "ReceptorNumRegIdTrib".
                ''' </summary>
                Public Const ResidenciaFiscal As String = "ReceptorResidenciaFiscal"
                Public Const NumRegIdTrib As String = "ReceptorNumRegIdTrib"
                Public Const UsoCFDI As String = "UsoCFDI"
                Public Const ClaveProdServ As String = "ClaveProdServ"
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
                ''' IDCliente has no property declared in this class. ImpuestosLocales maps to the
                ''' property of that name, which the constructor starts as "".
                ''' </summary>
                Public Const IDCliente As String = "IDCliente"
                Public Const ImpuestosLocales As String = "ImpuestosLocales"

                ''' <summary>
                ''' Periodicidad, Meses, RazonSocial, RegimenFiscal, RegimenFiscalReceptor,
                ''' Exportacion, MotivoCancelacion and FolioSustitucion match auto-properties below
                ''' that start as Nothing. Propina, GranTotal, Anio and FacAtrAdquirente have no
                ''' property declared in this class.
                ''' </summary>
                Public Const Propina As String = "Propina"
                Public Const GranTotal As String = "GranTotal"
                Public Const Periodicidad As String = "Periodicidad"
                Public Const Meses As String = "Meses"
                Public Const Anio As String = "Anio"
                Public Const RazonSocial As String = "RazonSocial"
                Public Const RegimenFiscal As String = "RegimenFiscal"
                Public Const FacAtrAdquirente As String = "FacAtrAdquirente"
                Public Const RegimenFiscalReceptor As String = "RegimenFiscalReceptor"
                Public Const Exportacion As String = "Exportacion"

                Public Const MotivoCancelacion As String = "MotivoCancelacion"
                Public Const FolioSustitucion As String = "FolioSustitucion"
            End Class

#End Region 'Header

#Region "Detail"
            ''' <summary>
            ''' Column names for the line records. This class declares no property named after any
            ''' Detail column, so these constants address row data such as dtFacturaDetalle rather
            ''' than fields of this object.
            ''' </summary>
            Public Class Detail
                Public Const Id As String = "Id"
                Public Const IdEncabezado As String = "IdEncabezado"
                Public Const NoPartida As String = "NoPartida"
                Public Const Cantidad As String = "Cantidad"
                Public Const Unidad As String = "Unidad"
                Public Const NoIdentificacion As String = "NoIdentificacion"
                Public Const Codigo As String = "Codigo"
                Public Const Descripcion As String = "Descripcion"
                Public Const ValorUnitario As String = "ValorUnitario"
                Public Const DescuentoPorcentaje As String = "DescuentoPorcentaje"
                Public Const DescuentoImporte As String = "DescuentoImporte"
                Public Const IvaPorcentaje As String = "IvaPorcentaje"
                Public Const IvaImporte As String = "IvaImporte"
                Public Const IepsPorcentaje As String = "IepsPorcentaje"
                Public Const IepsImporte As String = "IepsImporte"
                Public Const Importe As String = "Importe"
                Public Const Observacion As String = "Observacion"
                Public Const Pedimento As String = "Pedimento"
                Public Const FhaPedimento As String = "FhaPedimento"
                ''' <summary>
                ''' The identifier says AduanaPedimento but the column string is just "Aduana".
                ''' </summary>
                Public Const AduanaPedimento As String = "Aduana"
                Public Const CuentaPredial As String = "CuentaPredial"

                Public Const Observaciones2 As String = "Observaciones2"
                Public Const Observaciones3 As String = "Observaciones3"
                Public Const Observaciones4 As String = "Observaciones4"
                Public Const Observaciones5 As String = "Observaciones5"
                Public Const Observaciones6 As String = "Observaciones6"
                Public Const Observaciones7 As String = "Observaciones7"
                Public Const Observaciones8 As String = "Observaciones8"
                Public Const Observaciones9 As String = "Observaciones9"
                Public Const Observaciones10 As String = "Observaciones10"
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
                ''' ExcluirCFD and ExcluirImpresion map to "ExcluirDelCfd" and "ExcluirDeImpresion";
                ''' the identifier and the column text differ, so match on the string.
                ''' </summary>
                Public Const ExcluirCFD As String = "ExcluirDelCfd"
                Public Const ExcluirImpresion As String = "ExcluirDeImpresion"
                Public Const ClaveProdServ As String = "ClaveProdServ"
                Public Const ClaveUnidad As String = "ClaveUnidad"
                Public Const IVARetenidoPorcentaje As String = "IVARetenidoPorcentaje"
                Public Const IVARetenidoImporte As String = "IVARetenidoImporte"
                Public Const ISRPorcentaje As String = "ISRPorcentaje"
                Public Const ISRImporte As String = "ISRImporte"
                Public Const TipoIVATrasladado As String = "TipoIVATrasladado"
                Public Const TipoIEPSTrasladado As String = "TipoIEPSTrasladado"
                Public Const GeneraISH As String = "GeneraISH"
                Public Const ObjectoImpuesto As String = "ObjectoImpuesto"

                ''' <summary>
                ''' The four ACuentaTerceros columns form one group: RFC, name, tax regime and
                ''' fiscal address, all as separate columns.
                ''' </summary>
                Public Const RfcACuentaTerceros As String = "RfcACuentaTerceros"
                Public Const NombreACuentaTerceros As String = "NombreACuentaTerceros"
                Public Const RegimenFiscalACuentaTerceros As String = "RegimenFiscalACuentaTerceros"
                Public Const DomicilioFiscalACuentaTerceros As String = "DomicilioFiscalACuentaTerceros"

            End Class 'Detail

#End Region 'Detail
        End Class 'FieldName

#End Region
        ''' <summary>
        ''' Gives strings "" and numbers 0 so that reading a backed property right after
        ''' construction never yields Nothing. Auto-properties are left alone: Booleans start False,
        ''' and the String and DataTable auto-properties start as Nothing, so code calling methods
        ''' on them must check first.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, then these lines overwrite the inherited fields
            ' (m_ID through m_Impresiones, and m_Observaciones1 to m_Observaciones10). Every
            ' instance therefore starts from the same values whatever the base class set.
            m_ID = 0
            m_RfcEmisor = ""
            m_FechaFactura = Nothing
            m_FormaPago = ""
            m_CondicionesPago = ""
            m_MotivoDescuento = ""
            m_MetodoPago = ""
            ' m_Paridad is the only numeric field starting at 1.0 instead of 0, so a value
            ' multiplied by it stays the same, for example 500 * 1.0 = 500.
            m_Paridad = 1.0
            m_NumeroOrden = ""
            m_NumeroControl = ""
            m_NumeroRemision = ""
            m_Pedimento = ""
            m_FechaPedimento = ""
            m_Aduana = ""
            m_SubTotal = 0
            m_TotalGravable_0 = 0
            m_TotalGravable_10 = 0
            m_TotalGravable_15 = 0
            m_TotalIva_10 = 0
            m_TotalIva_15 = 0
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
            ' Child objects and lists are created empty rather than left Nothing. Callers can set
            ' members of m_SUCURSAL, m_RECEPTOR or m_SERIE and Add to m_DETALLE or m_IMPUESTOS
            ' without a null check. m_RECEPTOR and m_ENTREGARa get separate CLS_ClienteInfo
            ' instances, so editing one leaves the other unchanged.
            m_SUCURSAL = New CLS_SurcursalInfo()
            m_RECEPTOR = New CLS_ClienteInfo()
            m_ENTREGARa = New CLS_ClienteInfo()
            m_DETALLE = New List(Of CLS_OperacionDetalleInfo)
            m_TYPEdoc = New CLS_TipoComprobanteInfo()
            m_IMPUESTOS = New List(Of CLS_ImpuestoInfo)
            m_SERIE = New CLS_SerieInfo()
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
            m_FolioNumber = 0
            ' For any of these date fields that is a DateTime, assigning Nothing stores
            ' DateTime.MinValue, not a null.
            m_InvoiceDate = Nothing
            m_BookId = 0
            m_BookName = ""
            m_SerieId = 0
            m_NumCtaPago = ""
            m_MontoFolioFiscalOriginal = 0
            m_SerieFolioFiscalOriginal = ""
            m_FolioFiscalOriginal = ""
            m_FechaFolioFiscalOriginal = Nothing
            m_Ruta = ""
            m_AgenteNombre = ""
            m_AgenteClave = ""
            m_Impresiones = 0
            m_FacturakXml = ""
            m_FacturakFolio = 0
            m_FacturakSerie = ""
            m_FacturakSerieFolio = ""
            ' m_FacturakFhaHoraCFD is a DateTime, so Nothing stores DateTime.MinValue (1 January
            ' 0001, midnight); compare with DateTime.MinValue to tell an unset value.
            m_FacturakFhaHoraCFD = Nothing
            m_FacturakFileNameTXT = ""
            m_FacturakErrorMessage = ""
            ' Observaciones11 to 25 and ImpuestosLocales are declared in this class and default to
            ' "" here, unlike the String auto-properties, which start as Nothing.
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
            m_ImpuestosLocales = ""
        End Sub

#Region " Fields "

        ''' <summary>
        ''' Backing fields for the explicit properties below. Each property only reads or writes its
        ''' field without checks, so any value, including Nothing, can replace the constructor
        ''' default later.
        ''' </summary>
        Private m_FacturakFolio As Long
        Private m_FacturakSerie As String
        Private m_FacturakSerieFolio As String
        Private m_FacturakXml As String
        Private m_FacturakFhaHoraCFD As DateTime
        Private m_FacturakFileNameTXT As String
        ''' <summary>
        ''' Backs RfcEmisor; the matching column constant FieldName.Header.RfcEmisor holds "RFC".
        ''' </summary>
        Private m_RfcEmisor As String
        Private m_FacturakErrorMessage As String
        Private m_ImpuestosLocales As String
        Private m_Observaciones11 As String
        Private m_Observaciones12 As String
        Private m_Observaciones13 As String
        Private m_Observaciones14 As String
        Private m_Observaciones15 As String
        Private m_Observaciones16 As String
        Private m_Observaciones17 As String
        Private m_Observaciones18 As String
        Private m_Observaciones19 As String
        Private m_Observaciones20 As String
        Private m_Observaciones21 As String
        Private m_Observaciones22 As String
        Private m_Observaciones23 As String
        Private m_Observaciones24 As String
        Private m_Observaciones25 As String

#End Region

#Region " Properties "

        ''' <summary>
        ''' IsError, Estatus and FacturakProcesado are auto-properties with no constructor default:
        ''' the Booleans start False and Estatus starts as Nothing, not "".
        ''' </summary>
        Public Property IsError As Boolean
        Public Property Estatus As String
        Public Property FacturakProcesado As Boolean

        ''' <summary>
        ''' Explicit properties like this one only forward to their m_ field and add no validation,
        ''' so a negative folio or a Nothing string is stored exactly as given.
        ''' </summary>
        Public Property FacturakFolio As Long
            Get
                Return m_FacturakFolio
            End Get
            Set(value As Long)
                m_FacturakFolio = value
            End Set
        End Property

        Public Property FacturakSerie As String
            Get
                Return m_FacturakSerie
            End Get
            Set(value As String)
                m_FacturakSerie = value
            End Set
        End Property

        Public Property FacturakSerieFolio As String
            Get
                Return m_FacturakSerieFolio
            End Get
            Set(value As String)
                m_FacturakSerieFolio = value
            End Set
        End Property

        Public Property FacturakXml As String
            Get
                Return m_FacturakXml
            End Get
            Set(value As String)
                m_FacturakXml = value
            End Set
        End Property

        ''' <summary>
        ''' FacturakUUID, unlike its neighbours, has no backing field or constructor default, so it
        ''' reads Nothing until assigned.
        ''' </summary>
        Public Property FacturakUUID As String

        Public Property FacturakFhaHoraCFD As DateTime
            Get
                Return m_FacturakFhaHoraCFD
            End Get
            Set(value As DateTime)
                m_FacturakFhaHoraCFD = value
            End Set
        End Property

        ''' <summary>
        ''' esEditable starts False because Boolean auto-properties default to False and the
        ''' constructor does not set it.
        ''' </summary>
        Public Property esEditable As Boolean

        Public Property FacturakFileNameTXT As String
            Get
                Return m_FacturakFileNameTXT
            End Get
            Set(value As String)
                m_FacturakFileNameTXT = value
            End Set
        End Property

        Public Property RfcEmisor As String
            Get
                Return m_RfcEmisor
            End Get
            Set(value As String)
                m_RfcEmisor = value
            End Set
        End Property

        Public Property FacturakErrorMessage As String
            Get
                Return m_FacturakErrorMessage
            End Get
            Set(value As String)
                m_FacturakErrorMessage = value
            End Set
        End Property

        ''' <summary>
        ''' MontoCFDisRelacionados is typed String, so any numeric parsing is left to its users; it
        ''' starts as Nothing.
        ''' </summary>
        Public Property MontoCFDisRelacionados As String

        Public Property ImpuestosLocales As String
            Get
                Return m_ImpuestosLocales
            End Get
            Set(value As String)
                m_ImpuestosLocales = value
            End Set
        End Property

        ''' <summary>
        ''' EDICPXML has no FieldName constant in this class and starts as Nothing.
        ''' </summary>
        Public Property EDICPXML As String

        ''' <summary>
        ''' The two DataTables start as Nothing and nothing here links them to the typed fields, so
        ''' filling a table does not update properties, and setting a property does not update a
        ''' table.
        ''' </summary>
        Public Property dtFacturaEncabezado As DataTable
        Public Property dtFacturaDetalle As DataTable


        ''' <summary>
        ''' These string auto-properties match Header columns of the same name and start as Nothing,
        ''' so writing them to a row may need Nothing turned into "" or DBNull first.
        ''' </summary>
        Public Property Periodicidad As String
        Public Property Meses As String
        Public Property RazonSocial As String
        Public Property RegimenFiscal As String
        Public Property RegimenFiscalReceptor As String
        Public Property Exportacion As String
        Public Property MotivoCancelacion As String
        Public Property FolioSustitucion As String
#End Region

    End Class

End Namespace
