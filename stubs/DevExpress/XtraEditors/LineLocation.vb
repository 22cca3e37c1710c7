' Stand-in for DevExpress.XtraEditors.LineLocation.
Namespace DevExpress.XtraEditors
    Public Enum LineLocation
        [Default]
        None
        Top
        Bottom
        Left
        Right
        Center
    End Enum
End Namespace
