' Stand-in for DevExpress.XtraReports.UI.PageHeaderBand: a band of a report (see XtraReport for where it prints).
Namespace DevExpress.XtraReports.UI
    Public Class PageHeaderBand
        Inherits Band
    End Class
End Namespace
