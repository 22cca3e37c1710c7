' The default invoice report: previews or mails a comprobante from the XML file set in XmlDataPath (the data set of
' CLS_ComprobanteBAL.GetComprobanteDataSource: its CFD table and the CFDI's own tables). The page header holds the
' issuer, the customer, serie-folio, date and UUID; one detail line per Concepto; the page footer subtotal, taxes and
' total (Impuestos' last row is the comprobante's own, after the concepts').
Public Class XtraReportFactura
    Inherits DevExpress.XtraReports.UI.XtraReport

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.PageHeader = New DevExpress.XtraReports.UI.PageHeaderBand()
        Me.Detail = New DevExpress.XtraReports.UI.DetailBand()
        Me.PageFooter = New DevExpress.XtraReports.UI.PageFooterBand()
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {
            NewLabel(0, 0, 650, "FACTURA", Nothing, 14),
            NewLabel(0, 35, 420, "", "Emisor.Nombre"), NewLabel(0, 52, 420, "", "Emisor.Rfc"),
            NewLabel(440, 35, 60, "Serie", Nothing), NewLabel(500, 35, 150, "", "Comprobante.Serie"),
            NewLabel(440, 52, 60, "Folio", Nothing), NewLabel(500, 52, 150, "", "Comprobante.Folio"),
            NewLabel(440, 69, 60, "Fecha", Nothing), NewLabel(500, 69, 150, "", "Comprobante.Fecha"),
            NewLabel(0, 95, 60, "Cliente", Nothing), NewLabel(60, 95, 590, "", "Receptor.Nombre"), NewLabel(60, 112, 590, "", "Receptor.Rfc"),
            NewLabel(0, 137, 60, "UUID", Nothing), NewLabel(60, 137, 590, "", "CFD.UUID"),
            NewLabel(0, 170, 80, "Cantidad", Nothing), NewLabel(90, 170, 330, "Descripción", Nothing),
            NewLabel(430, 170, 100, "Precio unitario", Nothing), NewLabel(540, 170, 110, "Importe", Nothing)})
        Me.PageHeader.HeightF = 195.0!
        Me.PageHeader.Name = "PageHeader"
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {
            NewLabel(0, 0, 80, "", "Concepto.Cantidad"), NewLabel(90, 0, 330, "", "Concepto.Descripcion"),
            NewLabel(430, 0, 100, "", "Concepto.ValorUnitario"), NewLabel(540, 0, 110, "", "Concepto.Importe")})
        Me.Detail.HeightF = 20.0!
        Me.Detail.Name = "Detail"
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {
            NewLabel(0, 0, 420, "", "CFD.TotalConLetra"),
            NewLabel(430, 0, 100, "Subtotal", Nothing), NewLabel(540, 0, 110, "", "Comprobante.SubTotal"),
            NewLabel(430, 17, 100, "Impuestos", Nothing), NewLabel(540, 17, 110, "", "Impuestos.TotalImpuestosTrasladados"),
            NewLabel(430, 34, 100, "Retenciones", Nothing), NewLabel(540, 34, 110, "", "Impuestos.TotalImpuestosRetenidos"),
            NewLabel(430, 51, 100, "Total", Nothing), NewLabel(540, 51, 110, "", "Comprobante.Total")})
        Me.PageFooter.HeightF = 75.0!
        Me.PageFooter.Name = "PageFooter"
        '
        'XtraReportFactura
        '
        Me.Bands.AddRange(New DevExpress.XtraReports.UI.Band() {Me.PageHeader, Me.Detail, Me.PageFooter})
        Me.DataMember = "Concepto"
        Me.Name = "XtraReportFactura"
        Me.DisplayName = "Factura"
    End Sub

    ''' <summary>A label at (x, y) in hundredths of an inch, bound to the XML's Table.Field when member is given.</summary>
    Private Shared Function NewLabel(x As Single, y As Single, width As Single, text As String, member As String, Optional size As Single = 9.0!) As DevExpress.XtraReports.UI.XRLabel
        Dim label As New DevExpress.XtraReports.UI.XRLabel()
        label.LocationFloat = New DevExpress.Utils.PointFloat(x, y)
        label.SizeF = New System.Drawing.SizeF(width, 17.0!)
        label.Font = New System.Drawing.Font("Arial", size)
        label.Text = text
        If member IsNot Nothing Then label.DataBindings.Add(New DevExpress.XtraReports.UI.XRBinding("Text", Nothing, member, ""))
        Return label
    End Function

    Friend WithEvents PageHeader As DevExpress.XtraReports.UI.PageHeaderBand
    Friend WithEvents Detail As DevExpress.XtraReports.UI.DetailBand
    Friend WithEvents PageFooter As DevExpress.XtraReports.UI.PageFooterBand
End Class
