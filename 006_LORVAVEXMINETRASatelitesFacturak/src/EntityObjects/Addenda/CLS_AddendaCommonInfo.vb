' Groups the fixed key names used for addenda data, with no instance state. One class holds the
' keys for an operation id and a delivery-to address. The other holds a fixed RFC and business
' name, plus one key set for header-level values and one for line-level values. Referring to these
' constants keeps each key's spelling in one place. Because they are Const values, callers compile
' them in, so a changed value only takes effect in assemblies that are rebuilt.
Namespace EntityObjects.Addenda

    ''' <summary>
    ''' Holds only the nested FieldName set, for an operation id followed by the parts of a delivery
    ''' address (key, name, street, exterior number, neighbourhood, city, state, postal code).
    ''' </summary>
    Public Class CLS_AddendaWalmartInfo

        ''' <summary>
        ''' Each value is spelled the same as its constant name, so FieldName.X always stands for
        ''' the key "X".
        ''' </summary>
        Public Class FieldName
            Public Const OperacionId As String = "OperacionId"
            Public Const EntregarAClave As String = "EntregarAClave"
            Public Const EntregarANombre As String = "EntregarANombre"
            Public Const EntregarACalle As String = "EntregarACalle"
            Public Const EntregarANoExterior As String = "EntregarANoExterior"
            Public Const EntregarAColonia As String = "EntregarAColonia"
            Public Const EntregarACiudad As String = "EntregarACiudad"
            Public Const EntregarAEstado As String = "EntregarAEstado"
            Public Const EntregarACP As String = "EntregarACP"

        End Class

    End Class

    ''' <summary>
    ''' Pairs a fixed business identity (RFC and business name) with a two-level key layout: Header
    ''' for values that appear once and Detail for per-line values.
    ''' </summary>
    Public Class CLS_AddendaDalvolioInfo

        ''' <summary>
        ''' Fixed text constants, with no validation or formatting applied here.
        ''' </summary>
        Public Const DalvolioRFC As String = "TSO991022PB6"
        Public Const DalvolioRazonSocial As String = "TIENDAS DALVOLIO, S.A. DE C.V."

        Public Class FieldName
            Public Class Header
                ''' <summary>
                ''' This is the only header key whose value differs from its constant name: Id maps
                ''' to "num_doc".
                ''' </summary>
                Public Const Id As String = "num_doc"
                Public Const OperacionId As String = "OperacionId"
                Public Const OperacionBookId As String = "OperacionBookId"
                Public Const ComprobanteId As String = "ComprobanteId"
                Public Const RFC As String = "RFC"
                Public Const RazonSocial As String = "RazonSocial"
                Public Const Proveedor As String = "Proveedor"
                Public Const FechaFactura As String = "FechaFactura"
                Public Const Tienda As String = "Tienda"
                Public Const TipoMoneda As String = "TipoMoneda"
                Public Const TipoBulto As String = "TipoBulto"
                Public Const EntregaMercancia As String = "EntregaMercancia"
                Public Const Subtotal As String = "Subtotal"
                Public Const Descuentos As String = "Descuentos"
                Public Const IEPS As String = "IEPS"
                Public Const IVA As String = "IVA"
                Public Const OtrosImpuestos As String = "OtrosImpuestos"
                Public Const Total As String = "Total"
                Public Const CantidadBultos As String = "CantidadBultos"
                Public Const CantidadPedidos As String = "CantidadPedidos"
                Public Const FechaEntregaMercancia As String = "FechaEntregaMercancia"
                Public Const Cita As String = "Cita"
                Public Const EmpaqueEnCajas As String = "EmpaqueEnCajas"
                Public Const EmpaqueEnTarimas As String = "EmpaqueEnTarimas"
                Public Const CantidadCajasTarimas As String = "CantidadCajasTarimas"
                Public Const FolioNotaEntrada As String = "FolioNotaEntrada"
                Public Const PedidoEmitidoProveedor As String = "PedidoEmitidoProveedor"
            End Class

            ''' <summary>
            ''' Line-level keys; the per-line percentages for IEPS and IVA sit here, while the
            ''' header carries the IEPS and IVA amounts alongside Subtotal and Total.
            ''' </summary>
            Public Class Detail
                Public Const NumeroCajaTarima As String = "NumeroCajaTarima"
                Public Const FolioPedido As String = "FolioPedido"
                Public Const SucursalDistribuir As String = "SucursalDistribuir"
                Public Const CodigoBarraCajaTarima As String = "CodigoBarraCajaTarima"
                Public Const Codigo As String = "Codigo"
                Public Const CantidadUnidadCompra As String = "CantidadUnidadCompra"
                Public Const CostoNetoUnidadCompra As String = "CostoNetoUnidadCompra"
                Public Const PorcentajeIEPS As String = "PorcentajeIEPS"
                Public Const PorcentajeIVA As String = "PorcentajeIVA"
                Public Const Importe As String = "Importe"
            End Class
        End Class

    End Class

End Namespace
