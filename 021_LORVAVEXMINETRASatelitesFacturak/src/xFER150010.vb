' Shows the details of one invoice, located by its UUID, in a read-only ribbon form. On the first
' Load, the form puts its own name in the status bar and calls CargarDatos. CargarDatos fetches
' the invoice, then its series, then the linked receivables accounting entry, and then a dataset
' of related documents. It fills the header text boxes and binds the "MovimientosPoliza" table to
' the grid. sumarcargos then turns that same table into the invoice balance.
Imports DevExpress.XtraEditors.Mask
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Public Class xFER150010
    Inherits eBookGeneralRibbonForm

    Public Property RFC() As String
    ''' <summary>
    ''' Set UUID before the form is shown, because CargarDatos uses it as the only key for the
    ''' invoice lookup.
    ''' </summary>
    Public Property UUID() As String
    Private ComprobanteInfo As New CLS_ComprobanteInfo
    Private OperacionInfo As New CLS_OperacionInfo

    Public Property FolioNumber() As Decimal

    Private Sub xFER150010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' bStart is cleared here, so a later Load event does not reload the data or reset the
        ' caption.
        If bStart Then
            bStart = False


            If bEnableEvents Then
                bEnableEvents = False

                'Añadir Nombre de Ventana
                FormNameBarStaticItem.Caption = Name


                Try



                    CargarDatos()


                Catch ex As Exception
                    MessageBox.Show(String.Format(ex.Message))
                End Try
            End If
        End If
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

    End Sub

    Private Sub CargarDatos()

        ' Errors in this block end loading and are shown to the user.
        Try
            Dim DS = New DataSet
            Dim objComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL
            Dim objOperacion = New CLS_OperacionBAL
            ' If no invoice matches the UUID, the method does nothing and leaves every field and
            ' the grid empty.
            ComprobanteInfo = objComprobanteBAL.GetComprobanteByUUID(UUID)

            If ComprobanteInfo IsNot Nothing Then
                Dim objSeriesBAL = New BusinessLayer.CLS_SerieBAL
                Dim objSeries = New CLS_SerieInfo
                ' The series record is needed together with the UUID to find the receivables entry
                ' whose folios fill the Poliza fields.
                objSeries = objSeriesBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                Dim objOperacionBAL = New CLS_OperacionBAL
                OperacionInfo = objOperacionBAL.GetOperacionPolizaCXCByUUID(objSeries, ComprobanteInfo.UUID)
                ' The related movements are matched on receiver RFC, UUID, folio number and
                ' series. The form is filled only when a dataset comes back.
                DS = objComprobanteBAL.GetComprobantesDocumentRelation(ComprobanteInfo.ReceptorRfc, ComprobanteInfo.UUID, ComprobanteInfo.FolioNumber, ComprobanteInfo.FolioSeries)
                If DS IsNot Nothing Then
                    GridControl1.DataSource = DS.Tables("MovimientosPoliza")
                    TextEditRFC.Text = ComprobanteInfo.ReceptorRfc
                    TextEditRazonSocial.Text = ComprobanteInfo.ReceptorName
                    TextEditFolio.Text = ComprobanteInfo.FolioNumber
                    TextEditSerie.Text = ComprobanteInfo.FolioSeries
                    TextEditUUID.Text = ComprobanteInfo.UUID
                    ' The cancellation flag is shown as "SI" or "NO" rather than as a Boolean.
                    If ComprobanteInfo.IsCancelled = True Then
                        TextEditStatusCancelacion.Text = "SI"
                    Else
                        TextEditStatusCancelacion.Text = "NO"
                    End If

                    TextEditFechaFactura.Text = ComprobanteInfo.InvoiceDate
                    TextEditFechaTimbrado.Text = ComprobanteInfo.FechaTimbrado

                    TextEditPoliza.Text = OperacionInfo.cxcFolioPoliza
                    TextEditPolizaCancelacion.Text = OperacionInfo.cxcFolioPolizaCanc
                    sumarcargos(DS)

                End If
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub



    ''' <summary>
    ''' The balance is the sum of the Cargo column minus the sum of the Credito column. For example,
    ''' rows (100, 30) and (50, 0) give 150 - 30 = 120.
    ''' </summary>
    Public Sub sumarcargos(ByVal ds As DataSet)
        Dim cargo As Decimal, credito As Decimal
        Try
            ' When there are no movement rows, TextEditSaldoFactura keeps its previous text
            ' instead of showing zero.
            If ds.Tables("MovimientosPoliza").Rows.Count > 0 Then
                For Each DR As DataRow In ds.Tables("MovimientosPoliza").Rows
                    cargo += DR("Cargo")
                    credito += DR("Credito")

                Next
                TextEditSaldoFactura.Text = cargo - credito
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ex.Message))
        End Try
    End Sub

End Class
