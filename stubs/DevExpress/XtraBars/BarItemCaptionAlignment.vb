' Stand-in for DevExpress.XtraBars.BarItemCaptionAlignment.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Bottom is 0, so an unset field reads Bottom.
    ''' </summary>
    Public Enum BarItemCaptionAlignment
        Bottom
        Left
        Right
        Top
    End Enum
End Namespace
