' Stand-in for DevExpress.XtraReports.UI.PageFooterBand: a band of a report (see XtraReport for where it prints).
Namespace DevExpress.XtraReports.UI
    Public Class PageFooterBand
        Inherits Band
    End Class
End Namespace
