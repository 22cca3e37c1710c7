' Stand-in for DevExpress.Data.UnboundColumnType (Bound: the column shows a data field).
Namespace DevExpress.Data
    Public Enum UnboundColumnType
        Bound
        [Integer]
        [Decimal]
        [DateTime]
        [String]
        [Boolean]
        [Object]
    End Enum
End Namespace
