' Edits one payment (the Pago object) and its related documents in a DevExpress ribbon form. On
' load the form reads the general and CxC configuration, the payment-method catalog and the bank
' accounts, then copies Pago into the editors and adjusts which fields and grid columns may be
' edited. Grid edits of ImpPagado are validated against the previous balance, and each cell or
' exchange-rate change calls ActualizaMonto. Save copies the editors and every grid row back into
' Pago and closes with DialogResult.OK. The shared bEnableEvents flag keeps guarded handlers from
' running inside one another; load sets it to True only when it finishes.
Imports DevExpress.Utils.Menu
#Region " WinForms "
#Region " Imports "

Imports MINETRA.BO.FacturakModule
Imports LORVAVEX.MINETRA.CORE.FOUNDATION.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Logic.Common
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraPivotGrid
Imports System.Collections.Generic
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Linq
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports DevExpress.XtraReports.UI
#End Region

Partial Public Class xFEC1120010gsm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


#Region "Event handlers"

    ''' <summary>
    ''' Show and DoEvents paint the form before the slow loading starts. The steps run in order, so
    ''' the first exception skips all the rest. The Finally always restores the cursor, closes the
    ''' wait form and sets bEnableEvents to True, so guarded handlers work after load even when it
    ''' failed.
    ''' </summary>
    Private Sub xFEC1120010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Show()
            Application.DoEvents()
            Cursor = Cursors.WaitCursor


            ' The wait form is opened only if it is not already visible, but its description is
            ' updated in either case.
            If SplashScreenManager3 IsNot Nothing Then
                If SplashScreenManager3.IsSplashFormVisible = False Then
                    SplashScreenManager3.ShowWaitForm()
                End If
                SplashScreenManager3.SetWaitFormDescription("Cargando datos del Complemento...")
            End If

            gGeneralConfig = GeneraConfigBAL.LoadGeneralConfiguracion()

            SetProgramMessage("Obteniendo los metodos de pago...")

            ' Columns 1 and 2 of this help table become the value and display members of the
            ' payment-method lookup below.
            dtMetodosDePago = (New BusinessLayer.CLS_CFDIMetodoPagoBAL).GetSimpleHelpTable

            ' The status bar item is handed over so RecepcionDePagos can post progress messages.
            ' The same instance later provides the bank accounts and the account help.
            RecepcionDePagos = New CLS_RecepcionPagos()
            RecepcionDePagos.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem

            ' The connection string is fetched only when empty. If it is still empty afterwards,
            ' the load aborts with an exception.
            If String.IsNullOrEmpty(gSinfConnectionString) Then
                gSinfConnectionString = GetSinfConnectionString()
            End If
            If String.IsNullOrEmpty(gSinfConnectionString) Then
                Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxC.")
            End If

            SetProgramMessage("Cargando la configuración general de CxC...")
            Dim sinfgeneralConfig As New CoreFoundation.eBOOK.BusinessLayer.Sinf.CLS_GeneralConfigBAL
            sinfgeneralConfig.ConnectionString = gSinfConnectionString
            gSinfGeneralConfig = sinfgeneralConfig.GetEntityObject
            ' The CxC configuration counts as missing when it is Nothing or its Id is zero or
            ' negative. Either case aborts the load.
            If gSinfGeneralConfig Is Nothing OrElse (gSinfGeneralConfig IsNot Nothing AndAlso gSinfGeneralConfig.Id <= 0) Then
                Throw New Exception("Error grave debido a que no se pudo obtener la configuración general de CxC.")
            End If

            
            FechaPagoTextEdit.Text = Pago.FechaPago

            FormaPagoButtonEdit.Text = Pago.FormaDePagoP

            MonedaButtonEdit.Text = Pago.MonedaP

            TipoCambioTextEdit.Text = Pago.TipoCambioP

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

            ' The client is found by the payment's RFC. When it exists, its digits-only NumCtaPago
            ' replaces the CtaOrdenante copied from Pago just above. A value shorter than 10
            ' characters is left-padded with zeros: if SoloNumeros returns "12345", the field gets
            ' "0000012345". Longer values stay as they are.
            Dim objCliente As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client).GetClient(Pago.RFC)
            If objCliente IsNot Nothing Then
                CuentaContableCliente = objCliente.CveCtaContable
                Dim numctapago As String = SoloNumeros(objCliente.NumCtaPago)
                If numctapago.Length < 10 Then
                    numctapago = String.Format("{0}{1}", New String("0"c, 10 - numctapago.Length), numctapago)
                End If
                CtaOrdenanteTextEdit.EditValue = numctapago
            End If

            ' The grid's payment-method column stores the value from column 1 and shows the text
            ' from column 2.
            MetodoDePagoDRRepositoryItemLookUpEdit.DataSource = dtMetodosDePago
            MetodoDePagoDRRepositoryItemLookUpEdit.ValueMember = dtMetodosDePago.Columns(1).ColumnName
            MetodoDePagoDRRepositoryItemLookUpEdit.DisplayMember = dtMetodosDePago.Columns(2).ColumnName


            MonedaRepositoryItemLookUpEdit.DataSource = Monedas
            MonedaRepositoryItemLookUpEdit.ValueMember = "Clave"
            MonedaRepositoryItemLookUpEdit.DisplayMember = "Clave"

            ' The account is preselected only when exactly one bank account exists. In every other
            ' case, including Nothing, it is cleared further down.
            Dim dtAccounts As DataTable = RecepcionDePagos.GetCuentasBanco()

            If dtAccounts IsNot Nothing AndAlso dtAccounts.Rows.Count = 1 Then
                CuentaPagoButtonEdit.EditValue = dtAccounts.Rows(0).Item("CveCtaContable").ToString.Trim
            End If

            ' The RFC is compared without regard to case. Residence and NumRegId are unlocked only
            ' for this RFC and only while the residence is empty.
            If String.Compare("XEXX010101000", RFCTextEdit.Text, True) = 0 Then
                If String.IsNullOrEmpty(Me.ResidenciaFiscalButtonEdit.EditValue) Then
                    Me.ResidenciaFiscalButtonEdit.Properties.ReadOnly = False
                    Me.NumRegIdTextEdit.Properties.ReadOnly = False
                End If
            End If


            ' A nonzero Id marks a saved payment, so its header fields are disabled. The bank
            ' account and RFC editors are not in this list and stay editable.
            If Not Pago.Id = 0 Then 'Si es un registro existente que se abre pues se tiene que deshabilitar
                FechaPagoTextEdit.Enabled = False
                FormaPagoButtonEdit.Enabled = False
                MonedaButtonEdit.Enabled = False
                TipoCambioTextEdit.Enabled = False
                MontoSpinEdit.Enabled = False
                NumOperacionTextEdit.Enabled = False
                RfcEmisorCtaOrdTextEdit.Enabled = False
                NomBancoOrdExtTextEdit.Enabled = False
                CtaOrdenanteTextEdit.Enabled = False
                RfcEmisorCtaBenTextEdit.Enabled = False
                CtaBeneficiarioTextEdit.Enabled = False
                TipoCadPagoTextEdit.Enabled = False
                CertPagoTextEdit.Enabled = False
                CadPagoTextEdit.Enabled = False
                SelloPagoTextEdit.Enabled = False
            End If

            FormNameBarStaticItem.Caption = "xFEC1120010gsm.v02"

            ' The result is ignored here. The call only runs the currency check for the value
            ' loaded from Pago.
            ValidarMoneda(MonedaButtonEdit.EditValue)

            If dtAccounts Is Nothing OrElse dtAccounts.Rows.Count <> 1 Then CuentaPagoButtonEdit.Text = ""

            'Se revisa la moneda, si es mexicana el tipo de cambio es 1 y no es necesario
            If MonedaButtonEdit.Text = "MXN" Then
                TipoCambioTextEdit.Enabled = False
            End If

            ' Only the first document row is checked. If its currency matches the payment
            ' currency, the document exchange-rate and currency columns become read-only. With an
            ' empty grid, GetDataRow(0) returns Nothing and the exception lands in the Catch
            ' below.
            If DocumentosGridView.GetDataRow(0).Item("MonedaDR").ToString.Trim = MonedaButtonEdit.Text.ToString.Trim Then
                TipoCambioDRGridColumn.OptionsColumn.AllowEdit = False
                TipoCambioDRGridColumn.OptionsColumn.AllowFocus = False
                TipoCambioDRGridColumn.OptionsColumn.ReadOnly = True
                MonedaDRGridColumn.OptionsColumn.AllowFocus = False
                MonedaDRGridColumn.OptionsColumn.AllowEdit = False
                MonedaDRGridColumn.OptionsColumn.ReadOnly = True

                MonedaRepositoryItemLookUpEdit.AllowDropDownWhenReadOnly = DevExpress.Utils.DefaultBoolean.True
                MonedaRepositoryItemLookUpEdit.AllowFocused = False
            End If


        Catch ex As Exception
            ' Load errors are shown as an information message, and the form stays open with
            ' whatever was filled before the failure.
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            bEnableEvents = True
            If SplashScreenManager3 IsNot Nothing Then
                If SplashScreenManager3.IsSplashFormVisible = True Then
                    SplashScreenManager3.CloseWaitForm()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The bEnableEvents guard drops clicks that arrive while a save or another guarded handler is
    ''' running. Focusing the ribbon takes focus away from the active editor so its pending value is
    ''' posted before FormIsValid reads it.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try

                RibbonControl.Focus()
                If FormIsValid() Then

                    Dim Dec As Integer = Decimales(MonedaButtonEdit.Text)
                    Pago.CuentaPago = CuentaPagoButtonEdit.EditValue
                    Pago.FechaPago = FechaPagoTextEdit.Text
                    Pago.FormaDePagoP = FormaPagoButtonEdit.Text

                    Pago.MonedaP = MonedaButtonEdit.Text

                    ' The raw text is assigned first. A non-empty value is then replaced by the
                    ' number with six decimals, so "17.5" becomes "17.500000" in the current
                    ' culture. An empty text stays empty.
                    Pago.TipoCambioP = TipoCambioTextEdit.Text
                    If Not TipoCambioTextEdit.Text = "" Then
                        Pago.TipoCambioP = FormatNumber(Convert.ToDouble(TipoCambioTextEdit.Text), 6)
                    End If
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

                    ' Each data row of the grid becomes one CLS_DoctoRelacionado in grid order.
                    ' Pago.Documentos is replaced only after every row has converted; the header
                    ' fields above are already assigned by then.
                    Dim lDoctos As New List(Of CLS_DoctoRelacionado)

                    For cnt As Integer = 0 To DocumentosGridView.DataRowCount - 1
                        Dim Docto As New CLS_DoctoRelacionado
                        Dim dr As DataRow = DocumentosGridView.GetDataRow(cnt)

                        'en caso de tener el documento seleccionado
                        Docto.Id = dr("Id")
                        Docto.IdDocumento = dr("IdDocumento")
                        Docto.Serie = dr("Serie")
                        Docto.Folio = dr("Folio")
                        Docto.MonedaDR = dr("MonedaDR")
                        ' A non-empty document rate is formatted to six decimals. For MXN
                        ' documents the next step overwrites it with the raw cell value.
                        If dr("TipoCambioDR") <> "" Then
                            Docto.TipoCambioDR = FormatNumber(Convert.ToDouble(dr("TipoCambioDR")), 6)
                        End If

                        If String.Compare(dr("MonedaDR"), "MXN", True) = 0 Then
                            Docto.TipoCambioDR = dr("TipoCambioDR")
                        End If

                        Docto.MetodoDePagoDR = dr("MetodoDePagoDR")
                        Docto.NumParcialidad = dr("NumParcialidad")
                        Docto.ImpSaldoAnt = dr("ImpSaldoAnt")
                        Docto.ImpPagado = dr("ImpPagado")
                        Docto.ImpSaldoInsoluto = dr("ImpSaldoInsoluto")
                        Docto.TipoCambioFactura = dr("TipoCambioFactura")
                        lDoctos.Add(Docto)

                    Next

                    Pago.Documentos = lDoctos

                    ' The caller learns from DialogResult.OK that Pago was updated. When
                    ' FormIsValid fails, the form stays open and Pago is unchanged.
                    DialogResult = DialogResult.OK
                    Close()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Cursor = Cursors.Default
                SetProgramMessage("")
                bEnableEvents = True
            End Try

        End If
    End Sub

    Private Sub DocumentosGridView_ShowingEditor(sender As Object, e As CancelEventArgs) Handles DocumentosGridView.ShowingEditor
    End Sub

    ''' <summary>
    ''' Only the ImpPagado column is checked. Each rejection sets e.Valid to False and copies the
    ''' text into ErrorMessage, which is cleared when a check starts.
    ''' </summary>
    Private Sub DocumentosGridView_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles DocumentosGridView.ValidatingEditor

        If DocumentosGridView.FocusedColumn.FieldName = "ImpPagado" Then 'columna

            ErrorMessage = Nothing

            ' Empty, zero or negative amounts are rejected before any rounding.
            If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then
                e.Valid = False
                e.ErrorText = "El importe pagado debe ser mayor a 0"
                ErrorMessage = e.ErrorText
                Return
            End If


            ' The default of 2 is always replaced by the decimals for the row's document currency.
            Dim Dec As Integer = 2
            Dec = Decimales(DocumentosGridView.GetRowCellValue(DocumentosGridView.FocusedRowHandle, DocumentosGridView.Columns("MonedaDR")))

            e.Value = Math.Round(Convert.ToDouble(e.Value), Dec)
            ' The previous balance is rounded to the same decimals as the paid amount, so the
            ' difference below compares like with like.
            DocumentosGridView.SetFocusedRowCellValue(ImpSaldoAntGridColumn, Math.Round(Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn)), Dec))

            ' Worked example: a previous balance of 1000.00 minus a payment of 400.00 leaves
            ' 600.00 outstanding.
            Dim ImpSaldoInsoluto As Double = Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn)) - e.Value

            If e.Value > DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn) Then 'validamos que el importe pagado no sea mayor al saldo anterior
                e.Valid = False
                e.ErrorText = "El importe pagado no puede ser mayor al saldo anterior"
                ErrorMessage = e.ErrorText
                Return
            End If

            ' For PUE documents the payment must settle the balance to within 0.6. With a balance
            ' of 1000.00, paying 999.50 leaves 0.50 and passes. Paying 999.00 leaves 1.00 and is
            ' rejected.
            If String.Compare(DocumentosGridView.GetFocusedRowCellValue(MetodoDePagoDRGridColumn), "PUE", True) = 0 Then
                If Math.Abs(ImpSaldoInsoluto) > 0.6 Then
                    e.Valid = False
                    e.ErrorText = "El importe pagado no puede ser mayor al Saldo anterior"
                    ErrorMessage = e.ErrorText
                    Return
                End If

            End If


            ' The outstanding balance is written only after every check passes. Rejected values
            ' leave it unchanged.
            DocumentosGridView.SetFocusedRowCellValue(ImpSaldoInsolutoGridColumn, Math.Round(ImpSaldoInsoluto, Dec))

        End If


    End Sub

    ''' <summary>
    ''' Every committed cell change recalculates the payment total through ActualizaMonto.
    ''' </summary>
    Private Sub DocumentosGridView_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles DocumentosGridView.CellValueChanged
        ActualizaMonto()
    End Sub

    ''' <summary>
    ''' Typing in the exchange rate also recalculates the total, because the amount depends on the
    ''' rate.
    ''' </summary>
    Private Sub TipoCambioTextEdit_TextChanged(sender As Object, e As EventArgs) Handles TipoCambioTextEdit.TextChanged
        ActualizaMonto()
    End Sub

    Private Sub MonedaTextEdit_EditValueChanged(sender As Object, e As EventArgs)
        ActualizaMonto()
    End Sub
    ''' <summary>
    ''' Runs before the new currency is accepted. Empty and MXN values skip ValidarMoneda, and a
    ''' True result clears the error text. An exception only sets the error text and shows it; the
    ''' change is never cancelled. The bEnableEvents guard keeps changes made during validation from
    ''' re-entering here.
    ''' </summary>
    Private Sub MonedaButtonEdit_EditValueChanging(sender As Object, e As ChangingEventArgs) Handles MonedaButtonEdit.EditValueChanging

        If bEnableEvents Then
            bEnableEvents = False

            Try
                If Not String.IsNullOrEmpty(e.NewValue) AndAlso String.Compare(e.NewValue, "MXN", True) <> 0 Then
                    If ValidarMoneda(e.NewValue) Then
                        MonedaButtonEdit.ErrorText = ""
                    End If
                End If
            Catch ex As Exception
                MonedaButtonEdit.ErrorText = ex.Message
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Double-click, F4 and the editor button all open the same payment-form help.
    ''' </summary>
    Private Sub FormaPagoTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles FormaPagoButtonEdit.DoubleClick
        PerformHelpForma()
    End Sub

    Private Sub FormaPagoTextEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles FormaPagoButtonEdit.KeyDown
        If e.KeyData = Keys.F4 Then
            PerformHelpForma()
        End If
    End Sub
    Private Sub FormaPagoButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles FormaPagoButtonEdit.ButtonClick
        PerformHelpForma()
    End Sub

    ''' <summary>
    ''' Double-click, the button and F4 all open the same currency help.
    ''' </summary>
    Private Sub MonedaTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles MonedaButtonEdit.DoubleClick
        PerformHelpMoneda()
    End Sub
    Private Sub MonedaButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles MonedaButtonEdit.ButtonClick
        PerformHelpMoneda()
    End Sub
    Private Sub MonedaTextEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles MonedaButtonEdit.KeyDown
        If e.KeyData = Keys.F4 Then
            PerformHelpMoneda()
        End If
    End Sub

    ''' <summary>
    ''' The hint is shown on Enter and cleared on Leave.
    ''' </summary>
    Private Sub FormaPagoTextEdit_Enter(sender As Object, e As EventArgs) Handles FormaPagoButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de formas de pago.")
    End Sub
    Private Sub FormaPagoTextEdit_Leave(sender As Object, e As EventArgs) Handles FormaPagoButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    Private Sub MonedaTextEdit_Enter(sender As Object, e As EventArgs) Handles MonedaButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de Monedas.")
    End Sub
    ''' <summary>
    ''' With MXN the exchange rate is cleared and locked; any other currency unlocks it and moves
    ''' focus there. Only the first document row is then compared with the payment currency. If they
    ''' match, the today-rate and MXN-amount columns are hidden, those two cells of that row alone
    ''' are blanked, and ImpPagado becomes editable. If they differ, the columns are shown at
    ''' positions 4 and 5 and ImpPagado is locked.
    ''' </summary>
    Private Sub MonedaTextEdit_Leave(sender As Object, e As EventArgs) Handles MonedaButtonEdit.Leave
        SetProgramMessage("")

        If MonedaButtonEdit.Text = "MXN" Then
            TipoCambioTextEdit.Text = ""
            TipoCambioTextEdit.Enabled = False
        Else
            TipoCambioTextEdit.Enabled = True
            TipoCambioTextEdit.Focus()
        End If

        Dim dr As System.Data.DataRow = DocumentosGridView.GetDataRow(0)
        If dr("MonedaDR").ToString.Trim = MonedaButtonEdit.Text.ToString.Trim Then
            TipoCambioHOYGridColumn.Visible = False
            MontoPagoMXNgridColumn.Visible = False
            dr("TipoCambioHOY") = ""
            dr("MontoPagoMXN") = ""
            ImpPagadoGridColumn.OptionsColumn.AllowEdit = True
            ImpPagadoGridColumn.OptionsColumn.AllowFocus = True
            ImpPagadoGridColumn.OptionsColumn.ReadOnly = False

        Else
            TipoCambioHOYGridColumn.Visible = True
            TipoCambioHOYGridColumn.VisibleIndex = 4
            TipoCambioHOYGridColumn.Width = 85
            MontoPagoMXNgridColumn.Visible = True
            MontoPagoMXNgridColumn.Visible = True
            MontoPagoMXNgridColumn.VisibleIndex = 5
            MontoPagoMXNgridColumn.Caption = "$ MontoMXN"

            ImpPagadoGridColumn.OptionsColumn.AllowEdit = False
            ImpPagadoGridColumn.OptionsColumn.AllowFocus = False
            ImpPagadoGridColumn.OptionsColumn.ReadOnly = True
        End If

    End Sub

    ''' <summary>
    ''' The button, double-click and F4 handlers share one pattern: the bEnableEvents guard keeps
    ''' the account help from opening twice, and the editor is passed as sender.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles CuentaPagoButtonEdit.ButtonClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                RecepcionDePagos.AyudaCuentasPago(sender)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub CuentaPagoButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                RecepcionDePagos.AyudaCuentasPago(sender)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' A non-empty account pulls its CtaBeneficiario into the beneficiary field. An unknown or
    ''' empty account leaves that field as it was. The Finally sets bEnableEvents to True although
    ''' this handler never clears it, so a change made inside a guarded handler turns events back on
    ''' before that handler ends.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.EditValueChanged
        Cursor = Cursors.WaitCursor
        Try
            If Not String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                Dim objBL As New CLS_CuentaContableBAL
                Dim objE As CLS_CuentaContableInfo = objBL.GetCuentaInfo(CuentaPagoButtonEdit.EditValue)
                If objE IsNot Nothing Then
                    CtaBeneficiarioTextEdit.EditValue = objE.CtaBeneficiario
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Cursor = Cursors.Default

            SetProgramMessage("")
            bEnableEvents = True
        End Try
    End Sub

    Private Sub CuentaPagoButtonEdit_Enter(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de Cuentas de bancos.")
    End Sub


    ''' <summary>
    ''' The guard is taken on every key press, but only F4 opens the help.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles CuentaPagoButtonEdit.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If e.KeyCode = Keys.F4 Then
                    RecepcionDePagos.AyudaCuentasPago(sender)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Leaving the field clears the F4 hint set on Enter.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_Leave(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.Leave
        SetProgramMessage("")
    End Sub

End Class
#End Region
