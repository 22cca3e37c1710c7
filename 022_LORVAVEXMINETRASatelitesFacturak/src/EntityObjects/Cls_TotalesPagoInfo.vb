' Holds a set of Decimal totals tied to an operation and a book through OperacionId and BookId.
' Using Decimal keeps base-ten sums exact. Retention totals are split by tax name, and transfer
' totals are split into base and tax amounts per bucket: 16, 8, 0 and exento.
Namespace EntityObjects
    Public Class CLS_TotalesPagoInfo
        Public Property Id As Integer
        Public Property OperacionId As Integer
        Public Property BookId As Integer
        Public Property TotalRetencionesIVA As Decimal
        Public Property TotalRetencionesISR As Decimal
        Public Property TotalRetencionesIEPS As Decimal
        Public Property TotalTrasladosBaseIVA16 As Decimal
        Public Property TotalTrasladosBaseIVA8 As Decimal
        Public Property TotalTrasladosBaseIVA0 As Decimal
        ''' <summary>
        ''' The exento bucket has a base total only; there is no matching
        ''' TotalTrasladosImpuestoIVAExento property.
        ''' </summary>
        Public Property TotalTrasladosBaseIVAExento As Decimal
        Public Property TotalTrasladosImpuestoIVA16 As Decimal
        Public Property TotalTrasladosImpuestoIVA8 As Decimal
        Public Property TotalTrasladosImpuestoIVA0 As Decimal
        ''' <summary>
        ''' Stored on its own; nothing in this class derives it from the other totals.
        ''' </summary>
        Public Property MontoTotalPagos As Decimal
        ''' <summary>
        ''' These constants have no As clause. Each equals its property's name except Id, which
        ''' pairs with "NUM_DOC".
        ''' </summary>
        Public Class FieldNames
            Public Const Id = "NUM_DOC"
            Public Const OperacionId = "OperacionId"
            Public Const BookId = "BookId"
            Public Const TotalRetencionesIVA = "TotalRetencionesIVA"
            Public Const TotalRetencionesISR = "TotalRetencionesISR"
            Public Const TotalRetencionesIEPS = "TotalRetencionesIEPS"
            Public Const TotalTrasladosBaseIVA16 = "TotalTrasladosBaseIVA16"
            Public Const TotalTrasladosBaseIVA8 = "TotalTrasladosBaseIVA8"
            Public Const TotalTrasladosBaseIVA0 = "TotalTrasladosBaseIVA0"
            Public Const TotalTrasladosBaseIVAExento = "TotalTrasladosBaseIVAExento"
            Public Const TotalTrasladosImpuestoIVA16 = "TotalTrasladosImpuestoIVA16"
            Public Const TotalTrasladosImpuestoIVA8 = "TotalTrasladosImpuestoIVA8"
            Public Const TotalTrasladosImpuestoIVA0 = "TotalTrasladosImpuestoIVA0"
            Public Const MontoTotalPagos = "MontoTotalPagos"
        End Class
    End Class
End Namespace
