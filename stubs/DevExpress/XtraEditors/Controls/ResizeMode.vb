' Stand-in for DevExpress.XtraEditors.Controls.ResizeMode.
Namespace DevExpress.XtraEditors.Controls
    Public Enum ResizeMode
        [Default]
        FrameResize
        LiveResize
        LiveSizing
        LiveVertical
        LiveHorizontal
    End Enum
End Namespace
