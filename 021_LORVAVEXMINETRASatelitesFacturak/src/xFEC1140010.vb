' Shows pending prepayment records in a check-mark grid and lets the user delete, stamp, edit or
' preview the rows they check. Load fills the grid through LoadPre_Pagos and then attaches the
' check-mark helper, which every button handler reads through SelectedCount and GetSelectedRow.
' Each handler reads the Num_Doc and FolioSeries columns of a row and looks up the series to get
' the book id that the business-layer calls are keyed on. Stamping builds a CFD from the
' prepayment's payment complements, saves it, posts an accounting entry, and can then mail it and
' sync it to the Zalrevik archive. GetAddendaToOperacion picks the addenda that both stamping and
' preview pass to the business layer.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class xFEC1140010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Check-mark helper over GridViewPrepagos; it stays Nothing until Load creates it, and every
    ''' handler dereferences it without checking.
    ''' </summary>
    Dim TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection

    Private Sub xFEC1140010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid gets its DataSource before the selection helper is built over its view, so the
        ' helper starts on the loaded table.
        LoadPre_Pagos()
        TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(GridViewPrepagos)
        FormNameBarStaticItem.Caption = Me.Name
    End Sub

    ''' <summary>
    ''' For each checked row this deletes the operation, then its payment links, stepping the
    ''' progress bar once per row. An exception anywhere stops the loop, shows the full exception
    ''' text and skips the reload, so rows already processed stay deleted while the grid still lists
    ''' them.
    ''' </summary>
    Private Sub BarButtonItemEliminar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemEliminar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                If MessageBox.Show("Desea eliminar los PrePagos Seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    ' One PerformStep per row, so MaxValue equal to the checked count means the
                    ' bar is full after the last row.
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Dim odalPago As New Complementos.CLS_RecepcionPagosBAL
                    ' Lets the progress control repaint before the loop keeps the UI thread busy.
                    Application.DoEvents()
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' Num_Doc is read as Double and narrowed with CInt for the calls below;
                        ' CInt rounds half to even, so 12.5 becomes 12 and 13.5 becomes 14.
                        Dim Id As Double = CDbl(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                        Dim SE As String = CStr(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))
                        ' The series record supplies BookId, which both delete calls take as the
                        ' company key together with the document number.
                        Dim CLS_SerieInfo As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(SE)
                        Dim IdEmpresa As Integer = CLS_SerieInfo.BookId
                        Dim odal As New CLS_OperacionBAL
                        odal.Delete(IdEmpresa, CInt(Id))
                        odalPago.DeletePagosPagoPrepago(IdEmpresa, CInt(Id))
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next
                    XtraProgressControl1.Visible = False
                    ' The check marks point at rows of the table that LoadPre_Pagos is about to
                    ' replace, so they are cleared first.
                    TempGridCheckMarksSelection.ClearSelection()
                    LoadPre_Pagos()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each checked row runs inside its own Try. A failure shows its message and the loop moves on
    ''' to the next row, so one batch can partly succeed. The outer Catch is empty: errors outside
    ''' the per-row block, such as a Nothing selection helper, end the click without any message.
    ''' </summary>
    Private Sub BarButtonItemTimbrar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemTimbrar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                If MessageBox.Show("Desea Timbrar los PrePagos Seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Try
                            Dim odal As New CLS_OperacionBAL
                            Dim dal As New CLS_OperacionDAO
                            Dim OperInfo As New CLS_OperacionInfo
                            Dim odalPago As New Complementos.CLS_RecepcionPagosBAL
                            Dim PagoInfo As New EntityObjects.Complementos.CLS_Pago

                            Dim balComprobante As New CLS_ComprobanteBAL
                            Dim ArchivoXML As String = String.Empty
                            Dim odalcfd As New CLS_RecepcionPagos
                            Dim PagoListInfo As New List(Of Complementos.CLS_Pago)
                            Dim Id As Double = CDbl(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                            Dim SE As String = CStr(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))
                            Dim CLS_SerieInfo As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(SE)
                            ' Payment complements for this prepayment. Later steps index element
                            ' 0, so an empty list lands in the per-row Catch once that element is
                            ' read.
                            PagoListInfo = odalPago.GetComplementoByPrepago(CLS_SerieInfo.BookId, CInt(Id))
                            OperInfo = odal.GetOperacionByComprobante(CLS_SerieInfo, CLS_SerieInfo.BookId, CInt(Id))
                            Dim InvoicesPagos As New CLS_InvoicesPagos
                            ' Despite the variable name, this holds the receptor's e-mail address;
                            ' it later becomes the first recipient of the automatic send.
                            ArchivoXML = OperInfo.Receptor.Email
                            OperInfo.IsGenerated = True
                            Dim PagoLst As New List(Of EntityObjects.Complementos.CLS_Pago)
                            For Each Pago As Complementos.CLS_Pago In PagoListInfo
                                ' Convert.ToDateTime parses with the current culture and the value
                                ' is rewritten with a literal T between date and time. Text that
                                ' cannot be parsed throws FormatException into the per-row Catch.
                                Pago.FechaPago = Convert.ToDateTime(Pago.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                                ' An exchange rate of exactly "1" is blanked before conversion.
                                ' Any other text, including "1.0", passes through unchanged.
                                If Pago.TipoCambioP = "1" Then
                                    Pago.TipoCambioP = ""
                                End If
                                PagoLst.Add(Pago)
                            Next
                            Dim addInfo As CLS_AddendaInfo = GetAddendaToOperacion(OperInfo)
                            ' CreateCfdWithLorvavexLibrary2 receives a zero folio number. Its
                            ' result supplies the book id, folio series, ids and UUID used by
                            ' every later step for this row.
                            OperInfo.FolioNumber = 0
                            Dim ComprobanteInfo As CLS_ComprobanteInfo = odalPago.CreateCfdWithLorvavexLibrary2(OperInfo, odalPago.ConvertPagotoCFDPago(PagoLst), addInfo, Nothing)
                            ' The status update below uses OperInfo, so the operation is pointed
                            ' at the book the new comprobante reports before that update.
                            OperInfo.BookId = ComprobanteInfo.OperationBookId

                            Dim CLS_OperacionDAO As New CLS_OperacionDAO
                            ' This DAO instance is given the global book connection string before
                            ' UpdateStatusGenerado. The other DAO instances in this handler are
                            ' never given one.
                            CLS_OperacionDAO.ConnectionString = PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK
                            CLS_OperacionDAO.UpdateStatusGenerado(OperInfo, "")

                            Dim CLS_SerieBAL As New CLS_SerieBAL
                            ' The series is looked up again from the new comprobante's
                            ' FolioSeries, which can differ from the prepayment's series. Its
                            ' OperationType is copied onto the comprobante before it is saved.
                            Dim CLS_serieInfo2 As CLS_SerieInfo = CLS_SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                            ComprobanteInfo.OperationType = CLS_serieInfo2.OperationType

                            balComprobante.Save(ComprobanteInfo, DateTime.MinValue)
                            CLS_SerieInfo = CLS_SerieBAL.GetSeriesBySerie(PagoListInfo(0).Documentos(0).Serie)


                            ' The accounting entry is generated from the first original
                            ' complement. The folio it returns is stored on OperInfo and persisted
                            ' by UpdateFolioPolizaCXC further down.
                            OperInfo.cxcFolioPoliza = odalPago.GenerarPolizaPago(PagoListInfo(0), False, OperInfo.IDCliente, Nothing, DateTime.MinValue)
                            ' Only the first payment is linked to the new comprobante. Its Id is
                            ' then replaced by the value Save returns, and that value is what the
                            ' mail and the archive sync use.
                            PagoLst(0).ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                            PagoLst(0).ComprobanteId = ComprobanteInfo.Id
                            PagoLst(0).Id = PagoListInfo(0).Id
                            PagoLst(0).Id = odalPago.Save(PagoLst)

                            odal.UpdateFolioPolizaCXC(OperInfo, OperInfo.IsCancelled)
                            If ComprobanteInfo IsNot Nothing Then
                                odalPago.UpdatePagoGen(PagoLst(0), ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId, OperInfo.Id)
                            End If

                            'Realiza Envio automatico 
                            If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                ' Mail errors are swallowed so that they never reach the per-row
                                ' Catch. The row still counts as stamped and the batch goes on.
                                Try
                                    Dim ocls As New Complementos.CLS_RecepcionPagosBAL
                                    Dim strCorreo As String = String.Empty
                                    strCorreo &= If(Not String.IsNullOrEmpty(ArchivoXML), ArchivoXML, String.Empty)
                                    ' Recipient list. With receptor A and DefaultMail B the result
                                    ' is "A;B"; with only one of them set, it is that one alone.
                                    ' If A equals B (case-sensitive) it is that address once; if
                                    ' both are empty, the list is empty.
                                    strCorreo = If(String.Compare(strCorreo, gSystemConfig.DefaultMail) <> 0, String.Format("{0}{1}", strCorreo, If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(strCorreo), String.Format(";{0}", gSystemConfig.DefaultMail), gSystemConfig.DefaultMail), String.Empty)), strCorreo)
                                    ' The send runs when either the mail flag or the printer flag
                                    ' is on, using the payment Id returned by Save and the
                                    ' recipient list built above.
                                    ocls.EnvioCorreoPago(PagoLst(0).Id, strCorreo, True, False, False, "", "")
                                Catch ex As Exception
                                End Try
                            End If

                            'Configuración Zalrevik
                            Try
                                ' Archive sync runs only with a loaded config whose Id and project
                                ' id are positive, a non-empty connection string and automatic
                                ' sending enabled. This also overwrites the shared
                                ' gZalrevikConnectionString.
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso gGeneralConfig.IdZalrevikProject > 0 Then
                                    gZalrevikConnectionString = GetSinfConnectionString()

                                    If Not String.IsNullOrEmpty(gZalrevikConnectionString) Then
                                        If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                            Dim interface2Zalrevik = New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                            ' The archive receives the saved payment Id and the
                                            ' UUID of the comprobante just created, under the
                                            ' "Clientes" category.
                                            interface2Zalrevik.Save_Pago("Clientes", gZalrevikConnectionString, PagoLst.Item(0).Id, ComprobanteInfo.UUID)
                                        End If
                                    End If
                                End If

                            Catch ex As Exception
                                ' Archive errors go only to the log, tagged with the current user
                                ' and the Error type. The user sees nothing and the row still
                                ' counts as done.
                                Call New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora().PushBitacora(PROCNASA.[GLOBAL].gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, ex.Message)
                            End Try

                        Catch ex As Exception
                            ' Shows only the message text; the progress step and the next row
                            ' still follow.
                            MessageBox.Show(If(ex.Message, ""))
                        End Try

                        ' Runs after both successful and failed rows, so the bar always reaches
                        ' MaxValue when the loop ends.
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next
                    XtraProgressControl1.Visible = False
                    TempGridCheckMarksSelection.ClearSelection()
                    LoadPre_Pagos()
                Else
                    MessageBox.Show("Timbrado de Pre-Pago Cancelado", "Timbrar Pre-Pago", MessageBoxButtons.OK)
                End If
            Else
                MessageBox.Show("No se ha seleccionado Pre-Pago para Timbrar", "Timbrar Pre-Pago", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works only when exactly one row is checked, so the loop body runs once. It rebuilds the
    ''' related documents and opens xFEC1120010 with the amount columns locked. Only an OK result
    ''' saves the edited payment, and the grid is not reloaded afterwards.
    ''' </summary>
    Private Sub BarButtonItemModificar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemModificar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 1 Then
                ' Loads the shared general configuration on first use and leaves it in the global
                ' for later handlers.
                If gGeneralConfig Is Nothing Then gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
                Dim sFolioSerie As String = String.Empty
                Dim odal As New CLS_OperacionBAL
                Dim dal As New CLS_OperacionDAO
                Dim OperInfo As New CLS_OperacionInfo
                Dim odalpago As New Complementos.CLS_RecepcionPagosBAL
                Dim PagoInfo As New EntityObjects.Complementos.CLS_Pago
                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                    Dim Id As Double = CDbl(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                    Dim SE As String = CStr(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))
                    Dim CLS_SerieInfo As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(SE)

                    OperInfo = odal.GetOperacionByComprobante(CLS_SerieInfo, CLS_SerieInfo.BookId, CInt(Id))
                    ' Only the first complement is edited. An empty list throws here and ends in
                    ' the Catch at the bottom before any form is shown.
                    PagoInfo = odalpago.GetComplementoByPrepago(CLS_SerieInfo.BookId, CInt(Id))(0)

                    PagoInfo.FechaPago = Convert.ToDateTime(PagoInfo.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                    Dim listPago As New List(Of EntityObjects.Complementos.CLS_Pago)
                    listPago.Add(PagoInfo)

                    Using frm As New xFEC1120010()
                        Dim numeroParcialidad As Integer = 0
                        Dim listDoctoRelacionado As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)

                        Dim mRfc As String = OperInfo.Receptor.Rfc
                        Dim operacionIdAux2 As Integer = OperInfo.IDCliente

                        Dim clrACCBal As New BusinessLayer.CLS_CFDIMonedaBAL

                        frm.Monedas = clrACCBal.GetMonedas()

                        If PagoInfo.Documentos.Count > 0 Then
                            frm.Pago.MonedaP = PagoInfo.MonedaP
                            For Each DR As CLS_DoctoRelacionado In PagoInfo.Documentos
                                ' Reset for each document so that one document's installment
                                ' number never carries over to the next.
                                numeroParcialidad = 0

                                Dim DoctoRelacionadoInfo As New CLS_DoctoRelacionado
                                Dim listDR = New List(Of CLS_DoctoRelacionado)
                                ' If several returned entries match the same IdDocumento, the last
                                ' one wins. For example, matches with "1" then "2" give 2, and a
                                ' blank value gives 0. Non-numeric text makes CInt throw.
                                listDR = odalpago.GetDocumentsByUUID(DR.IdDocumento)
                                If listDR IsNot Nothing Then
                                    For Each DRC As CLS_DoctoRelacionado In listDR
                                        If DRC.IdDocumento = DR.IdDocumento Then
                                            numeroParcialidad = CInt(If(String.IsNullOrWhiteSpace(DRC.NumParcialidad), 0, DRC.NumParcialidad))
                                            Dim saldoPendiente As Double = CDbl(DRC.ImpPagado)
                                        End If
                                    Next
                                End If

                                ' The client is looked up for every document, always with the
                                ' receptor's RFC. When the operation has no client id (0) the
                                ' lookup uses the RFC alone; otherwise it also uses the client id.
                                Dim clientsbal As New CoreFoundation.EBOOK.BusinessLayer.DefaultBooks.Client
                                Dim cliente As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                                If operacionIdAux2 = 0 Then
                                    cliente = clientsbal.GetClient(mRfc)
                                Else
                                    cliente = clientsbal.GetClient(mRfc, operacionIdAux2)
                                End If

                                ' A missing client or an empty accounting account aborts the whole
                                ' edit with this message, shown by the Catch below.
                                If cliente Is Nothing OrElse String.IsNullOrEmpty(cliente.CveCtaContable) Then
                                    Throw New Exception($"El cliente con rfc [{mRfc}] no tiene configurada una cuenta contable.")
                                End If
                                ' "PESOS" in any letter case becomes "MXN" before the decimal
                                ' lookup. Other currency codes pass through unchanged.
                                If String.Compare(DR.MonedaDR, "PESOS", True) = 0 Then DR.MonedaDR = "MXN"

                                Dim decimales = 2

                                ' The form's per-currency decimals replace the default of 2 and
                                ' apply only to the rounding of ImpSaldoInsoluto.
                                decimales = frm.Decimales(DR.MonedaDR)

                                DoctoRelacionadoInfo.Id = 0
                                DoctoRelacionadoInfo.IdDocumento = DR.IdDocumento
                                DoctoRelacionadoInfo.Serie = DR.Serie
                                DoctoRelacionadoInfo.Folio = DR.Folio
                                DoctoRelacionadoInfo.MonedaDR = DR.MonedaDR
                                DoctoRelacionadoInfo.TipoCambioDR = DR.TipoCambioDR
                                DoctoRelacionadoInfo.MetodoDePagoDR = DR.MetodoDePagoDR
                                ' An installment number of 0, meaning no match or a blank value,
                                ' is stored as 1.
                                DoctoRelacionadoInfo.NumParcialidad = If(numeroParcialidad > 0, numeroParcialidad, 1)
                                DoctoRelacionadoInfo.ImpSaldoAnt = DR.ImpSaldoAnt
                                DoctoRelacionadoInfo.ImpPagado = DR.ImpPagado
                                ' Decimal rounding uses half-to-even, so with 2 decimals 10.006
                                ' becomes 10.01 and 10.005 becomes 10.00. The other amounts are
                                ' copied without rounding.
                                DoctoRelacionadoInfo.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(DR.ImpSaldoInsoluto), decimales)

                                listDoctoRelacionado.Add(DoctoRelacionadoInfo)
                            Next

                            ' The documents are handed to the form before the payment fields are
                            ' filled in.
                            frm.SetDocuments(listDoctoRelacionado)

                            frm.Pago.Id = PagoInfo.Id
                            frm.Pago.FechaPago = Convert.ToDateTime(PagoInfo.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                            frm.Pago.FormaDePagoP = PagoInfo.FormaDePagoP
                            frm.Pago.MonedaP = PagoInfo.MonedaP
                            frm.Pago.TipoCambioP = PagoInfo.TipoCambioP
                            frm.Pago.NumOperacion = PagoInfo.NumOperacion
                            frm.Pago.RfcEmisorCtaOrd = PagoInfo.RfcEmisorCtaOrd
                            frm.Pago.CtaOrdenante = PagoInfo.CtaOrdenante
                            frm.Pago.RfcEmisorCtaBen = PagoInfo.RfcEmisorCtaBen
                            frm.Pago.TipoCadPago = PagoInfo.TipoCadPago
                            frm.Pago.CertPago = PagoInfo.CertPago
                            frm.Pago.CadPago = PagoInfo.CadPago
                            frm.Pago.SelloPago = PagoInfo.SelloPago
                            frm.Pago.RFC = PagoInfo.RFC
                            Dim CuentaPago As String = PagoInfo.CuentaPago
                            frm.CuentaPagoButtonEdit.Text = CuentaPago.ToString()

                            ' Hides the tools group and the delete column and makes the document
                            ' columns read-only, so only the payment header can be changed in the
                            ' dialog.
                            frm.RibbonPageGroupHerramientas.Visible = False
                            frm.DocumentosGridView.Columns("MonedaDR").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("TipoCambioDR").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("MetodoDePagoDR").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("NumParcialidad").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("ImpSaldoAnt").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("ImpPagado").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("ImpSaldoInsoluto").OptionsColumn.AllowEdit = False
                            frm.DocumentosGridView.Columns("ImpPagado").OptionsColumn.AllowEdit = False
                            frm.EliminarGridColumn.Visible = False

                            frm.RazonSocialTextEdit.Text = OperInfo.Receptor.RazonSocial
                            frm.TextEditTipoRelacion.Text = OperInfo.TipoRelacionCFDIRelacionado
                            frm.TextEditUUIDRelacionado.Text = OperInfo.UUIDCFDIRelacionado

                            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                Dim lstPago As New List(Of EntityObjects.Complementos.CLS_Pago)
                                lstPago.Add(frm.Pago)
                                ' The payment saved is the form's Pago object, and Save's return
                                ' value is written back as its Id.
                                lstPago(0).Id = odalpago.Save(lstPago)
                            End If
                        End If
                    End Using
                Next
            Else
                MessageBox.Show("No se ha seleccionado Pre-Pago para Visualizar", "Visualizar", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the grid's DataSource with a fresh table of prepayments still to be issued. On
    ''' failure the full exception is shown and the grid keeps its previous source.
    ''' </summary>
    Private Sub LoadPre_Pagos()
        Try
            Dim dal As New Complementos.CLS_RecepcionPagosBAL
            Dim dt As DataTable
            dt = dal.GetPrepagosXEmitir()
            Me.GridControlPrePagos.DataSource = dt
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up addendas by receptor RFC. Exactly one match is returned whatever its type. With
    ''' several, the first whose TipoComprobante equals the operation's type id is returned, or
    ''' Nothing if none does, and no fallback runs. With none, the company's general addenda of that
    ''' type are searched and the first hit is returned.
    ''' </summary>
    Private Function GetAddendaToOperacion(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
        Dim addendaInfo As CLS_AddendaInfo = Nothing
        Dim criteriaInfo As New CLS_AddendaInfo
        criteriaInfo.Rfc = OperacionInfo.Receptor.Rfc

        Dim balAddenda As New CLS_AddendaBAL
        Dim addendas = balAddenda.FindBy(criteriaInfo)
        If addendas IsNot Nothing AndAlso addendas.Count >= 1 Then
            If addendas.Count > 1 Then
                For Each add As CLS_AddendaInfo In addendas
                    If add.TipoComprobante = OperacionInfo.TipoComprobante.Id Then
                        addendaInfo = add
                        Exit For
                    End If
                Next
            Else
                addendaInfo = addendas(0)
            End If
        Else 'intenta buscar addenda general para la misma empresa
            ' The same criteria object is reused. Its RFC is replaced by the company's own RFC,
            ' and the type and general flag are added.
            Dim bal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim comp As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = bal.GetCompaniaInfo()

            criteriaInfo.Rfc = comp.Rfc
            criteriaInfo.TipoComprobante = OperacionInfo.TipoComprobante.Id
            criteriaInfo.IsAddendaGeneral = True

            addendas = balAddenda.FindBy(criteriaInfo)

            If addendas IsNot Nothing AndAlso addendas.Count > 0 Then
                addendaInfo = addendas(0)
            Else
                addendaInfo = Nothing
            End If
        End If

        Return addendaInfo
    End Function

    ''' <summary>
    ''' Unlike the other handlers this one has no Try, so any exception leaves the event handler. It
    ''' builds an unstamped comprobante for the one checked row, writes it to the temporary
    ''' prepayment record, shows the preview, then writes it again.
    ''' </summary>
    Private Sub BarButtonItemVisualizar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemVisualizar.ItemClick
        If TempGridCheckMarksSelection.SelectedCount = 1 Then
            If gGeneralConfig Is Nothing Then gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            Dim sFolioSerie As String = String.Empty
            Dim odal As New CLS_OperacionBAL
            Dim dal As New CLS_OperacionDAO
            Dim OperInfo As New CLS_OperacionInfo
            Dim odalpago As New Complementos.CLS_RecepcionPagosBAL
            Dim PagoInfo As New EntityObjects.Complementos.CLS_Pago
            Dim comprobanteBal As New CLS_ComprobanteBAL
            Dim PagoInfoLis As New List(Of EntityObjects.Complementos.CLS_Pago)
            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Dim Id As Double = CDbl(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                Dim SE As String = CStr(DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))
                Dim CLS_SerieInfo As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(SE)
                PagoInfoLis = odalpago.GetComplementoByPrepago(CLS_SerieInfo.BookId, CInt(Id))
                OperInfo = odal.GetOperacionByComprobante(CLS_SerieInfo, CLS_SerieInfo.BookId, CInt(Id))
                Dim InvoicesPagos As New CLS_InvoicesPagos
                Dim listPago As New List(Of EntityObjects.Complementos.CLS_Pago)
                For Each Pago As Complementos.CLS_Pago In PagoInfoLis
                    Pago.FechaPago = Convert.ToDateTime(Pago.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                    If Pago.TipoCambioP = "1" Then
                        Pago.TipoCambioP = ""
                    End If
                    listPago.Add(Pago)
                Next
                Dim addInfo As CLS_AddendaInfo = GetAddendaToOperacion(OperInfo)
                ' GetFakeComprobantePrepago receives the same converted payments and addenda that
                ' stamping would use, so the preview matches the CFD that would be produced.
                Dim ComprobanteInfo As CLS_ComprobanteInfo = odal.GetFakeComprobantePrepago(OperInfo, odalpago.ConvertPagotoCFDPago(listPago), addInfo, Nothing)

                ' The prepayment number replaces the comprobante Id, which UpdatePrepagoTEMP
                ' receives together with the series.
                ComprobanteInfo.Id = CInt(Id)
                ' AlterObservacionesPagos runs before the first temporary write of this row.
                odal.AlterObservacionesPagos()
                odal.UpdatePrepagoTEMP(CLS_SerieInfo, ComprobanteInfo)

                ' Mostrar XML
                Dim PrepagoId As Integer = CInt(Id)
                ' The full comprobante is stored before the preview opens. Afterwards the
                ' certificate, SAT certificate, seal and original string are cleared and stored
                ' again, so the temporary record ends without them.
                CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, PrepagoId)
                ComprobanteInfo.CertificateSerialNumber = String.Empty
                ComprobanteInfo.CertificadoSAT = String.Empty
                ComprobanteInfo.DigitalSeal = String.Empty
                ComprobanteInfo.OriginalString = String.Empty
                odal.UpdatePrepagoTEMP(CLS_SerieInfo, ComprobanteInfo)

            Next
        End If
    End Sub
End Class
