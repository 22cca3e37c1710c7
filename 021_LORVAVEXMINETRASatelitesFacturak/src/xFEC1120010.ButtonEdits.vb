' Handles the lookup editors and the document grid of a payment form: currency, payment method,
' issuing branch, bank account, fiscal residence, related UUID and the list of paid documents.
' Many handlers share the bEnableEvents flag as a reentrancy guard. They clear the flag, run a
' help or update call, then restore it in Finally along with the default cursor and an empty
' status message. Focusing a lookup posts an F4 hint through SetProgramMessage, and leaving it
' clears the hint. A currency change feeds ActualizaEquivalencia and ActualizaMonto, and removing
' a document subtracts its paid amount from the payment total.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Catalogos.PagosHelper
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib

Partial Public Class xFEC1120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Helper whose AyudaCuentasPago opens the bank-account lookup for the sender editor; the
    ''' account handlers below call it, so it must be assigned before they fire, otherwise the
    ''' resulting exception surfaces in their message box.
    ''' </summary>
    Private RecepcionDePagos As CLS_RecepcionPagos
    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind: the currency handler locks and unlocks the
    ''' rate editor, the account handler fills the beneficiary editor, and the grid view holds the
    ''' documents being paid.
    ''' </summary>
    Friend WithEvents TipoCambioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CtaBeneficiarioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DocumentosGridView As DevExpress.XtraGrid.Views.Grid.GridView
' Pago and Monedas are declared in xFEC1120010.vb and .2; built once there.
#If False Then
    Public Property Pago As CLS_Pago
    Public Property Monedas As List(Of CLS_CFDIMonedaInfo)
#End If

    ''' <summary>
    ''' EditValueChanging runs before the new value is committed, so every step reads e.NewValue;
    ''' EditValue would still hold the previous currency. Clearing bEnableEvents keeps other guarded
    ''' handlers from running while the updates below execute.
    ''' </summary>
    Private Sub MonedaButtonEdit_EditValueChanging(sender As Object, e As ChangingEventArgs) Handles MonedaButtonEdit.EditValueChanging
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' Codes other than MXN go through ValidarMoneda, and only a passing result clears
                ' an earlier error text; this comparison ignores case.
                If Not String.IsNullOrEmpty(e.NewValue) Then
                    If String.Compare(e.NewValue, "MXN", True) <> 0 Then
                        If Me.ValidarMoneda(e.NewValue) Then
                            MonedaButtonEdit.ErrorText = ""
                        End If
                    End If
                End If

                ' Unlocked on every change so that moving away from MXN makes the rate editable
                ' again.
                TipoCambioTextEdit.ReadOnly = False

                ' Only under CFDI 4.0 is the peso rate pinned to 1 and locked. This test is
                ' case-sensitive, so "mxn" skips validation above yet leaves the rate editable.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    If Not String.IsNullOrEmpty(e.NewValue) Then
                        If e.NewValue.ToString.Equals("MXN") Then
                            TipoCambioTextEdit.EditValue = 1
                            TipoCambioTextEdit.Text = 1
                            TipoCambioTextEdit.ReadOnly = True
                        End If
                    End If

                End If

                ' Equivalence is recalculated before the amount, and both receive the pending
                ' value rather than the committed one.
                Me.ActualizaEquivalencia(e.NewValue)
                Me.ActualizaMonto(e.NewValue)
            Catch ex As Exception
                MonedaButtonEdit.ErrorText = ex.Message
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Double-click, F4 and the button all open the payment-method help.
    ''' </summary>
    Private Sub FormaPagoTextEdit_DoubleClick(sender As Object, e As System.EventArgs) Handles FormaPagoButtonEdit.DoubleClick
        Me.PerformHelpForma()
    End Sub

    ''' <summary>
    ''' KeyData includes modifiers, so only plain F4 opens the help; Shift+F4 does not.
    ''' </summary>
    Private Sub FormaPagoTextEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FormaPagoButtonEdit.KeyDown
        If e.KeyData = Keys.F4 Then
            Me.PerformHelpForma()
        End If
    End Sub

    Private Sub FormaPagoButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles FormaPagoButtonEdit.ButtonClick
        Me.PerformHelpForma()
    End Sub

    Private Sub MonedaTextEdit_DoubleClick(sender As Object, e As System.EventArgs) Handles MonedaButtonEdit.DoubleClick
        Me.PerformHelpMoneda()
    End Sub

    ''' <summary>
    ''' The sender goes on to PerformHelpSucursal; formatting ex with {0} shows its full ToString,
    ''' stack trace included.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_DoubleClick(sender As Object, e As System.EventArgs) Handles LugarExpedicionButtonEdit.DoubleClick
        Try
            Me.PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnTextEdit_DoubleClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ExpedidoEnButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles LugarExpedicionButtonEdit.ButtonClick
        Try
            Me.PerformHelpSucursal(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExpedidoEnButtonEdit_ButtonClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The hint set on Enter is cleared again by the Leave handler.
    ''' </summary>
    Private Sub ExpedidoEnTextEdit_Enter(sender As Object, e As System.EventArgs) Handles LugarExpedicionButtonEdit.Enter
        Me.SetProgramMessage("<F4> Para ayuda de Sucursales.")
    End Sub

    Private Sub ExpedidoEnEdit_Leave(sender As Object, e As System.EventArgs) Handles LugarExpedicionButtonEdit.Leave
        Me.SetProgramMessage("")
    End Sub


    Private Sub MonedaButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles MonedaButtonEdit.ButtonClick
        Me.PerformHelpMoneda()
    End Sub

    ''' <summary>
    ''' As with the payment method, KeyData means only F4 without modifiers triggers the currency
    ''' help.
    ''' </summary>
    Private Sub MonedaTextEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MonedaButtonEdit.KeyDown
        If e.KeyData = Keys.F4 Then
            Me.PerformHelpMoneda()
        End If
    End Sub

    Private Sub FormaPagoTextEdit_Enter(sender As Object, e As System.EventArgs) Handles FormaPagoButtonEdit.Enter
        Me.SetProgramMessage("<F4> Para ayuda de formas de pago.")
    End Sub

    Private Sub FormaPagoTextEdit_Leave(sender As Object, e As System.EventArgs) Handles FormaPagoButtonEdit.Leave
        Me.SetProgramMessage("")
    End Sub

    Private Sub MonedaTextEdit_Enter(sender As Object, e As System.EventArgs) Handles MonedaButtonEdit.Enter
        Me.SetProgramMessage("<F4> Para ayuda de Monedas.")
    End Sub

    Private Sub MonedaTextEdit_Leave(sender As Object, e As System.EventArgs) Handles MonedaButtonEdit.Leave
        Me.SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Guarded with bEnableEvents and a wait cursor while the account lookup is open; errors are
    ''' only shown, not rethrown.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles CuentaPagoButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                RecepcionDePagos.AyudaCuentasPago(sender)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub CuentaPagoButtonEdit_DoubleClick(sender As Object, e As System.EventArgs) Handles CuentaPagoButtonEdit.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                RecepcionDePagos.AyudaCuentasPago(sender)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Looks up the chosen account by its code and copies its beneficiary account into
    ''' CtaBeneficiarioTextEdit. An empty code or an unknown account leaves that field unchanged.
    ''' This handler does not check bEnableEvents, so it also runs for values set while the flag is
    ''' off.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles CuentaPagoButtonEdit.EditValueChanged
        Me.Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Me.Name
        Try
            If Not String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                Dim CuentaContableBAL As New CLS_CuentaContableBAL

                Dim CuentaContableInfo As CLS_CuentaContableInfo = CuentaContableBAL.GetCuentaInfo(CuentaPagoButtonEdit.EditValue)

                If Not CuentaContableInfo Is Nothing Then
                    CtaBeneficiarioTextEdit.EditValue = CuentaContableInfo.CtaBeneficiario
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            Me.SetProgramMessage("")
            bEnableEvents = True
        End Try
    End Sub

    Private Sub CuentaPagoButtonEdit_Enter(sender As Object, e As System.EventArgs) Handles CuentaPagoButtonEdit.Enter
        Me.SetProgramMessage("<F4> Para ayuda de Cuentas de bancos.")
    End Sub

    ''' <summary>
    ''' KeyCode ignores modifiers, so Shift+F4 also opens the help here. Any other key still flips
    ''' the flag and the cursor briefly.
    ''' </summary>
    Private Sub CuentaPagoButtonEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CuentaPagoButtonEdit.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If e.KeyCode = Keys.F4 Then
                    RecepcionDePagos.AyudaCuentasPago(sender)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub CuentaPagoButtonEdit_Leave(sender As Object, e As System.EventArgs) Handles CuentaPagoButtonEdit.Leave
        Me.SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Country help for fiscal residence. All three entry points show the same message text, with
    ''' the throwing method taken from TargetSite.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles ResidenciaFiscalButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.PerformCFDIPaisHelp(sender)
            Catch ex As Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" & ex.TargetSite.Name & "): " & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ResidenciaFiscalButtonEdit_DoubleClick(sender As Object, e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.PerformCFDIPaisHelp(sender)
            Catch ex As Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" & ex.TargetSite.Name & "): " & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ResidenciaFiscalButtonEdit_Enter(sender As Object, e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.Enter
        Me.SetProgramMessage("<F4> Para ayuda de paises.")
    End Sub

    ''' <summary>
    ''' KeyCode again, so F4 with any modifier opens the country help.
    ''' </summary>
    Private Sub ResidenciaFiscalButtonEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ResidenciaFiscalButtonEdit.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If e.KeyCode = Keys.F4 Then
                    Me.PerformCFDIPaisHelp(sender)
                End If
            Catch ex As Exception
                MessageBox.Show("Error en la función ResidenciaFiscalButtonEdit_ButtonClick(" & ex.TargetSite.Name & "): " & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ResidenciaFiscalButtonEdit_Leave(sender As Object, e As System.EventArgs) Handles ResidenciaFiscalButtonEdit.Leave
        Me.SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Not guarded, so UUIDRelacionado follows every change to the text box, including changes made
    ''' from code.
    ''' </summary>
    Private Sub TextEditUUIDRelacionado_EditValueChanged(sender As Object, e As EventArgs) Handles TextEditUUIDRelacionado.EditValueChanged
        UUIDRelacionado = TextEditUUIDRelacionado.EditValue
    End Sub

    ''' <summary>
    ''' Only a check acts; clearing the box exits at once. The focused row handle is captured first
    ''' as the row to remove.
    ''' </summary>
    Private Sub DeleteRepositoryItemCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles DeleteRepositoryItemCheckEdit.CheckedChanged
        Dim Idx As Integer

        Idx = Me.DocumentosGridView.FocusedRowHandle

        If Not CType(sender, DevExpress.XtraEditors.CheckEdit).Checked Then Exit Sub

        ' At least one document must remain, so a grid with a single row refuses the deletion.
        If Me.DocumentosGridView.RowCount > 1 Then
            If DialogResult.Yes = MessageBox.Show(String.Format("¿Desea eliminar el comprobante con Folio [{0}]?",
                                                            Me.DocumentosGridView.GetRowCellValue(Idx, "Folio").ToString),
                                                      "Comprobante", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then

            ' The paid amount is read before DeleteRow, because the handle no longer refers to
            ' that row afterward. For example, a total of 1500 with ImpPagado 400 leaves 1100,
            ' written back as text.
            Dim iMontoARestar As Double = Me.DocumentosGridView.GetRowCellValue(Idx, "ImpPagado")
            Dim Monto As Double = CDbl(Me.MontoSpinEdit.Text) - iMontoARestar

            Me.DocumentosGridView.DeleteRow(Idx)

            Me.MontoSpinEdit.Text = Monto.ToString

            End If
        Else
            MessageBox.Show("Es necesario que almenos exista un comprobante para realizar un pago", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Asks first. After a Yes, AyudaUUIDCancelados runs before the relation fields are shown and
    ''' unlocked, so if it throws they stay hidden and read-only.
    ''' </summary>
    Private Sub BarButtonItemReferencia_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemReferencia.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If MessageBox.Show("¿Desea agregar Referencia de Pago Cancelado?", "Agregar Referencia", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    AyudaUUIDCancelados()
                    LayoutControlItemrelacionado.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    LayoutControlItemUUIDRel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    TextEditTipoRelacion.ReadOnly = False
                    TextEditUUIDRelacionado.ReadOnly = False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Forwards to the base implementation; every handler here posts or clears its status text
    ''' through this method.
    ''' </summary>
    Protected Overloads Sub SetProgramMessage(ByVal Message As String)
        MyBase.SetProgramMessage(Message)
    End Sub

End Class
