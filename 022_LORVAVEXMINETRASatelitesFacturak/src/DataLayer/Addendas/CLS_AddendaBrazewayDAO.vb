' Defines the book name for this addenda and the column names read from or written to that book.
' The field constants are plain strings that callers pass in place of literal column names, so
' renaming a column in the book means changing only its value here.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace DataLayer.Addendas
Public Class CLS_AddendaBrazewayDAO
    Public Const BookName As String = "eFact_AddendaBrazeway"

    ''' <summary>
    ''' Header-level names come first; the d_ constants follow, covering article, unit, quantity,
    ''' price and amount.
    ''' </summary>
    Public Class FieldNames
        Public Const version As String = "version"
        Public Const tipoDocumento As String = "tipoDocumento"
        Public Const ordenCompra As String = "ordenCompra"
        Public Const tipomoneda As String = "tipomoneda"
        Public Const IdProveedor As String = "IdProveedor"
        Public Const IdPlantaEntrega As String = "IdPlantaEntrega"
        Public Const Subtotal As String = "Subtotal"
        Public Const tipoImpTras As String = "tipoImpTras"
        Public Const TasaTras As String = "TasaTras"
        Public Const ImpTrasladado As String = "ImpTrasladado"
        Public Const TipoimpRetenido As String = "TipoimpRetenido"
        Public Const TasaRetenido As String = "TasaRetenido"
        Public Const ImpRetenido As String = "ImpRetenido"
        Public Const ImporteTotal As String = "ImporteTotal"
        ''' <summary>
        ''' The d_ prefix exists only in the constant name; the stored value has no prefix, so
        ''' d_cantidad resolves to "cantidad".
        ''' </summary>
        Public Const d_CodigoArticulo As String = "CodigoArticulo"
        Public Const d_descripcion As String = "descripcion"
        Public Const d_unidad As String = "unidad"
        Public Const d_cantidad As String = "cantidad"
        Public Const d_precio As String = "precio"
        Public Const d_importe As String = "importe"
    End Class
End Class
End Namespace
