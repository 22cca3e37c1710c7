' Lists payment receipts in a date range, checks each against the SAT status service, and lets the
' user re-stamp the ones the SAT did not confirm. Searching loads a DataTable from
' CLS_RecepcionPagosBAL, binds it to GridControlPagos, and ValidarPagosSAT then prunes it and
' flags rows through Valido. The re-stamp button walks the check-marked rows, rebuilds payment
' data from each stored receipt's XML and hands it to GenerarPago, which builds an operation and
' creates a new CFDI; a returned UUID is written back to the grid row. The form-level
' bEnableEvents flag blocks re-entry while a handler runs.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.MethodsCollection
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Public Class xFEC1000110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Replaced in Load by an instance bound to GridViewPagos; the re-stamp handler reads
    ''' SelectedCount and GetSelectedRow from it.
    ''' </summary>
    Private TempGridCheckMarksSelection As New GridCheckMarksSelection
    ''' <summary>
    ''' Grid data source shared by the search, which assigns it, and ValidarPagosSAT, which removes
    ''' rows and edits Valido in place.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Overwritten on every GenerarPago call, so it holds the header of the most recent re-stamp
    ''' only.
    ''' </summary>
    Public OperacionPago As CLS_OperacionInfo
    Private RecepcionPagosBAL As New CLS_RecepcionPagosBAL
    ''' <summary>
    ''' Replaced for each re-stamped row with the payments parsed from that row's stored XML.
    ''' </summary>
    Private PagosList As New List(Of CLS_Pago)
    ''' <summary>
    ''' GenerarPago rebuilds this list for each re-stamped receipt; its first operation supplies
    ''' that receipt's header data.
    ''' </summary>
    Public OperacionList As New List(Of CLS_OperacionInfo)
    Private Sub xFEC1000110_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both ends default to today, so a first search covers the current day only.
        DateEditFHAINI.EditValue = Now.Date
        DateEditFHAFIN.EditValue = Now.Date

        FormNameBarStaticItem.Caption = Me.Name
        ' Must run after the grid view exists; check marks on GridViewPagos then drive which rows
        ' the re-stamp button processes.
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridViewPagos)
    End Sub
    Private Sub SimpleButtonBuscar_Click(sender As Object, e As EventArgs) Handles SimpleButtonBuscar.Click

        ' Ignores the click while another handler holds the flag; the Finally block always
        ' releases it, even on error.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormCaption("Espere por Favor...")
            SplashScreenManager1.SetWaitFormDescription("Cargando la información de los rangos de fecha...")
            Dim Pagos As New CLS_RecepcionPagosBAL
            dt = Pagos.GetComprobantesPagoByFechas(CDate(DateEditFHAINI.EditValue), CDate(DateEditFHAFIN.EditValue))
            ' The grid is bound before validation, so the removals and Valido changes made by
            ' ValidarPagosSAT edit the same table, and RefreshDataSource below makes them visible.
            GridControlPagos.DataSource = dt
            SplashScreenManager1.SetWaitFormDescription("Validando pagos contra SAT...")
            ' Relies on the wait form opened above to show per-row progress.
            ValidarPagosSAT()
            GridControlPagos.RefreshDataSource()

        Catch err As Exception
            MessageBox.Show($"SimpleButtonBuscar_Click: {err.Message}")
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' A row the SAT reports as VIGENTE or CANCELADO is removed. A row with any other status gets
    ''' Valido = False and stays. A row with no stored receipt (Nothing or Id &lt;= 0), or whose
    ''' check throws, stays with Valido unchanged; the first such error is shown after the loop.
    ''' </summary>
    Private Sub ValidarPagosSAT()
        Try
            ' dt must already be assigned by the search; a Nothing table throws here and the outer
            ' Catch shows the message.
            If dt.Rows.Count = 0 Then Exit Sub
            If dt.Rows.Count > 0 Then
                ' Rows are collected here and removed after the loop, because removing from
                ' dt.Rows while For Each enumerates it would throw.
                Dim listRemove As New List(Of DataRow)
                Dim counter As Integer = 0
                Dim errorFila As String = ""
                For Each row As DataRow In dt.Rows
                    Try
                    counter += 1
                    ' Progress text such as "Validando pagos contra SAT  3 de 10" for the third of
                    ' ten rows.
                    SplashScreenManager1.SetWaitFormDescription($"Validando pagos contra SAT  {counter} de {dt.Rows.Count}")
                    Dim OperacionId As Integer = CInt(row("OperationId"))
                    Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim OperacionBookId As Integer = CInt(row("OperationBookId"))
                    Dim FolioSeries As String = CStr(row("FolioSeries"))
                    Dim UUID As String = CStr(row("UUID"))
                    Dim BookId As String = CStr(row("BookId"))
                    Dim comprobanteBAL As New CLS_ComprobanteBAL
                    Dim comprobanteInfo As New CLS_ComprobanteInfo
                    comprobanteInfo.Id = OperacionId
                    comprobanteInfo.ComprobanteBookId = OperacionBookId
                    comprobanteInfo.FolioSeries = FolioSeries
                    ' The stored receipt is looked up by the row's UUID and BookId; the result
                    ' replaces the object filled just above.
                    comprobanteInfo = comprobanteBAL.GetComprobante2(UUID, CInt(BookId))
                    If comprobanteInfo IsNot Nothing AndAlso comprobanteInfo.Id > 0 Then
                        Dim ExisteEnSAT As Boolean = False
                        Dim xmlDoc As XmlDocument = New XmlDocument()
                        Dim data_set As New DataSet()
                        ' ReadXml infers tables from the receipt XML; the amount is read from the
                        ' total column of the first row of the first inferred table, so a receipt
                        ' without it throws into the per-row Catch.
                        xmlDoc.LoadXml(comprobanteInfo.CFDXML)
                        Dim nodeReader As New XmlNodeReader(xmlDoc)
                        data_set.ReadXml(nodeReader)

                        Dim tabla As DataTable = New DataTable()
                        ' For example a total attribute of "1160.00" becomes 1160.00D and is
                        ' passed to the status query as a Double.
                        Dim xMonto As Decimal = CDec(data_set.Tables(0).Rows(0)("total").ToString)
                        Dim EstatusSat = comprobanteBAL.EstatusAnteSAT(comprobanteInfo.EmisorRFC, comprobanteInfo.ReceptorRfc, CDbl(xMonto), comprobanteInfo.UUID)
                        If EstatusSat = "VIGENTE" Or EstatusSat = "CANCELADO" Then
                            ExisteEnSAT = True
                            listRemove.Add(row)
                        End If
                        If ExisteEnSAT = False Then
                            row("Valido") = False
                        End If

                    End If
                    Catch exFila As Exception
                        ' Only the first row error is kept, so one message covers the whole loop;
                        ' the failing row stays in the grid.
                        If errorFila = "" Then errorFila = exFila.Message
                    End Try
                Next

                For Each filaEliminar As DataRow In listRemove
                    dt.Rows.Remove(filaEliminar)
                Next
                If errorFila <> "" Then MessageBox.Show(errorFila, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Resets the status message, events flag and cursor; the search handler's Finally
            ' repeats the flag and cursor reset afterwards.
            Me.SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub xFEC1000110_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
    End Sub
    Private Sub BarButtonItemTimbrar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemTimbrar.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            ' With nothing checked the handler exits early; the Finally block still closes the
            ' wait form and releases the flag.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

                SplashScreenManager1.SetWaitFormCaption("Espere por Favor...")


                Dim PagoInfo As New CLS_Pago

                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                Dim errores As New List(Of String)


                ' n is a 0-based index into the check-marked rows; with three selected the
                ' progress runs from "1 de 3" to "3 de 3".
                For n = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    SplashScreenManager1.SetWaitFormDescription($"Re-Timbrando Pago..{n + 1} de {TempGridCheckMarksSelection.SelectedCount}.")

                    Try

                        ' Only rows left with Valido False are re-stamped; rows marked True are
                        ' skipped without counting as errors. A DBNull Valido makes CBool throw,
                        ' which is recorded as an error for that row.
                        If CBool(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("Valido")) = False Then

                            Dim ComprobanteInfoPago As New CLS_ComprobanteInfo


                            Dim OperacionId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("OperationId"))
                            Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                            Dim OperacionBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("OperationBookId"))

                            Dim FolioSeries As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("FolioSeries"))
                            Dim UUID As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("UUID"))
                            Dim BookId As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("BookId"))
                            Dim InvoiceDate As Date = CDate(TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("InvoiceDate"))
                            ComprobanteInfo.Id = OperacionId
                            ComprobanteInfo.ComprobanteBookId = OperacionBookId
                            ComprobanteInfo.FolioSeries = FolioSeries
                            ' If the lookup returns Nothing, setting InvoiceDate on the next line
                            ' throws and the row is logged as failed.
                            ComprobanteInfo = ComprobanteBAL.GetComprobante2(UUID, CInt(BookId))
                            ' The invoice date comes from the grid row rather than from the
                            ' looked-up receipt.
                            ComprobanteInfo.InvoiceDate = InvoiceDate
                            Dim nuevaOperacionPago = New CLS_OperacionInfo

                            ' The parsed payments serve GenerarPago twice: their related documents
                            ' locate the operations, and they are converted into the new receipt's
                            ' payment complement.
                            PagosList = RecepcionPagosBAL.GetListPagosFromXML(ComprobanteInfo.CFDXML)
                            ComprobanteInfoPago = GenerarPago(PagosList, ComprobanteInfo)
                            ' Success is judged only by a non-empty UUID; the row then takes the
                            ' new UUID, certificate serial and dates, and Valido True keeps it
                            ' from being re-stamped again.
                            If ComprobanteInfoPago IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfoPago.UUID) Then
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("Valido") = True


                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("UUID") = ComprobanteInfoPago.UUID
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("CertificateSerialNumber") = ComprobanteInfoPago.CertificateSerialNumber
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("InvoiceDate") = ComprobanteInfoPago.InvoiceDate
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(n), DataRowView)("FechaTimbrado") = ComprobanteInfoPago.FechaTimbrado
                            Else
                                ' A receipt created without a UUID is reported by position and
                                ' folio.
                                errores.Add($"Pago {n + 1} ({FolioSeries}): no se obtuvo UUID")
                            End If
                        End If
                    Catch ex As Exception
                        errores.Add($"Pago {n + 1}: {ex.Message}")
                    End Try
                Next
                ' One summary message lists every per-row error collected in the loop.
                If errores.Count = 0 Then
                    MessageBox.Show("Proceso de Re-Timbrado Finalizado", "Re-Timbrar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Proceso de Re-Timbrado Finalizado con errores:" & Environment.NewLine & String.Join(Environment.NewLine, errores), "Re-Timbrar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                ' Shows the Valido, UUID and date values written into the selected rows.
                GridControlPagos.RefreshDataSource()
            End If

        Catch err As Exception
            MessageBox.Show($"BarButtonItemTimbrar_ItemClick: {err.Message}")
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Any exception is passed on to the caller, which treats it as a failed re-stamp.
    ''' </summary>
    Private Function GenerarPago(ListaPagos As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago), m_ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Dim ComprobanteInfoPago As CLS_ComprobanteInfo
        Try
            Dim serieBAL As New CLS_SerieBAL
            Dim operacionBAL As New CLS_OperacionBAL
            Dim comprobanteBAL As New CLS_ComprobanteBAL
            ' Each receipt takes the operations of its own related documents.
            OperacionList.Clear()
            If OperacionList Is Nothing OrElse OperacionList.Count <= 0 Then
                ' Adds one operation per related document across all payments; two payments with
                ' two documents each give up to four operations, and documents whose operation
                ' lookup returns Nothing are skipped.
                For Each pagos As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago In ListaPagos
                    For Each documento As CLS_DoctoRelacionado In pagos.Documentos

                        Dim OperacionInfo1 = New CLS_OperacionInfo
                        Dim serieInfo = New CLS_SerieInfo
                        Dim comprobanteInfo = New CLS_ComprobanteInfo
                        ' A related document UUID with no stored receipt leaves comprobanteInfo
                        ' Nothing, and reading OperationId then throws out of GenerarPago.
                        comprobanteInfo = comprobanteBAL.GetComprobanteByUUID(documento.IdDocumento)
                        serieInfo = serieBAL.GetSeriesBySerie(documento.Serie)
                        OperacionInfo1 = operacionBAL.GetOperacion(serieInfo, comprobanteInfo.OperationId)
                        If Not OperacionInfo1 Is Nothing Then
                            OperacionList.Add(OperacionInfo1)
                        End If
                    Next
                Next
            End If
            ' Postal code, tax residence and NumRegIdTrib come from the first operation in
            ' OperacionList. If the list is empty, Item(0) throws and the exception reaches the
            ' caller.
            Me.OperacionPago = RecepcionPagosBAL.CreateOperacionPago(OperacionList.Item(0).ExpedidoEn.CodigoPostal, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib, "", "", Nothing, m_ComprobanteInfo.FolioSeries, "", "")

            ' Receiver RFC and name are overwritten from the receipt being replaced, so the new
            ' receipt keeps that receiver instead of the first operation's.
            Me.OperacionPago.Receptor.Rfc = m_ComprobanteInfo.ReceptorRfc
            Me.OperacionPago.Receptor.RazonSocial = m_ComprobanteInfo.ReceptorName
            ' Creates the new receipt from the operation header, the payments converted to CFD
            ' form and the original receipt's data; the caller reads its UUID to decide success.
            ComprobanteInfoPago = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(Me.OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago(ListaPagos), Nothing, m_ComprobanteInfo)
        Catch ex As Exception
            Throw
        End Try
        Return ComprobanteInfoPago
    End Function
End Class
