' Holds fixed values for building one customer-specific addenda: the customer's RFC and legal
' name, used to recognise the receiver, and nested FieldName classes whose string constants are
' the field keys for the addenda. The types carry only constants, so other code reads them by name
' and never needs an instance.
Namespace EntityObjects.Addenda

''' <summary>Contiene la información necesaria para identificar y generar la Addenda de Dalvolio.</summary>
Public Class CLS_AddendaDalvolioInfo

  ''' <summary>RFC de Dalvolio</summary>
  Public Const DalvolioRFC As String = "TSO991022PB6"

  ''' <summary>Razón Social de Dalvolio</summary>
  Public Const DalvolioRazonSocial As String = "TIENDAS DALVOLIO, S.A. DE C.V."

  ''' <summary>
  ''' Splits the keys by level: Header keys are read once for the whole invoice, while Detail keys
  ''' repeat for each line of the addenda.
  ''' </summary>
  Public Class FieldName

    Public Class Header

      ''' <summary>
      ''' Unlike every other key in Header, Id's value is not its own name but "num_doc", so lookups
      ''' through Id use that column name.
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

    Public Class Detail

      ''' <summary>
      ''' Each Detail value equals its constant's name, so renaming a constant in code does not
      ''' change the key it stands for unless the string is changed too.
      ''' </summary>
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


  End Class 'FieldName

End Class
End Namespace
