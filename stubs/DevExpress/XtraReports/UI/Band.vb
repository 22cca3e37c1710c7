' Stand-in for DevExpress.XtraReports.UI.Band: a horizontal strip of a report holding controls.
Namespace DevExpress.XtraReports.UI
    Public Class Band
        Inherits XRControl
    End Class
End Namespace
