' Stand-in for DevExpress.XtraBars.BarButtonStyle.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Default is 0, so an unset ButtonStyle reads Default.
    ''' </summary>
    Public Enum BarButtonStyle
        [Default]
        Check
        DropDown
        CheckDropDown
    End Enum
End Namespace
