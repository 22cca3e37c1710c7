' Backs a payment-entry form. It validates the header fields and the grid of related documents,
' loads documents into that grid, recomputes the payment total from the grid rows, and opens
' lookup helps for payment method, currency and country. SetDocuments binds a new DataTable to
' DocumentsGrid. ActualizaMonto and FormIsValid then read those rows through
' DocumentosGridView.GetDataRow, so both depend on that table's column names. Event handlers share
' the bEnableEvents flag so that nothing else guarded by it runs while a help is open. FormIsValid
' reports only the first broken rule: it focuses the offending control and throws with that rule's
' message.
#Region " Imports "
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.FacturakOnLine
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation

#End Region

Partial Public Class xFEC1120010gsm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Variables"
#End Region

#Region "Declaraciones"
#End Region

    ''' <summary>
    ''' These are declared WithEvents so that handlers in the class can attach through Handles
    ''' clauses. The grid view is the one that both the validation and the total calculation walk
    ''' row by row.
    ''' </summary>
    Friend WithEvents FechaPagoTextEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents TipoCambioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CtaOrdenanteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CtaBeneficiarioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DocumentsGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents DocumentosGridView As DevExpress.XtraGrid.Views.Grid.GridView

    ''' <summary>
    ''' Clicking the edit's button opens the country help. Clearing bEnableEvents first stops other
    ''' flag-guarded handlers from running while the help is shown. The Finally block restores the
    ''' flag, clears the status message and resets the cursor, even when the help throws.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ResidenciaFiscalButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                PerformCFDIPaisHelp(sender)
            Catch ex As Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the same country help, under the same guard as the button click.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                PerformCFDIPaisHelp(sender)
            Catch ex As Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the F4 hint while the field has focus; the Leave handler clears it.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de paises.")
    End Sub

    ''' <summary>
    ''' Only F4 opens the help, but the Finally block runs for every key. Any key pressed while the
    ''' flag is set therefore clears the status message, including the hint shown on Enter.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ResidenciaFiscalButtonEdit.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If e.KeyCode = Keys.F4 Then
                    PerformCFDIPaisHelp(sender)
                End If
            Catch ex As Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ResidenciaFiscalButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Forwards to the base form's status-message routine; the handlers above call this version.
    ''' </summary>
    Protected Sub SetProgramMessage(ByVal Message As String)
        MyBase.SetProgramMessage(Message)
    End Sub


    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure: header fields, then each
    ''' grid row, then the row sum against Monto, then ErrorMessage, then the process period.
    ''' Returns True only when every check passes. Otherwise the Catch turns any exception,
    ''' including conversion errors from bad cell text, into a plain Exception that carries only the
    ''' message.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            ' An account must be chosen; both a missing value and an empty one fail.
            If CuentaPagoButtonEdit.EditValue Is Nothing OrElse String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                CuentaPagoButtonEdit.Focus()
                Throw New Exception("Debe indicar cual es la cuenta donde se recibirá el pago.")
            End If


            If String.IsNullOrEmpty(FechaPagoTextEdit.Text) Then
                FechaPagoTextEdit.Focus()
                Throw New Exception("El campo FechaPago es obligatorio.")
            End If
            ' The limit is midnight at the start of tomorrow. Any time today still passes.
            If CDate(FechaPagoTextEdit.EditValue) >= New DateTime(Now.Year, Now.Month, Now.Day).AddDays(1) Then
                FechaPagoTextEdit.Focus()
                Throw New Exception(String.Format("La fecha de pago no puede ser mayor a la fecha de hoy. [{0}] es mayor a [{1}].", FechaPagoTextEdit.Text, Now.ToString("yyyy-MM-ddTHH:mm:ss")))
            End If

            If String.IsNullOrEmpty(FormaPagoButtonEdit.Text) Then
                FormaPagoButtonEdit.Focus()
                Throw New Exception("El campo FormaPago es obligatorio.")
            End If

            'REGLA: CRF211
            'Debe ser diferente a 99 Por definir
            If FormaPagoButtonEdit.Text = "99" Then
                FormaPagoButtonEdit.Focus()
                Throw New Exception("El campo FormaPago debe ser diferente a 99.")
            End If

            If String.IsNullOrEmpty(MonedaButtonEdit.Text) Then
                MonedaButtonEdit.Focus()
                Throw New Exception("El campo Moneda es obligatorio.")
            End If

            If String.IsNullOrEmpty(MontoSpinEdit.EditValue) Then
                MontoSpinEdit.Focus()
                Throw New Exception("El campo Monto es obligatorio.")
            End If

            'REGLA: PGC109
            If MonedaButtonEdit.Text = "XXX" Then
                MonedaButtonEdit.Focus()
                Throw New Exception("Moneda no debe contener el valor XXX")
            End If

            'REGLA: PGC120
            If MonedaButtonEdit.Text <> "MXN" Then
                ' Together with the MXN check below, TipoCambio must be filled exactly when the
                ' currency is not MXN. For example, USD with an empty rate fails here, and MXN
                ' with any rate text fails in the next check.
                If TipoCambioTextEdit.Text = "" Then
                    TipoCambioTextEdit.Focus()
                    Throw New Exception("Si la Moneda es diferente de MXN, debe existir información en el atributo TipoCambio")
                End If
            End If

            'REGLA: PGC121
            If MonedaButtonEdit.Text = "MXN" Then
                If TipoCambioTextEdit.Text <> "" Then
                    TipoCambioTextEdit.Focus()
                    Throw New Exception("Si la Moneda es MXN, no debe existir información en el atributo TipoCambio")
                End If
            End If

            ' Payment methods outside this list do not fail. Their ordering and beneficiary
            ' accounts are simply blanked, so those values are not kept for them.
            Select Case FormaPagoButtonEdit.EditValue
                Case "02", "03", "04", "05", "06", "28", "29"
                Case Else
                    CtaOrdenanteTextEdit.EditValue = String.Empty
                    CtaBeneficiarioTextEdit.EditValue = String.Empty
            End Select


            ' The local named Decimales hides the function of the same name, so the call needs Me.
            ' to reach it. The starting value of 2 is always overwritten, because the function
            ' itself returns 2 for an unknown currency.
            Dim Decimales As Integer = 2
            Decimales = Me.Decimales(MonedaButtonEdit.Text)

            Dim ImpPagado As Double = 0
            ' Each failing row check selects that row, moves focus to a column chosen by its
            ' position among the visible columns, and opens the editor there. The indexes
            ' therefore follow the grid's current visible column order.
            For i As Integer = 0 To DocumentosGridView.DataRowCount - 1
                Dim lCurrentRow As DataRow = DocumentosGridView.GetDataRow(i)

                'REGLA; CRF240
                If String.IsNullOrEmpty(lCurrentRow("IdDocumento")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(0)
                    DocumentosGridView.ShowEditor()

                    Throw New Exception("El campo IdDocumento es obligatorio.")
                End If

                If String.IsNullOrEmpty(lCurrentRow("MonedaDR")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(3)
                    DocumentosGridView.ShowEditor()

                    Throw New Exception("El campo MonedaDR es obligatorio.")
                End If

                If String.IsNullOrEmpty(lCurrentRow("MetodoDePagoDR")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(5)
                    DocumentosGridView.ShowEditor()

                    Throw New Exception("El campo MetodoDePagoDR es obligatorio.")
                End If


                'Regla: PGC113
                If (lCurrentRow("MonedaDR") <> MonedaButtonEdit.EditValue AndAlso lCurrentRow("TipoCambioDR") = "") OrElse
                    (lCurrentRow("MonedaDR") = MonedaButtonEdit.EditValue AndAlso lCurrentRow("TipoCambioDR") <> "") Then
                    ' Reached when a row's currency and rate disagree: a currency other than the
                    ' payment currency with an empty TipoCambioDR, or the payment currency with a
                    ' filled one. This keeps TipoCambioDR present exactly when a conversion is
                    ' needed, which the sum below relies on.
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(4)
                    DocumentosGridView.ShowEditor()

                    Throw New Exception("Si el valor de MonedaDR es diferente al valor registrado en el atributo MonedaP, se debe registrar información en el atributo TipoCambioDR, en otro caso, no se debe registrar un valor en el atributo TipoCambioDR.")
                End If


                'Regla: CRF241 
                If (lCurrentRow("MetodoDePagoDR") = "PPD" AndAlso (lCurrentRow("NumParcialidad") = "" Or lCurrentRow("ImpSaldoAnt") = "" Or
                                               lCurrentRow("ImpSaldoInsoluto") = "")) Then
                    ' For PPD rows, an empty NumParcialidad, ImpSaldoAnt or ImpSaldoInsoluto
                    ' fails; rows with other methods may leave these blank.
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(6)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("Si el valor de MetodoDePagoDR es PPD (Pago en parcialidades) se deben registrar los atributos NumParcialidad, ImpSaldoAnt e ImpSaldoInsoluto.")
                End If


                ' Zero and negative amounts fail. Text that cannot be read as a number throws
                ' during conversion and surfaces through the Catch.
                If Convert.ToDouble(lCurrentRow("ImpPagado")) <= 0 Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns(8)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo ImpPagado debe ser mayor a 0.")
                End If

                ' Converts each row's amount to the payment currency by dividing by its rate,
                ' counting an empty rate as 1. For example, ImpPagado 50 with TipoCambioDR 0.05
                ' adds 1000, while a row already in the payment currency adds its amount
                ' unchanged.
                ImpPagado += Convert.ToDouble(lCurrentRow("ImpPagado")) / Convert.ToDouble(IIf(lCurrentRow("TipoCambioDR") <> "", lCurrentRow("TipoCambioDR"), "1"))
            Next

            Dim Monto As Double = Convert.ToDouble(MontoSpinEdit.EditValue)
            ' The sum is rounded to the payment currency's decimals and compared with Monto within
            ' 0.1, so Monto 1000.05 against a sum of 1000 passes while 1000.2 fails. With no rows
            ' the comparison is skipped, so any Monto passes.
            Dim MontoProrrateo As Double = Math.Round(ImpPagado, Decimales)
            'REGLA: PGC110
            If DocumentosGridView.DataRowCount > 0 AndAlso Math.Abs(Monto - MontoProrrateo) > 0.1 Then
                Throw New Exception("El Monto es diferente a la Suma de ImpPagado tomando en cuenta los cambios de moneda en ambos campos.")
            End If

            ' ErrorMessage is form state set elsewhere; any non-Nothing value blocks validation
            ' with that text.
            If ErrorMessage IsNot Nothing Then
                Throw New Exception(ErrorMessage)
            End If

            ' Reads the process month and year from project variables and builds the first day of
            ' that month; a payment dated before it fails. A month outside 1 to 12 makes the
            ' DateTime constructor throw, and that also ends up as the validation message.
            Dim BAL As New CLS_ProjectVariableBAL With {.ConnectionString = MOD_General.gSinfConnectionString}
            Dim sMes As Integer = BAL.GetProjectVariable("Polizas", "Polizas", "MesProceso").NumeroValue
            Dim sAnio As Integer = BAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso").NumeroValue

            Dim dFechaProceso As New DateTime(sAnio, sMes, 1)

            If CDate(FechaPagoTextEdit.EditValue) < dFechaProceso Then
                Throw New Exception(String.Format("La fecha del pago [{2}] no puede ser menor a la mes de proceso del sistema. [Mes: {0}, Año: {1}]", sMes, sAnio, FechaPagoTextEdit.EditValue))
            End If

            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    'Generar Registro en la tabla Documentos
    Public Sub SetDocuments(ByVal Documents As List(Of CLS_DoctoRelacionado))
        ' Reloads the general configuration into gGeneralConfig each time documents are set.
        gGeneralConfig = GeneraConfigBAL.LoadGeneralConfiguracion()
        Dim cOperacionInfo As New CLS_OperacionInfo
        Dim cComprobanteInfo As New CLS_ComprobanteInfo

        Dim cComprobanteDAO As New CLS_ComprobanteDAO
        Dim lOperacionBAL As New BusinessLayer.CLS_OperacionBAL

        ' The grid works on a plain DataTable rather than the objects. Most amount columns are
        ' strings, which is why the validation compares them with "" and converts them before
        ' arithmetic. TipoCambioHOY and MontoPagoMXN are never filled here and start as DBNull,
        ' waiting for later input that ActualizaMonto reads.
        Dim lDataTable As New DataTable
        lDataTable.Columns.Add("Id", Type.GetType("System.Int64"))
        lDataTable.Columns.Add("IdDocumento", Type.GetType("System.String"))
        lDataTable.Columns.Add("Serie", Type.GetType("System.String"))
        lDataTable.Columns.Add("Folio", Type.GetType("System.String"))
        lDataTable.Columns.Add("MonedaDR", Type.GetType("System.String"))
        lDataTable.Columns.Add("TipoCambioDR", Type.GetType("System.String"))
        lDataTable.Columns.Add("MetodoDePagoDR", Type.GetType("System.String"))
        lDataTable.Columns.Add("NumParcialidad", Type.GetType("System.String"))
        lDataTable.Columns.Add("ImpSaldoAnt", Type.GetType("System.String"))
        lDataTable.Columns.Add("ImpPagado", Type.GetType("System.String"))
        lDataTable.Columns.Add("ImpSaldoInsoluto", Type.GetType("System.String"))
        lDataTable.Columns.Add("TipoCambioFactura", Type.GetType("System.Decimal"))
        lDataTable.Columns.Add("TipoCambioHOY", Type.GetType("System.String"))
        lDataTable.Columns.Add("MontoPagoMXN", Type.GetType("System.String"))

        ' Adds one row per document, in list order. An empty list binds an empty table, which
        ' makes FormIsValid skip the Monto comparison.
        For Each Doc As CLS_DoctoRelacionado In Documents
            Dim lDataRow As DataRow = lDataTable.NewRow
            lDataRow("Id") = Doc.Id
            lDataRow("IdDocumento") = Doc.IdDocumento
            lDataRow("Serie") = Doc.Serie
            lDataRow("Folio") = Doc.Folio
            lDataRow("MonedaDR") = Doc.MonedaDR
            lDataRow("TipoCambioDR") = Doc.TipoCambioDR
            lDataRow("MetodoDePagoDR") = Doc.MetodoDePagoDR
            lDataRow("NumParcialidad") = Doc.NumParcialidad
            lDataRow("ImpSaldoAnt") = Doc.ImpSaldoAnt
            lDataRow("ImpPagado") = Doc.ImpPagado
            lDataRow("ImpSaldoInsoluto") = Doc.ImpSaldoInsoluto
            lDataRow("TipoCambioFactura") = Doc.TipoCambioFactura

            lDataTable.Rows.Add(lDataRow)
        Next

        ' Binding replaces any earlier rows, so calling this again discards edits made in the
        ' grid.
        DocumentsGrid.DataSource = lDataTable

    End Sub

    ''' <summary>
    ''' Recomputes each row's rate and paid amount from the optional TipoCambioHOY and MontoPagoMXN
    ''' cells, flags rows that need a rate, and writes the converted total into MontoSpinEdit. Rows
    ''' where those cells are DBNull, empty or zero keep their current values.
    ''' </summary>
    Private Sub ActualizaMonto()
        Dim ImpPagado As Double = 0
        Dim Decimales As Integer = 0
        DocumentosGridView.SetColumnError(MonedaDRGridColumn, "")
        For r As Integer = 0 To (DocumentosGridView.DataRowCount - 1)
            Dim drCurrentRow As DataRow = DocumentosGridView.GetDataRow(r)
            ' TipoCambioDR becomes the reciprocal of TipoCambioHOY, so a rate of 20 gives 0.05.
            ' The zero test keeps the division from running on 0.
            If Not IsDBNull(drCurrentRow("TipoCambioHOY")) AndAlso Not String.IsNullOrEmpty(drCurrentRow("TipoCambioHOY")) AndAlso CDbl(drCurrentRow("TipoCambioHOY")) <> 0 Then
                Dim TipoCambioHOY As Double = drCurrentRow("TipoCambioHOY")
                Dim TipoCambioReverso As Double = 1 / TipoCambioHOY
                drCurrentRow("TipoCambioDR") = TipoCambioReverso
            End If
            ' The paid amount is MontoPagoMXN times TipoCambioDR, rounded to two places whatever
            ' the currency; 1000 at 0.05 gives 50, and with no usable TipoCambioDR the result is
            ' 0. When ImpSaldoAnt is present, ImpSaldoInsoluto becomes ImpSaldoAnt minus that
            ' amount, so 80 leaves 30.
            If Not IsDBNull(drCurrentRow("MontoPagoMXN")) AndAlso Not String.IsNullOrEmpty(drCurrentRow("MontoPagoMXN")) AndAlso CDbl(drCurrentRow("MontoPagoMXN")) <> 0 Then
                Dim MontoPagoMXN As Double = drCurrentRow("MontoPagoMXN")
                Dim TipoCambioDR As Double = 0
                If Not IsDBNull(drCurrentRow("TipoCambioDR")) AndAlso Not String.IsNullOrEmpty(drCurrentRow("TipoCambioDR")) AndAlso CDbl(drCurrentRow("TipoCambioDR")) <> 0 Then
                    TipoCambioDR = drCurrentRow("TipoCambioDR")
                End If
                Dim Pagado As Double = MontoPagoMXN * TipoCambioDR
                Pagado = Math.Round(Pagado, 2)
                drCurrentRow("ImpPagado") = Pagado
                If Not IsDBNull(drCurrentRow("ImpSaldoAnt")) AndAlso Not String.IsNullOrEmpty(drCurrentRow("ImpSaldoAnt")) Then
                    drCurrentRow("ImpSaldoInsoluto") = drCurrentRow("ImpSaldoAnt") - Pagado
                End If

            End If

            ' SetColumnError marks the whole column, not one cell, so it is cleared before the
            ' loop and, once a row lacks a needed rate, the error stays set for the remaining rows.
            ' The currency comparison ignores case.
            If String.Compare(MonedaButtonEdit.EditValue, DocumentosGridView.GetRowCellValue(r, MonedaDRGridColumn), True) <> 0 AndAlso String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(r, TipoCambioDRGridColumn))) Then
                DocumentosGridView.SetColumnError(MonedaDRGridColumn, "Si la moneda es diferente a la moneda de pago es importante especificar el tipo de cambio.")
            End If

            'Calcula Total
            If Not IsDBNull(drCurrentRow("ImpPagado")) AndAlso Not String.IsNullOrEmpty(drCurrentRow("ImpPagado")) AndAlso CDbl(drCurrentRow("ImpPagado")) <> 0 Then
                ' Only rows whose currency differs from the payment currency (ignoring case) and
                ' that have a positive rate are divided; others count at face value. For example,
                ' 50 at 0.05 adds 1000, the same conversion FormIsValid applies.
                Dim TipoCambio As Double = 1
                If String.Compare(DocumentosGridView.GetRowCellValue(r, MonedaDRGridColumn), MonedaButtonEdit.EditValue, True) <> 0 AndAlso
                    Not String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(r, TipoCambioDRGridColumn))) AndAlso
                    CDbl(DocumentosGridView.GetRowCellValue(r, TipoCambioDRGridColumn)) > 0 Then
                    TipoCambio = DocumentosGridView.GetRowCellValue(r, TipoCambioDRGridColumn)
                End If
                ImpPagado += Convert.ToDouble(drCurrentRow("ImpPagado")) / TipoCambio

            End If
        Next

        ' Rounds the total to the payment currency's decimals, which is two when the currency is
        ' not found.
        Decimales = Me.Decimales(MonedaButtonEdit.Text)
        MontoSpinEdit.EditValue = Math.Round(ImpPagado, Decimales)
    End Sub

    ''' <summary>
    ''' Returns the Decimales of the first Monedas entry whose Clave equals the given code.
    ''' Assigning to the function name first makes 2 the result when nothing matches.
    ''' </summary>
    Public Overloads Function Decimales(ByVal Moneda As String) As Integer
        Decimales = 2
        Dim lCFDIMonedaInfo As New CLS_CFDIMonedaInfo

        lCFDIMonedaInfo = Monedas.Where(Function(x) x.Clave = Moneda).FirstOrDefault
        If lCFDIMonedaInfo IsNot Nothing Then
            Return CInt(lCFDIMonedaInfo.Decimales)
        End If
    End Function

    ''' <summary>
    ''' Opens a lookup over the CFDIFormaPago dataset. Choosing a row writes its Clave into the
    ''' field; a Nothing result leaves the field as it was.
    ''' </summary>
    Private Sub PerformHelpForma()
        Dim clase As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("CFDIFormaPago")
        Dim lRow As Object = Funciones.ayudaF4x_(clase.HeaderTable, "", "Forma de Pago", "Clave", "Clave", "Descripcion", "Descripcion", "", "", "", "")

        If lRow IsNot Nothing Then
            FormaPagoButtonEdit.Text = lRow("Clave")
        End If
    End Sub

    ''' <summary>
    ''' Uses the same lookup pattern as the payment-method help, over the CFDIMoneda dataset.
    ''' </summary>
    Private Sub PerformHelpMoneda()
        Dim clase As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("CFDIMoneda")
        Dim lRow As Object = Funciones.ayudaF4x_(clase.HeaderTable, "", "Moneda", "Clave", "Clave", "Descripcion", "Descripcion", "", "", "", "")

        If lRow IsNot Nothing Then
            MonedaButtonEdit.Text = lRow("Clave")
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the characters 0 to 9, in their original order. For example, "012-34 5" gives
    ''' "012345", and Nothing or an empty input gives an empty string.
    ''' </summary>
    Private Function SoloNumeros(ByVal NumeroCuenta As String) As String
        Dim Numeros As String = "0123456789"
        Dim Retorno As String = ""
        If Not String.IsNullOrEmpty(NumeroCuenta) Then
            For Each Caracter As Char In NumeroCuenta.ToCharArray
                If Numeros.Contains(Caracter) Then
                    Retorno &= Caracter
                End If
            Next
        End If
        Return Retorno
    End Function

    ''' <summary>
    ''' Finds help definitions described as AYUDA-CFDIPais and opens the first one against the
    ''' control that raised the event. When none is found, nothing happens.
    ''' </summary>
    Private Sub PerformCFDIPaisHelp(ByVal Sender As Object)
        Dim lBAL As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim lTabEst As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-CFDIPais"}
        Dim lList As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = lBAL.FindBy(lTabEst)
        If lList IsNot Nothing AndAlso lList.Count > 0 Then
            Dim PerformHelp As New WinForms.eBook.CLS_PERFORMHELP(Sender, lList(0), False, "", 0)
            PerformHelp.PerformHelp()
        End If
    End Sub

    Private Function ValidarMoneda(ByVal Moneda As String) As Boolean
        Return True
    End Function

End Class
