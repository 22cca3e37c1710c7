' Form showing one invoice found by UUID: receiver data, folio, series, cancellation status,
' dates, policy folios and the policy movements in a grid, with a balance computed from them. On
' first Load it calls CargarDatos, which chains invoice, series and operation lookups and fills
' the controls, then passes the movements to sumarcargos for the balance. The caller must set UUID
' before the form loads, as CargarDatos reads only that property.
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports System.Xml
Public Class xFER150010
    Dim ComprobanteInfo As CLS_ComprobanteInfo = New CLS_ComprobanteInfo 'objeto que almacena los datos leidos del xml del sat
    Dim OperacionInfo As CLS_OperacionInfo = New CLS_OperacionInfo
    Public Property RFC As String
    Public Property UUID As String
    Public Property FolioNumber As Decimal

    Private Sub xFER150010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs the load only when both shared flags are set; both are cleared first, so a second
        ' Load does nothing, and bEnableEvents is not set back to True here.
        If bStart = True Then
            bStart = False
            If bEnableEvents = True Then
                bEnableEvents = False
                Me.FormNameBarStaticItem.Caption = Me.Name
                Try
                    CargarDatos()
                Catch ex As Exception
                    MessageBox.Show(String.Format(ex.Message))
                    Exit Sub
                End Try

            End If
        End If
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick

    End Sub
    Private Sub CargarDatos()


        Try
            Dim ds As New DataSet
            Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
            Dim OperacionBAL As New CLS_OperacionBAL

            ' When no invoice matches the UUID, every control stays empty and no message is shown.
            ComprobanteInfo = ComprobanteBAL.GetComprobanteByUUID(UUID)

            If ComprobanteInfo IsNot Nothing Then
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As New CLS_SerieInfo
                SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                Dim OperacionBAL2 As New CLS_OperacionBAL
                ' The invoice's series record and UUID select the operation whose receivable
                ' policy folios are shown below.
                OperacionInfo = OperacionBAL2.GetOperacionPolizaCXCByUUID(SerieInfo, ComprobanteInfo.UUID)


                ' Receiver RFC, UUID, folio and series select the related documents; the controls
                ' are filled only when a dataset comes back.
                ds = ComprobanteBAL.GetComprobantesDocumentRelation(ComprobanteInfo.ReceptorRfc, ComprobanteInfo.UUID, CDec(ComprobanteInfo.FolioNumber), ComprobanteInfo.FolioSeries)

                If ds IsNot Nothing Then
                    ' The grid and sumarcargos both read the table named MovimientosPoliza.
                    GridControl1.DataSource = ds.Tables("MovimientosPoliza")

                    TextEditRFC.Text = ComprobanteInfo.ReceptorRfc
                    TextEditRazonSocial.Text = ComprobanteInfo.ReceptorName
                    TextEditFolio.Text = ComprobanteInfo.FolioNumber
                    TextEditSerie.Text = ComprobanteInfo.FolioSeries
                    TextEditUUID.Text = ComprobanteInfo.UUID
                    If (ComprobanteInfo.IsCancelled = True) Then
                        TextEditStatusCancelacion.Text = "SI"
                    Else
                        TextEditStatusCancelacion.Text = "NO"
                    End If

                    TextEditFechaFactura.Text = CStr(ComprobanteInfo.InvoiceDate)
                    TextEditFechaTimbrado.Text = CStr(ComprobanteInfo.FechaTimbrado)
                    TextEditPoliza.Text = OperacionInfo.cxcFolioPoliza
                    TextEditPolizaCancelacion.Text = OperacionInfo.cxcFolioPolizaCanc
                    sumarcargos(ds)


                End If

            End If



        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Sub sumarcargos(ds As DataSet)
        Try
            Dim ml_cargo, ml_credito As Decimal
            ' With no movement rows, the balance box keeps its previous text.
            If ds.Tables("MovimientosPoliza").Rows.Count > 0 Then
                For Each x As DataRow In ds.Tables("MovimientosPoliza").Rows()
                    ml_cargo += x("Cargo")
                    ml_credito += x("Credito")
                Next
                ' Balance is total Cargo minus total Credito; rows (1000, 0) and (0, 400) give
                ' 600.
                TextEditSaldoFactura.Text = CStr(ml_cargo - ml_credito)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format(ex.Message))
            Exit Sub
        End Try
    End Sub

End Class
