' Drives the payment-complement edit form: on load it fills the editors from the shared Pago
' object, loads the general configurations, resolves the issuing branch and binds the grid
' lookups. On save it copies the editors and every grid row back into Pago, logs any changed prior
' balance and closes with DialogResult.OK. While the user edits, the grid handlers round and
' validate each paid amount and recompute its remaining balance, and cell or exchange-rate changes
' recompute the totals through ActualizaMonto. Pago, Monedas and the optional ImpSaldoAntList must
' be assigned before the form loads, and bEnableEvents gates the save handler.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Enumerations
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Partial Public Class xFEC1120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Friend WithEvents LayoutControlItemrelacionado As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemUUIDRel As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents RibbonPageGroupHerramientas As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' Shows the name of the issuing branch; load hides it, disables it and sets it to "-" when no
    ''' branch code, name or id was supplied.
    ''' </summary>
    Friend WithEvents LugarExpedicionButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LugarExpedicionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem

' Pago is declared in xFEC1120010.vb; built once there.
#If False Then
    Public Property Pago As CLS_Pago
#End If
    ''' <summary>
    ''' Bound as the grid's currency lookup source, with Clave serving as both stored value and
    ''' displayed text; it must be filled before Load runs.
    ''' </summary>
    Public Property Monedas As List(Of CLS_CFDIMonedaInfo)
    ''' <summary>
    ''' Optional; when it is Nothing, loading runs without a wait form and nothing else changes.
    ''' </summary>
    Public Property SplashScreenManager3 As SplashScreenManager

#Region "Form"


    ''' <summary>
    ''' Read by position: save compares grid row N's ImpSaldoAnt with entry N, so its order must
    ''' match the grid rows. When Nothing, no comparison or logging happens.
    ''' </summary>
    Public Property ImpSaldoAntList As List(Of String)

    ''' <summary>
    ''' Showing the form and pumping messages first lets it paint before the slow data loads. Any
    ''' exception ends the load early with an information box, but the form stays open.
    ''' </summary>
    Private Sub xFEC1120010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Show()
            System.Windows.Forms.Application.DoEvents()
            Cursor = Cursors.WaitCursor

            If SplashScreenManager3 IsNot Nothing Then
                If Not SplashScreenManager3.IsSplashFormVisible Then
                    SplashScreenManager3.ShowWaitForm()
                End If
                SplashScreenManager3.SetWaitFormDescription("Cargando datos del Complemento...")
            End If

            gGeneralConfig = GeneraConfigBAL.LoadGeneralConfiguracion()
            SetProgramMessage("Obteniendo los metodos de pago...")
            dtMetodosDePago = New BusinessLayer.CLS_CFDIMetodoPagoBAL().GetSimpleHelpTable()
            RecepcionDePagos = New CLS_RecepcionPagos With {.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem}

            ' The CxC connection string is resolved only once and cached in gSinfConnectionString;
            ' if it is still empty after the lookup, loading stops with an error.
            If String.IsNullOrEmpty(gSinfConnectionString) Then
                gSinfConnectionString = GetSinfConnectionString()
            End If

            If String.IsNullOrEmpty(gSinfConnectionString) Then
                Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxC.")
            End If

            SetProgramMessage("Cargando la configuración general de CxC...")
            Dim oCLS_GeneralConfigBAL As New CoreFoundation.eBOOK.BusinessLayer.Sinf.CLS_GeneralConfigBAL() With {.ConnectionString = gSinfConnectionString}
            gSinfGeneralConfig = oCLS_GeneralConfigBAL.GetEntityObject()
            ' An Id of zero or less is treated the same as a missing configuration.
            If gSinfGeneralConfig Is Nothing OrElse gSinfGeneralConfig.Id <= 0 Then
                Throw New Exception("Error grave debido a que no se pudo obtener la configuración general de CxC.")
            End If

            ' With no postal code, name or branch id supplied, the place-of-issue editor is hidden
            ' and no branch is resolved, so S_SucursalInfo keeps its prior value.
            If String.IsNullOrEmpty(CodigoPostalSucursal) AndAlso String.IsNullOrEmpty(NombreSucursal) AndAlso String.IsNullOrEmpty(SucursalIDAux) Then
                LugarExpedicionLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                LugarExpedicionButtonEdit.Enabled = False
                LugarExpedicionButtonEdit.Text = "-"
            Else
                SucursalesInfo = SucursalBAL.GetSucursales()
                Dim oCLS_CompaniaBAL As CLS_CompaniaBAL
                If IsNothing(SucursalesInfo) Then
                    Throw New Exception("No se encuentran sucursales configuradas.")
                Else
                    ' Without an id, the branch is found by matching postal code, name and the
                    ' company's RFC; the first match sets the text, SucursalIDAux and
                    ' S_SucursalInfo.
                    If String.IsNullOrEmpty(SucursalIDAux) Then
                        oCLS_CompaniaBAL = New CLS_CompaniaBAL()
                        Dim oCLS_CompaniaInfo As CLS_CompaniaInfo = oCLS_CompaniaBAL.GetCompaniaInfo()

                        For Each oCLS_SurcursalInfo As CLS_SurcursalInfo In SucursalesInfo
                            If oCLS_SurcursalInfo.CodigoPostal = CodigoPostalSucursal AndAlso oCLS_SurcursalInfo.Nombre = NombreSucursal AndAlso oCLS_SurcursalInfo.Rfc = oCLS_CompaniaInfo.Rfc Then
                                LugarExpedicionButtonEdit.Text = oCLS_SurcursalInfo.Nombre
                                SucursalIDAux = oCLS_SurcursalInfo.Id
                                S_SucursalInfo = oCLS_SurcursalInfo
                                Exit For
                            End If
                        Next
                    Else
                        ' This local shadows the S_SucursalInfo field, which is why the assignment
                        ' below goes through Me.
                        Dim S_SucursalInfo As New CLS_SurcursalInfo
                        S_SucursalInfo = SucursalBAL.GetSucursal(SucursalIDAux)

                        If Not IsNothing(S_SucursalInfo) Then
                            LugarExpedicionButtonEdit.Text = S_SucursalInfo.Nombre
                            Me.S_SucursalInfo = S_SucursalInfo
                        End If
                    End If

                    ' Fallbacks: whatever is still unset is taken from the first branch in the
                    ' list, so a branch is always selected once this block runs.
                    If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
                        LugarExpedicionButtonEdit.Text = SucursalesInfo(0).Nombre
                    End If

                    If String.IsNullOrEmpty(SucursalIDAux) Then
                        SucursalIDAux = SucursalesInfo(0).Id
                    End If

                    If S_SucursalInfo Is Nothing Then
                        S_SucursalInfo = SucursalesInfo(0)
                    End If
                End If
            End If

            ' The payment's stored values seed the editors; the ordering account set here can be
            ' replaced below by the client's account.
            FechaPagoTextEdit.Text = Pago.FechaPago
            FormaPagoButtonEdit.Text = Pago.FormaDePagoP
            MonedaButtonEdit.Text = Pago.MonedaP
            TipoCambioTextEdit.Text = Pago.TipoCambioP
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
            Dim oCLS_ClientInfo As CLS_ClientInfo = New Client().GetClient(Pago.RFC)
            If oCLS_ClientInfo IsNot Nothing Then
                CuentaContableCliente = oCLS_ClientInfo.CveCtaContable
                ' The client's payment account is reduced to digits and left-padded with zeros to
                ' 10, e.g. "123-45" becomes "12345" then "0000012345"; longer or empty values are
                ' kept as they are.
                Dim nf As String = SoloNumeros(oCLS_ClientInfo.NumCtaPago)

                If Not String.IsNullOrEmpty(nf) AndAlso nf.Length < 10 Then
                    nf = $"{New String("0"c, 10 - nf.Length)}{nf}"
                End If

                CtaOrdenanteTextEdit.EditValue = nf
            End If

            ' Payment is refused when the client has no ledger account. If no client is found for
            ' the RFC, CuentaContableCliente keeps whatever value it already held.
            If String.IsNullOrEmpty(CuentaContableCliente) Then
                Throw New Exception($"No podrá realizar el pago de esta factura ya que el cliente [{Pago.RFC}] no tiene configurada una cuenta contable.")
            End If

            ' The payment-method lookup uses the table's second column as its value and its third
            ' column as its text.
            MetodoDePagoDRRepositoryItemLookUpEdit.DataSource = dtMetodosDePago
            MetodoDePagoDRRepositoryItemLookUpEdit.ValueMember = dtMetodosDePago.Columns.Item(1).ColumnName
            MetodoDePagoDRRepositoryItemLookUpEdit.DisplayMember = dtMetodosDePago.Columns.Item(2).ColumnName

            MonedaRepositoryItemLookUpEdit.DataSource = Monedas
            MonedaRepositoryItemLookUpEdit.ValueMember = "Clave"
            MonedaRepositoryItemLookUpEdit.DisplayMember = "Clave"

            dtCuentasBanco = RecepcionDePagos.GetCuentasBanco()

            ' The first bank account returned becomes the default payment account.
            If dtCuentasBanco IsNot Nothing AndAlso dtCuentasBanco.Rows.Count > 0 Then
                CuentaPagoButtonEdit.EditValue = dtCuentasBanco.Rows.Item(0).Item("CveCtaContable").ToString.Trim()
            End If

            ' For the generic foreign RFC with no tax residence set, the residence and
            ' registration-number editors are unlocked so they can be entered.
            If String.Compare("XEXX010101000", RFCTextEdit.Text, True) = 0 AndAlso String.IsNullOrEmpty(ResidenciaFiscalButtonEdit.EditValue) Then
                ResidenciaFiscalButtonEdit.Properties.ReadOnly = False
                NumRegIdTextEdit.Properties.ReadOnly = False
            End If

            ' A nonzero Id means the payment already exists, so its header and bank fields are
            ' locked; the grid is not locked here.
            If Pago.Id <> 0 Then
                FechaPagoTextEdit.ReadOnly = True
                FormaPagoButtonEdit.Enabled = False
                MonedaButtonEdit.Enabled = False
                TipoCambioTextEdit.ReadOnly = True
                MontoSpinEdit.ReadOnly = True
                NumOperacionTextEdit.ReadOnly = True
                RfcEmisorCtaOrdTextEdit.ReadOnly = True
                NomBancoOrdExtTextEdit.ReadOnly = True
                CtaOrdenanteTextEdit.ReadOnly = True
                RfcEmisorCtaBenTextEdit.ReadOnly = True
                CtaBeneficiarioTextEdit.ReadOnly = True
                TipoCadPagoTextEdit.ReadOnly = True
                CertPagoTextEdit.ReadOnly = True
                CadPagoTextEdit.ReadOnly = True
                SelloPagoTextEdit.ReadOnly = True
                TextEditTipoRelacion.ReadOnly = True
                TextEditUUIDRelacionado.ReadOnly = True
            End If

            FormNameBarStaticItem.Caption = Name

            ' Applies the currency rules to the loaded currency after every editor has been
            ' filled.
            ValidarMoneda(MonedaButtonEdit.EditValue)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            ' Runs even when loading failed, so the save handler and other gated handlers are
            ' enabled in every case.
            bEnableEvents = True
            If SplashScreenManager3 IsNot Nothing AndAlso SplashScreenManager3.IsSplashFormVisible Then
                SplashScreenManager3.CloseWaitForm()
            End If
        End Try
    End Sub

#End Region

#Region "Barra de herramientas"

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        ' bEnableEvents blocks re-entry while a save is running, and it is restored in Finally.
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            ' Moving focus to the ribbon takes it off the grid, so a cell still being edited is
            ' closed and validated before the rows are read.
            RibbonControl.Focus()
            If FormIsValid() Then
                Dim dRow As DataRow
                Dim lDoctoRelacionado As List(Of CLS_DoctoRelacionado)
                Dim iCounter As Integer

                Decimales(MonedaButtonEdit.Text)

                Pago.CuentaPago = CuentaPagoButtonEdit.EditValue
                Pago.FechaPago = FechaPagoTextEdit.Text
                Pago.FormaDePagoP = FormaPagoButtonEdit.Text
                Pago.MonedaP = MonedaButtonEdit.Text
                Pago.TipoCambioP = TipoCambioTextEdit.Text
                ' A non-empty exchange rate is stored with six decimals, e.g. "17.5" becomes
                ' "17.500000".
                If TipoCambioTextEdit.Text <> "" Then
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

                ' Rebuilds the related-document list from the grid's data rows in display order,
                ' replacing whatever Pago.Documentos held before.
                lDoctoRelacionado = New List(Of CLS_DoctoRelacionado)
                For iCounter = 0 To DocumentosGridView.DataRowCount - 1
                    Dim obj As CLS_DoctoRelacionado
                    obj = New CLS_DoctoRelacionado
                    dRow = DocumentosGridView.GetDataRow(iCounter)

                    obj.Id = dRow.Item("Id")
                    obj.IdDocumento = dRow.Item("IdDocumento")
                    obj.Serie = dRow.Item("Serie")
                    obj.Folio = dRow.Item("Folio")
                    obj.MonedaDR = dRow.Item("MonedaDR")

                    ' A row's exchange rate is formatted to six decimals first, but an MXN row
                    ' then takes the raw cell value, so "1" stays "1" instead of "1.000000".
                    If dRow.Item("TipoCambioDR") <> "" Then
                        obj.TipoCambioDR = FormatNumber(Convert.ToDouble(dRow.Item("TipoCambioDR")), 6)
                    End If

                    If String.Compare(dRow.Item("MonedaDR"), "MXN", True) = 0 Then
                        obj.TipoCambioDR = dRow.Item("TipoCambioDR")
                    End If

                    obj.MetodoDePagoDR = dRow.Item("MetodoDePagoDR")
                    obj.NumParcialidad = dRow.Item("NumParcialidad")
                    obj.ImpSaldoAnt = dRow.Item("ImpSaldoAnt")
                    obj.ImpPagado = dRow.Item("ImpPagado")
                    obj.ImpSaldoInsoluto = dRow.Item("ImpSaldoInsoluto")
                    obj.TipoCambioFactura = dRow.Item("TipoCambioFactura")
                    obj.ObjetoImpDR = dRow.Item("ObjetoImpDR")
                    lDoctoRelacionado.Add(obj)

                    ' A row whose prior balance differs from the value captured for the same
                    ' position is written to the log.
                    If Not IsNothing(ImpSaldoAntList) AndAlso obj.ImpSaldoAnt <> ImpSaldoAntList.Item(iCounter) Then
                        ' Logging failures are swallowed so they never block the save.
                        Try
                            Dim c As New CLS_Bitacora
                            c.PushBitacora(1, CLS_BitacoraInfo.eType.Modificar,
                                           $"Se modifica el ImpSaldoAnt de {ImpSaldoAntList.Item(iCounter)} a {obj.ImpSaldoAnt} en factura {obj.Serie}{obj.Folio}")
                        Catch ex As Exception
                        End Try

                    End If
                Next

                Pago.Documentos = lDoctoRelacionado
                Dim Scucursal As New CLS_SurcursalInfo
                If Not IsNothing(S_SucursalInfo) Then
                    ' If the selected branch id no longer matches the stored branch, the branch is
                    ' reloaded by id; a failed lookup keeps the previous branch.
                    If SucursalIDAux.Trim <> S_SucursalInfo.Id.ToString.Trim Then
                        Scucursal = SucursalBAL.GetSucursal(SucursalIDAux)
                        If Not IsNothing(Scucursal) Then
                            S_SucursalInfo = Scucursal
                        End If
                    End If
                End If

                ' Close runs only after FormIsValid passes; a failed validation leaves the form
                ' open with the edits already copied into Pago.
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
    End Sub

#End Region

#Region "Documentos list"

    Private Sub DocumentosGridView_ShowingEditor(sender As Object, e As ComponentModel.CancelEventArgs) Handles DocumentosGridView.ShowingEditor
    End Sub

    ''' <summary>
    ''' Validates only the paid-amount column. It rejects empty or non-positive values, rounds to
    ''' the decimals of the row's currency, and rejects amounts above the prior balance. For
    ''' example, with 2 decimals and a prior balance of 1000, 250.456 becomes 250.46 and the
    ''' remaining balance becomes 749.54.
    ''' </summary>
    Private Sub DocumentosGridView_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles DocumentosGridView.ValidatingEditor
        If DocumentosGridView.FocusedColumn.FieldName = "ImpPagado" Then
            Dim iDecimales As Integer
            Dim dSaldoInsoluto As Double

            ' ErrorMessage is reset first, so it holds only the text of the latest rejection.
            ErrorMessage = Nothing

            If e.Value Is Nothing OrElse e.Value.ToString = "" OrElse e.Value <= 0 Then
                e.Valid = False
                e.ErrorText = "El importe pagado debe ser mayor a 0"
                ErrorMessage = e.ErrorText
                Return
            End If

            iDecimales = 2
            ' The result of Decimales for the row's currency replaces the default of 2.
            iDecimales = Decimales(DocumentosGridView.GetRowCellValue(DocumentosGridView.FocusedRowHandle, DocumentosGridView.Columns.Item("MonedaDR")))

            e.Value = Math.Round(Convert.ToDouble(e.Value), iDecimales)

            ' The prior balance is rounded in place too, so both the comparison and the
            ' subtraction use the same precision.
            DocumentosGridView.SetFocusedRowCellValue(ImpSaldoAntGridColumn, Math.Round(Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn)), iDecimales))

            dSaldoInsoluto = Convert.ToDouble(DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn)) - e.Value

            If e.Value > DocumentosGridView.GetFocusedRowCellValue(ImpSaldoAntGridColumn) Then
                e.Valid = False
                e.ErrorText = "El importe pagado no puede ser mayor al saldo anterior"
                ErrorMessage = e.ErrorText
                Return
            End If

            ' The remaining balance is written only for an accepted amount; a rejected edit leaves
            ' the row's balance unchanged.
            DocumentosGridView.SetFocusedRowCellValue(ImpSaldoInsolutoGridColumn, Math.Round(dSaldoInsoluto, iDecimales))
        End If
    End Sub

    ''' <summary>
    ''' Any committed cell change recomputes the payment total.
    ''' </summary>
    Private Sub DocumentosGridView_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles DocumentosGridView.CellValueChanged
        ActualizaMonto("")

    End Sub

    ''' <summary>
    ''' A new exchange rate changes both the total and the converted equivalence for the selected
    ''' currency.
    ''' </summary>
    Private Sub TipoCambioTextEdit_TextChanged(sender As Object, e As EventArgs) Handles TipoCambioTextEdit.TextChanged
        ActualizaMonto("")
        ActualizaEquivalencia(MonedaButtonEdit.EditValue)
    End Sub

    ''' <summary>
    ''' Recomputes the total like the grid handler does, but it has no Handles clause, so it runs
    ''' only when it is attached with AddHandler.
    ''' </summary>
    Private Sub MonedaTextEdit_EditValueChanged(sender As Object, e As EventArgs)
        ActualizaMonto("")
    End Sub

#End Region

End Class
