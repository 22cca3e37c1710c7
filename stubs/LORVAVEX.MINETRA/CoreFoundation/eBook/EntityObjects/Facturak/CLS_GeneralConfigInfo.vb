' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
    Public Class CLS_GeneralConfigInfo
        ' The stored integer codes (CFDVersion is saved as an integer).
        Public Enum eCFDVersion
            CFD = 0      ' CFD 2.0
            CFDI = 1     ' CFDI 3.0
            CFDI22 = 2   ' CFD 2.2
            CFDI32 = 3   ' CFDI 3.2
            CFDI33 = 4   ' CFDI 3.3
            CFDI40 = 5   ' CFDI 4.0
        End Enum
        Public Enum ePSECFDI
            ' The stored codes (the settings screen saves the list position of Enum.GetNames): the nine
            ' providers of CLS_RecepcionPagosBAL's table first, then the others. Other spellings are these members.
            Edicom = 0
            Konesh = 1
            ComercioDigital = 2
            SolucionFactible = 3
            Comercio_Digital_HTML = 4
            PDC_WEB_SERVICE = 5
            Tralix = 6
            InvoiceOne = 7
            Sw_Smarter = 8
            AdaptarOpenPax
            AdminPaq
            Alfasig
            AmiposAdvance
            Arvato
            CARVAJAL
            CFDIBuilder
            CFDiD
            Diverza
            DataView
            DigiCFD
            Digifact
            Diverse4Test
            DiverseMexico
            ecodex
            EdiCFDi
            EdiCartaPorte
            FACTURASPERUANAS
            FACTURA_INTELIGENTE
            FactureHoy
            Finkok
            FIRMAM2
            FORMAS_DIGITALES
            Facte
            FacturacionModerna
            Fiel
            FinkokTest
            GECE
            Gigam
            IDColl1
            IDColl2
            IPAX
            InfoSysDigitus
            MELVONOR
            MiFacturaEC
            MicroSip
            Minetra
            NAMPAC
            NONE
            No
            OpenStd
            Prodigia
            PSECFDI
            PaxFactura
            PorDefinir
            Publiancy
            Rallenia
            SATELITE_FACTURA_E
            SED
            SEGIMV2
            SISA
            SOFTCODEX
            SWSapien
            ServiSigno0330
            Servisimple
            SicofiScp
            SmartKunna
            TFactura
            UNIVERSAL
            UnifiedViTal
            ViT
            Xcertia
            feater
            iSed
        End Enum
        Public Enum eTipoClientePago
            AutoDeterminar
            Cliente_Default
            Cliente_HotelGenerico
            Cliente_Oasis
            Complemento
            ComplementoHotelGenerico
            ComplementoOASIS
            ConClientePagos
            [Default]
            ExtraFields
            General
            Generico
            GrupoOASIS
            HotelGenerico
            LORVAVEX
            MIDATIA
            ManejaPropina
            Modulo
            Ninguno
            NoDefinido
            NoFacturado
            NoManejar
            Normal
            Oasis
            PagoCliente_Normal
            Propina
            RECIBO_PAGOS
            Seleccione
            Sinf
            pagoFacturaPagos
        End Enum
        Public Enum eImportProcessPrefacturas
            GalbedexOnQ
            MicrosHotelClass
            MicrosPOS
            Navision
            Ninguno
        End Enum
        Public Enum eImportProcessSortBy
            NoFiltrarPorCarpetas
            NoFiltrarPorCarpetasSoloPorAño
            NoSort
            NoSortNoMonth
            RFC
            RazonSocial
        End Enum
        Public Enum eFeedBackProcessValNet
            MicrosoftDynamicGP
            MsDynamicsGp
        End Enum
        Public Enum eProcesoContabilizado
            Aldevia
            DorlaTix
            PagoAntCor
        End Enum
        Public Enum eCxCProcesoDeContabilizacion
            DORLATIX
            LORVAVEX
            Aldevia
            Papaya
        End Enum
        Public Enum eTipoPagoClientes
            SinUso
        End Enum
        Public Enum eProcesoContabilizacion
            GrupoDorlaTix
        End Enum
        Public Enum eTipoPagoCtas
            ESC
        End Enum
        Public Enum eTipoPagoCliente
            NuevoPago
        End Enum
        Public Property CFDVersion As eCFDVersion
        Public Property IdZalrevikProject As Integer
        Public Property CFDIEnProduccion As Boolean
        Public Property Id As Integer
        Public Property SeriePAGDefault As String = ""
        Public Property IsAutomaticSending2Zalrevik As Boolean
        Public Property IsAutoSendAcuse As Boolean
        Public Property SavePDFInDB As Boolean
        Public Property NoDecimalesCFD As Integer
        Public Property PSECFDI As ePSECFDI
        Public Property ImportProcessPrefacturas As String = "0"
        Public Property idCxCProcesoDeContabilizacion As eCxCProcesoDeContabilizacion
        Public Property TipoFecha As Date
        Public Property ImportInputDirectory As String = ""
        Public Property RegimenFiscal As String = ""
        Public Property CuentaPagoDefault As String = ""
        Public Property FieldsOperation As String = ""
        Public Property TipoPagoClientes As eTipoClientePago
        Public Property MostrarFhaGenerarCFD As Boolean
        Public Property IdSINFProject As Integer
        Public Property SeEnviaAlGenerar As Boolean
        Public Property ImportProcessSortBy As eImportProcessSortBy
        Public Property CxCContabilizaAutomatica As Boolean
        Public Property ValInterna As String = ""
        Public Property IdVistaFacturasFijas As Integer
        Public Property PSECFDIconsultas As ePSECFDI
        Public Property AutoImportClient As String = ""
        Public Property AutoImportSupplier As String = ""
        Public Property AutoImportTrabajador As String = ""
        Public Property AutoImportProducts As String = ""
        Public Property AutoImportSupplierProducts As String = ""
        Public Property AutoImportTrabajadorProducts As String = ""
        Public Property Rows As String = ""
        Public Property CorreosPago As String = ""
        Public Property CveCtaAjuste As String = ""
        Public Property ImportErrorPath As Decimal
        Public Property ImportedDirectory As String = ""
        Public Property IdIntegrador As String = ""
        Public Property CveCtaImpDerecho As String = ""
        Public Property CveCtaIva16 As String = ""
        Public Property CveCtaISH As String = ""
        Public Property CveCtaISR As String = ""
        Public Property CveCtaIvaRetenido As String = ""
        Public Property CveCtaPropinaFront As String = ""
        Public Property SeImprimeAlGenerar As Boolean
        Public Property CierreDiarioActivo As Boolean
        Public Property IdProjectHistorial As Integer
        Public Property ConservaNombreOriginal As Boolean
        Public Property SeEnviaCC As Boolean
        Public Property AppendTaxAlways As Boolean
        Public Property FeedBackProcess As eFeedBackProcessValNet
        Public Property EnProduccion As String = ""
        Public Property UserName As String = ""
        Public Property Password As String = ""
        Public Property ComprobanteBookId As Integer
        Public Property ComprobanteId As Integer
        Public Property Direction As String = ""
        Public Property QRCode As String = ""
        Public Property Konesh_cuenta As String = ""
        Public Property Konesh_token As String = ""
        Public Property Konesh_usuario As String = ""
        Public Property Konesh_password As String = ""
        Public Property CveCtaIva11 As String = ""
        Public Property CveCtaDescuento As String = ""
        Public Property CtaIvaXCobrar As String = ""
        Public Property CtaIvaXPagar As String = ""
        Public Property CveCtaUtilidadUSD As String = ""
        Public Property CveCtaPerdidaUSD As String = ""
        Public Property CveCtaMayorClientes As String = ""
        Public Property CveCtaMayorProdcts As String = ""
        Public Property ImportProcesedPath As String = ""
        Public Property ValidarEstatusSAT As String = ""
        Public Property FormatOutputName As String = ""
        Public Property SerieNCAnticipo As String = ""
        Public Property ValListas As String = ""
        Public Property OldDaysAllowedForImport As Integer
        Public Property SendingZalrevikOC As Integer
        Public Property SendCFDIToMinetra As Boolean
        Public Property HideExchangeRateXML As Boolean
        Public Property GenericPDF As Boolean
        Public Property IsDigitalizadorValidaNET As Boolean
        Public Property IsDigitalizadorFacturak As Boolean
        Public Property ModoAgenciasAuto As Boolean
        Public Property AllowImportUnauthorized As Boolean
        Public Property ImportCFDIdentity As Boolean
        Public Property ValidateforWebService As Boolean
        Public Property ValidateXMLforWebService As Boolean
        Public Property IsPDFRequired As Boolean
        Public Property ValidarSoloEnSAT As Boolean
        ''' <summary>The identifications (comma-separated) of the detail lines that are tips, kept apart from the payment's base.</summary>
        Public Property CuentasPropinas As String = ""
    End Class
End Namespace
