' Names the Brazeway addenda book and, in a nested class, the string names of its fields. The
' fields fall into three groups: general header data, totals with transferred and withheld tax,
' and the per-concept lines. The class has no behaviour, and its constructor does nothing.
Namespace DataLayer.Addendas

    Public Class CLS_AddendaBrazewayDAO

        Public Sub New()

        End Sub

        Public Const BookName As String = "eFact_AddendaBrazeway"
#Region "Structura de Campos"
        ''' <summary>
        ''' Each constant's value is the literal field name, so callers can refer to a field without
        ''' repeating the string.
        ''' </summary>
        Class FieldNames
            Public Const version As String = "version"

            'General
            Public Const tipoDocumento = "tipoDocumento"
            Public Const ordenCompra = "ordenCompra"
            Public Const tipomoneda = "tipomoneda"
            Public Const IdProveedor = "IdProveedor"
            Public Const IdPlantaEntrega = "IdPlantaEntrega"

            'Totales
            Public Const Subtotal = "Subtotal"
            Public Const tipoImpTras = "tipoImpTras"
            Public Const TasaTras = "TasaTras"
            Public Const ImpTrasladado = "ImpTrasladado"
            Public Const TipoimpRetenido = "TipoimpRetenido"
            Public Const TasaRetenido = "TasaRetenido"
            Public Const ImpRetenido = "ImpRetenido"
            Public Const ImporteTotal = "ImporteTotal"

            'Conceptos.
            Public Const d_CodigoArticulo = "CodigoArticulo"
            Public Const d_descripcion = "descripcion"
            Public Const d_unidad = "unidad"
            Public Const d_cantidad = "cantidad"
            Public Const d_precio = "precio"
            Public Const d_importe = "importe"
        End Class

#End Region

    End Class

End Namespace
