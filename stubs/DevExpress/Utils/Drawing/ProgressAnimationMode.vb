' Stand-in for DevExpress.Utils.Drawing.ProgressAnimationMode.
Namespace DevExpress.Utils.Drawing
    ''' <summary>
    ''' Default is 0, so an unset field reads Default.
    ''' </summary>
    Public Enum ProgressAnimationMode
        [Default]
        Cycle
        PingPong
    End Enum
End Namespace
