' Handles the toolbar actions of a pre-invoice grid: generating a CFD from one checked row,
' editing its addenda, previewing it, deleting checked pre-invoices and importing CSV files from a
' configured folder. Each row action reads "num_doc" and "serie" from the rows checked in
' TempGridCheckMarksSelection. It resolves the series by its name, the voucher type from the
' series' OperationType, and the operation from the series and document number, then hands them to
' business-layer classes. Generation, deletion and import end by clearing the check marks and
' calling InitData so the grid reloads. RenvovikOnQConfigInfo, GeneralConfig, bEnableEvents and
' XtraProgressControl1 are form state shared across these handlers.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.Funciones

Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Generates the CFD for the single checked pre-invoice: it picks the invoice date and the
    ''' print choice, loads series, voucher type and operation, validates the receptor, then
    ''' creates, prints and mails the voucher in either the single-company or the multi-company
    ''' path. A relation type "07" income voucher can also produce a follow-up note. Every exit,
    ''' including Exit Sub and exceptions, passes through the Finally block.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        Try
            Dim iCount As Integer
            Dim iDocNum As Integer
            Dim sSerie As String
            Dim varFhaGenerar As DateTime
            Dim res As DialogResult
            ' Zero or several checked rows stop before any configuration is loaded, so the loop
            ' below only ever handles one row.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No ha seleccionado ninguna Pre-factura para Generar")
                Exit Sub
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show("Favor de seleccionar solo una Pre-factura para Generar")
                Exit Sub
            End If


            ' Configuration is reloaded on every click, so a change to MostrarFhaGenerarCFD
            ' applies without reopening the form.
            GeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            Dim frmFhaGenerar As xFEC520010
            ' With the date dialog, its result decides whether anything is generated; SelectedDate
            ' is read even on cancel but only used on OK. Without the dialog, res is forced to OK
            ' and the current time becomes the invoice date.
            If GeneralConfig.MostrarFhaGenerarCFD Then
                frmFhaGenerar = New xFEC520010
                res = frmFhaGenerar.ShowDialog(Me)
                varFhaGenerar = frmFhaGenerar.SelectedDate
                frmFhaGenerar.Dispose()
            Else
                res = DialogResult.OK
                varFhaGenerar = Date.Now
            End If


            Dim bPrint As Boolean = False
            ' The print decision is made once, before the loop; with YesNo the user is asked, and
            ' any value not matched here leaves bPrint False.
            Select Case (RenvovikOnQConfigInfo.ImprimirFactura)
                Case ImprimirFactura.Yes
                    bPrint = True
                Case ImprimirFactura.YesNo
                    If MsgBox("Favor de confirmar la impresión de la factura.", MsgBoxStyle.YesNo, "Facturak") = MsgBoxResult.Yes Then
                        bPrint = True
                    End If
                Case ImprimirFactura.No
                    bPrint = False
            End Select


            If res = DialogResult.OK Then
                XtraProgressControl1.Visible = True
                XtraProgressControl1.BringToFront()
                XtraProgressControl1.Reset()
                ' MaxValue equals the checked count, which is 1 after the checks above.
                XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                Application.DoEvents()
                Dim varSerieResult As CLS_SerieInfo = Nothing
                Dim varSerieResultNc As CLS_SerieInfo = Nothing
                Dim oDatabaseConnectionBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                Dim lstDatabaseConnectionInfo As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo) = Nothing
                ' The connection list is only loaded in multi-company mode, filtered by program
                ' "Facturak" and section "OnQ". Otherwise it stays Nothing, which the
                ' multi-company branch treats as missing configuration.
                If RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                    lstDatabaseConnectionInfo = oDatabaseConnectionBAL.FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo With {.ProgramName = "Facturak", .ProgramSectionName = "OnQ"})
                End If

                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    ' A null or non-numeric "num_doc" makes the cast throw, and the Catch block
                    ' shows the message.
                    iDocNum = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"), Integer)
                    sSerie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie"), String)
                    Dim OperacionBAL As New CLS_OperacionBAL
                    Dim SerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim SerieInfo = SerieBAL.GetSeriesBySerie(sSerie)
                    ' A series flagged OmitirFactura only shows a message; the row is not marked
                    ' and nothing is created.
                    If SerieInfo.OmitirFactura Then
                        MessageBox.Show("Esta serie no está configurada para generar facturas.")
                    Else
                        Dim TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                        Dim OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, iDocNum)
                        OperacionInfo.InvoiceDate = varFhaGenerar
                        OperacionInfo.TipoComprobante = TipoComprobanteInfo
                        ' For Egreso vouchers, advance (Anticipo) vouchers issued to the same RFC
                        ' whose EstatusRelacion is null or 0 are looked up. If any exist,
                        ' answering No ends the handler; the Finally block still clears the
                        ' selection and reloads.
                        If TipoComprobanteInfo.TipoOperacion = TipoOperacion.Egreso Then
                            Dim oComprobantBAL As New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                            Dim varAddWhere As String = "isnull(EstatusRelacion,0) = 0"
                            Dim varTable As DataTable = oComprobantBAL.GetComprobantesEmitidos33Table(OperacionInfo.Receptor.Rfc, PROCNASA.GLOBAL.CONFIG.DbSystem, TipoOperacion.Anticipo, varAddWhere)
                            If Not IsNothing(varTable) AndAlso varTable.Rows.Count > 0 Then
                                If (MessageBox.Show(String.Format("Existen anticipos sin relacionar con el RFC {0}.{1}¿Desea continuar con la generación del CFD?", OperacionInfo.Receptor.Rfc, vbNewLine), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                                    Exit Sub
                                End If
                            End If
                        End If
                        Dim cComprobanteInfo As New CLS_ComprobanteInfo
                        ' The addenda is chosen by receptor RFC, operation type as an integer and
                        ' order number, and the same one is reused for the main voucher, the
                        ' first-company voucher and the relation note.
                        Dim addendaInfo As CLS_AddendaInfo = CLS_Common.CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, CType(OperacionInfo.TipoComprobante.TipoOperacion, Integer), OperacionInfo.NumeroOrden)

                        ' The receptor must have RFC, company name, municipality and state;
                        ' otherwise only the message at the end of this If is shown, naming the
                        ' document number.
                        If Not String.IsNullOrEmpty(OperacionInfo.Receptor.Rfc) AndAlso
                            Not String.IsNullOrEmpty(OperacionInfo.Receptor.RazonSocial) AndAlso
                            Not String.IsNullOrEmpty(OperacionInfo.Receptor.DomicilioFical.Municipio) AndAlso
                            Not String.IsNullOrEmpty(OperacionInfo.Receptor.DomicilioFical.Estado) Then

                            If Not RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                                ' Single-company path: the CFD is built and passed to
                                ' PrintAndSendByMail with the user's print choice. Its returned
                                ' count decides whether the row is flagged as generated.
                                cComprobanteInfo = OperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, addendaInfo)
                                Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                                iCount = ComprobanteBAL.PrintAndSendByMail(cComprobanteInfo, bPrint, True)

                                ' A non-zero ExtraNumerico8 also triggers GeneraNotaCredito,
                                ' whatever count PrintAndSendByMail returned.
                                If OperacionInfo.ExtraNumerico8 <> 0 Then
                                    ComprobanteBAL.GeneraNotaCredito(OperacionInfo, bPrint, RenvovikOnQConfigInfo)
                                End If

                                If iCount > 0 Then
                                    ' This only changes the bound row in memory; InitData in the
                                    ' Finally block reloads the grid from the database.
                                    TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsGenerated") = 1
                                End If
                            Else
                                ' Multi-company invoicing needs two configured connections, the
                                ' first company on connection 0 and the second on connection 1.
                                ' Without them the exception is caught below and only its message
                                ' is shown.
                                If lstDatabaseConnectionInfo IsNot Nothing AndAlso lstDatabaseConnectionInfo.Count > 1 Then
                                    ' Connection 0 and connection 1 each hold a database in which
                                    ' the same FolioSerie series is looked up, giving
                                    ' varSerieResult and varSerieResultNc.
                                    Dim oSerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(lstDatabaseConnectionInfo(0))}
                                    varSerieResult = oSerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)

                                    oSerieBAL = New Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(lstDatabaseConnectionInfo(1))}
                                    varSerieResultNc = oSerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)

                                    Dim OperacionBAL1 As New CLS_OperacionBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(lstDatabaseConnectionInfo(0))}
                                    ' The matching operation in the first database is located from
                                    ' the original operation. A voucher is created there only when
                                    ' it is found with an Id above 0, and it is always printed,
                                    ' ignoring bPrint.
                                    Dim OperacionInfo1 = OperacionBAL1.GetOperacionByNumeroControl(varSerieResult, OperacionInfo)

                                    If Not OperacionInfo1 Is Nothing AndAlso OperacionInfo1.Id > 0 Then
                                        OperacionInfo1.InvoiceDate = varFhaGenerar
                                        OperacionInfo1.TipoComprobante = TipoComprobanteInfo
                                        cComprobanteInfo = OperacionBAL1.CreateCfdWithLorvavexLibrary2(OperacionInfo1, addendaInfo)
                                        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(lstDatabaseConnectionInfo(0))}
                                        ComprobanteBAL.PrintAndSendByMail(cComprobanteInfo, True, True)
                                    End If

                                    OperacionBAL1 = New CLS_OperacionBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(lstDatabaseConnectionInfo(1))}
                                    ' The same lookup runs against connection 1 with
                                    ' varSerieResultNc; this voucher is created without addenda
                                    ' and is also always printed and mailed.
                                    Dim OperacionInfoNc As CLS_OperacionInfo = OperacionBAL1.GetOperacionByNumeroControl(varSerieResultNc, OperacionInfo)

                                    Dim cComprobanteInfoNc As CLS_ComprobanteInfo
                                    If Not OperacionInfoNc Is Nothing AndAlso OperacionInfoNc.Id > 0 Then
                                        OperacionInfoNc.InvoiceDate = varFhaGenerar
                                        OperacionInfoNc.TipoComprobante = TipoComprobanteInfo
                                        cComprobanteInfoNc = OperacionBAL1.CreateCfdWithLorvavexLibrary2(OperacionInfoNc)
                                        Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(lstDatabaseConnectionInfo(1))}
                                        ComprobanteBAL.PrintAndSendByMail(cComprobanteInfoNc, True, True)
                                    End If

                                    ' The original operation is marked generated through the
                                    ' default-connection OperacionBAL even when neither database
                                    ' had a matching operation.
                                    OperacionInfo.IsGenerated = True
                                    OperacionBAL.UpdateStatusGenerado(OperacionInfo)

                                Else
                                    Throw New Exception("No se han configurado las conexiones a los proyectos de facturak.")
                                End If

                            End If

                            ' After the multi-company path, cComprobanteInfo is the first
                            ' database's voucher, or the empty CLS_ComprobanteInfo created earlier
                            ' when no operation was found there.
                            Dim oTipoComprobanteBAL = New CLS_TipoComprobanteBAL
                            Dim tipoComprobante As CLS_TipoComprobanteInfo = oTipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)


                            ' For an Ingreso voucher with relation type "07", the voucher's
                            ' relation status is set. A note operation is then built from that
                            ' voucher, and its CFD is created with the same addenda.
                            If tipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso OperacionInfo.TipoRelacionCFDIRelacionado = "07" Then
                                Dim documentoRelacionBAL As New CLS_DocumentoRelacionBAL
                                Dim operacionNotaInfo = New CLS_OperacionInfo
                                documentoRelacionBAL.SetEstatusRelacion(cComprobanteInfo, True)
                                operacionNotaInfo = documentoRelacionBAL.CreateNotaByComprobante(cComprobanteInfo)
                                Dim cComprobanteNotaInfo As CLS_ComprobanteInfo = OperacionBAL.CreateCfdWithLorvavexLibrary2(operacionNotaInfo, addendaInfo)
                                If cComprobanteNotaInfo IsNot Nothing Then
                                    Dim ComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                                    ' When either gGeneralConfig flag is set, the note is printed
                                    ' and mailed if GeneralConfig.SeEnviaAlGenerar and
                                    ' gGeneralConfig.SeImprimeAlGenerar are both true. Otherwise
                                    ' it is mailed without printing when
                                    ' gGeneralConfig.SeEnviaAlGenerar is set, or else printed
                                    ' through the two-argument call.
                                    If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then
                                        If GeneralConfig.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                            ComprobanteBAL.PrintAndSendByMail(cComprobanteNotaInfo, True, True)
                                        Else
                                            If gGeneralConfig.SeEnviaAlGenerar Then
                                                ComprobanteBAL.PrintAndSendByMail(cComprobanteNotaInfo, False, True)
                                            Else
                                                ComprobanteBAL.PrintAndSendByMail(cComprobanteNotaInfo, True)
                                            End If
                                        End If
                                    End If
                                    iCount = 1
                                End If
                            End If
                            ' The step advances the bar to its maximum of 1, and DoEvents lets the
                            ' form repaint before the bar is hidden.
                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                            XtraProgressControl1.Visible = False
                        Else
                            MessageBox.Show(String.Format("No se puede generar CFD con ID {0} por falta de datos", iDocNum), "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally
            ' Runs after success, Exit Sub or an exception: it hides the bar, clears the check
            ' marks and reloads the grid, which also drops the in-memory IsGenerated change.
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
            InitData()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the centered controls in place whenever the form changes size.
    ''' </summary>
    Private Sub xFEC500010_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        CenterControls()
    End Sub

    ''' <summary>
    ''' bEnableEvents blocks re-entry while the addenda editor is open; it is cleared for the
    ''' duration and restored in the Finally block, together with the cursor.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Only the first checked row is used; with nothing checked, the handler just
                ' clears the selection and restores state.
                If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then


                    Dim iDocNum = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), Integer)
                    Dim sSerie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)



                    Dim SerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                    Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(sSerie)

                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                    Dim OperacionBAL As New CLS_OperacionBAL
                    Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, iDocNum)
                    OperacionInfo.TipoComprobante = TipoComprobanteInfo

                    ' The addenda is selected with the same RFC, operation type and order-number
                    ' key used during generation, so edits made here are what the CFD generation
                    ' picks up.
                    Dim AddendaInfo As CLS_AddendaInfo = CLS_Common.CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, CType(OperacionInfo.TipoComprobante.TipoOperacion, Integer), OperacionInfo.NumeroOrden)
                    CLS_Common.CLS_Addenda.PerformAddendaEditForm(OperacionInfo, AddendaInfo)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the preview selector for the first checked row, with the invoice date set to the
    ''' current time. The progress bar is shown and hidden around the call, and the check marks are
    ''' cleared both on success and in the Finally block.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim iDocNum As String
            Dim sSerie As String

            Dim OperacionBAL As New CLS_OperacionBAL
            Dim SerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' "num_doc" is read as a string here and converted with CInt when loading the
                ' operation.
                iDocNum = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), String)
                sSerie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)

                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(sSerie)
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, CInt(iDocNum))
                OperacionInfo.InvoiceDate = Now
                OperacionInfo.TipoComprobante = TipoComprobanteInfo

                CLS_FacturaPreview.ShowPreviewSelector(OperacionInfo, SerieInfo, TipoComprobanteInfo)
                XtraProgressControl1.PerformStep()
                Application.DoEvents()
            End If

            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try


    End Sub

    ''' <summary>
    ''' Opens the grid's find panel so the user can search the pre-invoice list.
    ''' </summary>
    Private Sub bbtnAutoFilter_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAutoFilter.ItemClick
        Try
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every checked pre-invoice after a single confirmation. For each one it removes the
    ''' operation, resets markers in the source book named by ExtraNumerico9, and restores and
    ''' unlinks the header and detail rows of the series' own book.
    ''' </summary>
    Private Sub BarLargeButtonItemEliminar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarLargeButtonItem.ItemClick
        Try
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim OperacionInfo As New CLS_OperacionInfo
            Dim SerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            If MessageBox.Show("¿Confirma que desea eliminar la pre-factura seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim iDocNum As Integer
                Dim sSerie As String
                Dim vSql As String
                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    iDocNum = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"), Integer)
                    sSerie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie"), String)
                    Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(sSerie)
                    OperacionInfo = New CLS_OperacionInfo
                    ' The operation is loaded before Delete so that ExtraNumerico9 is still
                    ' available afterwards to find the source book.
                    OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, iDocNum)
                    OperacionBAL.Delete(SerieInfo.BookId, iDocNum)
                    Dim BookBAL As New CLS_Book
                    Dim BookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    Dim iActualizaBook As Integer = Convert.ToInt32(OperacionInfo.ExtraNumerico9)
                    ' ExtraNumerico9 holds a book id; 0 or less means no source book needs its
                    ' markers reset.
                    If (iActualizaBook > 0) Then
                        BookInfo = BookBAL.GetBook(iActualizaBook)
                        ' The book name selects which marker column is reset. Names not listed
                        ' change nothing, and each case uses its own timeout value.
                        Select Case BookInfo.Name
                            Case "Hilton_FGRecepcion" ' Para Carga de Físcaliza desde Recepcion
                                If (BookInfo.HeaderTableName.Trim <> "") Then
                                    ' Header rows of the source book whose extranumerico10 equals
                                    ' the deleted document number go back to 0, limited to num_doc
                                    ' > 0. A blank HeaderTableName skips the update.
                                    vSql = String.Format("update {1} set extranumerico10 = 0 where extranumerico10 = {0} and num_doc > 0", iDocNum, BookInfo.HeaderTableName)
                                    SqlHelper.ExecuteNonQuery(vSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 3000)
                                End If
                            Case "Hilton_Boletos" ' Para Carga de Físcaliza desde Boletos
                                If (BookInfo.HeaderTableName.Trim <> "") Then
                                    ' Here the marker is isfacturado, which holds the document
                                    ' number; matching rows are reset to 0.
                                    vSql = String.Format("update {1} set isfacturado = 0 where isfacturado = {0} and num_doc > 0", iDocNum, BookInfo.HeaderTableName)
                                    SqlHelper.ExecuteNonQuery(vSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 30)
                                End If

                            Case "Hilton_Consumos" ' Para Carga de Físcaliza desde Consumos

                                If (BookInfo.HeaderTableName.Trim <> "") Then
                                    vSql = String.Format("update {1} set isfacturado = 0 where isfacturado = {0} and num_doc > 0", iDocNum, BookInfo.HeaderTableName)
                                    SqlHelper.ExecuteNonQuery(vSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 300)
                                End If
                        End Select

                    End If
                    BookInfo = BookBAL.GetBook(SerieInfo.BookId)
                    ' Reads nocontrol from a header row of the series' own book that is linked to
                    ' this document through extranumerico7.
                    vSql = String.Format("select nocontrol from {0} where extranumerico7 = {1}", BookInfo.HeaderTableName, iDocNum)
                    ' If no header row is linked, the result is empty and the detail branch
                    ' runs.
                    Dim vResp As String = Convert.ToString(SqlHelper.ExecuteScalar(vSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 300))
                    ' A leading "X" means the first character is stripped from nocontrol and
                    ' nodeorden, so "X123" becomes "123". Otherwise the first two characters of
                    ' the trimmed str() text of extranumericodet10 are dropped from the linked
                    ' detail rows, so 9123 becomes 23.
                    If vResp.StartsWith("X") Then
                        vSql = String.Format("update {0} set nocontrol = substring(rtrim(ltrim(nocontrol)),2,50) , nodeorden = substring(rtrim(ltrim(nodeorden)),2,50) where extranumerico7 = {1}", BookInfo.HeaderTableName, iDocNum)
                    Else
                        vSql = String.Format("update {0} set extranumericodet10 = substring(rtrim(ltrim(str(extranumericodet10))),3,50) where extranumericodet7 = {1} ", BookInfo.DetailTableName, iDocNum)
                    End If

                    SqlHelper.ExecuteNonQuery(vSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 300)

                    ' One batch of two statements unlinks header rows (extranumerico7) and detail
                    ' rows (extranumericodet7) from the document by setting them to 0. It only
                    ' affects rows with num_doc > 0, and it runs after the restore above, which
                    ' still needs those links.
                    vSql = String.Format("Update {0} set extranumerico7 = 0 where extranumerico7 = {2} and num_doc > 0 update {1} set extranumericodet7 = 0 where extranumericodet7 = {2} and num_doc > 0", BookInfo.HeaderTableName, BookInfo.DetailTableName, iDocNum)
                    SqlHelper.ExecuteNonQuery(vSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 300)
                Next
                ' The selection is cleared and the grid reloaded only when the user confirmed; an
                ' exception skips both.
                TempGridCheckMarksSelection.ClearSelection()
                InitData()
            End If
        Catch ex As Exception
            MessageBox.Show("BarLargeButtonItem1_ItemClick : " & ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Imports the CSV files in the configured input folder. A first pass renames each file through
    ''' comprobarArchivo, and a second pass hands each file to the parser chosen by TipoInterfaz.
    ''' </summary>
    Private Sub bbtnExcel_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportOnQ.ItemClick
        Try
            Dim iCantidad As Integer = 0
            Dim sDirectorioEntrada As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
            ' The raw configured path is stored in gSystemConfig before mod_path_ adjusts it; the
            ' adjusted path is the one checked and scanned.
            gSystemConfig.InputDirectory = sDirectorioEntrada
            sDirectorioEntrada = mod_path_(sDirectorioEntrada.Trim)
            If String.IsNullOrEmpty(sDirectorioEntrada.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos CSV")
                Exit Sub
            ElseIf Not Directory.Exists(sDirectorioEntrada) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & sDirectorioEntrada)
                Exit Sub
            End If

            Dim arrFileNames As String() = Directory.GetFiles(sDirectorioEntrada, "*.csv")
            If Not arrFileNames Is Nothing AndAlso arrFileNames.Length > 0 Then
                For Each vFileName In arrFileNames
                    Dim ObjInfo As New FileInfo(vFileName)
                    Dim vFileNew = comprobarArchivo(ObjInfo)
                    ' A file is copied to its new name and the original deleted only when the
                    ' target does not exist yet. If comprobarArchivo returns the same name, or the
                    ' target is already there, the file stays as it is.
                    If Not File.Exists(ObjInfo.Directory.FullName & "\" & vFileNew) Then
                        File.Copy(ObjInfo.FullName, ObjInfo.Directory.FullName & "\" & vFileNew)
                        File.Delete(ObjInfo.FullName)
                    End If
                Next
                ' The folder is scanned again because the first pass may have changed the file
                ' names.
                arrFileNames = Directory.GetFiles(sDirectorioEntrada, "*.csv")
                For Each vFileName In arrFileNames
                    Dim ObjInfo As New FileInfo(vFileName)
                    Dim oGalbedexOnQBAL As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                    ' Preferente, Tampico and Hilton each have their own parser method. Any other
                    ' interface type shows a message and stops the loop, so files already
                    ' processed stay imported.
                    If RenvovikOnQConfigInfo.TipoInterfaz = TipoInterfaz.Preferente Then
                        oGalbedexOnQBAL.GetDataXLS(ObjInfo)
                    ElseIf RenvovikOnQConfigInfo.TipoInterfaz = TipoInterfaz.Tampico Then
                        oGalbedexOnQBAL.GetDataXLSTampico(ObjInfo)
                    ElseIf RenvovikOnQConfigInfo.TipoInterfaz = TipoInterfaz.Hilton Then
                        oGalbedexOnQBAL.GetDataXLSHilton(ObjInfo)
                    Else
                        MessageBox.Show("No existe este tipo de proceso, verifique la Configuración del OnQ.", "LORVAVEX")
                        Exit For
                    End If
                    ' iCantidad counts files handed to a parser, and this is the total the message
                    ' below reports.
                    iCantidad += 1
                Next
            End If
            If iCantidad > 0 Then
                MessageBox.Show("Total de Facturas Importadas: " & iCantidad)
            End If

            TempGridCheckMarksSelection.ClearSelection()
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExcel_ItemClick: {0}", ex.Message))
        End Try
    End Sub


End Class
