' Handles the payment-account and fiscal-residence lookup fields of the payment form, and
' validates the whole form before a payment is accepted. Double-click or F4 on either field opens
' a lookup: AyudaCuentasPago through RecepcionDePagos for the account, or PerformCFDIPaisHelp for
' the country. While a lookup runs, the shared bEnableEvents flag is cleared, and it is restored
' in Finally. Enter and Leave show and clear an F4 hint in the status bar. Choosing an account
' copies its beneficiary account from the accounting catalog. FormIsValid checks the header
' fields, each document row, the totals, the process period and the account; at the first failure
' it focuses the control at fault and throws.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Files
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid.Events
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Math
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Common.eBookCommonLayer

Partial Public Class xFEC1120110
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' The payment date editor; FormIsValid reads both its Text (for emptiness) and its EditValue
    ''' (cast to a date).
    ''' </summary>
    Friend WithEvents FechaPagoTextEdit As DevExpress.XtraEditors.DateEdit
    ''' <summary>
    ''' Exchange rate of the payment, compared as raw text: FormIsValid expects exactly "1", or an
    ''' empty string, depending on the CFD version.
    ''' </summary>
    Friend WithEvents TipoCambioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CtaOrdenanteTextEdit As DevExpress.XtraEditors.TextEdit
    ''' <summary>
    ''' Filled from the chosen account's CtaBeneficiario, and cleared by FormIsValid when the
    ''' payment form is not one of the listed codes.
    ''' </summary>
    Friend WithEvents CtaBeneficiarioTextEdit As DevExpress.XtraEditors.TextEdit
    ''' <summary>
    ''' Grid of the documents being paid; FormIsValid reads its rows as DataRows by column name and,
    ''' on error, focuses cells by visible column position.
    ''' </summary>
    Friend WithEvents DocumentosGridView As DevExpress.XtraGrid.Views.Grid.GridView

    'Privadas
    Private RecepcionDePagos As CLS_RecepcionPagos
    'Publicas


#Region "Properties"

' Pago is declared in xFEC1120110.vb; built once there.
#If False Then
    Property Pago As CLS_Pago
#End If

#End Region

    ''' <summary>
    ''' Opens the account lookup on double-click; this does the same work as F4 in the KeyDown
    ''' handler.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CuentaPagoButtonEdit.DoubleClick
        ' The flag is cleared for the whole lookup, so handlers that test it skip while the help
        ' is open; Finally puts it back even when the lookup throws.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                RecepcionDePagos.AyudaCuentasPago(sender)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change of the account value, including values typed by hand or set by the
    ''' lookup, because it does not test bEnableEvents.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.EditValueChanged

        Me.Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name
        Try
            ' An empty or Nothing value skips the lookup, so the beneficiary field keeps its
            ' previous content.
            If Not String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                Dim CuentaContable As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = CuentaContable.GetCuentaInfo(CuentaPagoButtonEdit.EditValue)
                ' An unknown account leaves the beneficiary field unchanged; FormIsValid later
                ' rejects such an account.
                If CuentaInfo IsNot Nothing Then
                    CtaBeneficiarioTextEdit.EditValue = CuentaInfo.CtaBeneficiario
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            SetProgramMessage("")
            ' Sets the flag to True on exit, whatever its value was when the event started.
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' The hint tells the user that F4 opens the bank account help; Leave clears it again.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CuentaPagoButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de Cuentas de bancos.")
    End Sub

    Private Sub CuentaPagoButtonEdit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CuentaPagoButtonEdit.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Every key passes through the flag handling, but only F4 opens the lookup; the
                ' message and cursor are reset after each key.
                If e.KeyCode = Keys.F4 Then
                    RecepcionDePagos.AyudaCuentasPago(sender)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub CuentaPagoButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CuentaPagoButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Clicking the editor button opens the same country lookup as double-click and F4.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ResidenciaFiscalButtonEdit.ButtonClick

        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' The error text is built from ex.TargetSite.Name, so it names the method that
                ' threw inside the lookup.
                PerformCFDIPaisHelp(sender)
            Catch ex As System.Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Double-click runs the same guarded country lookup as the button click.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.DoubleClick
        If bEnableEvents Then

            bEnableEvents = False
            Try
                PerformCFDIPaisHelp(sender)

            Catch ex As System.Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ResidenciaFiscalButtonEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de paises.")
    End Sub

    ''' <summary>
    ''' Only F4 opens the country lookup; for any other key, the guard only toggles the flag and
    ''' resets the message and cursor.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ResidenciaFiscalButtonEdit.KeyDown

        If bEnableEvents Then

            bEnableEvents = False
            Try
                If e.KeyCode = Keys.F4 Then
                    PerformCFDIPaisHelp(sender)
                End If

            Catch ex As System.Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ResidenciaFiscalButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Forwards to the base form's status-bar message, so every handler here writes to the same
    ''' place; an empty string clears it.
    ''' </summary>
    Protected Overloads Sub SetProgramMessage(ByVal Message As String)
        MyBase.SetProgramMessage(Message)
    End Sub

    ''' <summary>
    ''' Returns True or throws; it never returns False. Checks run in a fixed order and stop at the
    ''' first failure, which focuses the control at fault. The Catch rethrows a new Exception
    ''' carrying only the message, so callers get the text without the original exception type.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            ' The customer's ledger account is checked before any field, so a customer without one
            ' is rejected whatever the user entered.
            If String.IsNullOrEmpty(CuentaContableCliente) Then
                Throw New Exception(String.Format("No podrá realizar el pago de esta factura ya que el cliente [{0}] no tiene configurada una cuenta contable.", Pago.RFC))
            End If
            ' Tests for Nothing first, then for an empty value.
            If CuentaPagoButtonEdit.EditValue Is Nothing OrElse String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                CuentaPagoButtonEdit.Focus()
                Throw New Exception("Debe indicar cual es la cuenta donde se recibirá el pago.")
            End If
            If String.IsNullOrEmpty(FechaPagoTextEdit.Text) Then
                FechaPagoTextEdit.Focus()
                Throw New Exception("El campo FechaPago es obligatorio.")
            Else
                ' This cast runs only when the date text is not empty, so EditValue is expected to
                ' hold a date here.
                Dim FechaPago As DateTime = CType(FechaPagoTextEdit.EditValue, DateTime)
                Dim FechaActual As New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0) 'Con esto nos aseguramos que la fecha actual no tiene HORA
                ' FechaActual is today at midnight, so the limit is tomorrow at 00:00, which already
                ' fails. The message shows the current time rather than that limit.
                If FechaPago >= FechaActual.AddDays(1) Then
                    FechaPagoTextEdit.Focus()
                    Throw New Exception(String.Format("La fecha de pago no puede ser mayor a la fecha de hoy. [{0}] es mayor a [{1}].", FechaPagoTextEdit.Text, Now.ToString("yyyy-MM-ddTHH:mm:ss")))
                End If
            End If
            If String.IsNullOrEmpty(FormaPagoButtonEdit.Text) Then
                FormaPagoButtonEdit.Focus()
                Throw New Exception("El campo FormaPago es obligatorio.")
            End If
            If String.IsNullOrEmpty(MonedaButtonEdit.Text) Then
                MonedaButtonEdit.Focus()
                Throw New Exception("El campo Moneda es obligatorio.")
            End If
            ' An empty amount is rejected here; a zero amount passes this test and is caught later
            ' by the total comparison when rows exist.
            If String.IsNullOrEmpty(MontoSpinEdit.EditValue) Then
                MontoSpinEdit.Focus()
                Throw New Exception("El campo Monto es obligatorio.")
            End If
            If MonedaButtonEdit.Text = "XXX" Then 'Validación según Guia del SAT(2.0) para CFD Versión 3.2, Página 296, Row 40
                MonedaButtonEdit.Focus()
                Throw New Exception("Moneda no debe contener el valor XXX")
            End If
            ' Any currency other than MXN, including one typed in lower case, needs some
            ' exchange-rate text; its value is not checked here.
            If MonedaButtonEdit.Text <> "MXN" Then
                If TipoCambioTextEdit.Text = "" Then
                    TipoCambioTextEdit.Focus()
                    Throw New Exception("Si la Moneda es diferente de MXN, debe existir información en el atributo TipoCambio")
                End If
            End If
            ' For MXN the rules differ by version: CFDI40 requires the text "1" (so "1.00" fails),
            ' CFDI33 requires it empty, and other versions check nothing further.
            If gGeneralConfig.CFDVersion = eCFDVersion.CFDI40 Then
                If MonedaButtonEdit.Text = "MXN" Then
                    If TipoCambioTextEdit.Text <> "1" Then
                        TipoCambioTextEdit.Focus()
                        Throw New Exception("Si la Moneda es MXN, el valor del atributo TipoCambio debe ser 1")
                    End If
                End If
            ElseIf gGeneralConfig.CFDVersion = eCFDVersion.CFDI33 Then
                If MonedaButtonEdit.Text = "MXN" Then
                    If TipoCambioTextEdit.Text <> "" Then
                        TipoCambioTextEdit.Focus()
                        Throw New Exception("Si la Moneda es MXN, no debe existir información en el atributo TipoCambio")
                    End If
                End If
            End If
            ' For payment-form codes outside this list, both account fields are blanked, so
            ' validation also changes the form; the listed codes keep what the user entered.
            Select Case FormaPagoButtonEdit.EditValue
                Case "02", "03", "04", "05", "06", "28", "29"
                Case Else
                    CtaOrdenanteTextEdit.EditValue = String.Empty
                    CtaBeneficiarioTextEdit.EditValue = String.Empty
            End Select

            'Validamos el detalle y calculamos el monto total
            Dim DecimalPrecision As Integer = 2
            ' Decimales sets the rounding digits for this currency, replacing the default of 2,
            ' and is used for both totals below.
            DecimalPrecision = Decimales(MonedaButtonEdit.Text)
            Dim Monto As Double = 0
            Dim Propina As Double = 0
            ' Every row is checked in grid order, and the first bad row stops the loop; Monto and
            ' Propina add up each row's amount converted by its row exchange rate.
            For i As Integer = 0 To DocumentosGridView.DataRowCount - 1
                Dim Renglon As DataRow = DocumentosGridView.GetDataRow(i)
                If String.IsNullOrEmpty(Renglon("IdDocumento")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    ' Each error puts the editor in a cell chosen by visible column index, so
                    ' reordering or hiding grid columns moves the focus to a different field.
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(0)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo IdDocumento es obligatorio.")
                ElseIf String.IsNullOrEmpty(Renglon("MonedaDR")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(3)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo MonedaDR es obligatorio.")
                ElseIf String.IsNullOrEmpty(Renglon("MetodoDePagoDR")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(5)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo MetodoDePagoDR es obligatorio.")
                End If
                If gGeneralConfig.CFDVersion = eCFDVersion.CFDI40 Then
                    ' With CFDI40, a row in another currency needs a TipoCambioDR, and a row in
                    ' the payment currency needs exactly "1"; for example a row with payment
                    ' currency USD, MonedaDR USD and TipoCambioDR "" fails.
                    If (Renglon("MonedaDR") <> MonedaButtonEdit.EditValue AndAlso Renglon("TipoCambioDR") = "") OrElse (Renglon("MonedaDR") = MonedaButtonEdit.EditValue AndAlso Renglon("TipoCambioDR") <> "1") Then
                        DocumentosGridView.FocusedRowHandle = i
                        DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(4)
                        DocumentosGridView.ShowEditor()
                        Throw New Exception("Si el valor de MonedaDR es diferente al valor registrado en el atributo MonedaP, se debe registrar información en el atributo TipoCambioDR, en otro caso, se debe registrar el valor 1 en el atributo TipoCambioDR.")
                    End If
                End If
                ' Because this is tested first, a PPD row missing NumParcialidad, ImpSaldoAnt or
                ' ImpSaldoInsoluto reports that message even when ImpPagado is also zero.
                If Renglon("MetodoDePagoDR") = "PPD" AndAlso (Renglon("NumParcialidad") = "" Or Renglon("ImpSaldoAnt") = "" Or Renglon("ImpSaldoInsoluto") = "") Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(6)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("Si el valor de MetodoDePagoDR es PPD (Pago en parcialidades) se deben registrar los atributos NumParcialidad, ImpSaldoAnt e ImpSaldoInsoluto.")

                ElseIf Convert.ToDouble(Renglon("ImpPagado")) <= 0 Then
                    DocumentosGridView.FocusedRowHandle = i
                    ' In the tip mode ImpPagado is at visible column 9 rather than 8, since column
                    ' 8 then holds PropinaPagada, as the tip check below shows.
                    If gGeneralConfig.TipoPagoClientes = eTipoClientePago.Propina Then
                        DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(9)
                    Else
                        DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(8)

                    End If
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo ImpPagado debe ser mayor a 0.")
                End If
                ' The paid amount is divided by the row rate, with an empty rate counting as 1;
                ' for example ImpPagado 100 with TipoCambioDR "20" adds 5, and ImpPagado 100 with
                ' no rate adds 100.
                Monto += Convert.ToDouble(Renglon("ImpPagado")) / Convert.ToDouble(IIf(Renglon("TipoCambioDR") <> "", Renglon("TipoCambioDR"), "1"))
                If gGeneralConfig.TipoPagoClientes = eTipoClientePago.Propina Then
                    ' A row with an unpaid tip balance must have a tip payment; a row whose
                    ' PropinaInsoluto is 0 may leave PropinaPagada at 0.
                    If Convert.ToDouble(Renglon("PropinaPagada")) = 0 And Convert.ToDouble(Renglon("PropinaInsoluto")) > 0 Then
                        DocumentosGridView.FocusedRowHandle = i
                        DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(8)
                        DocumentosGridView.ShowEditor()
                        Throw New Exception("El campo PropinaPagada debe ser mayor a 0.")
                    End If
                    ' Tips are converted the same way as ImpPagado and added to the tip total
                    ' checked after the loop.
                    Propina += Convert.ToDouble(Renglon("PropinaPagada")) / Convert.ToDouble(IIf(Renglon("TipoCambioDR") <> "", Renglon("TipoCambioDR"), "1"))
                End If
            Next

            Dim DblMonto As Double = Convert.ToDouble(MontoSpinEdit.EditValue)
            Dim MontoCalculado As Double = Round(Monto, DecimalPrecision)
            Dim MontoPropina As Double = Round(Propina, DecimalPrecision)
            ' The entered amount may differ from the rounded row sum by up to 0.1; for example a
            ' sum of 105.08 accepts any amount from 104.98 to 105.18, and an amount of 105.20
            ' fails. With no rows, this check and the tip check are skipped.
            If DocumentosGridView.DataRowCount > 0 AndAlso Math.Abs(DblMonto - MontoCalculado) > 0.1 Then
                Throw New Exception("El Monto es diferente a la Suma de ImpPagado tomando en cuenta los cambios de moneda en ambos campos.")
            End If
            ' Any ErrorMessage set outside this method blocks the payment at this point, after the
            ' amount check and before the tip check.
            If ErrorMessage IsNot Nothing Then
                Throw New Exception(ErrorMessage)
            End If
            ' Compares the tip total with the converted sum of PropinaPagada using the same 0.1
            ' tolerance; the sum is built only in tip mode, so in other modes it stays 0 and the
            ' field is expected to match that.
            If DocumentosGridView.DataRowCount > 0 AndAlso Math.Abs(TotalPropinaSpinEdit.EditValue - MontoPropina) > 0.1 Then
                Throw New Exception("La Propina es diferente a la Suma de PropinaPagada tomando en cuenta los cambios de moneda en ambos campos.")
            End If
            'Validar que la fecha del Pago no sea menor al mes de proceso
            Dim ProjectVariable As New CLS_ProjectVariableBAL With {.ConnectionString = gSinfConnectionString}
            ' The open accounting period is read from the Polizas project variables, and the
            ' payment date must not fall before its first day.
            Dim MesProceso As Integer = CType(ProjectVariable.GetProjectVariable("Polizas", "Polizas", "MesProceso").NumeroValue, Integer)
            Dim AnioProceso As Integer = CType(ProjectVariable.GetProjectVariable("Polizas", "Polizas", "AnioProceso").NumeroValue, Integer)
            ' For example, month 3 gives day 1 of month 3 of that year, so a payment on the last
            ' day of month 2 is rejected and any day of month 3 passes.
            Dim FechaProceso As New Date(AnioProceso, MesProceso, 1)
            If CDate(FechaPagoTextEdit.EditValue) < FechaProceso Then
                Throw New Exception(String.Format("La fecha del pago [{2}] no puede ser menor a la mes de proceso del sistema. [Mes: {0}, Año: {1}]", MesProceso, AnioProceso, FechaPagoTextEdit.EditValue))
            End If

            'Validamos que el valor en Cuenta Pago sea una cuenta correcta
            If Not String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                Dim CuentaContable As New CLS_CuentaContableBAL
                Dim CuentaInfo As CLS_CuentaContableInfo = CuentaContable.GetCuentaInfo(CuentaPagoButtonEdit.EditValue)
                If CuentaInfo Is Nothing Then
                    CuentaPagoButtonEdit.Focus()
                    Throw New Exception("El campo Cuenta Pago debe contener una Cuenta Contable valida")
                End If
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
