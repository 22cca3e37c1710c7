' Validates and fills a payment receipt form whose grid lists the documents being paid.
' SetDocuments reloads gGeneralConfig and binds a DataTable of documents to the grid.
' ActualizaEquivalencia and ActualizaMonto recompute each row's TipoCambioDR and the payment
' total, rounded by Decimales. FormIsValid reads the same grid rows and config to check header
' fields, each row and the converted sum against Monto. PerformHelpSucursal and
' PerformHelpSucursal2 open branch lookups that set SucursalIDAux or the Expedido En postal code.
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Partial Public Class xFEC1120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Holds the branch found by PerformHelpSucursal from the key read back from the control's Tag;
    ''' its Id is copied into SucursalIDAux.
    ''' </summary>
    Private SucursalInfo As CLS_SurcursalInfo

    ''' <summary>
    ''' When this table is set and has rows, FormIsValid accepts only a payment account equal to one
    ''' of its CVECTACONTABLE values; when it is Nothing or empty, that check is skipped.
    ''' </summary>
    Private dtCuentasBanco As DataTable

    Friend WithEvents FechaPagoTextEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents CtaOrdenanteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DocumentsGrid As DevExpress.XtraGrid.GridControl

    ''' <summary>
    ''' Runs its checks in a fixed order and stops at the first failure, focusing the offending
    ''' control or grid cell before throwing. It never returns False: success returns True, and
    ''' every failure reaches the caller as an exception whose message is the one thrown here. The
    ''' Catch rewraps it into a new Exception carrying only that message.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try

            ' The customer's ledger account is checked before any form field, and the message
            ' names the payer's RFC.
            If String.IsNullOrEmpty(CuentaContableCliente) Then
                Throw New Exception(String.Format("No podrá realizar el pago de esta factura ya que el cliente [{0}] no tiene configurada una cuenta contable.", Pago.RFC))
            End If

            If String.IsNullOrEmpty(LugarExpedicionButtonEdit.Text) Then
                LugarExpedicionButtonEdit.Focus()
                Throw New Exception("El campo Expedido En es obligatorio.")
            End If

            ' EditValue is tested for Nothing first, so the later ToString on it in the bank
            ' account match cannot fail on a missing value.
            If CuentaPagoButtonEdit.EditValue Is Nothing OrElse String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                CuentaPagoButtonEdit.Focus()
                Throw New Exception("Debe indicar cual es la cuenta donde se recibirá el pago.")
            End If

            If dtCuentasBanco IsNot Nothing AndAlso dtCuentasBanco.Rows.Count > 0 Then
                ' The match is an exact, case-sensitive string comparison between the account's
                ' text and each row's CVECTACONTABLE.
                If Not dtCuentasBanco.AsEnumerable().Any(Function(row) CuentaPagoButtonEdit.EditValue.ToString = row.Field(Of String)("CVECTACONTABLE")) Then
                    CuentaPagoButtonEdit.Focus()
                    Throw New Exception("Debe selecionar una cuenta válida donde se recibirá el pago.")
                End If
            End If

            If String.IsNullOrEmpty(FechaPagoTextEdit.Text) Then
                FechaPagoTextEdit.Focus()
                Throw New Exception("El campo FechaPago es obligatorio.")
            End If

            ' Text was already confirmed non-empty, so EditValue is read here as the chosen
            ' payment date.
            Dim Fecha As Date = FechaPagoTextEdit.EditValue
            Dim Today As New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
            ' Today is midnight of the current day, so any date before midnight at the start of
            ' tomorrow is accepted. Dates from that point on are rejected.
            If Fecha >= Today.AddDays(1) Then
                FechaPagoTextEdit.Focus()
                Throw New Exception(String.Format("La fecha de pago no puede ser mayor a la fecha de hoy. [{0}] es mayor a [{1}].", FechaPagoTextEdit.Text, Now.ToString("yyyy-MM-ddTHH:mm:ss")))
            End If

            If String.IsNullOrEmpty(FormaPagoButtonEdit.Text) Then
                FormaPagoButtonEdit.Focus()
                Throw New Exception("El campo FormaPago es obligatorio.")
            End If

            If String.IsNullOrEmpty(MonedaButtonEdit.Text) Then
                MonedaButtonEdit.Focus()
                Throw New Exception("El campo Moneda es obligatorio.")
            End If

            If String.IsNullOrEmpty(MontoSpinEdit.EditValue) Then
                MontoSpinEdit.Focus()
                Throw New Exception("El campo Monto es obligatorio.")
            End If

            ' Runs after the required check, so an empty currency reports the required message
            ' instead of this one.
            If MonedaButtonEdit.Text = "XXX" Then
                MonedaButtonEdit.Focus()
                Throw New Exception("Moneda no debe contener el valor XXX")
            End If

            ' Only emptiness is checked for non-MXN currencies; the rate's numeric value is not
            ' tested here.
            If MonedaButtonEdit.Text <> "MXN" AndAlso TipoCambioTextEdit.Text = "" Then
                TipoCambioTextEdit.Focus()
                Throw New Exception("Si la Moneda es diferente de MXN, debe existir información en el atributo TipoCambio")
            End If

            ' Under CFD version 3.3 an MXN payment carries no TipoCambio; under 4.0 a rate given
            ' must be 1 (a saved payment holds it as 1.000000).
            If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso MonedaButtonEdit.Text = "MXN" AndAlso TipoCambioTextEdit.Text <> "" AndAlso Val(TipoCambioTextEdit.Text) <> 1 Then
                ' Val reads the leading number in the text, so text that does not start with a
                ' number gives 0 and is rejected.
                TipoCambioTextEdit.Focus()
                Throw New Exception("Si la Moneda es MXN, el atributo TipoCambio debe contener el valor 1")
            End If

            ' For the listed payment form codes the payer and beneficiary account fields are kept;
            ' any other code clears both, so passing validation can change what the form holds.
            Select Case FormaPagoButtonEdit.EditValue
                Case "02", "03", "04", "05", "06", "28", "29"

                Case Else
                    CtaOrdenanteTextEdit.EditValue = String.Empty
                    CtaBeneficiarioTextEdit.EditValue = String.Empty
            End Select

            ' The default of 2 is replaced at once by Decimales, which itself yields 2 for a
            ' currency missing from Monedas.
            Dim DecimalesPago As Integer = 2
            DecimalesPago = Decimales(MonedaButtonEdit.Text)
            Dim Monto As Double = 0.0


            ' Each row check focuses row i and a column picked by its visible index (0, 3, 5, 4,
            ' 6, 8), then opens the editor; hiding or reordering grid columns changes which cell
            ' receives focus.
            For i As Integer = 0 To DocumentosGridView.DataRowCount - 1
                Dim dr As DataRow
                dr = DocumentosGridView.GetDataRow(i)

                If String.IsNullOrEmpty(dr("IdDocumento")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns.Item(0)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo IdDocumento es obligatorio.")
                End If

                If String.IsNullOrEmpty(dr("MonedaDR")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns.Item(3)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo MonedaDR es obligatorio.")
                End If

                If String.IsNullOrEmpty(dr("MetodoDePagoDR")) Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns.Item(5)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo MetodoDePagoDR es obligatorio.")
                End If

                If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    ' Example under 4.0 with MonedaP USD: a MXN row with empty TipoCambioDR fails,
                    ' and a USD row passes only when TipoCambioDR is compared as text and equals
                    ' "1", which is what ActualizaEquivalencia writes for same-currency rows.
                    If (dr("MonedaDR") <> MonedaButtonEdit.EditValue AndAlso dr("TipoCambioDR") = "") OrElse (dr("MonedaDR") = MonedaButtonEdit.EditValue AndAlso dr("TipoCambioDR") <> "1") Then
                        DocumentosGridView.FocusedRowHandle = i
                        DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns.Item(4)
                        DocumentosGridView.ShowEditor()
                        Throw New Exception("Si el valor de MonedaDR es diferente al valor registrado en el atributo MonedaP, se debe registrar información en el atributo TipoCambioDR, en otro caso, se debe registrar el valor 1 en el atributo TipoCambioDR.")
                    End If
                End If

                ' A PPD row must carry all three of NumParcialidad, ImpSaldoAnt and
                ' ImpSaldoInsoluto; any one empty fails it.
                If dr("MetodoDePagoDR") = "PPD" AndAlso (dr("NumParcialidad") = "" Or dr("ImpSaldoAnt") = "" Or dr("ImpSaldoInsoluto") = "") Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns.Item(6)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("Si el valor de MetodoDePagoDR es PPD (Pago en parcialidades) se deben registrar los atributos NumParcialidad, ImpSaldoAnt e ImpSaldoInsoluto.")
                End If

                ' ImpPagado is stored as text and converted here; zero or negative amounts are
                ' rejected before they enter the sum.
                If Convert.ToDouble(dr("ImpPagado")) <= 0 Then
                    DocumentosGridView.FocusedRowHandle = i
                    DocumentosGridView.FocusedColumn = DocumentosGridView.VisibleColumns.Item(8)
                    DocumentosGridView.ShowEditor()
                    Throw New Exception("El campo ImpPagado debe ser mayor a 0.")
                End If

                ' Each row adds ImpPagado divided by its TipoCambioDR, or by 1 when that is empty;
                ' for example ImpPagado 1000 with TipoCambioDR "20" adds 50.
                Monto += (Convert.ToDouble(dr("ImpPagado")) / Convert.ToDouble(IIf(dr("TipoCambioDR") <> "", dr("TipoCambioDR"), "1")))

            Next

            Dim MontoRegistrado, MontoPagado As Double

            MontoRegistrado = Convert.ToDouble(MontoSpinEdit.EditValue)
            ' The sum is rounded to the payment currency's decimal places before it is compared
            ' with Monto.
            MontoPagado = Math.Round(Monto, DecimalesPago)

            ' A difference up to 0.1 is accepted: Monto 50.00 against a sum of 50.05 passes,
            ' against 50.20 fails. With no rows in the grid the total is not compared at all.
            If DocumentosGridView.DataRowCount > 0 AndAlso Math.Abs(MontoRegistrado - MontoPagado) > 0.1 Then
                Throw New Exception("El Monto es diferente a la Suma de ImpPagado tomando en cuenta los cambios de moneda en ambos campos.")
            End If

            ' A pending ErrorMessage on the form stops validation even when every field above
            ' passed.
            If ErrorMessage IsNot Nothing Then
                Throw New Exception(ErrorMessage)
            End If

            Dim projectVariablesBAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            projectVariablesBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            projectVariablesBAL.ConnectionString = gSinfConnectionString
            ' Month and year of the accounting process period come from project variables read
            ' through gSinfConnectionString.
            Dim mesActual As Integer = projectVariablesBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso").NumeroValue
            Dim anioActual As Integer = projectVariablesBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso").NumeroValue

            ' The DateTime constructor throws if the stored month is outside 1 to 12, and that
            ' message reaches the caller through the Catch.
            Dim FechaActual As New DateTime(anioActual, mesActual, 1)

            ' The account's existence in the chart of accounts is checked last, after every
            ' in-form check has passed.
            If Not String.IsNullOrEmpty(CuentaPagoButtonEdit.EditValue) Then
                Dim cuentaContableBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                If cuentaContableBAL.GetCuentaInfo(CuentaPagoButtonEdit.EditValue) Is Nothing Then
                    CuentaPagoButtonEdit.Focus()
                    Throw New Exception("El campo Cuenta Pago debe contener una Cuenta Contable valida")
                End If
            End If

            Return True


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reloads gGeneralConfig first, since FormIsValid reads its CFD version, then replaces the
    ''' grid's data source with a new table on each call. Amounts and rates are text columns so
    ''' FormIsValid's empty-string checks apply to them; TipoCambioFactura is decimal because
    ''' ActualizaEquivalencia divides by it.
    ''' </summary>
    Public Sub SetDocuments(Documents As List(Of CLS_DoctoRelacionado))

        gGeneralConfig = GeneraConfigBAL.LoadGeneralConfiguracion
        Dim OperacionInfo As New CLS_OperacionInfo
        Dim ComprobanteInfo As New CLS_ComprobanteInfo
        Dim ComprobanteDAO As New CLS_ComprobanteDAO
        Dim OperacionBAL As New CLS_OperacionBAL

        Dim dtDocumentos As New DataTable
        dtDocumentos.Columns.Add("Id", System.Type.GetType("System.Int64"))
        dtDocumentos.Columns.Add("IdDocumento", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("Serie", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("Folio", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("MonedaDR", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("TipoCambioFactura", System.Type.GetType("System.Decimal"))
        dtDocumentos.Columns.Add("TipoCambioDR", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("MetodoDePagoDR", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("NumParcialidad", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("ImpSaldoAnt", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("ImpPagado", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("ImpSaldoInsoluto", System.Type.GetType("System.String"))
        dtDocumentos.Columns.Add("ObjetoImpDR", System.Type.GetType("System.String"))

        ' One row per document in list order; an empty list binds an empty table, and FormIsValid
        ' then skips the total check.
        For Each Document As CLS_DoctoRelacionado In Documents
            Dim dr As DataRow = dtDocumentos.NewRow
            dr("Id") = Document.Id
            dr("IdDocumento") = Document.IdDocumento
            dr("Serie") = Document.Serie
            dr("Folio") = Document.Folio
            dr("MonedaDR") = Document.MonedaDR
            dr("TipoCambioDR") = Document.TipoCambioDR
            dr("MetodoDePagoDR") = Document.MetodoDePagoDR
            dr("NumParcialidad") = Document.NumParcialidad
            dr("ImpSaldoAnt") = Document.ImpSaldoAnt
            dr("ImpPagado") = Document.ImpPagado
            dr("ImpSaldoInsoluto") = Document.ImpSaldoInsoluto
            dr("TipoCambioFactura") = Document.TipoCambioFactura
            dr("ObjetoImpDR") = Document.ObjetoImpDR
            dtDocumentos.Rows.Add(dr)
        Next

        DocumentsGrid.DataSource = dtDocumentos

    End Sub

    ''' <summary>
    ''' Does nothing unless both the payment currency and its rate are set. Rows in another currency
    ''' get TipoCambioDR = Round(payment rate / TipoCambioFactura, 2), so rate 20 with
    ''' TipoCambioFactura 1 gives 20; rows in the payment currency get 1, which satisfies the 4.0
    ''' row rule in FormIsValid.
    ''' </summary>
    Private Sub ActualizaEquivalencia(Optional ByVal divisa As String = "")
        If MonedaButtonEdit.EditValue Is Nothing OrElse String.IsNullOrWhiteSpace(TipoCambioTextEdit.Text) Then
            Exit Sub
        End If
        For i As Integer = 0 To DocumentosGridView.DataRowCount - 1
            Dim dr As DataRow = DocumentosGridView.GetDataRow(i)
            ' The default currency is filled from the first row onward and reused for the rest,
            ' since divisa stays set after the first pass.
            If String.IsNullOrWhiteSpace(divisa) Then
                divisa = MonedaButtonEdit.EditValue.ToString.ToUpper
            End If
            If divisa.ToUpper <> dr("MonedaDR").ToString.ToUpper Then
                DocumentosGridView.SetRowCellValue(i, "TipoCambioDR", Math.Round(TipoCambioTextEdit.Text / dr("TipoCambioFactura"), 2))
            Else
                DocumentosGridView.SetRowCellValue(i, "TipoCambioDR", 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recomputes Monto as the sum of each row's ImpPagado divided by its rate, in step with the
    ''' sum FormIsValid checks. Example for a USD payment: a MXN row with ImpPagado 1000 and
    ''' TipoCambioDR 20 gives 50, plus a USD row of 30 gives 80, rounded to the USD places. A row in
    ''' the payment currency is divided by 1 whatever its TipoCambioDR holds.
    ''' </summary>
    Private Sub ActualizaMonto(Optional ByVal divisa As String = "")
        Dim montonuevo As Double = 0
        Dim DecimalesPago As Integer = 0
        If String.IsNullOrWhiteSpace(divisa) Then
            divisa = MonedaButtonEdit.EditValue
        End If

        ' Clears any earlier column error before rescanning, so the message only reappears if some
        ' row still lacks a rate.
        DocumentosGridView.SetColumnError(MonedaDRGridColumn, "")
        For i As Integer = 0 To DocumentosGridView.DataRowCount - 1
            Dim dr As DataRow = DocumentosGridView.GetDataRow(i)

            If 0 <> String.Compare(divisa, CType(DocumentosGridView.GetRowCellValue(i, MonedaDRGridColumn), String), True) AndAlso String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(i, TipoCambioDRGridColumn))) Then
                ' The error is set on the column, not the cell, and stays once any row lacks an
                ' exchange rate.
                DocumentosGridView.SetColumnError(MonedaDRGridColumn, "Si la moneda es diferente a la moneda de pago es importante especificar el tipo de cambio.")
            End If

            ' Rows whose ImpPagado is null, empty or zero add nothing to the total.
            If Not IsDBNull(dr("ImpPagado")) AndAlso Not String.IsNullOrEmpty(dr("ImpPagado")) AndAlso Not CDbl(dr("ImpPagado")) = 0 Then
                Dim TipoCambioDoctoRel As Double = 1.0
                If String.Compare(CType(DocumentosGridView.GetRowCellValue(i, MonedaDRGridColumn), String), divisa, True) <> 0 Then
                    If Not String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(i, TipoCambioDRGridColumn))) Then
                        ' A missing or non-positive rate leaves the divisor at 1 instead of
                        ' dividing by it.
                        If CType(DocumentosGridView.GetRowCellValue(i, TipoCambioDRGridColumn), Double) > 0 Then
                            TipoCambioDoctoRel = CType(DocumentosGridView.GetRowCellValue(i, TipoCambioDRGridColumn), Double)
                        End If
                    End If
                End If
                montonuevo += (Convert.ToDouble(dr("ImpPagado")) / TipoCambioDoctoRel)
            End If
        Next

        DecimalesPago = Decimales(divisa)

        MontoSpinEdit.EditValue = Math.Round(montonuevo, DecimalesPago)
    End Sub

    ''' <summary>
    ''' Returns the Decimales of the first entry in Monedas whose Clave exactly equals Moneda, or 2
    ''' when none matches, including when Moneda is empty.
    ''' </summary>
    Public Function Decimales(ByVal Moneda As String) As Integer
        Dim GetMonedaInfo As CLS_CFDIMonedaInfo
        Decimales = 2
        GetMonedaInfo = New CLS_CFDIMonedaInfo
        GetMonedaInfo = Monedas.Where(Function(m) m.Clave = Moneda).FirstOrDefault()
        If GetMonedaInfo IsNot Nothing Then
            Decimales = GetMonedaInfo.Decimales
        End If
    End Function


    ''' <summary>
    ''' Saves the control's Tag, opens the branch help, then reads sender.Tag back. When the Tag now
    ''' holds a non-empty value other than "SUCURSAL", that value is used to look up the branch,
    ''' SucursalIDAux is set if found, and the saved Tag is put back. When it reads "SUCURSAL",
    ''' nothing is loaded and the Tag is left as it is.
    ''' </summary>
    Private Sub PerformHelpSucursal(ByVal sender As Object)
        Dim control As Control = TryCast(sender, Control)

        If control IsNot Nothing Then
            Dim lCurrCtrl As String = control.Tag
            Me.CargarAyuda(sender, "eFact_Sucursales", Me.CargarCamposAyudaSucursal)



            If sender.Tag.ToString <> "SUCURSAL" Then
                If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                    SucursalInfo = SucursalBAL.GetSucursal(sender.Tag.ToString)
                    If SucursalInfo IsNot Nothing Then
                        SucursalIDAux = SucursalInfo.Id
                    End If
                End If
                sender.Tag = lCurrCtrl
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the help columns Nombre, Municipio, CodigoPostal and Estado in that order, each as a
    ''' Source field and each as a new instance. Any failure is rethrown with the method name
    ''' prefixed to its message.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CLS_Template_Field_Collection

        Try
            Dim lFields As New CLS_Template_Field_Collection
            Dim lField As New CLS_Template_Fields()

            lField.FieldName = "Nombre"
            lField.Description = "Sucursal"
            lField.BaseField = CLS_Template_Fields.BaseFields.Source
            lFields.Add(lField)

            lField = New CLS_Template_Fields
            lField.FieldName = "Municipio"
            lField.Description = "Municipio"
            lField.BaseField = CLS_Template_Fields.BaseFields.Source
            lFields.Add(lField)

            lField = New CLS_Template_Fields
            lField.FieldName = "CodigoPostal"
            lField.Description = "Codigo Postal"
            lField.BaseField = CLS_Template_Fields.BaseFields.Source
            lFields.Add(lField)



            lField = New CLS_Template_Fields
            lField.FieldName = "Estado"
            lField.Description = "Estado"
            lField.BaseField = CLS_Template_Fields.BaseFields.Source
            lFields.Add(lField)


            Return lFields


        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Opens a lookup over the eFact_Sucursales header table showing CodigoPostal and RFC. When a
    ''' row is chosen, its postal code fills Expedido En, which FormIsValid requires; when the
    ''' lookup returns Nothing, the field is left unchanged.
    ''' </summary>
    Private Sub PerformHelpSucursal2()

        Dim fGetCiudadGeneralInfo As Object = Nothing


        Dim CamposAyuda As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
        CamposAyuda = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eFact_Sucursales")
        fGetCiudadGeneralInfo = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(CamposAyuda.HeaderTable, String.Empty, "Sucursales", "CodigoPostal", "Codigo Postal", "RFC", "RFC", "", "", "", "")


        If Not fGetCiudadGeneralInfo Is Nothing Then
            LugarExpedicionButtonEdit.Text = fGetCiudadGeneralInfo("CodigoPostal")
        End If

    End Sub

End Class
