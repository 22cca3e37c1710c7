' Stand-in for DevExpress.Utils.GroupElementLocation.
Namespace DevExpress.Utils
    ''' <summary>
    ''' Default is 0, so an unset field reads Default.
    ''' </summary>
    Public Enum GroupElementLocation
        [Default]
        BeforeText
        AfterText
    End Enum
End Namespace
