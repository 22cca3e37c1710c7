' Stand-in for DevExpress.XtraEditors.Mask.MaskType (held in an editor's Mask settings).
Namespace DevExpress.XtraEditors.Mask
    Public Enum MaskType
        None
        DateTime
        DateTimeAdvancingCaret
        Numeric
        RegEx
        Regular
        Simple
        Custom
    End Enum
End Namespace
