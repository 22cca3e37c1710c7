' Stand-in for DevExpress.XtraPrinting.TextAlignment (text placement in report controls).
Namespace DevExpress.XtraPrinting
    Public Enum TextAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 4
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
        BottomLeft = 256
        BottomCenter = 512
        BottomRight = 1024
    End Enum
End Namespace
