' Stand-in for DevExpress.XtraReports.UI.DetailBand: a band of a report (see XtraReport for where it prints).
Namespace DevExpress.XtraReports.UI
    Public Class DetailBand
        Inherits Band
    End Class
End Namespace
