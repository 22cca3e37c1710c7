' Stand-in for DevExpress.XtraBars.BarStaticItemSize.
Namespace DevExpress.XtraBars
    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum
End Namespace
