' The default invoice report: previews or mails a comprobante from the XML file set in XmlDataPath.
Public Class XtraReportFactura
    Inherits DevExpress.XtraReports.UI.XtraReport
End Class
