' Loads a customer payment (Pago) into a DevExpress form, lets the user edit its header fields and
' the grid of related invoices, and writes the values back to Pago when saved. Load checks that
' the CxC connection string, the CxC general configuration and the client's ledger account all
' exist before it fills lookups and applies locks. Edits to the grid cells are checked in
' ValidatingEditor, which also recomputes the outstanding balances. Any cell or exchange-rate
' change calls ActualizaMonto. The shared bEnableEvents flag keeps the save, currency and
' bank-account handlers from re-entering one another, and Load sets it True in its Finally block.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Partial Public Class xFEC1120110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Shows the form and pumps messages first so the window paints before the slow configuration
    ''' and database calls. Any failure stops the rest of the setup, shows the message as
    ''' information and leaves the form open. Even after such a failure, the Finally block still
    ''' enables events.
    ''' </summary>
    Private Sub xFEC1120010_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Show()
            Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor

            'Obtiene la configuración de la aplicación , si no existe el archivo en el folder inicial, se lo crea
            gGeneralConfig = GeneraConfigBAL.LoadGeneralConfiguracion()

            SetProgramMessage("Obteniendo los metodos de pago...")
            dtMetodosDePago = (New BusinessLayer.CLS_CFDIMetodoPagoBAL()).GetSimpleHelpTable()

            RecepcionDePagos = New CLS_RecepcionPagos() With {
            .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
        }
            ' Revisamos la cadena de conexión
            If String.IsNullOrEmpty(gSinfConnectionString) Then
                ' The connection string is fetched only when it is not already cached. The check
                ' that follows turns a missing value into an error that aborts loading.
                gSinfConnectionString = GetSinfConnectionString()
            End If
            If String.IsNullOrEmpty(gSinfConnectionString) Then
                Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxC.")
            End If
            SetProgramMessage("Cargando la configuración general de CxC...")
            'Obtenemos la configuración general de CxC
            Dim oGeneralConfigBAL As New CoreFoundation.eBOOK.BusinessLayer.Sinf.CLS_GeneralConfigBAL() With {
                .ConnectionString = gSinfConnectionString
            }
            ' A configuration object with Id zero or negative is treated the same as a missing
            ' one.
            gSinfGeneralConfig = oGeneralConfigBAL.GetEntityObject()

            If gSinfGeneralConfig Is Nothing OrElse gSinfGeneralConfig.Id <= 0 Then
                Throw New Exception("Error grave debido a que no se pudo obtener la configuración general de CxC.")
            End If

            'Se llena los datos capturados para la factura
            FechaPagoTextEdit.Text = Pago.FechaPago
            FormaPagoButtonEdit.Text = Pago.FormaDePagoP
            MonedaButtonEdit.Text = Pago.MonedaP
            TipoCambioTextEdit.Text = Pago.TipoCambioP
            ' Recalculates the amount once the currency and exchange rate are in the editors. The
            ' same call runs again from CellValueChanged and TipoCambioTextEdit.TextChanged.
            ActualizaMonto()
            NumOperacionTextEdit.Text = Pago.NumOperacion
            RfcEmisorCtaOrdTextEdit.Text = Pago.RfcEmisorCtaOrd
            NomBancoOrdExtTextEdit.Text = Pago.NomBancoOrdExt
            CtaOrdenanteTextEdit.Text = Pago.CtaOrdenante
            RfcEmisorCtaBenTextEdit.Text = Pago.RfcEmisorCtaBen
            TipoCadPagoTextEdit.Text = Pago.TipoCadPago
            CertPagoTextEdit.Text = Pago.CertPago
            CadPagoTextEdit.Text = Pago.CadPago
            SelloPagoTextEdit.Text = Pago.SelloPago
            RFCTextEdit.Text = Pago.RFC

            'Validar que el RFC tenga cuenta contable configurada
            Dim oClient As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            ' The client is looked up by the payment's RFC. When no client is found,
            ' CuentaContableCliente keeps whatever value it already had.
            Dim oClientInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = oClient.GetClient(Pago.RFC)

            'Obtener la cuenta contable para el cliente
            If oClientInfo IsNot Nothing Then
                CuentaContableCliente = oClientInfo.CveCtaContable

                'obtiene la cuenta de pago del cte (siempre a 10 digitos)
                Dim strCuentaPago As String = SoloNumeros(oClientInfo.NumCtaPago)
                ' Left-pads the digits with zeros to ten characters. For example, "12345" (length
                ' 5) gets five zeros and becomes "0000012345". Strings of ten or more digits are
                ' left as they are, not cut down.
                If strCuentaPago.Length < 10 Then strCuentaPago = String.Format("{0}{1}", New String("0"c, 10 - strCuentaPago.Length), strCuentaPago)
                ' Replaces the CtaOrdenante value copied from Pago a few lines above.
                CtaOrdenanteTextEdit.EditValue = strCuentaPago

            End If

            ' Throwing here skips the lookup binding, the field locks and the tip setup below, so
            ' the form stays open but only partly prepared.
            If String.IsNullOrEmpty(CuentaContableCliente) Then
                Throw New Exception(String.Format("No podrá realizar el pago de esta factura ya que el cliente [{0}] no tiene configurada una cuenta contable.", Pago.RFC))
            End If

            'Se llenan los lookup edit
            Me.MetodoDePagoDRRepositoryItemLookUpEdit.DataSource = dtMetodosDePago
            Me.MetodoDePagoDRRepositoryItemLookUpEdit.ValueMember = Me.dtMetodosDePago.Columns(1).ColumnName
            Me.MetodoDePagoDRRepositoryItemLookUpEdit.DisplayMember = Me.dtMetodosDePago.Columns(2).ColumnName

            Me.MonedaRepositoryItemLookUpEdit.DataSource = Monedas
            Me.MonedaRepositoryItemLookUpEdit.ValueMember = "Clave"
            Me.MonedaRepositoryItemLookUpEdit.DisplayMember = "Clave"

            Dim dt As DataTable = Me.RecepcionDePagos.GetCuentasBanco()
            ' A bank account is preselected only when exactly one exists. With none or several,
            ' the field stays empty and the user picks one through the account help button.
            If dt IsNot Nothing AndAlso dt.Rows.Count = 1 Then
                Me.CuentaPagoButtonEdit.EditValue = dt.Rows(0).Item("CveCtaContable").ToString().Trim
            End If


            ' The RFC is compared case-insensitively with this literal. The residence and
            ' registration editors are unlocked only when the residence field is still empty.
            If String.Compare("XEXX010101000", Me.RFCTextEdit.Text, True) = 0 AndAlso String.IsNullOrEmpty(Me.ResidenciaFiscalButtonEdit.EditValue) Then
                Me.ResidenciaFiscalButtonEdit.Properties.ReadOnly = False
                Me.NumRegIdTextEdit.Properties.ReadOnly = False
            End If

            ' A nonzero Id means the payment already exists, so its header values are locked. The
            ' bank account editor and the document grid are not in this list and stay editable.
            If Me.Pago.Id <> 0 Then
                Me.FechaPagoTextEdit.Enabled = False
                Me.FormaPagoButtonEdit.Enabled = False
                Me.MonedaButtonEdit.Enabled = False
                Me.TipoCambioTextEdit.Enabled = False
                Me.MontoSpinEdit.Enabled = False
                Me.NumOperacionTextEdit.Enabled = False
                Me.RfcEmisorCtaOrdTextEdit.Enabled = False
                Me.NomBancoOrdExtTextEdit.Enabled = False
                Me.CtaOrdenanteTextEdit.Enabled = False
                Me.RfcEmisorCtaBenTextEdit.Enabled = False
                Me.CtaBeneficiarioTextEdit.Enabled = False
                Me.TipoCadPagoTextEdit.Enabled = False
                Me.CertPagoTextEdit.Enabled = False
                Me.CadPagoTextEdit.Enabled = False
                Me.SelloPagoTextEdit.Enabled = False

            End If

            FormNameBarStaticItem.Caption = Me.Name

            'Validar la moneda
            ValidarMoneda(MonedaButtonEdit.EditValue)

            ' When a client payment type is defined, the tip columns and the tip and grand-total
            ' layout items are shown at fixed grid positions. Otherwise they stay as designed.
            If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoDefinido Then
                'Se abre los campos de entrada de propinas
                Me.DocumentosGridView.Columns("PropinaAnt").VisibleIndex = 7
                Me.DocumentosGridView.Columns("PropinaPagada").VisibleIndex = 8
                Me.DocumentosGridView.Columns("PropinaInsoluto").VisibleIndex = 9
                Me.DocumentosGridView.Columns("GranTotal").VisibleIndex = 13
                Me.LayoutControlItemTotalpropinas.ContentVisible = True
                Me.LayoutControlItemGrantotal.ContentVisible = True
            End If

        Catch exception As Exception
            MessageBox.Show(exception.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try


    End Sub

    ''' <summary>
    ''' The bEnableEvents flag is cleared while saving to block re-entry. Because the early Return
    ''' sits inside Try, the Finally block still restores the flag and the cursor.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' Moving focus to the ribbon ends any cell edit in progress, so its value goes
                ' through ValidatingEditor before the rows are read.
                Me.RibbonControl.Focus()

                'Valida el formulario antes de obtener/guardar datos
                If Not FormIsValid() Then Return

                Dim iDec As Integer = Decimales(MonedaButtonEdit.Text)
                Pago.CuentaPago = Me.CuentaPagoButtonEdit.EditValue
                Pago.FechaPago = FechaPagoTextEdit.Text
                Pago.FormaDePagoP = FormaPagoButtonEdit.Text
                Pago.MonedaP = MonedaButtonEdit.Text
                Pago.TipoCambioP = TipoCambioTextEdit.Text
                ' TipoCambioP first receives the raw text. A non-empty value is then replaced by
                ' the number formatted to six decimals, so "17.5" becomes "17.500000".
                If TipoCambioTextEdit.Text <> "" Then Pago.TipoCambioP = FormatNumber(Convert.ToDouble(TipoCambioTextEdit.Text), 6) 'Se deben enviar siempre 6 Decimales
                Pago.Monto = MontoSpinEdit.EditValue
                Pago.NumOperacion = NumOperacionTextEdit.Text
                Pago.RfcEmisorCtaOrd = RfcEmisorCtaOrdTextEdit.Text
                Pago.NomBancoOrdExt = NomBancoOrdExtTextEdit.Text
                Pago.CtaOrdenante = CtaOrdenanteTextEdit.Text
                Pago.RfcEmisorCtaBen = RfcEmisorCtaBenTextEdit.Text
                Pago.CtaBeneficiario = CtaBeneficiarioTextEdit.Text
                Pago.TipoCadPago = TipoCadPagoTextEdit.Text
                Pago.CertPago = CertPagoTextEdit.Text
                Pago.CadPago = CadPagoTextEdit.Text
                Pago.SelloPago = SelloPagoTextEdit.Text
                Pago.RFC = RFCTextEdit.Text
                If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoDefinido Then
                    Pago.GranTotalPago = GranTotalSpinEdit.EditValue
                    Pago.TotalPropina = TotalPropinaSpinEdit.EditValue
                End If

                'Documentos relacionados
                Dim oDoctoLst As New List(Of CLS_DoctoRelacionado)

                ' Builds one CLS_DoctoRelacionado for each grid data row, addressed by row handle
                ' from 0 to DataRowCount - 1.
                For i As Integer = 0 To Me.DocumentosGridView.DataRowCount - 1

                    Dim oDocto As New CLS_DoctoRelacionado
                    Dim oDRow As DataRow = Me.DocumentosGridView.GetDataRow(i)

                    oDocto.Id = oDRow("Id")
                    oDocto.IdDocumento = oDRow("IdDocumento")
                    oDocto.Serie = oDRow("Serie")
                    oDocto.Folio = oDRow("Folio")
                    oDocto.MonedaDR = oDRow("MonedaDR")
                    ' A non-empty exchange rate is formatted to six decimals. For MXN, the next
                    ' check puts back the raw cell value, so a "1" stays "1".
                    If oDRow("TipoCambioDR") <> "" Then oDocto.TipoCambioDR = FormatNumber(Convert.ToDouble(oDRow("TipoCambioDR")), 6)
                    If String.Compare(oDRow("MonedaDR"), "MXN", True) = 0 Then
                        oDocto.TipoCambioDR = oDRow("TipoCambioDR")
                    End If
                    oDocto.MetodoDePagoDR = oDRow("MetodoDePagoDR")
                    oDocto.NumParcialidad = oDRow("NumParcialidad")
                    oDocto.ImpSaldoAnt = oDRow("ImpSaldoAnt")
                    oDocto.ImpPagado = oDRow("ImpPagado")
                    oDocto.ImpSaldoInsoluto = oDRow("ImpSaldoInsoluto")
                    oDocto.TipoCambioFactura = oDRow("TipoCambioFactura")
                    oDocto.ObjetoImpDR = oDRow("ObjetoImpDR")
                    ' Tip values are copied only in tip mode. Otherwise the tips are set to "0"
                    ' and GranTotal equals ImpPagado, so the totals still add up without tips.
                    If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoDefinido Then
                        oDocto.PropinaAnt = oDRow("PropinaAnt")
                        oDocto.PropinaPagada = oDRow("PropinaPagada")
                        oDocto.PropinaInsoluto = oDRow("PropinaInsoluto")
                        oDocto.GranTotal = oDRow("GranTotal")
                    Else
                        oDocto.PropinaAnt = "0"
                        oDocto.PropinaPagada = "0"
                        oDocto.PropinaInsoluto = "0"
                        oDocto.GranTotal = oDRow("ImpPagado") 'Iguala el gran total al imp pagado
                    End If

                    oDoctoLst.Add(oDocto)
                Next

                ' Documentos is replaced with the newly built list, not merged with the old one.
                ' The caller receives DialogResult.OK and then reads Pago.
                Pago.Documentos = oDoctoLst
                Me.DialogResult = DialogResult.OK
                Me.Close()

            Catch ex As Exception

                MessageBox.Show(ex.Message)

            Finally
                Me.Cursor = Cursors.Default
                SetProgramMessage("")
                bEnableEvents = True
            End Try

        End If

    End Sub

    Private Sub DocumentosGridView_ShowingEditor(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles DocumentosGridView.ShowingEditor
    End Sub

    ''' <summary>
    ''' Checks edits to ImpPagado and, in tip mode, PropinaPagada, then writes the row's new
    ''' outstanding balance and grand total. dTotalPagos collects payment plus tip for the GranTotal
    ''' step at the end. ErrorMessage is cleared at the start of each checked edit and holds the
    ''' text of the latest rejection.
    ''' </summary>
    Private Sub DocumentosGridView_ValidatingEditor(sender As System.Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles DocumentosGridView.ValidatingEditor

        Dim dTotalPagos As Double = 0
        If DocumentosGridView.FocusedColumn.FieldName = "ImpPagado" Then

            ErrorMessage = Nothing

            ' OrElse short-circuits, so the numeric comparison runs only when the value is present
            ' and not empty.
            If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then
                e.Valid = False
                e.ErrorText = "El importe pagado debe ser mayor a 0"
                ErrorMessage = e.ErrorText
                Return
            End If

            Dim iDec As Integer = 2
            iDec = Decimales(DocumentosGridView.GetRowCellValue(DocumentosGridView.FocusedRowHandle, DocumentosGridView.Columns("MonedaDR")))
            ' The entered amount and the previous balance are both rounded to the decimals for the
            ' row's currency before subtracting. If Decimales returns 2, a balance of 1000 and an
            ' entry of 400.456 give 400.46 paid and 599.54 outstanding.
            e.Value = Math.Round(Convert.ToDouble(e.Value), iDec)
            DocumentosGridView.SetFocusedRowCellValue(ImpSaldoAntGridColumn, Math.Round(Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn)), iDec))

            Dim dSaldoInsoluto As Double = Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn)) - e.Value

            If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoDefinido Then
                ' In tip mode, the row's current tip is added to the payment. For example, 400
                ' paid with a 40 tip gives a total of 440.
                dTotalPagos = Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(PropinaPagada)) + e.Value
            End If

            ' An overpayment is rejected first. For PUE rows, the remaining balance must then be
            ' within 0.6 of zero. With a balance of 1000, a payment of 999.50 (0.50 left) passes,
            ' while 999 (1.00 left) is rejected.
            If e.Value > DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn) Then
                e.Valid = False
                e.ErrorText = "El importe pagado no puede ser mayor al saldo anterior"
                ErrorMessage = e.ErrorText
                Return
            ElseIf String.Compare(Convert.ToString(DocumentosGridView.GetFocusedRowCellValue(MetodoDePagoDRGridColumn)), "PUE", True) = 0 AndAlso Math.Abs(dSaldoInsoluto) > 0.6 Then
                e.Valid = False
                e.ErrorText = "El importe pagado no puede ser mayor al Saldo anterior"
                ErrorMessage = e.ErrorText
                Return
            End If

            ' The outstanding balance is written only after both checks pass, so a rejected entry
            ' leaves the previous value in place.
            DocumentosGridView.SetFocusedRowCellValue(ImpSaldoInsolutoGridColumn, Math.Round(dSaldoInsoluto, iDec))
        End If


        If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoDefinido Then
            ' Follows the ImpPagado branch step for step, using PropinaAnt and PropinaInsoluto.
            ' This time the total is the row's paid amount plus the new tip.
            If DocumentosGridView.FocusedColumn.FieldName = "PropinaPagada" Then
                ErrorMessage = Nothing

                If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then
                    e.Valid = False
                    e.ErrorText = "La Propina pagado debe ser mayor a 0"
                    ErrorMessage = e.ErrorText
                    Return
                End If

                Dim iDec As Integer = 2
                iDec = Decimales(DocumentosGridView.GetRowCellValue(DocumentosGridView.FocusedRowHandle, DocumentosGridView.Columns("MonedaDR")))
                e.Value = Math.Round(Convert.ToDouble(e.Value), iDec)
                DocumentosGridView.SetFocusedRowCellValue(PropinaAnt, Math.Round(Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(PropinaAnt)), iDec))

                Dim dSaldoInsoluto As Double = Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(PropinaAnt)) - e.Value

                dTotalPagos = Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpPagadoGridColumn)) + e.Value

                If e.Value > DocumentosGridView.GetFocusedRowCellValue(PropinaAnt) Then
                    e.Valid = False
                    e.ErrorText = "El importe pagado no puede ser mayor al saldo anterior"
                    ErrorMessage = e.ErrorText
                    Return
                ElseIf String.Compare(Convert.ToString(DocumentosGridView.GetFocusedRowCellValue(MetodoDePagoDRGridColumn)), "PUE", True) = 0 AndAlso Math.Abs(dSaldoInsoluto) > 0.6 Then
                    e.Valid = False
                    e.ErrorText = "La Propina pagada no puede ser mayor al Saldo anterior"
                    ErrorMessage = e.ErrorText
                    Return
                End If
                DocumentosGridView.SetFocusedRowCellValue(PropinaInsoluto, Math.Round(dSaldoInsoluto, iDec))
            End If
        End If

        ' Runs for the paid amount and tip cells while tips are enabled and writes dTotalPagos,
        ' rounded, into the row's GranTotal.
        If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoDefinido AndAlso (DocumentosGridView.FocusedColumn.FieldName = "ImpPagado" OrElse DocumentosGridView.FocusedColumn.FieldName = "PropinaPagada") Then
            ' Execution reaches this point only when neither branch returned early, so a rejected
            ' value never changes GranTotal.
            Dim iDec As Integer = Decimales(DocumentosGridView.GetRowCellValue(DocumentosGridView.FocusedRowHandle, DocumentosGridView.Columns("MonedaDR")))
            DocumentosGridView.SetFocusedRowCellValue(GranTotal, Math.Round(dTotalPagos, iDec))
        End If


    End Sub

    ''' <summary>
    ''' Every committed grid cell change, including the balances written by ValidatingEditor,
    ''' recalculates the payment amount.
    ''' </summary>
    Private Sub DocumentosGridView_CellValueChanged(sender As System.Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles DocumentosGridView.CellValueChanged
        ActualizaMonto()
    End Sub

    Private Sub TipoCambioTextEdit_TextChanged(sender As System.Object, e As System.EventArgs) Handles TipoCambioTextEdit.TextChanged
        ActualizaMonto()
    End Sub

    Private Sub MonedaTextEdit_EditValueChanged(sender As System.Object, e As System.EventArgs)
        ActualizaMonto()
    End Sub

    ''' <summary>
    ''' Runs while the currency is changing and does not cancel the change. Only non-empty, non-MXN
    ''' codes go through ValidarMoneda. An exception becomes the editor's error text and is also
    ''' shown in a message box.
    ''' </summary>
    Private Sub MonedaButtonEdit_EditValueChanging(sender As System.Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles MonedaButtonEdit.EditValueChanging

        If bEnableEvents Then

            bEnableEvents = False

            Try

                If Not String.IsNullOrEmpty(e.NewValue) AndAlso String.Compare(e.NewValue, "MXN", True) <> 0 Then
                    ' The error text is cleared only when validation succeeds. Choosing MXN or
                    ' clearing the field leaves any earlier error text in place.
                    If ValidarMoneda(e.NewValue) Then
                        Me.MonedaButtonEdit.ErrorText = ""
                    End If
                End If

            Catch ex As Exception
                Me.MonedaButtonEdit.ErrorText = ex.Message
                MessageBox.Show(ex.Message)

            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try

        End If
    End Sub

    Private Sub FormaPagoTextEdit_DoubleClick(sender As System.Object, e As System.EventArgs) Handles FormaPagoButtonEdit.DoubleClick
        PerformHelpForma()
    End Sub

    Private Sub FormaPagoTextEdit_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles FormaPagoButtonEdit.KeyDown
        ' KeyData includes modifier keys, so only a plain F4 opens the help. Shift+F4, for
        ' example, does not match.
        If e.KeyData = Keys.F4 Then
            PerformHelpForma()
        End If
    End Sub

    Private Sub FormaPagoButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles FormaPagoButtonEdit.ButtonClick
        PerformHelpForma()
    End Sub

    Private Sub MonedaTextEdit_DoubleClick(sender As System.Object, e As System.EventArgs) Handles MonedaButtonEdit.DoubleClick
        PerformHelpMoneda()
    End Sub

    Private Sub MonedaButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles MonedaButtonEdit.ButtonClick
        PerformHelpMoneda()
    End Sub

    Private Sub MonedaTextEdit_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MonedaButtonEdit.KeyDown
        ' Compares the key the same way as the payment-method field, so only an unmodified F4
        ' opens the currency help.
        If e.KeyData = Keys.F4 Then
            PerformHelpMoneda()
        End If
    End Sub

    Private Sub FormaPagoTextEdit_Enter(sender As System.Object, e As System.EventArgs) Handles FormaPagoButtonEdit.Enter
        ' The F4 hint is shown while the field has focus and is cleared in the matching Leave
        ' handler.
        SetProgramMessage("<F4> Para ayuda de formas de pago.")
    End Sub

    Private Sub FormaPagoTextEdit_Leave(sender As System.Object, e As System.EventArgs) Handles FormaPagoButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    Private Sub MonedaTextEdit_Enter(sender As System.Object, e As System.EventArgs) Handles MonedaButtonEdit.Enter
        ' The currency hint follows the same enter and leave pattern as the payment-method field.
        SetProgramMessage("<F4> Para ayuda de Monedas.")
    End Sub

    Private Sub MonedaTextEdit_Leave(sender As System.Object, e As System.EventArgs) Handles MonedaButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    Private Sub CuentaPagoButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CuentaPagoButtonEdit.ButtonClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' The clicked editor is passed as sender to the bank-account help. Re-entry is
                ' blocked by the same flag the save and currency handlers use.
                Me.RecepcionDePagos.AyudaCuentasPago(sender)

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

End Class
