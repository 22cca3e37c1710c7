' Stand-in for DevExpress.XtraEditors.Controls.PictureSizeMode.
Namespace DevExpress.XtraEditors.Controls
    Public Enum PictureSizeMode
        Clip
        Stretch
        Zoom
        Squeeze
        StretchHorizontal
        StretchVertical
    End Enum
End Namespace
