' Stand-in for DevExpress.XtraEditors.Controls.BestFitMode.
Namespace DevExpress.XtraEditors.Controls
    Public Enum BestFitMode
        None
        BestFit
        BestFitResizePopup
    End Enum
End Namespace
