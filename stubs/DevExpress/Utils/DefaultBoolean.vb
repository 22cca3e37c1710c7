' Stand-in for DevExpress.Utils.DefaultBoolean.
Namespace DevExpress.Utils
    ''' <summary>
    ''' True is 0, so a field of this type that is never set reads True.
    ''' </summary>
    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum
End Namespace
