' Handles the ribbon and search buttons of an invoice list form. Each action handler reads the
' rows checked in TempGridCheckMarksSelection and passes them to InvoiceFunctions to preview, show
' the XML or PDF, resend by email or cancel; the export handler sends the invoice grid to Excel.
' All handlers share the bEnableEvents flag as a re-entry guard: they clear it on entry and
' restore it in Finally, together with the cursor and status message. The search handler loads the
' month's issued documents into a DataSet, links them to their payments and binds the result to
' the grid. Cancelling is a chain of steps: it may cancel a payment first, then syncs Zalrevik,
' posts the accounting reversal, resends the acuse and reruns the search.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.WinForms

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Menu Events "


    ''' <summary>
    ''' Permite previsualizar la factura seleccionada.
    ''' </summary>
    Private Sub ViewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewBarButtonItem.ItemClick

        ' A second click while any handler of this form is running returns here at once, because
        ' every handler sets the shared flag to False until its Finally block runs.
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Intentando visualizar la factura...")

            ' The preview receives the whole check-mark selection object, not a single row, so
            ' which rows are previewed depends on what is checked when the button is clicked.
            InvoiceFunctions.PrintPreview(Me.TempGridCheckMarksSelection)

        Catch ex As Exception
            MessageBox.Show(String.Format("ViewBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Se encarga de visualizar el XML de la factura seleccionada.
    ''' </summary>
    Private Sub XMLViewerBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Intentando visualizar el XML de la factura...")
            ' The form itself is passed along with the selection, unlike the preview call.
            InvoiceFunctions.ShowXML(Me.TempGridCheckMarksSelection, Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")

            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Se encarga de visualizar el PDF de la factura seleccionada.
    ''' </summary>
    Private Sub VerPDFFileBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Intentando visualizar el PDF de la factura...")
            ' The form is passed along with the check-mark selection, as in the XML viewer
            ' handler.
            InvoiceFunctions.ShowPDF(Me.TempGridCheckMarksSelection, Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")

            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Se encarga de reenviar las facturas seleccionadas por correo electrónico.
    ''' </summary>
    Private Sub ReSendBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReSendBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Intentando reenviar las facturas seleccionadas...")
            '20171218
            Me.ProcessTabKey(True)

            ' The same resend call is repeated at the end of the cancel handler when an acuse of
            ' cancellation exists. The False argument is the same in both places.
            InvoiceFunctions.ReSendByEmail(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, False)

        Catch ex As Exception
            MessageBox.Show(String.Format("ReSendBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Se encarga de cancelar la factura seleccionada.
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        ' The Finally block of this handler also clicks the search button. The grid is therefore
        ' reloaded after every outcome, including the early exits for a wrong selection count and
        ' a refused payment prompt.
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        ' bGenerated holds the result of InvoiceFunctions.Cancel and decides whether the
        ' accounting reversal runs; bCancelaPago tells Cancel whether an unstamped payment was
        ' cancelled first.
        Dim bGenerated As Boolean = False
        Dim lOperacionId As String = Nothing
        Dim oSerieInfo As New CLS_SerieInfo
        Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL

        Dim bCancelaPago As Boolean = False

        '20171103 se agrego para cancelar el pago
        Try
            ' Exit Try skips the rest of the block but still runs Finally, so the flag, cursor and
            ' grid refresh are all restored.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            ' Only one invoice can be cancelled at a time. With two or more checked, the selection
            ' is cleared and nothing is cancelled.
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show( _
                                String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}" & _
                                              "solo se puede Cancelar de una por una.{0}" & _
                                              "No se realizará ninguna acción.", (Chr(13) & Chr(10))), _
                                "Aviso", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information _
                             )
                TempGridCheckMarksSelection.ClearSelection()
                Exit Try
            End If

            ' Row 0 is the only selected row here, because the two guards above leave exactly one.
            ' num_doc and BookId form the key used to reload the stored voucher and read its
            ' Version.
            Dim NumDoc As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
            Dim LibroId As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId"))
            Dim oComprobanteInfo As New CLS_ComprobanteInfo With {.Id = NumDoc, .ComprobanteBookId = LibroId}
            Dim oComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
            oComprobanteInfo = oComprobanteBAL.GetComprobante(oComprobanteInfo)

            '20170628
            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And oComprobanteInfo.Version = "3.3" Then
                ' Saldo is treated as 0 when it is DBNull or equals vbEmpty. For example, Total
                ' 1160 and Saldo 1160 are equal, so the payment check is skipped; Saldo 500, or a
                ' null Saldo, differs from 1160 and leads to the payment lookup by UUID.
                If CDec(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString) <> CDec(IIf(Not IsDBNull(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo")) AndAlso Not CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo") = vbEmpty, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString, 0)) Then
                    Dim dtPagos As DataTable = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUID(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString())
                    ' Only the first payment row found for the UUID is inspected, and it counts
                    ' only if its IsCancelled text is not "True".
                    If Not dtPagos Is Nothing AndAlso dtPagos.Rows.Count > 0 AndAlso Not dtPagos.Rows().Item(0)("IsCancelled").ToString.Trim = "True" Then
                        ' An empty PUUID marks the payment as not stamped. Such a payment can be
                        ' cancelled together with the invoice, while a stamped one blocks the
                        ' cancellation.
                        If String.IsNullOrEmpty(dtPagos.Rows(0)("PUUID").ToString()) Then
                            If MessageBox.Show("La factura seleccionada tiene un pago sin timbrar, ¿Desea cancelar el pago junto con la factura?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                                Dim oInvoicesPagos As New CLS_InvoicesPagos
                                bCancelaPago = True
                                ' The payment is cancelled before InvoiceFunctions.Cancel runs,
                                ' and bCancelaPago = True is then passed to Cancel.
                                oInvoicesPagos.CancelarPago(dtPagos.Rows(0)("idPago").ToString(), False)
                            Else
                                ' Exit Sub inside Try still runs the Finally block, so answering
                                ' No restores the flag and refreshes the grid without cancelling
                                ' anything.
                                Exit Sub
                            End If
                        Else
                            MessageBox.Show( _
                                String.Format("La Factura no se Puede Cancelar, porque ya contiene al menos un pago.", (Chr(13) & Chr(10))), _
                                "Aviso", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information _
                             )
                            Exit Sub
                        End If

                    End If
                End If
            End If

            SetProgramMessage("Intentando cancelar la factura seleccionada...")

            '20191115
            bGenerated = InvoiceFunctions.Cancel(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, bCancelaPago, False)

            '20180525
            Dim sBoolCancel As Boolean = InvoiceFunctions.GetSeCancelo
            '20190426
            If sBoolCancel Then


                'Se agrega condicion para saber si esta dada de alta la empresa en zalrevik y si esta habilitado 
                'el envio automatico a zalrevik
                If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                    Dim projectGDT As New Chk_Net.EntityObjects.CLS_ProjectInfo
                    Dim connectionString As String = Nothing

                    'Se obtiene la etiqueta de zalrevik para buscarla en la relación de sistemas a los que tiene
                    'acceso el usuario (sin levantar servicios solamente leido de la Base de Datos SIF)

                    connectionString = FindProjectSinfZalrevik("Zalrevik")
                    ' The Zalrevik connection comes first from the SIF relations through
                    ' FindProjectSinfZalrevik. Only when that yields nothing is the license
                    ' service started and the project looked up, first in the system and then
                    ' through the service proxy.
                    If String.IsNullOrWhiteSpace(connectionString) Then
                        Dim oServiceProxy As New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        oServiceProxy.LicenseServiceActive()

                        'Se modifica este bloque para buscar el proyecto de Zalrevik en las relaciones 
                        'existentes antes de levantar los servicios
                        Dim oProject As New Chk_Net.BusinessLayer.CLS_Project

                        'Primero buscamos en el sistema  para saber que tipo de servidor es ({LicenseServer, LocalServer})
                        projectGDT = oProject.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                        If projectGDT Is Nothing Then
                            projectGDT = oServiceProxy.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
                        End If

                        ' The connection string is built from the project's eBook server, user,
                        ' password and database.
                        connectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectGDT.EbookServer, projectGDT.EbookUser, projectGDT.EbookPassword, projectGDT.EbookDatabase)

                    End If

                    Dim Inter2GD As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                    Dim C2GC As New CLS_Interface2Zalrevik
                    Dim scontima As Integer = 0
                    Dim scontnotima As Object = 0
                    Dim changeInSeq As String = ""

                    ' Each checked row is visited, but only rows with a non-empty UUID are sent to
                    ' Zalrevik; rows without one only increment scontnotima.
                    For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        'Si no tiene UUID no se ha timbrado, por lo que solo
                        'enviamos a zalrevik las facturas canceladas y timbradas
                        If Not String.IsNullOrEmpty(CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID").ToString.Trim) Then

                            Try
                                ' A non-empty Hashtable returned by StartCancelacion is treated as
                                ' failure.
                                Dim lstError As System.Collections.Hashtable = C2GC.StartCancelacion(CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID"), connectionString, SplashScreenManager1, "Clientes", scontima) 'radio 0 Clientes 1 Proveedores
                                If Not lstError Is Nothing AndAlso lstError.Keys.Count > 0 Then

                                    Dim listtext As String
                                    For Each key As String In lstError.Keys
                                        listtext = key
                                        ' Only the first error key is raised. The inner Catch
                                        ' shows it and the loop continues with the next row, and
                                        ' IsInZalrevik stays unset for a row that failed.
                                        Throw New Exception(lstError(key))
                                    Next
                                Else
                                    ' Marks the grid row as present in Zalrevik; DoEvents lets the
                                    ' form repaint between rows.
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsInZalrevik") = 1
                                    Application.DoEvents()
                                End If

                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Try
                        Else

                            scontnotima += 1

                        End If


                    Next

                End If

            End If



            'se agrego para la contabilizacion
            If bGenerated Then
                ' Accounting uses row 0's FolioSeries to load the series info and its FolioNumber
                ' to find the operation id. An empty id or "0" means no operation was found, so
                ' nothing is posted.
                Dim serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString
                Dim OperacionBAL As New CLS_OperacionBAL
                oSerieInfo = oSerieBAL.GetSeriesBySerie(serie)
                Dim folio = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString
                lOperacionId = OperacionBAL.GetOperacionByFolioNumber(oSerieInfo, CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString)

                If gGeneralConfig.CxCContabilizaAutomatica Then
                    If Not String.IsNullOrWhiteSpace(lOperacionId) And lOperacionId <> "0" Then
                        ' Process 0 posts reversals for both invoices and credit notes. Process 1
                        ' posts nothing, and process 2 posts only invoice reversals, through the
                        ' DorlaTix accounting class.
                        Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                            Case 0
                                Dim bResultadoOK As String = ""
                                Dim CxC = New BusinessLayer.Procesos.CLS_ContabilizaBAL
                                Dim libr = oSerieInfo.BookId
                                ' CInt(folio) throws on a non-numeric folio; the outer Catch then
                                ' shows the message and the acuse step below is skipped.
                                Dim nDoc = CInt(folio)
                                Dim DBFactura As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = CxC.ObtenInfoFACTURA(oSerieInfo.Serie, nDoc)

                                ' The voucher type of the series decides which reversal is posted:
                                ' ContabilizaFactura for an invoice type, ContabilizaNotaDeCredito
                                ' for a credit note type, each with "C" and the document loaded by
                                ' series and folio.
                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Factura Then
                                    bResultadoOK = CxC.ContabilizaFactura("C", DBFactura)
                                    MessageBox.Show("CxC Contabilización Cancelación Factura: " & bResultadoOK, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Nota Then
                                    bResultadoOK = CxC.ContabilizaNotaDeCredito("C", DBFactura)
                                    MessageBox.Show("CxC Contabilización Cancelación Nota: " & bResultadoOK, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Case 1
                            Case 2
                                Dim bResultadoOK As String = ""
                                Dim CxC_SM = New BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                                Dim libr = oSerieInfo.BookId
                                Dim nDoc = CInt(folio)
                                Dim DBFactura As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = CxC_SM.ObtenInfoFACTURA(oSerieInfo.Serie, nDoc)

                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Factura Then
                                    bResultadoOK = CxC_SM.ContabilizaFactura("C", DBFactura)
                                    MessageBox.Show("CxC Contabilización Cancelación Factura: " & bResultadoOK, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                        End Select
                    End If
                End If
            End If
            '20180206
            If Not IsDBNull(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) Then
                If CBool(CBool(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")) AndAlso gGeneralConfig.IsAutoSendAcuse) Then
                    Dim NumDocAcuse As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                    Dim LibroIdAcuse As Integer = CInt(CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId"))
                    Dim serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString
                    '20180618 consulta del comprobante
                    Dim oComprobanteAcuseInfo As New CLS_ComprobanteInfo With {.Id = NumDocAcuse, .ComprobanteBookId = LibroIdAcuse}
                    Dim oComprobanteAcuseBAL As New BusinessLayer.CLS_ComprobanteBAL
                    oComprobanteAcuseInfo = oComprobanteAcuseBAL.GetComprobante(oComprobanteAcuseInfo)

                    If Not oComprobanteAcuseInfo Is Nothing AndAlso oComprobanteAcuseInfo.Id > 0 Then
                        ' A DBNull acuse counts as empty text. With no acuse, only a status
                        ' message is set, and the Finally block clears it right away.
                        If Not If(IsDBNull(oComprobanteAcuseInfo.AcuseCancelado), "", oComprobanteAcuseInfo.AcuseCancelado) = "" Then
                            SetProgramMessage("Intentando reenviar las facturas seleccionadas junto con el acuse...")
                            '20171218
                            Me.ProcessTabKey(True)
                            InvoiceFunctions.ReSendByEmail(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1, False)
                            SetProgramMessage("")
                        Else
                            SetProgramMessage("No se encontró el acuse de cancelación...")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("CancelBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
            ' bEnableEvents is set back to True before this call. The search handler's own guard
            ' would otherwise return at once and the grid would not reload.
            Me.SearchSimpleButton.PerformClick()
        End Try

    End Sub

#End Region

#Region " General Events "

    ''' <summary>
    ''' Evento que se encarga de exportar el GridControl a MS Excel
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Intentando exportar la vista actual a Excel...")

            ' Exports the grid control as currently shown, so the output follows the grid's
            ' present data source and view.
            Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.InvoicesGridControl)

        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "Other Events"

    ''' <summary>
    ''' Rebuilds the grid for the month picked in the year and month editors. It reloads the general
    ''' configuration into gGeneralConfig, which the cancel handler also reads. It then picks a data
    ''' source and query by version and connection, and pairs invoices with their payments through a
    ''' DataRelation.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor


        Try

            ' The wait form is shown only if it is not already visible, and Finally closes it on
            ' every exit, including the validation returns below.
            If Not Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()
            Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
            Dim oComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
            Dim iYear As Integer = Convert.ToInt32(Me.YearSpinEdit.Value)
            Dim iMonth As String = GetMesNumber(Me.MonthComboBoxEdit.Text)


            Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), Me.MonthComboBoxEdit.Text)
            ' Only years after 2008 pass this check. For example, 2008 shows the warning and
            ' returns, and Finally still clears the selection and closes the wait form.
            If Not (iYear > 2008) Then

                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            If iMonth <= 0 Then

                MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim oGeneralConfigBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
            ' The configuration is reloaded on every search, so changes made elsewhere take effect
            ' on the next search and in later cancels.
            gGeneralConfig = oGeneralConfigBAL.LoadGeneralConfiguracion
            Dim pInfo = New Chk_Net.EntityObjects.CLS_ProjectInfo
            'Se agrega el proyecto relacionado con sinf para obtener la informacion de la base de datos asignada
            'para realizar las consultas de operacion

            Dim connectionString = FindProjectSinfZalrevik("Sinf")

            ' pInfo is filled only when the SINF lookup returns no connection string. When
            ' IdSINFProject is 0 it is first set to the global project code.
            If String.IsNullOrWhiteSpace(connectionString) Then
                If gGeneralConfig.IdSINFProject = 0 Then
                    gGeneralConfig.IdSINFProject = PROCNASA.[GLOBAL].CONFIG.ProjectCode
                End If


                'Se agrega este bloque para levantar los servicios solo cuando no se encuentra 
                'en el proyecto del sistema
                Dim oServiceProxy As New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                oServiceProxy.LicenseServiceActive()

                'Se modifica este bloque para buscar el proyecto en las relaciones 
                'existentes antes de levantar los servicios y busca en el proyecto solo cuando no encuentra
                'la relacion con el proyecto
                Dim oProject As New Chk_Net.BusinessLayer.CLS_Project

                'Primero buscamos en el sistema  para saber que tipo de servidor es ({LicenseServer, LocalServer})
                pInfo = oProject.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                If pInfo Is Nothing Then
                    pInfo = oServiceProxy.GetProject(gGeneralConfig.IdSINFProject)
                End If
            End If
            Dim facturasDT As DataTable
            ' An empty Campos selects the plain queries; otherwise the WithOperation variants
            ' receive Campos, and the 3.3 ones also receive CamposSimples.
            If String.IsNullOrEmpty(Campos.Trim()) Then
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                    ' With CFDI 3.3 the source is chosen in this order: the project's
                    ' EbookDatabase when pInfo has an Id above 0, then the SINF connection string,
                    ' then the non-3.3 query on the current database.
                    If Not pInfo Is Nothing AndAlso pInfo.Id > 0 Then
                        'Aqui debe utilizar el proyecto localgRoup
                        facturasDT = oComprobanteBAL.GetComprobantesEmitidosTable33(iYear, iMonth, pInfo.EbookDatabase)
                    Else
                        'Se modifica para que busque cuando tiene relacionado el proyecto a zalrevik y si no obtiene 
                        'la información de la base de datos correspondiente al proyecto actual
                        If Not String.IsNullOrWhiteSpace(connectionString) Then
                            facturasDT = oComprobanteBAL.GetComprobantesEmitidosTable33(iYear, iMonth, connectionString)
                        Else
                            facturasDT = oComprobanteBAL.GetComprobantesEmitidosTable(iYear, iMonth)
                        End If
                    End If
                Else
                    facturasDT = oComprobanteBAL.GetComprobantesEmitidosTable(iYear, iMonth)
                End If
            Else

                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                    If Not pInfo Is Nothing AndAlso pInfo.Id > 0 Then
                        'Aqui debe utilizar el proyecto localgRoup
                        facturasDT = oComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(iYear, iMonth, Campos, CamposSimples, pInfo.EbookDatabase)

                    Else
                        'Se modifica para que busque cuando tiene relacionado el proyecto a zalrevik y si no obtiene 
                        'la información de la base de datos correspondiente al proyecto actual
                        If Not String.IsNullOrWhiteSpace(connectionString) Then
                            facturasDT = oComprobanteBAL.GetComprobantesEmitidosWithOperationTable33(iYear, iMonth, Campos, CamposSimples, connectionString)
                        Else
                            facturasDT = oComprobanteBAL.GetComprobantesEmitidosWithOperationTable(iYear, iMonth, Campos)
                        End If

                    End If
                Else
                    facturasDT = oComprobanteBAL.GetComprobantesEmitidosWithOperationTable(iYear, iMonth, Campos)
                End If
            End If

            Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
            Dim bEncontro As Boolean = False
            If facturasDT IsNot Nothing Then
                'Se obtienen las series de pagos para filtrar los pagos cuando coincidan las series
                Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                Dim ListSeriesPAG = oSerieBAL.GetSeriesPAG()
                Dim AlReturn1 As New List(Of DataRow)
                Dim UUIDsinCFDI As String = String.Empty


                ' Rows whose FolioSeries matches a payment series are collected and left out of
                ' the UUID list; all other rows add their UUID to it. Each UUID is quoted and its
                ' single quotes doubled. For example, A and O'B give 'A','O''B'.
                For Each item As DataRow In facturasDT.Rows
                    'Se agrega esta condicion para buscar las facturas sin pagos que no se envian al query
                    'para disminuir la lista que se le envia a BD para su procesamiento
                    For Each itemSerie As DataRow In ListSeriesPAG.Rows
                        If item("FolioSeries").ToString = itemSerie("Series").ToString Then
                            AlReturn1.Add(item)
                            bEncontro = True
                            Exit For
                        Else
                            bEncontro = False
                        End If
                    Next
                    If bEncontro Then
                        Continue For
                    End If
                    If String.IsNullOrEmpty(UUIDsinCFDI) Then
                        UUIDsinCFDI = String.Format("'{0}'", item("UUID").ToString.Replace("'", "''"))
                    Else
                        UUIDsinCFDI &= String.Format(",'{0}'", item("UUID").ToString.Replace("'", "''"))
                    End If
                Next

                ' One batched query returns the payments for every UUID in the list, limited to
                ' issued documents.
                Dim PagosDT As DataTable = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(UUIDsinCFDI, CLS_ComprobanteInfo.eCFDDirection.Emitidos)
                ' Payment-series rows are removed only after the loop, since removing rows from
                ' facturasDT.Rows while enumerating it would break the For Each.
                For Each rw As DataRow In AlReturn1
                    facturasDT.Rows.Remove(rw)
                Next


                ' An empty result with no columns gets a UUID column so the relation below can be
                ' built.
                If PagosDT.Columns.Count = 0 Then
                    PagosDT.Columns.Add("UUID", Type.GetType("System.String"))
                End If

                facturasDT.TableName = "Compr"
                PagosDT.TableName = "Pag"
                Dim _CFDIs As New DataSet("Comp")
                _CFDIs.Tables.Add(facturasDT)
                _CFDIs.Tables.Add(PagosDT)

                Dim _relationConcepPartida As Object
                ' The relation links invoice UUID to payment UUID without constraints, so payment
                ' rows with no matching invoice and repeated UUIDs do not raise errors when it is
                ' added.
                _relationConcepPartida = New DataRelation("Pagos", facturasDT.Columns("UUID"), PagosDT.Columns("UUID"), False)
                _CFDIs.Relations.Add(CType(_relationConcepPartida, DataRelation))

                ' Propina and GranTotal in the payments view are made visible for any
                ' TipoPagoClientes other than ESC.
                If Not gGeneralConfig.TipoPagoClientes = CLS_GeneralConfigInfo.eTipoPagoCtas.ESC Then
                    Me.PagosGridView.Columns("Propina").Visible = True
                    Me.PagosGridView.Columns("GranTotal").Visible = True
                End If
                ' Binding the Compr table, which belongs to the DataSet, lets the grid reach
                ' payments through the Pagos relation.
                Me.InvoicesGridControl.DataSource = _CFDIs.Tables("Compr")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
        Finally
            ' The check-mark selection is cleared after every search, so rows checked before the
            ' reload are never carried over to the new data.
            Me.TempGridCheckMarksSelection.ClearSelection()
            Me.SetProgramMessage("")
            If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

End Class
