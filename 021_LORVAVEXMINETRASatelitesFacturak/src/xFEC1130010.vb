' Builds payment complements for issued invoices. The user searches one month's invoices that
' still have a balance and adds numbered complement rows. Each time invoices are checked and added
' to one checked complement, a payment is generated or merged for it. Saving then issues a single
' CFD for all payments, optionally posts it, and stores everything. DtComplementos and
' DtDocRelacionados back the complements grid and are linked in ds on their "ID" column, while
' PagoList, PagoInfoExtra and PagoComplementoIds hold the payment objects for each complement.
' Load must run first to define the table columns, and Save reads OperacionList and PagoInfoExtra,
' so a payment must have been generated before saving.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class xFEC1130010
#Region "Propiedades"
    ''' <summary>
    ''' Check-mark helper over the invoices grid. Its checked rows are the invoices that
    ''' GetOperations turns into operations and that ComprobarSaldo tests against existing payments.
    ''' </summary>
    Dim TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Check-mark helper over the complements grid. Generating, deleting and ActualizaComplementos
    ''' all need exactly one checked row here.
    ''' </summary>
    Dim TempGridCheckMarksSelectionComplemento As WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' While Campos is blank, the search uses the plain invoice queries. Any non-blank value
    ''' switches to the WithOperation queries, which receive it, and for CFDI33 also CamposSimples.
    ''' </summary>
    Dim Campos As String = String.Empty
    Dim CamposSimples As String = String.Empty

    ''' <summary>
    ''' One row per complement, with columns defined by CargarTablaComplementos. Its "ID" column is
    ''' the parent side of the "Doc" relation built in setDoctoRel.
    ''' </summary>
    Public DtComplementos As New DataTable
    ''' <summary>
    ''' One row per invoice linked to a complement. The "ID" column holds the owning complement's
    ''' ID, so several rows can share one ID, and the same IdDocumento can appear under several
    ''' complements as successive installments.
    ''' </summary>
    Public DtDocRelacionados As New DataTable
    ''' <summary>
    ''' Created empty at load. On save it is rebuilt from the receiver data of OperacionList(0),
    ''' then saved with the operation ids returned by the CFD.
    ''' </summary>
    Public OperacionPago As CLS_OperacionInfo
    ''' <summary>
    ''' Operations for the invoices checked in the most recent generation. Save reads only its first
    ''' entry for receiver, postal code and tax data.
    ''' </summary>
    Private OperacionList As List(Of CLS_OperacionInfo)
    Private RecepcionPagosBAL As New CLS_RecepcionPagosBAL

    ''' <summary>
    ''' PagoList, PagoInfoExtra and PagoComplementoIds grow together, so the same index refers to
    ''' the same complement's payment in all three. A complement's entry is found by looking up its
    ''' ID in PagoComplementoIds.
    ''' </summary>
    Private PagoList As New List(Of CLS_Pago)
    ''' <summary>
    ''' One comma-separated string per payment, taken from Extra after generation. Save splits it to
    ''' fill ResidenciaFiscal (part 0) and NumRegIdTrib (part 1).
    ''' </summary>
    Private PagoInfoExtra As New List(Of String)
    Private PagoComplementoIds As New List(Of Integer)
    ''' <summary>
    ''' Reset to empty before each GenerarPagoMulti call and stored in PagoInfoExtra afterwards.
    ''' </summary>
    Dim Extra As String = String.Empty
    ''' <summary>
    ''' Counts whether setDoctoRel has already put both tables and the relation into ds. A DataTable
    ''' can belong to only one DataSet, so adding them a second time would throw.
    ''' </summary>
    Dim Contador As Integer = 0
    ''' <summary>
    ''' Holds both tables under the names "Compl" and "Doc" plus the "Doc" relation, so the
    ''' complements grid can be bound to a master table that has related detail rows.
    ''' </summary>
    Dim ds As New DataSet("Comp")
    ''' <summary>
    ''' ID of the complement that was checked during the latest generation. Save uses it to choose
    ''' the PagoInfoExtra entry. DeleteButton_Click declares a local variable of the same name that
    ''' hides this field inside that handler.
    ''' </summary>
    Dim ComplementoId As Integer

#End Region

    ''' <summary>
    ''' Both DataTables get their columns here, before any complement or document row can be
    ''' inserted. The check-mark helpers are also created here, and every handler below dereferences
    ''' them. Errors are shown in a message box and not rethrown.
    ''' </summary>
    Private Sub xFEC1130010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim objRecepcionPagosBAL = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Me.OperacionPago = objRecepcionPagosBAL.CreateOperacionPago("", "", "", "", "", "", "", Nothing, "", "", "")

            CargarTablaComplementos()
            CargarTablaDocRel()
#Region "PROPIEDADES DE DETALLE"
            '------------------------Inicializar los datos de control de Pago
            YearSpinEdit.Value = Now.Year
            ' The month name placed here must be one that GetMesNumber recognises; otherwise the
            ' search gets month 0 and refuses to run.
            MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

#End Region
            TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridViewFacturas)
            TempGridCheckMarksSelectionComplemento = New WinForms.Common.GridCheckMarksSelection(Me.GridViewComplementos)

            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.UserNameBarStaticItem.Caption = EVRERA.GLOBAL.CONFIG.Username


        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC1130010_Load: {0}", ex.Message))
        End Try
    End Sub

#Region "Complementos"

    ''' <summary>
    ''' Adds the next numbered complement row and binds the grid to DtComplementos. After
    ''' setDoctoRel has run, ds.Tables("Compl") is this same table object, so rebinding here keeps
    ''' the same rows.
    ''' </summary>
    Private Sub SimpleButtonComplemento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimpleButtonComplemento.Click
        Try
            InsertarComplemento()
            Me.GridControlComplementos.DataSource = DtComplementos
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Facturas", MessageBoxButtons.OK)
        End Try
    End Sub
#End Region

#Region "Facturas"
    ''' <summary>
    ''' bEnableEvents is cleared while the search runs and restored in Finally, so a click that
    ''' arrives while it is loading does nothing.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimpleButton.Click
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
                Dim bl As New BusinessLayer.CLS_ComprobanteBAL
                Dim dt As DataTable
                Dim year As Integer = CType(YearSpinEdit.Value, Integer)
                ' GetMesNumber returns an Integer that is stored in a String. The "<= 0" test and
                ' the CInt calls below convert it back, e.g. "3" becomes 3 for March.
                Dim month As String = GetMesNumber(Me.MonthComboBoxEdit.Text)

                ' Any year of 2008 or earlier stops the search. The Exit Sub still runs Finally,
                ' which closes the wait form and restores bEnableEvents.
                If year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Month 0 comes from a month name that GetMesNumber does not recognise.
                If month <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Must be loaded before FindProjectSinfZalrevik, which reads IdSINFProject from
                ' it.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                End If

                ' Stays a new, empty info object unless FindProjectSinfZalrevik finds no database
                ' name. In that case it is looked up by project id, first through CLS_Project and
                ' then through the license proxy if that returns Nothing.
                Dim ProjectSinfInfo As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                Dim SinfProjectDatabase As String = FindProjectSinfZalrevik("Sinf")
                If String.IsNullOrWhiteSpace(SinfProjectDatabase) Then
                    ' When IdSINFProject is 0, the global ProjectCode is used instead.
                    ' FindProjectSinfZalrevik applies the same fallback.
                    If gGeneralConfig.IdSINFProject = 0 Then
                        gGeneralConfig.IdSINFProject = EVRERA.GLOBAL.CONFIG.ProjectCode
                    End If
                    Dim objLicense As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    objLicense.LicenseServiceActive()
                    Dim Project_DAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    ProjectSinfInfo = Project_DAL.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If ProjectSinfInfo Is Nothing Then
                        ProjectSinfInfo = objLicense.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                End If

                ' Obtener las facturas del mes    
                If String.IsNullOrEmpty(Campos.Trim) Then
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If Not ProjectSinfInfo Is Nothing AndAlso ProjectSinfInfo.Id > 0 Then
                            dt = bl.GetComprobantesEmitidosTable33(year, CInt(month), ProjectSinfInfo.EbookDatabase)
                        ElseIf Not String.IsNullOrWhiteSpace(SinfProjectDatabase) Then
                            dt = bl.GetComprobantesEmitidosTable33(year, CInt(month), SinfProjectDatabase)
                        Else
                            dt = bl.GetComprobantesEmitidosTable(year, CInt(month))
                        End If
                    Else
                        dt = bl.GetComprobantesEmitidosTable(year, CInt(month))
                    End If

                Else
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        If Not ProjectSinfInfo Is Nothing AndAlso ProjectSinfInfo.Id > 0 Then
                            dt = bl.GetComprobantesEmitidosWithOperationTable33(year, CInt(month), Campos, CamposSimples, ProjectSinfInfo.EbookDatabase)
                        ElseIf Not String.IsNullOrWhiteSpace(SinfProjectDatabase) Then
                            dt = bl.GetComprobantesEmitidosWithOperationTable33(year, CInt(month), Campos, CamposSimples, SinfProjectDatabase)
                        Else
                            dt = bl.GetComprobantesEmitidosWithOperationTable(year, CInt(month), Campos)
                        End If
                    Else
                        dt = bl.GetComprobantesEmitidosWithOperationTable(year, CInt(month), Campos)
                    End If
                End If
                ' If every query path returned Nothing, the grid keeps its previous data source.
                If Not dt Is Nothing Then
                    ' Drops every invoice whose FolioSeries equals a series returned by
                    ' GetSeriesPAG. Matching rows are collected first and removed afterwards,
                    ' because removing rows from dt.Rows while enumerating it would break the For
                    ' Each.
                    Dim dtSeries As DataTable = New BusinessLayer.CLS_SerieBAL().GetSeriesPAG()
                    Dim Rowlre As New List(Of DataRow)
                    Dim Rowlr As New List(Of DataRow)
                    Dim strSerie As String = String.Empty

                    For Each r As DataRow In dt.Rows
                        For Each ri As DataRow In dtSeries.Rows
                            If r.Item("FolioSeries").ToString = ri.Item("Series").ToString Then

                                Rowlre.Add(r)
                            End If

                        Next
                    Next

                    For Each ri As DataRow In Rowlre
                        dt.Rows.Remove(ri)
                    Next
                    For Each ri As DataRow In dt.Rows
                        ' This is a late-bound comparison, so only rows whose Saldo equals exactly
                        ' 0 are dropped. Rows with a negative Saldo stay in the grid;
                        ' GetOperations rejects them later if they are checked.
                        If ri.Item("Saldo") = 0 Then
                            Rowlr.Add(ri)
                        End If
                    Next
                    For Each ri As DataRow In Rowlr
                        dt.Rows.Remove(ri)
                    Next

                    Me.InvoicesGridControl.DataSource = dt
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                ' Runs on every exit path, including the early Exit Sub for an invalid year or
                ' month. It clears the invoice check marks, so earlier selections never carry over
                ' to a new result set.
                TempGridCheckMarksSelection.ClearSelection()
                Me.SetProgramMessage("")
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "Movimentos"

    ''' <summary>
    ''' Adds the checked invoices to the single checked complement. The invoices are first tested
    ''' against existing payments (ComprobarSaldo), then each operation is validated against the
    ''' accounting ledger. A payment is then generated and either merged into the complement's
    ''' existing payment or appended as a new one. Any thrown message is shown by the Catch, and
    ''' nothing is added to the lists.
    ''' </summary>
    Private Sub SimpleButtonfactura_Click(sender As Object, e As EventArgs) Handles SimpleButtonfactura.Click
        Try
            If Me.TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then
                ' Returns False when a checked invoice already has a zero or negative remaining
                ' balance in an existing payment. It also returns False when payments exist but no
                ' invoice is checked.
                If Me.ComprobarSaldo(PagoList) = True Then

                    If Me.DtComplementos.Rows.Count > 0 Then
                        If Me.TempGridCheckMarksSelectionComplemento.SelectedCount > 0 Then

                            ' GetOperations throws if any checked invoice has a negative Saldo.
                            ' The Catch then shows that message.
                            Me.OperacionList = GetOperations()
                            If Not SplashScreenManager1.IsSplashFormVisible Then
                                SplashScreenManager1.ShowWaitForm()
                            End If
                            Me.SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                            If gGeneralConfig Is Nothing Then
                                gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                            End If
                            If Not gGeneralConfig Is Nothing Then
                                If String.IsNullOrEmpty(gSinfConnectionString) Then
                                    ' Only called while gSinfConnectionString is empty. The
                                    ' CLS_PolizaBAL lookups below take their connection string
                                    ' from that global.
                                    GetSinfConnectionString()
                                End If
                            Else
                                Throw New Exception("No fue posible cargar la configuración general de facturak.")
                            End If
                            Me.SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                            Dim RecepcionPagosBLL As New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1,
                            .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}
                            Dim tempClsClient As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                            ' Each operation must pass three checks: the client for its receiver
                            ' RFC has an accounting account, the invoice has a cxcFolioPoliza
                            ' other than empty or "0", and its ledger balance for that account and
                            ' folio is above 0. The first failure throws.
                            For i As Integer = 0 To OperacionList.Count - 1
                                Dim tempClient = tempClsClient.GetClient(OperacionList(i).Receptor.Rfc)
                                If tempClient Is Nothing OrElse String.IsNullOrEmpty(tempClient.CveCtaContable) Then
                                    Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", OperacionList(i).Receptor.Rfc))
                                End If
                                Dim tempClsPoliza As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL
                                tempClsPoliza.ConnectionString = gSinfConnectionString
                                Dim tempdblSaldoFactura As Double = tempClsPoliza.GetSaldoFactura(tempClient.CveCtaContable, OperacionList(i).FolioNumber)
                                If String.IsNullOrEmpty(OperacionList(i).cxcFolioPoliza) OrElse OperacionList(i).cxcFolioPoliza = "0" Then
                                    Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", OperacionList(i).FolioNumber))
                                End If
                                If tempdblSaldoFactura <= 0 Then
                                    Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                                End If

                            Next

                            Dim objPago As New CLS_Pago

                            If Me.TempGridCheckMarksSelectionComplemento.SelectedCount > 0 Then
                                ' PagoComplementoIds gives this complement's position in
                                ' PagoList.
                                Me.ComplementoId = CType(Me.TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView)("ID")

                            Else

                                MessageBox.Show("Solo se puede seleccionar un Nodo de complemento ala Vez", "Complementos", MessageBoxButtons.OK)
                            End If
                            ' objPago stays Nothing when this complement has no payment yet, and
                            ' that selects the append branch below.
                            If PagoList.Count > 0 Then
                                If PagoComplementoIds.Contains(ComplementoId) Then
                                    objPago = PagoList(PagoComplementoIds.IndexOf(ComplementoId))
                                Else
                                    objPago = Nothing
                                End If


                            Else
                                objPago = Nothing
                            End If


                            Dim PagoCreado As New CLS_Pago
                            If OperacionList IsNot Nothing AndAlso OperacionList.Count >= 0 Then
                                Extra = String.Empty
                                ' GenerarPagoMulti receives the complement's current payment (or
                                ' Nothing) together with the whole PagoList. Its result is either
                                ' merged or appended.
                                PagoCreado = RecepcionPagosBLL.GenerarPagoMulti(OperacionList, objPago, PagoList, Extra, "", False, Nothing)

                                ' ActualizaCompDocRel changes nothing when the new payment has the
                                ' same number of documents as the stored one.
                                If objPago IsNot Nothing Then
                                    If PagoCreado IsNot Nothing Then
                                        ' Merges into the complement's existing payment.
                                        Call ActualizaCompDocRel(objPago, PagoCreado, PagoComplementoIds.IndexOf(ComplementoId))

                                    End If

                                Else
                                    If PagoCreado IsNot Nothing Then
                                        ' Appending keeps PagoList, PagoInfoExtra and
                                        ' PagoComplementoIds aligned.
                                        PagoList.Add(PagoCreado)
                                        PagoInfoExtra.Add(Extra)
                                        PagoComplementoIds.Add(ComplementoId)
                                        ' setDoctoRel and ActualizaComplementos both read the
                                        ' checked complement, so they must run before the check
                                        ' marks are cleared on the next lines.
                                        setDoctoRel(PagoCreado, ComplementoId)
                                        ActualizaComplementos(PagoCreado)
                                        TempGridCheckMarksSelection.ClearSelection()
                                        TempGridCheckMarksSelectionComplemento.ClearSelection()
                                    End If

                                End If
                                ' Restored here because this handler never clears bEnableEvents.
                                bEnableEvents = True
                                If SplashScreenManager1.IsSplashFormVisible Then
                                    SplashScreenManager1.CloseWaitForm()
                                End If
                            End If

                        Else
                            MessageBox.Show("No ha seleccionado un Pago de la lista de complementos", "Complementos", MessageBoxButtons.OK)
                        End If
                    Else
                        MessageBox.Show("No Existen Pagos de Complementos Creados", "Complementos", MessageBoxButtons.OK)
                    End If
                Else
                    MessageBox.Show("Se selecciono al menos una factura por pagar sin saldo", "Facturas", MessageBoxButtons.OK)
                End If
            Else
                MessageBox.Show("Solo se debe seleccionar un complemento a la vez")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Facturas", MessageBoxButtons.OK)

        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

#End Region

#Region "Ribon Bar"

    ''' <summary>
    ''' Saving requires at least one complement and at least one related document. It builds the
    ''' operation from the first operation's receiver data, creates one CFD from all payments,
    ''' optionally generates the accounting policy, and saves the payments and the operation header.
    ''' It then links every payment to the CFD and closes the form. Any exception is shown in a
    ''' message box.
    ''' </summary>
    Private Sub GurdarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GurdarBarButtonItem.ItemClick


        Try
        If Me.DtComplementos.Rows.Count > 0 Then
            If Me.DtDocRelacionados.Rows.Count > 0 Then

                If Not SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                ' The stored string must have at least two comma-separated parts, or indexing
                ' temp(1) throws. The first payment's entry is used when the last imported
                ' complement was deleted.
                Dim temp = PagoInfoExtra(Math.Max(PagoComplementoIds.IndexOf(ComplementoId), 0)).Split(","c)
                ' A field is only filled from PagoInfoExtra while it is still empty. For example,
                ' an entry "A,B" gives ResidenciaFiscal "A" and NumRegIdTrib "B".
                If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
                    OperacionList(0).ResidenciaFiscal = If(temp(0) IsNot Nothing, temp(0), String.Empty)
                End If
                If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
                    OperacionList(0).NumRegIdTrib = If(temp(1) IsNot Nothing, temp(1), String.Empty)
                End If
                ' All payments in PagoList are issued under the receiver of OperacionList(0).
                OperacionPago = RecepcionPagosBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "", "", "")
                Me.SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                ' ConvertPagotoCFDPago(PagoList) puts every complement's payment into one CFD.
                Dim _objCFD = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago,
                                                                          RecepcionPagosBAL.ConvertPagotoCFDPago(PagoList), Nothing, Nothing)
                ' Without a stamped receipt nothing is saved or posted.
                If _objCFD Is Nothing Then
                    Throw New Exception("No fue posible timbrar el pago.")
                End If

                ' The policy is generated only when idCxCProcesoDeContabilizacion is 0. Otherwise
                ' cxcFolioPoliza keeps the value CreateOperacionPago gave it, and that value
                ' appears in the final message.
                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                    Me.SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                    OperacionPago.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPagoMulti(Me.PagoList, False, 0, Nothing, Date.MinValue)
                End If

                'Se guarda el Pago
                Me.SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                ' Only the first payment gets an OperacionId, and it is the id from
                ' CreateOperacionPago, because OperacionPago.Id is replaced with the CFD's
                ' OperationId only afterwards. UpdatePagoGen below then receives the replaced id.
                PagoList(0).OperacionId = OperacionPago.Id
                RecepcionPagosBAL.SaveMulti(PagoList)

                'Se guarda la Cabecera del CFD
                Dim classOperacion As New BusinessLayer.CLS_OperacionBAL
                OperacionPago.Id = _objCFD.OperationId
                OperacionPago.BookId = _objCFD.OperationBookId
                classOperacion.Save(OperacionPago)

                'Se actuliza el id del comprobante en el cfdi
                For Each r As CLS_Pago In PagoList


                    ' Each saved payment gets the CFD's Id, ComprobanteBookId and the operation id
                    ' that was just saved.
                    RecepcionPagosBAL.UpdatePagoGen(r.Id, _objCFD.Id, _objCFD.ComprobanteBookId, OperacionPago.Id)
                Next


                ' Pago generado correctamente [with comprobante] o[without comprobante].
                Dim comprobante As String = IIf(OperacionPago IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", OperacionPago.FolioSerie,
                                                                                 OperacionPago.FolioNumber), "")
                MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", OperacionPago.cxcFolioPoliza, comprobante),
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                ' After a successful save, the form closes and its in-memory tables and lists go
                ' with it.
                Me.Close()
            Else
                MessageBox.Show("Cada complemento debe tener almenos una factura relacionada", "Complemento", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Else
            MessageBox.Show("El pago debe tener almenos un complemento", "Pago", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Pago", MessageBoxButtons.OK)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try

    End Sub

    Private Sub SimpleButtonVistaPrevia_Click(sender As Object, e As EventArgs) Handles SimpleButtonVistaPrevia.Click

    End Sub


    ''' <summary>
    ''' With one complement checked, this removes its row, its payment entries and its document
    ''' rows, then adjusts the same invoices in complements with higher IDs. With every complement
    ''' checked, it clears all tables and lists.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click

        Dim ComplementoId As Integer = 0
        Dim Posicion As Object = 0
        Dim Mensaje As String = String.Empty
        Dim bol As Boolean = False
        Dim listado As New List(Of DataRow)
        Dim listadoDoc As New List(Of CLS_DoctoRelacionado)

        If Not Me.TempGridCheckMarksSelectionComplemento Is Nothing AndAlso Me.TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then
            ' The ID is read from a String column and converted to Integer.
            ComplementoId = CType(Me.TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView).Row("ID").ToString
            Mensaje = String.Format("¿Desea eliminar el [{0}] ?", CType(Me.TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView).Row("Complemento").ToString)
            If DialogResult.OK = MessageBox.Show(Mensaje, "Complementos", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                ' The grid row index j is turned into its DtComplementos index, so a sorted grid
                ' removes the right row.
                For j As Integer = 0 To Me.GridViewComplementos.DataRowCount - 1

                    If Me.GridViewComplementos.GetRowCellValue(j, "ID") = ComplementoId Then
                        Me.DtComplementos.Rows.RemoveAt(Me.GridViewComplementos.GetDataSourceRowIndex(j))
                        Dim totalRow As Integer = DtDocRelacionados.Rows.Count - 1
                        ' A complement can exist before any payment was generated for it.
                        If PagoComplementoIds.Contains(ComplementoId) Then
                            Dim posPagoBorrado As Integer = PagoComplementoIds.IndexOf(ComplementoId)
                            PagoList.RemoveAt(posPagoBorrado)
                            PagoInfoExtra.RemoveAt(posPagoBorrado)
                            PagoComplementoIds.RemoveAt(posPagoBorrado)
                        End If

                        ' Rows are collected first and removed after the loop, so the table is not
                        ' modified while it is being enumerated.
                        For Each r As DataRow In Me.DtDocRelacionados.Rows

                            If r.Item("ID") = ComplementoId Then
                                listado.Add(r)

                                ' Keeps the amounts of each removed document so the later
                                ' complements can be given back the paid amount.
                                Dim objDoctoRel As New CLS_DoctoRelacionado
                                objDoctoRel.IdDocumento = r.Item("IdDocumento")
                                objDoctoRel.NumParcialidad = r.Item("NumParcialidad")
                                objDoctoRel.ImpSaldoAnt = r.Item("ImpSaldoAnt")
                                objDoctoRel.ImpPagado = r.Item("ImpPagado")
                                objDoctoRel.ImpSaldoInsoluto = r.Item("ImpSaldoInsoluto")
                                listadoDoc.Add(objDoctoRel)
                            End If

                        Next
                        For i As Integer = 0 To listado.Count - 1
                            Me.DtDocRelacionados.Rows.Remove(listado(i))
                        Next

                        bol = True
                        Me.TempGridCheckMarksSelectionComplemento.ClearSelection()
                    End If

                Next

            End If

            ' For each removed document, the rows with the same IdDocumento under a higher
            ' complement ID get NumParcialidad reduced by 1, and both ImpSaldoAnt and
            ' ImpSaldoInsoluto increased by the removed ImpPagado. Example: an invoice paid 100 in
            ' complement 1 and 150 in complement 2 (installment 2, previous balance 400, remaining
            ' 250). Deleting complement 1 leaves complement 2 at installment 1, previous balance
            ' 500, remaining 350.
            If bol AndAlso Not PagoList Is Nothing AndAlso PagoList.Count > 0 Then
                Dim posArray As Integer = 0
                For Each dr As CLS_DoctoRelacionado In listadoDoc
                    ' Each matching row finds its payment through PagoComplementoIds.
                    For Each dt As DataRow In DtDocRelacionados.Rows


                        ' Only complements with a higher ID than the deleted one are adjusted. The
                        ' String column values are compared by late binding.
                        If dt.Item("ID") > ComplementoId Then
                            If dt.Item("IdDocumento") = dr.IdDocumento Then
                                posArray = PagoComplementoIds.IndexOf(CInt(dt.Item("ID")))

                                dt.Item("NumParcialidad") = dt.Item("NumParcialidad") - 1
                                dt.Item("ImpSaldoAnt") = CDbl(dt.Item("ImpSaldoAnt")) + CDbl(dr.ImpPagado)
                                dt.Item("ImpSaldoInsoluto") = CDbl(dt.Item("ImpSaldoInsoluto")) + CDbl(dr.ImpPagado)
                                ' The payment object's matching document receives the same three
                                ' values, so PagoList stays consistent with the grid.
                                For i As Integer = 0 To PagoList(posArray).Documentos.Count - 1
                                    If PagoList(posArray).Documentos(i).IdDocumento = dr.IdDocumento Then
                                        PagoList(posArray).Documentos(i).NumParcialidad = CInt(dt.Item("NumParcialidad"))
                                        PagoList(posArray).Documentos(i).ImpSaldoAnt = CDbl(dt.Item("ImpSaldoAnt"))
                                        PagoList(posArray).Documentos(i).ImpSaldoInsoluto = CDbl(dt.Item("ImpSaldoInsoluto"))

                                        Exit For
                                    End If
                                Next
                            End If
                        End If


                    Next

                Next

            End If
            Me.GridControlComplementos.RefreshDataSource()

        ElseIf Me.TempGridCheckMarksSelectionComplemento.IsSelectedAll = True Or Me.GridViewComplementos.RowCount = Me.TempGridCheckMarksSelectionComplemento.SelectedCount Then

            Me.DtComplementos.Rows.Clear()
            Me.DtDocRelacionados.Rows.Clear()
            Me.PagoList.Clear()
            Me.PagoInfoExtra.Clear()
            Me.PagoComplementoIds.Clear()
            Me.TempGridCheckMarksSelection.ClearSelection()
            Me.TempGridCheckMarksSelectionComplemento.ClearSelection()
        Else
            MessageBox.Show("Solo se debe seleccionar un complemento a la vez")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The name is lower-cased first, so "Marzo" gives 3. Spanish month names, plus "february", map
    ''' to 1 to 12, and anything else gives 0, which the search rejects.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer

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

    ''' <summary>
    ''' Processes the checked invoice rows in selection order. For each row it gets the series info
    ''' for FolioSeries, loads the comprobante by num_doc and BookId, and then the operation by the
    ''' comprobante's OperationBookId and OperationId. A row with a negative Saldo throws, so the
    ''' caller receives no list.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)

        Dim SerieBL As New BusinessLayer.CLS_SerieBAL
        Dim ComprobanteBL As New BusinessLayer.CLS_ComprobanteBAL
        Dim OperacionBL As New BusinessLayer.CLS_OperacionBAL
        Dim objOperacionesList As New List(Of CLS_OperacionInfo)
        ' Obtenemos las facturas a pagar seleccionadas.

        For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1

            If CDbl(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Saldo")) < 0 Then
                objOperacionesList.Clear()
                Throw New Exception("Se selecciono al menos una factura con saldo Negativo")
            Else
                Dim folio As Integer = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("num_doc")
                Dim bookid As Integer = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("BookId")
                Dim Serie As String = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries").ToString
                Dim objSerieInfo As New CLS_SerieInfo
                Dim objComprobateInfo As New CLS_ComprobanteInfo
                objSerieInfo = SerieBL.GetSeriesBySerie(Serie)
                objComprobateInfo.Id = folio
                objComprobateInfo.ComprobanteBookId = bookid
                objComprobateInfo = ComprobanteBL.GetComprobante(objComprobateInfo)

                objOperacionesList.Add(OperacionBL.GetOperacionByComprobante(objSerieInfo, objComprobateInfo.OperationBookId, objComprobateInfo.OperationId))
            End If


        Next

        Return objOperacionesList
    End Function
    ''' <summary>
    ''' "Sinf" returns only the project's database name. "Zalrevik" returns a full SQL connection
    ''' string. Any other value returns Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        ' Stays Nothing when no projects are deserialized, none matches, Proyecto is neither
        ' "Sinf" nor "Zalrevik", or any exception occurs, because the Catch discards the
        ' exception.
        Dim conex As String = Nothing
        Try
            Dim lista As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().DeserializeProjects
            If Not (lista Is Nothing) Then

                If (lista.Count > 0) Then
                    Select Case Proyecto
                        Case "Sinf"
                            For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In lista
                                ' A configured project id of 0 falls back to
                                ' EVRERA.GLOBAL.CONFIG.ProjectCode. If several projects match,
                                ' the last one wins.
                                If MOD_General.gGeneralConfig.IdSINFProject = 0 Then
                                    If Project.Id = EVRERA.GLOBAL.CONFIG.ProjectCode Then
                                        conex = Project.EbookDatabase
                                    End If
                                Else
                                    If Project.Id = MOD_General.gGeneralConfig.IdSINFProject Then
                                        conex = Project.EbookDatabase
                                    End If

                                End If

                            Next
                        Case "Zalrevik"
                            For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In lista
                                ' The same fallback to the global ProjectCode applies when
                                ' IdZalrevikProject is 0, and the last matching project again
                                ' wins.
                                If MOD_General.gGeneralConfig.IdZalrevikProject = 0 Then
                                    If Project.Id = EVRERA.GLOBAL.CONFIG.ProjectCode Then
                                        conex = EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer,
                                                                                                       Project.EbookUser,
                                                                                                       Project.EbookPassword,
                                                                                                      Project.EbookDatabase)
                                    End If
                                Else
                                    If Project.Id = MOD_General.gGeneralConfig.IdZalrevikProject Then
                                        conex = EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer,
                                                                                                       Project.EbookUser,
                                                                                                       Project.EbookPassword,
                                                                                                     Project.EbookDatabase)


                                    End If

                                End If
                            Next

                    End Select

                End If
            End If
        Catch ex As Exception

        End Try
        Return conex
    End Function

    ''' <summary>
    ''' Returns True when there are no payments yet. Otherwise it compares every document of every
    ''' payment against each checked invoice UUID. A document matching a UUID with ImpSaldoInsoluto
    ''' of 0 or less returns False at once, and any other comparison sets True. Example: a payment
    ''' holding document A with remaining balance 0 and invoice A checked gives False. If payments
    ''' exist but no invoice is checked, the result stays False.
    ''' </summary>
    Private Function ComprobarSaldo(ByVal ListaPago As List(Of CLS_Pago)) As Boolean
        Dim bol As Boolean = False
        Dim Uuid As String = String.Empty
        If Not ListaPago Is Nothing AndAlso ListaPago.Count > 0 Then
            For Each i As CLS_Pago In ListaPago
                If Not Me.TempGridCheckMarksSelection Is Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount >= 1 Then

                    For j As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1


                        Uuid = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(j), 
                                     System.Data.DataRowView).Row("UUID").ToString
                        For Each l As CLS_DoctoRelacionado In i.Documentos
                            If Uuid = l.IdDocumento Then
                                If CDbl(l.ImpSaldoInsoluto) > 0 Then
                                    bol = True
                                Else
                                    Return False
                                End If
                            Else : bol = True
                            End If
                        Next

                    Next

                End If

            Next
        Else
            bol = True
        End If

        Return bol
    End Function

#Region "Construccion de DataTable"
    ''' <summary>
    ''' On the first call, it places both tables in ds and relates them on "ID". It then inserts
    ''' each of the payment's documents for complement IdRel, skipping any whose IdDocumento already
    ''' appears (trimmed) among that complement's rows. The grid is rebound to the "Compl" table
    ''' whenever a row is inserted.
    ''' </summary>
    Private Sub setDoctoRel(ByVal Pago As CLS_Pago, ByVal IdRel As String)

        If Contador = 0 Then
            ds.Tables.Add(Me.DtComplementos)
            ds.Tables.Add(Me.DtDocRelacionados)

            Dim drr As DataRelation
            ' createConstraints is False, so no key constraints are created. Document rows may
            ' hold any ID, and removing a complement row does not cascade to its documents.
            drr = New DataRelation("Doc", Me.DtComplementos.Columns("ID"), Me.DtDocRelacionados.Columns("ID"), False)
            ds.Relations.Add(drr)
            Contador += 1
        End If
        ' Selects the rows already linked to this complement.
        Dim RowDocRel = Me.DtDocRelacionados.Select(String.Format("ID = {0}", IdRel))
        If Not RowDocRel Is Nothing AndAlso RowDocRel.Length > 0 Then
            Dim bol As Boolean = False
            Dim objDocRelEliminar As New CLS_DoctoRelacionado
            For Each i As CLS_DoctoRelacionado In Pago.Documentos

                For Each dr As DataRow In RowDocRel
                    If dr.Item("IdDocumento").ToString.Trim = i.IdDocumento Then
                        bol = False
                        Exit For
                    Else
                        bol = True
                        objDocRelEliminar = i

                    End If
                Next
                If bol Then
                    Me.InsertarDoctoRel(objDocRelEliminar, IdRel)
                    ' The table names are set so that ds.Tables("Compl") resolves to
                    ' DtComplementos.
                    DtComplementos.TableName = "Compl"
                    DtDocRelacionados.TableName = "Doc"
                    Me.GridControlComplementos.DataSource = ds.Tables("Compl")
                End If
            Next
        Else
            For Each i As CLS_DoctoRelacionado In Pago.Documentos
                Me.InsertarDoctoRel(i, IdRel)
                DtComplementos.TableName = "Compl"
                DtDocRelacionados.TableName = "Doc"
                Me.GridControlComplementos.DataSource = ds.Tables("Compl")
            Next
        End If

        Me.GridControlComplementos.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' Every column is untyped and therefore String. InsertarComplemento fills them by position
    ''' 0–18, so this order must not change.
    ''' </summary>
    Private Sub CargarTablaComplementos()
        '--------------------Definimos los Campos de DtComplementos-----------------
        Me.DtComplementos.Columns.Add("ID")
        Me.DtComplementos.Columns.Add("Complemento")
        Me.DtComplementos.Columns.Add("CuentaPago")
        Me.DtComplementos.Columns.Add("FormaDePagoP")
        Me.DtComplementos.Columns.Add("MonedaP")
        Me.DtComplementos.Columns.Add("TipoCambioP")
        Me.DtComplementos.Columns.Add("Monto")
        Me.DtComplementos.Columns.Add("NumOperacion")
        Me.DtComplementos.Columns.Add("RfcEmisorCtaOrd")
        Me.DtComplementos.Columns.Add("NomBancoOrdExt")
        Me.DtComplementos.Columns.Add("CtaOrdenante")
        Me.DtComplementos.Columns.Add("RfcEmisorCtaBen")
        Me.DtComplementos.Columns.Add("CtaBeneficiario")
        Me.DtComplementos.Columns.Add("TipoCadPago")
        Me.DtComplementos.Columns.Add("CertPago")
        Me.DtComplementos.Columns.Add("CadPago")
        Me.DtComplementos.Columns.Add("SelloPago")
        Me.DtComplementos.Columns.Add("RFC")
        Me.DtComplementos.Columns.Add("FechaPago")

    End Sub


    Private Sub InsertarComplemento()
        'Insertamos Registro a TablaComplemento
        Dim ID As Integer = If(Not DtComplementos Is Nothing AndAlso DtComplementos.Rows.Count > 0, Me.DtComplementos.Rows(DtComplementos.Rows.Count - 1)("ID"), 0)
        Dim Row As DataRow = Me.DtComplementos.NewRow()
        Row.Item(0) = ID + 1
        Row.Item(1) = "Complemento " & ID + 1
        Row.Item(2) = ""
        Row.Item(3) = ""
        Row.Item(4) = ""
        Row.Item(5) = "0"
        Row.Item(6) = "0"
        Row.Item(7) = "0"
        Row.Item(8) = ""
        Row.Item(9) = ""
        Row.Item(10) = ""
        Row.Item(11) = ""
        Row.Item(12) = ""
        Row.Item(13) = ""
        Row.Item(14) = ""
        Row.Item(15) = ""
        Row.Item(16) = ""
        Row.Item(17) = ""
        Row.Item(18) = ""
        Me.DtComplementos.Rows.Add(Row)


    End Sub

    ''' <summary>
    ''' Only "Eliminar" is typed (Boolean). Some names start with a space, and InsertarDoctoRel
    ''' writes by position 0–11, so the order matters.
    ''' </summary>
    Private Sub CargarTablaDocRel()

        '--------------------Definimos los Campos de DtDocRelacionados-----------------

        Me.DtDocRelacionados.Columns.Add("ID")
        Me.DtDocRelacionados.Columns.Add("Eliminar", Type.GetType("System.Boolean"))
        Me.DtDocRelacionados.Columns.Add("IdDocumento")
        Me.DtDocRelacionados.Columns.Add("Serie")
        Me.DtDocRelacionados.Columns.Add(" Folio")
        Me.DtDocRelacionados.Columns.Add(" MonedaDR")
        Me.DtDocRelacionados.Columns.Add("TipoCambioDR")
        Me.DtDocRelacionados.Columns.Add(" MetodoDePagoDR")
        Me.DtDocRelacionados.Columns.Add("NumParcialidad")
        Me.DtDocRelacionados.Columns.Add("ImpSaldoAnt")
        Me.DtDocRelacionados.Columns.Add("ImpPagado")
        Me.DtDocRelacionados.Columns.Add("ImpSaldoInsoluto")

    End Sub


    Private Sub InsertarDoctoRel(ByVal DoctoRel As CLS_DoctoRelacionado, ByVal idRel As String)
        '  Insertamos Registros a DtDocRelacionados 

        Dim FilaDocRel As DataRow = Me.DtDocRelacionados.NewRow()
        With DoctoRel
            FilaDocRel.Item(0) = idRel
            FilaDocRel.Item(1) = False
            FilaDocRel.Item(2) = .IdDocumento
            FilaDocRel.Item(3) = .Serie
            FilaDocRel.Item(4) = .Folio
            FilaDocRel.Item(5) = .MonedaDR
            ' A blank TipoCambioDR is stored as 1.
            FilaDocRel.Item(6) = If(String.IsNullOrWhiteSpace(.TipoCambioDR), 1, .TipoCambioDR)
            FilaDocRel.Item(7) = .MetodoDePagoDR
            FilaDocRel.Item(8) = .NumParcialidad
            FilaDocRel.Item(9) = .ImpSaldoAnt
            FilaDocRel.Item(10) = .ImpPagado
            FilaDocRel.Item(11) = .ImpSaldoInsoluto
        End With
        Me.DtDocRelacionados.Rows.Add(FilaDocRel)
    End Sub

    ''' <summary>
    ''' Writes the payment's fields into the grid row of the single checked complement, which
    ''' updates the bound DtComplementos row. It does nothing unless exactly one complement is
    ''' checked, so callers run it before clearing the selection.
    ''' </summary>
    Private Sub ActualizaComplementos(ByVal Pago As CLS_Pago)
        Dim IDSelect As Integer = 0

        If Not Me.TempGridCheckMarksSelectionComplemento Is Nothing AndAlso Me.TempGridCheckMarksSelectionComplemento.SelectedCount = 1 Then
            IDSelect = CType(Me.TempGridCheckMarksSelectionComplemento.GetSelectedRow(0), System.Data.DataRowView).Row("ID").ToString

            For i As Integer = 0 To Me.GridViewComplementos.DataRowCount - 1

                If Me.GridViewComplementos.GetRowCellValue(i, "ID") = IDSelect Then
                    Me.GridViewComplementos.SetRowCellValue(i, "CuentaPago", Pago.CuentaPago)
                    Me.GridViewComplementos.SetRowCellValue(i, "FormaDePagoP", Pago.FormaDePagoP)
                    Me.GridViewComplementos.SetRowCellValue(i, "MonedaP", Pago.MonedaP)
                    ' A blank TipoCambioP is shown as 1.
                    Me.GridViewComplementos.SetRowCellValue(i, "TipoCambioP", If(String.IsNullOrWhiteSpace(Pago.TipoCambioP),
                                                                                 1, Pago.TipoCambioP))
                    Me.GridViewComplementos.SetRowCellValue(i, "Monto", Pago.Monto)
                    Me.GridViewComplementos.SetRowCellValue(i, "NumOperacion", Pago.NumOperacion)
                    Me.GridViewComplementos.SetRowCellValue(i, "RfcEmisorCtaOrd", Pago.RfcEmisorCtaOrd)
                    Me.GridViewComplementos.SetRowCellValue(i, "NomBancoOrdExt", Pago.NomBancoOrdExt)
                    Me.GridViewComplementos.SetRowCellValue(i, "CtaOrdenante", Pago.CtaOrdenante)
                    Me.GridViewComplementos.SetRowCellValue(i, "RfcEmisorCtaBen", Pago.RfcEmisorCtaBen)
                    Me.GridViewComplementos.SetRowCellValue(i, "CtaBeneficiario", Pago.CtaBeneficiario)
                    Me.GridViewComplementos.SetRowCellValue(i, "TipoCadPago", Pago.TipoCadPago)
                    Me.GridViewComplementos.SetRowCellValue(i, "CertPago", Pago.CertPago)
                    Me.GridViewComplementos.SetRowCellValue(i, "CadPago", Pago.CadPago)
                    Me.GridViewComplementos.SetRowCellValue(i, "SelloPago", Pago.SelloPago)
                    Me.GridViewComplementos.SetRowCellValue(i, "RFC", Pago.RFC)
                    Me.GridViewComplementos.SetRowCellValue(i, "FechaPago", Pago.FechaPago)
                End If


            Next
        End If
    End Sub

    ''' <summary>
    ''' IDSelect is a position in the three payment lists, not a complement ID. The merge happens
    ''' only when the new payment has a different number of documents from the stored one. It copies
    ''' the new payment's fields, adds the two amounts, and takes the new document list; otherwise
    ''' nothing changes, including PagoInfoExtra.
    ''' </summary>
    Private Sub ActualizaCompDocRel(ByVal PagoSeleccioando As CLS_Pago, ByVal Pago As CLS_Pago, ByVal IDSelect As Integer)
        If Not PagoSeleccioando.Documentos.Count = Pago.Documentos.Count Then


            Me.PagoList(IDSelect).CadPago = Pago.CadPago
            Me.PagoList(IDSelect).CertPago = Pago.CertPago
            Me.PagoList(IDSelect).ComprobanteBookId = Pago.ComprobanteBookId
            Me.PagoList(IDSelect).ComprobanteId = Pago.ComprobanteId
            Me.PagoList(IDSelect).CtaBeneficiario = Pago.CtaBeneficiario
            Me.PagoList(IDSelect).CtaOrdenante = Pago.CtaOrdenante
            Me.PagoList(IDSelect).CuentaPago = Pago.CuentaPago
            Me.PagoList(IDSelect).FechaPago = Pago.FechaPago
            Me.PagoList(IDSelect).FormaDePagoP = Pago.FormaDePagoP
            Me.PagoList(IDSelect).GranTotalPago = Pago.GranTotalPago
            Me.PagoList(IDSelect).Id = Pago.Id
            Me.PagoList(IDSelect).Impuestos = Pago.Impuestos
            Me.PagoList(IDSelect).IsGenerated = Pago.IsGenerated
            Me.PagoList(IDSelect).MonedaP = Pago.MonedaP
            ' Amounts accumulate. For example, a stored Monto of 100 plus a new "50" gives 150.
            Me.PagoList(IDSelect).Monto = PagoSeleccioando.Monto + CDbl(Pago.Monto)
            Me.PagoList(IDSelect).NomBancoOrdExt = Pago.NomBancoOrdExt
            Me.PagoList(IDSelect).NumOperacion = Pago.NumOperacion
            Me.PagoList(IDSelect).OperacionId = Pago.OperacionId
            Me.PagoList(IDSelect).RFC = Pago.RFC
            Me.PagoList(IDSelect).RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
            Me.PagoList(IDSelect).RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
            Me.PagoList(IDSelect).SelloPago = Pago.SelloPago
            Me.PagoList(IDSelect).TipoCadPago = Pago.TipoCadPago
            Me.PagoList(IDSelect).TipoCambioP = Pago.TipoCambioP
            Me.PagoList(IDSelect).TotalPropina = Pago.TotalPropina
            Me.PagoList(IDSelect).Documentos.Clear()
            Me.PagoList(IDSelect).Documentos = Pago.Documentos
            ' Replaces the stored extra data with the value returned by the latest generation.
            Me.PagoInfoExtra(IDSelect) = Extra
            ' IDSelect is a list position, so PagoComplementoIds gives the complement ID back.
            Call setDoctoRel(Pago, PagoComplementoIds(IDSelect))
            Call ActualizaComplementos(Pago)
            TempGridCheckMarksSelection.ClearSelection()
            TempGridCheckMarksSelectionComplemento.ClearSelection()
        End If
    End Sub

#End Region

End Class
