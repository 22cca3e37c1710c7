' Stand-in for DevExpress.XtraReports.UI.XRLabel: a text element of a report.
Namespace DevExpress.XtraReports.UI
    Public Class XRLabel
        Inherits XRControl
    End Class
End Namespace
