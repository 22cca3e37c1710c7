' Ribbon-button handlers for an invoice form that work on the rows checked in
' TempGridCheckMarksSelection. Most handlers pass the checked rows to InvoiceFunctions for
' copying, addenda, XML/PDF/Word export, printing, scheduling and acknowledgements, while SAT
' validation and payment generation do their work inline. Most handlers share one pattern: they
' run only while bEnableEvents is True, clear it and show a wait cursor for the duration, report
' any exception in a message box, and restore the flag, cursor and status text in Finally. Payment
' generation first resolves the checked rows to operations through GetOperations, checks all of
' them against the accounting ledger, and only then generates one payment for the batch.
Imports System.Math


Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraBars
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraSplashScreen

Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Grid Functions "
    ''' <summary>
    ''' Opens the grid's built-in find panel so the user can search the invoice rows; an error here
    ''' is only shown in a message box, not rethrown.
    ''' </summary>
    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            InvoicesGridView.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Copiar Operación"
    Private Sub CopyOperationBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarButtonItem.ItemClick
        ' bEnableEvents works as a re-entrancy guard: while an operation runs the flag is False,
        ' so a click on this or any other guarded button is ignored; the Finally block turns it
        ' back on even when the copy throws.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando copiar las prefacturas de las facturas seleccionadas...")

                ' The progress control is passed along with the checked rows, so the copy can
                ' report its progress on this form while it works through the selection.
                InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)

            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Ver Addenda"
    Private Sub AddAddendaBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddAddendaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando modificar los datos de la addenda...")

                ' Acts on the checked rows, not on the focused grid row.
                InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("AddendaBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Exportar XML"
    Private Sub ExportXMLBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region
#Region "Exportar pdf"
    Private Sub ExportPDFBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")
                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Imprimir pdf"
    Private Sub PrintBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")
                InvoiceFunctions.PrintPDF(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default

                ' Unlike the other export handlers, printing clears the check marks in Finally, so
                ' the selection is reset whether the print succeeded or failed.
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub
#End Region
#Region "Monitoreo por grid"

    Private Sub ExportWordBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando a Word las facturas seleccionadas...")
                InvoiceFunctions.ExportWord(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportWordBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "BRIDATO pdf"
    ''' <summary>
    ''' Only the first checked row (index 0) is used, and nothing happens when no row is checked.
    ''' The lookups run from row keys to comprobante, then to serie, operation and addenda, and stop
    ''' silently when the receptor RFC, operation type and order number select no addenda.
    ''' </summary>
    Private Sub BarButtonItemBRIDATO_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemHEB.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                ' Obteniendo Id de Comprobante facturak
                ' ----------------------------
                Dim IdComprobante As Integer

                Dim ComprobanteBookId As Integer
                Dim SerieId As Integer
                Dim ComprobanteFolio As String
                Dim FolioSerieComprobante As String

                ' The num_doc, BookId and FolioSeries columns together identify the comprobante;
                ' GetComprobante's result then replaces the partly filled info object.
                IdComprobante = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                ComprobanteBookId = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                FolioSerieComprobante = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo

                ComprobanteInfo.Id = IdComprobante
                ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                ComprobanteInfo.FolioSeries = FolioSerieComprobante

                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                'Obteniendo ID del documento
                '------------------------------------

                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
                SerieInfo = SerieBAL.GetSerie(ComprobanteInfo.SerieId)

                Dim OperationInfo As New CLS_OperacionInfo
                Dim OperationBAL As New CLS_OperacionBAL
                ' The operation is reached through the serie plus the operation book and id stored
                ' on the comprobante.
                OperationInfo = OperationBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                Dim AddendaInfo As CLS_AddendaInfo
                AddendaInfo = CLS_Addenda.SelectAddenda(OperationInfo.Receptor.Rfc, OperationInfo.TipoComprobante.TipoOperacion, OperationInfo.NumeroOrden)
                If AddendaInfo Is Nothing Then Exit Sub
                Dim AddendaBAL As New BusinessLayer.CLS_AddendaBAL
                Dim dt As New DataTable

                dt = AddendaBAL.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperationInfo.Id, OperationInfo.BookId)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemBRIDATO_ItemClick: {0}", ex.Message))
        End Try
    End Sub
#End Region
#Region "Agendar"
    Private Sub AgendarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgendarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                'Aqui mandamos a agendar la factura
                If MessageBox.Show($"¿Confirma que desea agendar las [{TempGridCheckMarksSelection.SelectedCount}] facturas seleccionadas?",
                           "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SetProgramMessage("Calendarizando factura seleccionada...")

                    InvoiceFunctions.SendInvoiceToFacturasFijas(TempGridCheckMarksSelection, XtraProgressControl1)

                    MessageBox.Show("Factura agendada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("AgendarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Acuse"
    Private Sub VerAcuseBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerAcuseBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando visualizar el Acuse de la factura...")
                InvoiceFunctions.ShowAcuse(TempGridCheckMarksSelection, Me)

            Catch ex As Exception
                MessageBox.Show(String.Format("VerAcuseBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region


#Region "Exportar XML Acuse Cancelado"
    Private Sub ExportarAcuseBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportarAcuseBarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el Acuse xml de las facturas seleccionadas...")
                InvoiceFunctions.ExportAcuseCancelado(TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarAcuseBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region
#Region "Validar contra SAT"
    ''' <summary>
    ''' Asks SAT for the status of each checked invoice by UUID, syncs the local cancellation flags
    ''' and the Zalrevik status, and ends with a summary of four counters. This handler does not use
    ''' the bEnableEvents guard or the wait cursor.
    ''' </summary>
    Private Sub ValidarVsSATBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidarVsSATBarButtonItem.ItemClick
        Dim SerieInfo As CLS_SerieInfo
        Dim SerieBAL As BusinessLayer.CLS_SerieBAL
        Dim ComprobanteInfo As CLS_ComprobanteInfo

        Dim ComprobanteInfoaux As CLS_ComprobanteInfo
        Dim ComprobanteBookId As Integer
        Dim SerieId As Integer
        Dim ComprobanteFolio As String
        Dim FolioSerieComprobante As String
        Dim ComprobanteId As String
        Dim ComprobanteBAL As BusinessLayer.CLS_ComprobanteBAL

        Dim CanceladosSATCount As Integer = 0
        Dim CanceladosSistemaCount As Integer = 0
        Dim TotalSeleccionados As Integer = 0
        Dim NoEncontradosCount As Integer = 0
        Dim ErroresCount As Integer = 0

        Dim XmlDocument As System.Xml.XmlDocument
        Dim XmlStr As System.Xml.XmlNodeReader

        Dim DataSetComprobante As DataSet
        Dim DataTableComprobante As DataTable

        Try

            ' With nothing checked, Exit Sub leaves the method, which also skips the grid refresh
            ' at the end.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                Exit Sub
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' The per-row Try means a failing invoice only increments ErroresCount,
                        ' and the loop goes on to the next row.
                        Try
                        ' The comprobante is looked up here by its UUID column, unlike
                        ' GetOperations, which uses num_doc and BookId.
                        ComprobanteId = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID").ToString

                        ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL

                        ComprobanteInfo = New CLS_ComprobanteInfo

                        'Vamos por la Info del Comprobante

                        ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteId)

                        If ComprobanteInfo IsNot Nothing Then

                            ' Rows whose comprobante is Nothing or has an Id of 0 or less are
                            ' skipped without touching any counter, so they appear nowhere in the
                            ' summary.
                            If ComprobanteInfo.Id > 0 Then
                                ' This count is taken before SAT is asked, so an invoice already
                                ' cancelled in the system and also cancelled at SAT is counted in
                                ' both totals.
                                If ComprobanteInfo.IsCancelled = True Then 'Cancelado en el Sistema
                                    CanceladosSistemaCount = CanceladosSistemaCount + 1
                                End If

                                Dim encontradoens As Boolean = True
                                Dim encontrado As Boolean = False
                                ' Vamos a cambiar el :
                                'descomprometer a nuevo estatus de VIGENTE, SIN ENCONTRAR, CANCELADA por factura, 
                                'Set fechyhora cancelada del SAT si y solo so si el estatus encentrado es cancelado siempre y cuando (..)


                                'Poner el xml en un datatable
                                Dim xmldoc As New Xml.XmlDocument
                                Dim xmlreader As Xml.XmlNodeReader
                                Dim dstFromXml As New DataSet

                                ' The stored CFDI XML is loaded into a DataSet only to read the
                                ' invoice total. The root element's attributes become columns of
                                ' the first table, so row 0, column "total" is the amount sent to
                                ' SAT.
                                xmldoc.LoadXml(ComprobanteInfo.CFDXML)

                                xmlreader = New Xml.XmlNodeReader(xmldoc)
                                dstFromXml.ReadXml(xmlreader)

                                Dim dtFromXml As New DataTable
                                dtFromXml = dstFromXml.Tables(0)

                                ' The string-to-Decimal conversion follows the current culture's
                                ' number format; a missing total or an unparsable value throws and
                                ' is counted in ErroresCount.
                                Dim decimalValue As Decimal = CType(dtFromXml.Rows(0)("total").ToString, Decimal)

                                ' SAT is queried with the emisor RFC, receptor RFC, total and
                                ' UUID. Only the exact replies "VIGENTE" and "CANCELADO" count as
                                ' found; any other reply goes to NoEncontradosCount.
                                Dim estatussatenteprev As String = ComprobanteBAL.EstatusAnteSAT(ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc,
                                                                                                 decimalValue, ComprobanteInfo.UUID)
                                If estatussatenteprev = "VIGENTE" Or estatussatenteprev = "CANCELADO" Then
                                    encontrado = True
                                    If estatussatenteprev = "VIGENTE" Then
                                        encontradoens = True
                                    End If
                                    If estatussatenteprev = "CANCELADO" Then
                                        encontradoens = False
                                    End If
                                End If

                                ' For example, "CANCELADO" sets encontrado to True and
                                ' encontradoens to False, so the cancelled branch runs; "VIGENTE"
                                ' leaves encontradoens True and takes the Else branch.
                                If encontrado = True Then
                                    If encontradoens = False Then
                                        CanceladosSATCount = CanceladosSATCount + 1
                                        ' The cancellation timestamps are set only on the first
                                        ' transition, so revalidating an invoice that is already
                                        ' flagged keeps its original CancelledOnSAT and
                                        ' CancelledOn.
                                        If ComprobanteInfo.isCancelledSAT = False Then
                                            ComprobanteInfo.CancelledOnSAT = DateAndTime.Now
                                        End If
                                        If ComprobanteInfo.IsCancelled = False Then
                                            ComprobanteInfo.CancelledOn = DateAndTime.Now
                                        End If
                                        ComprobanteInfo.IsCancelled = True
                                        ComprobanteInfo.isCancelledSAT = True
                                    Else 'Todo se ha restablecido ahora es vigente de nuevo.
                                        ' A VIGENTE reply clears only the SAT flag; IsCancelled
                                        ' and CancelledOn keep their previous values.
                                        ComprobanteInfo.isCancelledSAT = False
                                    End If

                                    Dim estatusant As Integer = 0
                                    ' The status is written back first. Only when that save
                                    ' returns a positive value is the comprobante reloaded by UUID
                                    ' and sent on to Zalrevik.
                                    estatusant = ComprobanteBAL.SetComprobanteEmitidoVigente(ComprobanteInfo)
                                    If estatusant > 0 Then
                                        'Get valor de zalrevik.
                                        ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo.UUID)
                                        ' CanceladoEnZalrevik is read right after this call and
                                        ' copied onto the reloaded comprobante before its Zalrevik
                                        ' status is saved.
                                        ActualizaEnZalrevik(ComprobanteInfo)

                                        'Colocamos el valor de estatus cancelado en zalrevik con el valor real.
                                        ComprobanteInfo.IsCancelledInZalrevik = CanceladoEnZalrevik

                                        Dim resultestatdat As Integer = ComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(ComprobanteInfo)

                                    End If

                                Else
                                    NoEncontradosCount = NoEncontradosCount + 1
                                End If

                            End If
                        End If
                        Catch exItem As Exception
                            ErroresCount = ErroresCount + 1
                        End Try
                    Next

                    ' For example, five checked rows where SAT answers CANCELADO for two, VIGENTE
                    ' for one and something else for one, and the fifth throws, report 2 cancelled
                    ' at SAT, 1 not found and 1 error.
                    Dim texto As String = "El proceso de valicación ha finalizado, se encontraron: " + vbNewLine
                    texto = texto + CanceladosSATCount.ToString + " comprobantes cancelados en SAT." + vbNewLine
                    texto = texto + CanceladosSistemaCount.ToString + " comprobantes cancelados en el Sistema." + vbNewLine
                    texto = texto + NoEncontradosCount.ToString + " comprobantes NO encontrados en el SAT." + vbNewLine
                    texto = texto + ErroresCount.ToString + " comprobantes con error al validar." + vbNewLine

                    MessageBox.Show(texto, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

        ' The refresh runs after the summary and also after an outer exception, so the grid shows
        ' the updated statuses.
        SearchSimpleButton.PerformClick()
    End Sub
#End Region

#Region "Pago"
    Private Sub PagoBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If bEnableEvents Then
            ' When ProcesoPagosAldevia returns True, the alternative payment flow handles the
            ' click and none of the code below runs.
            If ProcesoPagosAldevia() Then
                ProcesoPagosAldevia_ItemClick()
            Else
                'generar un registro de pago.
                bEnableEvents = False
                Try
                    ' The wait form is opened only if it is not already visible; GetOperations
                    ' makes the same check before showing it.
                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    With SplashScreenManager1

                        .SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                    End With


                    ' The general configuration and the Sinf connection string are loaded once
                    ' into shared globals and reused by later clicks. If the configuration still
                    ' cannot be loaded, the exception below aborts the payment.
                    If gGeneralConfig Is Nothing Then
                        Dim cfgBAL As New BusinessLayer.CLS_GeneralConfigBAL
                        gGeneralConfig = cfgBAL.LoadGeneralConfiguracion
                    End If

                    If gGeneralConfig IsNot Nothing Then

                        If String.IsNullOrEmpty(gSinfConnectionString) Then
                            GetSinfConnectionString()
                        End If

                    Else

                        Throw New Exception("No fue posible cargar la configuración general de facturak.")

                    End If
                    With SplashScreenManager1
                        .SetWaitFormDescription("Generando el pago...")
                    End With


                    ' The payment object reports progress through this form's own splash manager
                    ' and status-bar item.
                    Dim CLS_PagoecepcionPagos As New CLS_RecepcionPagos With
                        {
                            .SplashScreenManager1 = Me.SplashScreenManager1,
                            .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
                        }

                    ' GetOperations reads the checked grid rows, so the batch is exactly the
                    ' current check-mark selection.
                    Dim listOperations As List(Of CLS_OperacionInfo) = GetOperations()


                    Dim ocOperacion As CLS_OperacionInfo = Nothing

                    'Validamos que la factura sea completamente pagada, si hay alguna que se pagada solo parcialmente se manda error:
                    Dim ClientServices As Client = New Client()

                    ' Every invoice is validated before any payment is generated. The first one
                    ' whose client has no accounting account, whose cxcFolioPoliza is empty or
                    ' "0", or whose ledger balance is zero or less throws and aborts the whole
                    ' batch.
                    For Row As Integer = 0 To listOperations.Count - 1

                        Dim ClientInfo As CLS_ClientInfo = ClientServices.GetClient(listOperations.Item(Row).Receptor.Rfc)

                        If (ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable)) Then
                            Throw New Exception($"El cliente con rfc [{listOperations.Item(Row).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                        End If

                        Dim PolizaBAL As New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}

                        ' The balance is read by the client's account key and the invoice folio
                        ' number; for example, a balance of 0 or -50 counts as fully paid and
                        ' stops the batch below.
                        Dim Saldo As Double = PolizaBAL.GetSaldoFactura(ClientInfo.CveCtaContable, listOperations.Item(Row).FolioNumber)
                        ' Validamos que la factura este contabilizada
                        If String.IsNullOrEmpty(listOperations.Item(Row).cxcFolioPoliza) OrElse listOperations.Item(Row).cxcFolioPoliza = "0" Then
                            Throw New Exception($"La factura [{listOperations.Item(Row).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")

                        End If

                        If Saldo <= 0 Then
                            Throw New Exception($"Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    Next

                    ' An empty selection skips the validation loop, and this check then generates
                    ' no payment.
                    If listOperations IsNot Nothing AndAlso listOperations.Count > 0 Then
                        Dim ocLog As CLS_LogInfo

                        If CLS_PagoecepcionPagos.GenerarPagoOASIS(listOperations, ocOperacion) Then
                            ' The guard is lifted before the refresh click, so the search raised
                            ' by PerformClick runs with events enabled. The wait form is closed
                            ' before the confirmation appears.
                            bEnableEvents = True
                            'Aquí debe de ejecutarse un click en el control de actualizar.
                            SearchSimpleButton.PerformClick()

                            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                            ' ocOperacion starts as Nothing. The message still works if it stays
                            ' Nothing: the comprobante part is dropped and the policy folio prints
                            ' empty.
                            Dim mensaje As String = If(ocOperacion IsNot Nothing, $" y el comprobante [{ocOperacion.FolioSerie}-{ocOperacion.FolioNumber}]", "")
                            MessageBox.Show($"Pago generado correctamente con la poliza [{ocOperacion?.cxcFolioPoliza}]{mensaje}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    ' This cleanup runs after success, a validation error or a failure: status
                    ' text, wait form, cursor and guard are all reset, so the form stays usable
                    ' after a failed payment.
                    SetProgramMessage("")

                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns each checked row into its operation by chaining serie, comprobante and operation
    ''' lookups, in check-mark order; an empty selection gives an empty list. It shows the wait form
    ''' but leaves closing it to the caller.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieInfo As CLS_SerieInfo
        Dim SerieBAL As BusinessLayer.CLS_SerieBAL
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim ComprobanteBAL As BusinessLayer.CLS_ComprobanteBAL
        Dim OperacionInfo As CLS_OperacionInfo
        Dim OperacionBAL As CLS_OperacionBAL


        Dim ComprobanteBookId As Integer
        Dim SerieId As Integer
        Dim ComprobanteFolio As String
        Dim FolioSerieComprobante As String

        SerieBAL = New BusinessLayer.CLS_SerieBAL
        ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL
        OperacionBAL = New CLS_OperacionBAL
        Dim OperationInfoList As New List(Of CLS_OperacionInfo)

        If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()

        With SplashScreenManager1

            .SetWaitFormDescription("Cargando la información de la prefactura...")

        End With

        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

            ' The num_doc column is used as the comprobante Id together with BookId, while the
            ' serie is found by its FolioSeries text rather than by an id.
            SerieId = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
            ComprobanteBookId = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId")
            FolioSerieComprobante = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString

            SerieInfo = New CLS_SerieInfo
            ComprobanteInfo = New CLS_ComprobanteInfo

            SerieInfo = SerieBAL.GetSeriesBySerie(FolioSerieComprobante)

            ComprobanteInfo.Id = SerieId
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

            ' Whatever GetOperacionByComprobante returns is added unchanged, including Nothing,
            ' and the caller's validation loop then reads its Receptor.Rfc.
            OperationInfoList.Add(OperacionBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))

        Next

        Return OperationInfoList
    End Function

    ''' <summary>
    ''' Finds the configured project for the key "Sinf" or "Zalrevik" in the deserialized project
    ''' list. For Sinf it returns only the project's database name; for Zalrevik it returns a full
    ''' SQL connection string built from server, user, password and database.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(Proyecto As String) As String

        Try
            Dim ProjectBLL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim projects As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ProjectBLL.DeserializeProjects()
            Dim Resultado As String = Nothing
            If Not projects Is Nothing Then
                If projects.Count > 0 Then

                    Select Case Proyecto
                        Case "Sinf"
                            ' The loop does not stop at the first match, so if several projects
                            ' match, the last one wins.
                            For Each Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In projects
                                ' An IdSINFProject of 0 makes the lookup fall back to matching the
                                ' global ProjectCode.
                                If gGeneralConfig.IdSINFProject = 0 Then
                                    If Project.Id = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode Then
                                        Resultado = Project.EbookDatabase
                                    End If
                                Else
                                    If Project.Id = gGeneralConfig.IdSINFProject Then
                                        Resultado = Project.EbookDatabase
                                    End If
                                End If

                            Next

                        Case "Zalrevik"
                            For Each Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In projects

                                ' As for Sinf, an IdZalrevikProject of 0 falls back to the global
                                ' ProjectCode.
                                If gGeneralConfig.IdZalrevikProject = 0 Then
                                    If Project.Id = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode Then
                                        Resultado = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
                                    End If
                                Else
                                    If Project.Id = gGeneralConfig.IdZalrevikProject Then
                                        Resultado = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
                                    End If
                                End If

                            Next
                    End Select



                End If

            End If

            ' Nothing is returned for an unknown key, a missing or empty project list, or no
            ' matching id. Any exception, including one caused by a Nothing gGeneralConfig, is
            ' swallowed and the function also yields Nothing.
            Return Resultado


        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Maps a month name to 1–12 case-insensitively through ToLower, and accepts "february" besides
    ''' "febrero". For example, "Marzo" gives 3, while "march" or any other unknown name gives 0. A
    ''' Nothing argument throws on ToLower.
    ''' </summary>
    Private Function GetMesNumber(MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select


    End Function
#End Region

End Class
