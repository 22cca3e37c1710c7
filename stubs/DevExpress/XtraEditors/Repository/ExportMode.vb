' Stand-in for DevExpress.XtraEditors.Repository.ExportMode (value or display text when a grid exports).
Namespace DevExpress.XtraEditors.Repository
    Public Enum ExportMode
        [Default]
        Value
        DisplayText
    End Enum
End Namespace
