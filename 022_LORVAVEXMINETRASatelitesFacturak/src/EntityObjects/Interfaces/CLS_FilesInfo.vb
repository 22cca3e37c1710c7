' Declares two sets of column-name constants, each split into a Header class and a Detail class.
' CLS_FilesIxlaRaInfo covers one file layout, and CLS_FilesGenericInfo covers a general layout
' with receptor, tax, note and status columns. In both classes every value is spelled exactly like
' its constant's name, so the constants serve as checked spellings of column names. Nothing here
' compares a file against these names, so a misspelt constant only shows up when a lookup by that
' name finds nothing.
Namespace EntityObjects.Interfaces

''' <summary>
''' Column names read from the Selnelia agency files, split into header fields and detail rows.
''' </summary>
Public Class CLS_FilesIxlaRaInfo
    ''' <summary>
    ''' The fixed fields run through FechaPagare, followed by the subtotal and discount columns of
    ''' the _MO and _REF groups, and then Subtotal_TOT and ImporteLetras.
    ''' </summary>
    Public Class Header
        Public Const FechaDeCierre = "FechaDeCierre"
        Public Const AsesorServicio = "AsesorServicio"
        Public Const NombreDeCliente = "NombreDeCliente"
        Public Const Telefonos = "Telefonos"
        Public Const OrdenDeServicio = "OrdenDeServicio"
        Public Const FechaDeOrden = "FechaDeOrden"
        Public Const ConcecionarioVe = "ConcecionarioVe"
        Public Const NoConcesionario = "NoConcesionario"
        Public Const NoInventarioInt = "NoInventarioInt"
        Public Const Procedencia = "Procedencia"
        Public Const CalcomaniaLeg = "CalcomaniaLeg"
        Public Const MarcaVehiculo = "MarcaVehiculo"
        Public Const FechaVentaAuto = "FechaVentaAuto"
        Public Const Modelo = "Modelo"
        Public Const Linea = "Linea"
        Public Const TipoDeVehiculo = "TipoDeVehiculo"
        Public Const Clase = "Clase"
        Public Const Placas = "Placas"
        Public Const ClaveVehicular = "ClaveVehicular"
        Public Const NoDePuertas = "NoDePuertas"
        Public Const NoDeCilindros = "NoDeCilindros"
        Public Const Capacidad = "Capacidad"
        Public Const Combustible = "Combustible"
        Public Const Motor = "Motor"
        Public Const RegFedVehiculos = "RegFedVehiculos"
        Public Const NoDeSerie = "NoDeSerie"
        Public Const Kms = "Kms"
        Public Const Color = "Color"
        Public Const TipoDeOrden = "TipoDeOrden"
        Public Const FolAutorizacion = "FolAutorizacion"
        Public Const FhaRecepcionOrd = "FhaRecepcionOrd"
        ''' <summary>
        ''' There are three numbered slots, each made of the same five names with suffix 1 to 3. The
        ''' layout has no slot beyond 3, so a fourth would need five new constants here.
        ''' </summary>
        Public Const C1 = "C1"
        Public Const F1 = "F1"
        Public Const Problema1 = "Problema1"
        Public Const Causa1 = "Causa1"
        Public Const Correccion1 = "Correccion1"
        Public Const C2 = "C2"
        Public Const F2 = "F2"
        Public Const Problema2 = "Problema2"
        Public Const Causa2 = "Causa2"
        Public Const Correccion2 = "Correccion2"
        Public Const C3 = "C3"
        Public Const F3 = "F3"
        Public Const Problema3 = "Problema3"
        Public Const Causa3 = "Causa3"
        Public Const Correccion3 = "Correccion3"
        Public Const FechaPagare = "FechaPagare"


        ''' <summary>
        ''' The _MO and _REF groups share one shape: a subtotal followed by two numbered
        ''' SubDesc/PorcDesc pairs, for example SubDesc1_MO with PorcDesc1_MO.
        ''' </summary>
        Public Const SubTotal_MO = "SubTotal_MO"
        Public Const SubDesc1_MO = "SubDesc1_MO"
        Public Const PorcDesc1_MO = "PorcDesc1_MO"
        Public Const SubDesc2_MO = "SubDesc2_MO"
        Public Const PorcDesc2_MO = "PorcDesc2_MO"


        Public Const SubTotal_REF = "SubTotal_REF"
        Public Const SubDesc1_REF = "SubDesc1_REF"
        Public Const PorcDesc1_REF = "PorcDesc1_REF"
        Public Const SubDesc2_REF = "SubDesc2_REF"
        Public Const PorcDesc2_REF = "PorcDesc2_REF"


        ''' <summary>
        ''' Spelled Subtotal with a lower-case t, unlike SubTotal_MO and SubTotal_REF, so a
        ''' case-sensitive lookup must use this exact text.
        ''' </summary>
        Public Const Subtotal_TOT = "Subtotal_TOT"
        Public Const ImporteLetras = "ImporteLetras"


    End Class

    ''' <summary>
    ''' No Detail name repeats a Header name in this class, so a column name alone tells which part
    ''' it belongs to.
    ''' </summary>
    Public Class Detail
        Public Const Grupo = "Grupo"
        Public Const Factura = "Factura"
        Public Const NoDeProblema = "NoDeProblema"
        Public Const CodigoOperacion = "CodigoOperacion"
        Public Const Tiempo = "Tiempo"
        Public Const Mecanico = "Mecanico"
    End Class

End Class

''' <summary>
''' Unlike the class above, Header and Detail here share five names: ID, DescuentoPorcentaje,
''' DescuentoImporte, IvaPorcentaje and IvaImporte. Code that reads one of these must already know
''' which part it is reading.
''' </summary>
Public Class CLS_FilesGenericInfo
    Public Class Header
        Public Const ID = "ID"
        Public Const TipoDocumento = "TipoDocumento"
        Public Const NoFacturaFolio = "NoFacturaFolio"
        Public Const Serie = "Serie"
        Public Const ClaveSucursal = "ClaveSucursal"
        Public Const Fecha = "Fecha"
        Public Const FormaDePago = "FormaDePago"
        Public Const CondicionesDePago = "CondicionesDePago"
        Public Const MetodoDePago = "MetodoDePago"
        Public Const MotivoDeDescuento = "MotivoDeDescuento"
        Public Const Moneda = "Moneda"
        Public Const TipoDeCambio = "TipoDeCambio"
        Public Const NoDeControl = "NoDeControl"
        Public Const NoDeOrden = "NoDeOrden"
        Public Const NoDeRemision = "NoDeRemision"

        ''' <summary>
        ''' The Receptor-prefixed columns run from the key and RFC, through the address parts and
        ''' email, to the four EntregarA columns.
        ''' </summary>
        Public Const ReceptorClave = "ReceptorClave"
        Public Const ReceptorRFC = "ReceptorRFC"
        Public Const ReceptorNombreComercial = "ReceptorNombreComercial"
        Public Const ReceptorRazonSocial = "ReceptorRazonSocial"
        Public Const ReceptorCalle = "ReceptorCalle"
        Public Const ReceptorNoExterior = "ReceptorNoExterior"
        Public Const ReceptorNoInterior = "ReceptorNoInterior"
        Public Const ReceptorReferencia = "ReceptorReferencia"
        Public Const ReceptorColonia = "ReceptorColonia"
        Public Const ReceptorLocalidad = "ReceptorLocalidad"
        Public Const ReceptorMunicipio = "ReceptorMunicipio"
        Public Const ReceptorEstado = "ReceptorEstado"
        Public Const ReceptorPais = "ReceptorPais"
        Public Const ReceptorCodigoPostal = "ReceptorCodigoPostal"
        Public Const ReceptorEmail = "ReceptorEmail"
        Public Const ReceptorEntregarANombre = "ReceptorEntregarANombre"
        Public Const ReceptorEntregarARazonSocial = "ReceptorEntregarARazonSocial"
        Public Const ReceptorEntregarADireccion = "ReceptorEntregarADireccion"
        Public Const ReceptorEntregarAEstado = "ReceptorEntregarAEstado"

        ''' <summary>
        ''' Totals and taxes: Subtotal, a discount given both as percent and as amount, retained Iva
        ''' and Isr, Iva and Ish each as percent plus amount, and then TotalFactura and Estatus.
        ''' </summary>
        Public Const Subtotal = "Subtotal"
        Public Const DescuentoPorcentaje = "DescuentoPorcentaje"
        Public Const DescuentoImporte = "DescuentoImporte"
        Public Const IvaRetenido = "IvaRetenido"
        Public Const IsrRetenido = "IsrRetenido"
        Public Const IvaPorcentaje = "IvaPorcentaje"
        Public Const IvaImporte = "IvaImporte"
        Public Const IshPorcentaje = "IshPorcentaje"
        Public Const IshImporte = "IshImporte"
        Public Const TotalFactura = "TotalFactura"
        Public Const Estatus = "Estatus"

        ''' <summary>
        ''' There are five numbered Observaciones and five ExtraNumerico columns; numbering stops at
        ''' 5, so more would need new constants.
        ''' </summary>
        Public Const Observaciones1 = "Observaciones1"
        Public Const Observaciones2 = "Observaciones2"
        Public Const Observaciones3 = "Observaciones3"
        Public Const Observaciones4 = "Observaciones4"
        Public Const Observaciones5 = "Observaciones5"

        Public Const ExtraNumerico1 = "ExtraNumerico1"
        Public Const ExtraNumerico2 = "ExtraNumerico2"
        Public Const ExtraNumerico3 = "ExtraNumerico3"
        Public Const ExtraNumerico4 = "ExtraNumerico4"
        Public Const ExtraNumerico5 = "ExtraNumerico5"

        ''' <summary>
        ''' From EsEditable on, the status columns, including the Facturak-prefixed ones and
        ''' ERPProcesado, sit in the same Header as the invoice data.
        ''' </summary>
        Public Const EsEditable = "EsEditable"
        Public Const FacturakProcesado = "FacturakProcesado"
        Public Const FacturakFolio = "FacturakFolio"
        Public Const FacturakSerie = "FacturakSerie"
        Public Const FacturakSerieFolio = "FacturakSerieFolio"
        Public Const FacturakXml = "FacturakXml"
        Public Const ERPProcesado = "ERPProcesado"
        Public Const FacturakFhaHoraCFD = "FacturakFhaHoraCFD"
        Public Const FacturakFileNameTXT = "FacturakFileNameTXT"
    End Class

    Public Class Detail
        Public Const ID = "ID"
        Public Const IDEncabezado = "IDEncabezado"
        Public Const NoPartida = "NoPartida"
        Public Const Cantidad = "Cantidad"
        Public Const Unidad = "Unidad"
        Public Const NoIdentificacion = "NoIdentificacion"
        Public Const Codigo = "Codigo"
        Public Const Descripcion = "Descripcion"
        Public Const ValorUnitario = "ValorUnitario"
        Public Const DescuentoPorcentaje = "DescuentoPorcentaje"
        Public Const DescuentoImporte = "DescuentoImporte"
        Public Const IvaPorcentaje = "IvaPorcentaje"
        Public Const IvaImporte = "IvaImporte"
        ''' <summary>
        ''' Detail has its own per-line Importe but no total or retention columns.
        ''' </summary>
        Public Const Importe = "Importe"
        Public Const Observacion = "Observacion"
        ''' <summary>
        ''' Pedimento, FhaPedimento and Aduana appear only in Detail.
        ''' </summary>
        Public Const Pedimento = "Pedimento"
        Public Const FhaPedimento = "FhaPedimento"
        Public Const Aduana = "Aduana"

    End Class

End Class
End Namespace
