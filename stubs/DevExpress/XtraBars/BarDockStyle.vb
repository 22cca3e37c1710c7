' Stand-in for DevExpress.XtraBars.BarDockStyle.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' None is 0, so an unset field reads None.
    ''' </summary>
    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
        Standalone
    End Enum
End Namespace
