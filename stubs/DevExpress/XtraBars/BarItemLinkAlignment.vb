' Stand-in for DevExpress.XtraBars.BarItemLinkAlignment.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Right and Far both right-align an item in its strip.
    ''' </summary>
    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
        Near
        Far
    End Enum
End Namespace
