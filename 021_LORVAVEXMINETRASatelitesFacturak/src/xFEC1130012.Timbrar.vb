' This partial form turns a set of payment records into a payment CFDI. It then persists the
' result. The ribbon handler first checks the receptor fields, the issuing place and the balances
' of the related documents. It then gathers or reuses the operations behind the paid documents and
' writes the form's receptor data into the first one. Next it builds the CFDI through
' RecepcionPagosBAL for whichever CFD version the global configuration holds. Finally it saves the
' operation and the payments and links them together. The other members feed or support that path.
' The branch help writes SucursalIDAux, which the stamping step reads to choose the postal code.
' Further helpers read the checked grid rows, adjust the operations' remaining amounts, test
' balances and look up project databases.
Imports LORVAVEX.MINETRA.CoreFoundation.CFD_net.GlobalEnumerators
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CFDI
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Facturak.Business.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Facturak.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.FacturaK.EntityObjects.CFDI
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.MigraFacturaK.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.GLOBAL.eBOOKExceptions

Partial Public Class xFEC1130012

    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' The bEnableEvents flag works as a reentry guard. It is cleared on entry so that a second
    ''' click, or any event raised while the dialogs and the wait form are open, is ignored. Finally
    ''' always sets it back.
    ''' </summary>
    Private Sub BarButtonItemTimbrar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemTimbrar.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' The required-field checks run in a fixed order. Each check that fails shows one
                ' message and stops there. As a result, the user sees only the first missing field
                ' per click.
                If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
                    MessageBox.Show("El campo Expedido En es obligatorio.", "Timbrar Pago", MessageBoxButtons.OK)
                    LugarExpedicionButtonEdit.Focus()
                Else
                    If String.IsNullOrEmpty(TextEditRFC.EditValue) Then
                        MessageBox.Show("Sin RFC Receptor, favor de  capturar", "Timbrar Pago", MessageBoxButtons.OK)
                    Else
                        If String.IsNullOrEmpty(TextEditRazon.EditValue) Then
                            MessageBox.Show("Sin Razón Social, favor de  capturar", "Timbrar Pago", MessageBoxButtons.OK)
                        Else
                            If String.IsNullOrEmpty(CodigoPostalTextEdit.EditValue) Then
                                MessageBox.Show("Sin Código Postal, favor de  capturar", "Timbrar Pago", MessageBoxButtons.OK)
                            Else
                                If String.IsNullOrEmpty(RegimenFiscalTextEdit.EditValue) Then
                                    MessageBox.Show("Sin Régimen Fiscal, favor de  capturar", "Timbrar Pago", MessageBoxButtons.OK)
                                Else
                                    ' The Select call below filters the related documents down to
                                    ' those of installment 2 that still owe money. With the
                                    ' arguments 2 and 0, the filter reads "NumParcialidad = 2 and
                                    ' convert(ImpSaldoInsoluto,System.Double) > 0". Any match
                                    ' therefore carries a positive balance and blocks the
                                    ' stamping. Only the first match is read.
                                    Dim SaldoPendiente As New Decimal()
                                    Dim DrsDocumentosRelacionados As DataRow() = DtDocRelacionados.Select(String.Format("NumParcialidad = {0} and convert(ImpSaldoInsoluto,System.Double) > {1}", 2, 0))
                                    If DrsDocumentosRelacionados.Length > 0 Then
                                        SaldoPendiente = DrsDocumentosRelacionados(0)("ImpSaldoInsoluto")
                                    End If
                                    If SaldoPendiente > 0 Then
                                        MessageBox.Show("El saldo insoluto del complemento 2 debe ser Cero", "Timbrar Pago", MessageBoxButtons.OK)
                                    Else
                                        Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                                        Dim OperationBAL As New BusinessLayer.CLS_OperacionBAL
                                        Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                                        Dim LastIdCliente As Integer
                                        ' Stamping needs at least one complement row and at least
                                        ' one related-document row. Each missing table has its own
                                        ' message in the Else branches at the end.
                                        If DtComplementos.Rows.Count > 0 Then
                                            If DtDocRelacionados.Rows.Count > 0 Then

                                                If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                                                    Me.SplashScreenManager1.ShowWaitForm()
                                                End If

                                                ' PagoInfoExtra(0) is expected to hold
                                                ' "residence,tax id". A value with no comma is
                                                ' replaced by ",", which splits into two empty
                                                ' strings. This way STR(1) below always exists. For
                                                ' example, "USA,123" yields ResidenciaFiscal "USA"
                                                ' and NumRegIdTrib "123".
                                                If Not PagoInfoExtra(0).ToString().Contains(",") Then
                                                    PagoInfoExtra(0) = ","
                                                End If

                                                Dim STR As String() = PagoInfoExtra(0).Split(","c)
                                                ' The operations are rebuilt only when none were
                                                ' loaded before. Each related document is looked up
                                                ' by its UUID and series. A document whose
                                                ' comprobante or series is not found adds no
                                                ' operation.
                                                If OperacionList Is Nothing OrElse OperacionList.Count <= 0 Then
                                                    If OperacionList Is Nothing Then OperacionList = New List(Of CLS_OperacionInfo)
                                                    For Each Pago As CLS_Pago In PagoList
                                                        For Each Doc As CLS_DoctoRelacionado In Pago.Documentos
                                                            Dim Operacion As New CLS_OperacionInfo
                                                            Dim Serie As New CLS_SerieInfo
                                                            Dim ComprobanteTemp As New CLS_ComprobanteInfo

                                                            ComprobanteTemp = ComprobanteBAL.GetComprobanteByUUID(Doc.IdDocumento)
                                                            Serie = SerieBAL.GetSeriesBySerie(Doc.Serie)

                                                            Operacion = If(ComprobanteTemp Is Nothing OrElse Serie Is Nothing, Nothing, OperationBAL.GetOperacion(Serie, ComprobanteTemp.OperationId))
                                                            If (Operacion IsNot Nothing) Then
                                                                OperacionList.Add(Operacion)
                                                            End If
                                                        Next
                                                    Next

                                                End If
                                                'Se actualiza la informacion del receptor, en caso de que se modifique en el  proceso de complementoos
                                                OperacionList(0).Receptor.Rfc = TextEditRFC.EditValue
                                                OperacionList(0).Receptor.RazonSocial = TextEditRazon.EditValue
                                                ' The client id is captured here so that it can be
                                                ' restored onto the new payment operation after
                                                ' CreateOperacionPago, and also passed to the policy
                                                ' generation.
                                                LastIdCliente = OperacionList(0).IDCliente
                                                OperacionList(0).Receptor.NombreComercial = TextEditNombre.EditValue


                                                OperacionList(0).Receptor.DomicilioFical.CodigoPostal = CodigoPostalTextEdit.EditValue
                                                OperacionList(0).Receptor.RegimenFiscalReceptor = RegimenFiscalTextEdit.EditValue

                                                ' Residence and tax id from PagoInfoExtra only fill
                                                ' values that are empty. Values the operation
                                                ' already has are kept.
                                                If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then OperacionList(0).ResidenciaFiscal = If(STR(0) IsNot Nothing, STR(0), String.Empty)
                                                If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then OperacionList(0).NumRegIdTrib = If(STR(1) IsNot Nothing, STR(1), String.Empty)

                                                Dim lPF_Sucursal As New CLS_SurcursalInfo
                                                ' SucursalIDAux is set by PerformHelpSucursal. When
                                                ' it names a branch other than PF_SucursalInfo, that
                                                ' branch is loaded and replaces PF_SucursalInfo, but
                                                ' only if it is found. The chosen branch's postal
                                                ' code becomes the issuing place. When
                                                ' PF_SucursalInfo is Nothing, ExpedidoEn keeps its
                                                ' value.
                                                If (PF_SucursalInfo IsNot Nothing) Then
                                                    If SucursalIDAux.Trim <> PF_SucursalInfo.Id.ToString.Trim Then
                                                        lPF_Sucursal = SucursalBAL.GetSucursal(SucursalIDAux)
                                                        If Not IsNothing(lPF_Sucursal) Then
                                                            PF_SucursalInfo = lPF_Sucursal
                                                        End If
                                                    End If
                                                    OperacionList(0).ExpedidoEn.CodigoPostal = PF_SucursalInfo.CodigoPostal
                                                End If

                                                OperacionPago = RecepcionPagosBAL.CreateOperacionPago(OperacionList(0), "", "")

                                                ' A client id of 0 or less is not copied, so
                                                ' OperacionPago keeps whatever id
                                                ' CreateOperacionPago gave it.
                                                If LastIdCliente > 0 Then
                                                    OperacionPago.IDCliente = LastIdCliente
                                                End If

                                                Me.SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                                                Dim Cfdi As CLS_ComprobanteInfo = Nothing
                                                ' Only CFDI33 and CFDI40 have a payment converter.
                                                ' Any other configured version leaves Cfdi as
                                                ' Nothing, and the line after the two checks raises
                                                ' "No fue posible timbrar el pago.".
                                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                                    Cfdi = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago(PagoList), Nothing, Nothing)
                                                End If
                                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                    Cfdi = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago40(PagoList), Nothing, Nothing)
                                                End If

                                                If Cfdi Is Nothing Then Throw New Exception("No fue posible timbrar el pago.")
                                                ' The saved operation takes its Id and BookId from
                                                ' the stamped comprobante. Because of this, saving
                                                ' must come after stamping, and the payments below
                                                ' can reference OperacionPago.Id.
                                                Dim objOperacionBAL As New BusinessLayer.CLS_OperacionBAL
                                                OperacionPago.Id = Cfdi.OperationId
                                                OperacionPago.BookId = Cfdi.OperationBookId
                                                objOperacionBAL.Save(OperacionPago)

                                                Me.SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")

                                                ' Only the first payment receives the operation id
                                                ' before SaveMulti persists the whole list.
                                                PagoList(0).OperacionId = OperacionPago.Id
                                                RecepcionPagosBAL.SaveMulti(PagoList)
                                                ' A policy is generated here only when no CxC
                                                ' accounting process is configured (id 0), using the
                                                ' stamping date of the CFDI. UpdateFolioPolizaCXC
                                                ' runs in both cases with whatever cxcFolioPoliza
                                                ' holds.
                                                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                                    Me.SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                                    OperacionPago.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPagoMulti(PagoList, False, LastIdCliente, Nothing, Cfdi.FechaTimbrado)
                                                End If
                                                objOperacionBAL.UpdateFolioPolizaCXC(OperacionPago, False)

                                                If (Cfdi IsNot Nothing) Then
                                                    ' Each saved payment is linked to the comprobante
                                                    ' id, its book id and the payment operation.
                                                    For Each Pago As CLS_Pago In PagoList
                                                        Dim intIdPago As Integer = RecepcionPagosBAL.UpdatePagoGen(Pago.Id, Cfdi.Id, Cfdi.ComprobanteBookId, OperacionPago.Id)
                                                    Next
                                                End If

                                                ' The confirmation names the policy folio and the
                                                ' comprobante as series-number.
                                                Dim Frase As String = CStr(IIf(OperacionPago Is Nothing, "", String.Format(" y el comprobante [{0}-{1}]", OperacionPago.FolioSerie, OperacionPago.FolioNumber)))
                                                MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", OperacionPago.cxcFolioPoliza, Frase), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                                If Me.SplashScreenManager1.IsSplashFormVisible Then
                                                    Me.SplashScreenManager1.CloseWaitForm()
                                                End If
                                                Me.Cursor = Cursors.Default

                                                ' Events are re-enabled before the form closes.
                                                ' Finally repeats this, along with closing the wait
                                                ' form and resetting the cursor.
                                                MyBase.bEnableEvents = True
                                                MyBase.Close()
                                            Else
                                                MessageBox.Show("Cada complemento debe tener almenos una factura relacionada", "Complemento", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            End If
                                        Else
                                            MessageBox.Show("El pago debe tener almenos un complemento", "Pago", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            Catch ex As Exception
                ' Every failure in the stamping path, including the explicit "No fue posible
                ' timbrar el pago." exception, ends here as a message box showing only the
                ' exception's message. Whatever was saved before the failure stays saved.
                MessageBox.Show(ex.Message)

            Finally
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                Me.Cursor = Cursors.Default
                MyBase.bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' A double-click on the issuing-place editor opens the branch help. Errors are shown with the
    ''' handler name and the full exception text.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_DoubleClick(sender As Object, e As System.EventArgs) _
Handles LugarExpedicionButtonEdit.DoubleClick

        Try
            Call PerformHelpSucursal(sender)
        Catch exp As Exception
            MessageBox.Show(String.Format("ExpedidoEnTextEdit_DoubleClick: {0}", exp), _
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The editor's button opens the same branch help as a double-click, and errors are reported
    ''' the same way.
    ''' </summary>
    Private Sub ExpedidoEnButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) _
Handles LugarExpedicionButtonEdit.ButtonClick


        Try
            Call PerformHelpSucursal(sender)
        Catch exp As Exception
            MessageBox.Show(String.Format("ExpedidoEnButtonEdit_ButtonClick: {0}", exp), _
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' While the issuing-place editor has focus, the status area shows the F4 hint. Leave clears
    ''' it.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_Enter(sender As Object, e As System.EventArgs) _
Handles LugarExpedicionButtonEdit.Enter

        SetProgramMessage("<F4> Para ayuda de Sucursales.")
    End Sub

    Private Sub ExpedidoEnEdit_Leave(sender As Object, e As System.EventArgs) _
Handles LugarExpedicionButtonEdit.Leave

        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' GetOperations builds one operation per checked grid row. For each row it takes num_doc,
    ''' BookId and FolioSeries, loads the comprobante by id and book, and then loads its operation
    ''' through the series.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        Dim OperationBAL As New BusinessLayer.CLS_OperacionBAL
        Dim Operations As New List(Of CLS_OperacionInfo)

        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
            ' A negative Saldo on any checked row aborts the whole call. The partial list is
            ' cleared and an exception is thrown, so the caller gets no operations at all.
            If CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Saldo")) < 0 Then
                Operations.Clear()
                Throw New Exception("Se selecciono al menos una factura con saldo Negativo")
            End If


            Dim Numero As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"))
            Dim BookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId"))
            Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString
            Dim SerieInfo As New CLS_SerieInfo
            Dim ComprobanteInfo As New CLS_ComprobanteInfo

            SerieInfo = SerieBAL.GetSeriesBySerie(Serie)

            ' GetComprobante is given only the id and book id, and its result replaces the
            ' placeholder object.
            ComprobanteInfo.Id = Numero
            ComprobanteInfo.ComprobanteBookId = BookId

            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

            Operations.Add(OperationBAL.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId))
        Next

        Return Operations
    End Function

    ''' <summary>
    ''' "Sinf" returns only the database name, while "Zalrevik" returns a full SQL connection
    ''' string. A configured project id of 0 falls back to CONFIG.ProjectCode. The last matching
    ''' project wins. An unknown name or any exception returns Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(ByVal Proyecto As String) As String
        ' The connection string stays Nothing unless a project matches, which includes the case of
        ' a missing or empty project list.
        Dim strConectionString As String = Nothing
        Try
            Dim objProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            Dim DeserilicedProject = objProject.DeserializeProjects()

            If DeserilicedProject IsNot Nothing AndAlso DeserilicedProject.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        For Each i As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In DeserilicedProject
                            ' For both names, a configured id of 0 means the match is compared
                            ' against CONFIG.ProjectCode instead of the configured id. The loop
                            ' does not stop at a match.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If i.Id = CONFIG.ProjectCode Then
                                    strConectionString = i.EbookDatabase
                                End If
                            Else
                                If i.Id = gGeneralConfig.IdSINFProject Then
                                    strConectionString = i.EbookDatabase
                                End If
                            End If
                        Next
                    Case "Zalrevik"
                        For Each i As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In DeserilicedProject
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If i.Id = CONFIG.ProjectCode Then
                                    ' Zalrevik combines the project's server, user, password and
                                    ' database into one connection string through SqlHelper.
                                    strConectionString = SqlHelper.BuildSQLConnectionString(i.EbookServer, _
                                                                                            i.EbookUser, _
                                                                                            i.EbookPassword, _
                                                                                            i.EbookDatabase)
                                End If
                            Else
                                If i.Id = gGeneralConfig.IdZalrevikProject Then
                                    strConectionString = SqlHelper.BuildSQLConnectionString(i.EbookServer, _
                                                                                            i.EbookUser, _
                                                                                            i.EbookPassword, _
                                                                                            i.EbookDatabase)
                                End If
                            End If

                        Next
                End Select
            End If

        Catch exp As Exception

        End Try
        Return strConectionString
    End Function


    ''' <summary>
    ''' ComprobarSaldo returns True for a null or empty payment list. It returns False as soon as
    ''' any checked UUID matches a related document whose ImpSaldoInsoluto is 0 or less. Any other
    ''' comparison sets the result to True. If the grid has nothing checked, nothing is compared and
    ''' a non-empty list yields False. Example: checked UUID "A" with documents A (balance 50) and B
    ''' gives True. Checked UUID "A" with document A (balance 0) gives False.
    ''' </summary>
    Private Function ComprobarSaldo(ByVal ListaPago As List(Of CLS_Pago)) As Boolean
        Dim hayFacturas As Boolean = False
        Dim UUID As String = String.Empty
        If ListaPago IsNot Nothing AndAlso ListaPago.Count > 0 Then
            For Each Pago As CLS_Pago In ListaPago
                If TempGridCheckMarksSelection IsNot Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount >= 1 Then
                        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            ' The UUID is read from the underlying DataRow of the checked row and
                            ' compared as a string with IdDocumento.
                            UUID = DirectCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Row("UUID").ToString()

                            For Each Doc As CLS_DoctoRelacionado In Pago.Documentos
                                If UUID = Doc.IdDocumento Then
                                    If CDbl(Doc.ImpSaldoInsoluto) > 0 Then
                                        hayFacturas = True
                                    Else
                                        Return False
                                    End If
                                Else
                                    hayFacturas = True
                                End If
                            Next
                        Next
                    End If
                End If
            Next
        Else
            hayFacturas = True
        End If
        Return hayFacturas
    End Function

    ''' <summary>
    ''' When Auto is False, ID is reset to the current number of complement rows. Only payments from
    ''' index ID - 1 onward are applied. Each related document paid against an operation's UUID
    ''' lowers that operation's TotalImporte.
    ''' </summary>
    Public Function ActualizaOperacionList(ByVal OperList As List(Of CLS_OperacionInfo), ByVal PagList As List(Of CLS_Pago)) As List(Of CLS_OperacionInfo)
        Dim lista_remover As New List(Of CLS_OperacionInfo)
        If Auto = False Then ID = GridViewComplementos.RowCount
        For x = 0 To OperList.Count - 1
            For y = ID - 1 To PagList.Count - 1
                For Each doc As CLS_DoctoRelacionado In PagList(y).Documentos
                    If OperList(x).UUID = doc.IdDocumento Then
                        ' USD operations convert the paid amount with the operation's Paridad. For
                        ' example, a TotalImporte of 100, an ImpPagado of 5 and a Paridad of 20
                        ' leave 100 - 100 = 0, and the operation is queued for removal.
                        OperList(x).TotalImporte = OperList(x).TotalImporte - If(OperList(x).Moneda = "USD", CDbl(doc.ImpPagado) * CDbl(OperList(x).Paridad), CDbl(doc.ImpPagado))
                        ' The amount is rounded to two decimals before the test. A remainder of
                        ' 0.004 therefore counts as 0 and is removed.
                        If CDbl(Format(OperList(x).TotalImporte, "0.00")) <= 0 Then lista_remover.Add(OperList(x))
                    End If
                Next
            Next
        Next

        ' Removal is deferred until after the index loops, so the list is not shortened while x
        ' still walks it. Removed operations move to DeletedOperacionList, and the same OperList
        ' instance is returned.
        For y = 0 To lista_remover.Count - 1
            DeletedOperacionList.Add(lista_remover(y))
            OperList.Remove(lista_remover(y))
        Next
        Return OperList
    End Function

    ''' <summary>
    ''' CompruebaFacturasSaldo returns True at the first operation with a TotalImporte greater than
    ''' 0. It returns False when none has one, including for an empty list.
    ''' </summary>
    Private Function CompruebaFacturasSaldo(ByVal Facturas As List(Of CLS_OperacionInfo)) As Boolean
        Dim tieneSaldo As Boolean
        For Each opers As CLS_OperacionInfo In Facturas
            If opers.TotalImporte > 0 Then
                Return True
            Else
                tieneSaldo = False
            End If
        Next
        Return tieneSaldo
    End Function

    Private Sub PerformHelpSucursal(ByVal sender As Object)
        Dim ctrl As Control = TryCast(sender, Control)
        If ctrl IsNot Nothing Then
            ' The control's Tag is saved because CargarAyuda is given the sender. Afterwards, the
            ' Tag is read as the chosen branch id unless it equals "SUCURSAL" or is empty.
            Dim TagAnterior As String = CStr(ctrl.Tag)
            CargarAyuda(sender, "eFact_Sucursales", CargarCamposAyudaSucursal())
            If sender.Tag.ToString <> "SUCURSAL" Then
                If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                    ' CInt requires a numeric Tag. A conversion failure propagates to the calling
                    ' event handler, which shows it. A found branch sets SucursalIDAux, which the
                    ' stamping step later compares with PF_SucursalInfo.
                    SucursalInfo = SucursalBAL.GetSucursal(CInt(sender.Tag.ToString))
                    If SucursalInfo IsNot Nothing Then
                        SucursalIDAux = CStr(SucursalInfo.Id)
                    End If
                End If
                ' The original Tag is put back only in this branch. A Tag still equal to
                ' "SUCURSAL" is left as it is.
                sender.Tag = TagAnterior
            End If
        End If
    End Sub

    ''' <summary>
    ''' CargarCamposAyudaSucursal defines the four help columns: branch name, municipality, postal
    ''' code and state. Each uses BaseField 1, and each field is a separate new object.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim Campos As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim Campo As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            Campo.FieldName = "Nombre"
            Campo.Description = "Sucursal"
            Campo.BaseField = 1
            Campos.Add(Campo)

            Campo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Campo.FieldName = "Municipio"
            Campo.Description = "Municipio"
            Campo.BaseField = 1
            Campos.Add(Campo)

            Campo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Campo.FieldName = "CodigoPostal"
            Campo.Description = "Codigo Postal"
            Campo.BaseField = 1
            Campos.Add(Campo)

            Campo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Campo.FieldName = "Estado"
            Campo.Description = "Estado"
            Campo.BaseField = 1
            Campos.Add(Campo)

            Return Campos
        Catch exp As Exception
            ' Any failure is rethrown as a new exception that carries only the original message,
            ' prefixed with the method name.
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", exp.Message))
        End Try
    End Function
End Class
