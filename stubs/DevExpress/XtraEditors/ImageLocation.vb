' Stand-in for DevExpress.XtraEditors.ImageLocation.
Namespace DevExpress.XtraEditors
    Public Enum ImageLocation
        [Default]
        TopCenter
        TopLeft
        TopRight
        MiddleCenter
        MiddleLeft
        MiddleRight
        BottomCenter
        BottomLeft
        BottomRight
    End Enum
End Namespace
