' Builds and totals the related-document lines of a payment form, and backs its lookup and
' validation helpers. SetDocuments reloads gGeneralConfig, turns the document list into a
' DataTable and binds it to DocumentsGrid. ActualizaMonto reads the grid's rows back, converts
' each amount into the payment currency and rounds the sums to the decimals that Decimales finds
' for that currency. The four tip columns exist only when TipoPagoClientes is not NoManejar, so
' ActualizaMonto must run under the same setting the table was built with. The remaining routines
' fill the form-of-payment and currency fields from lookup dialogs, keep only digits, open the
' country help and check the exchange-gain and exchange-loss accounts for currencies other than
' MXN.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class xFEC1120110
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Read by ValidarMoneda for the exchange-gain and exchange-loss account keys, and it must be
    ''' loaded before that check runs.
    ''' </summary>
    Private gSinfGeneralConfig As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo

    Friend WithEvents DocumentsGrid As DevExpress.XtraGrid.GridControl

    Public Sub SetDocuments(Documents As List(Of EntityObjects.Complementos.CLS_DoctoRelacionado))
        ' The configuration is reloaded on each call because it decides below which columns the
        ' table gets, and ActualizaMonto branches on the same value later.
        gGeneralConfig = GeneraConfigBAL.LoadGeneralConfiguracion()
        Dim DocumentsBO As New CLS_OperacionInfo
        Dim ComprobanteBO As New CLS_ComprobanteInfo
        Dim ComprobanteDAO As New CLS_ComprobanteDAO
        Dim OperacionBAL As New BusinessLayer.CLS_OperacionBAL

        Dim DocumentsDT As New DataTable
        DocumentsDT.Columns.Add("Id", Type.GetType("System.Int64"))
        DocumentsDT.Columns.Add("IdDocumento", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("Serie", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("Folio", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("MonedaDR", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("TipoCambioDR", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("MetodoDePagoDR", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("NumParcialidad", Type.GetType("System.String"))
        ' The tip and grand-total columns are added only when tips are handled, and the row fill
        ' below checks the same condition, because writing to a column that was never added
        ' throws.
        If gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.NoManejar Then
            DocumentsDT.Columns.Add("PropinaAnt", Type.GetType("System.String"))
            DocumentsDT.Columns.Add("PropinaPagada", Type.GetType("System.String"))
            DocumentsDT.Columns.Add("PropinaInsoluto", Type.GetType("System.String"))
            DocumentsDT.Columns.Add("GranTotal", Type.GetType("System.String"))
        End If
        DocumentsDT.Columns.Add("ImpSaldoAnt", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("ImpPagado", Type.GetType("System.String"))
        DocumentsDT.Columns.Add("ImpSaldoInsoluto", Type.GetType("System.String"))
        ' The exchange rate of the invoice is the only Decimal column, and every other amount is
        ' stored as a string.
        DocumentsDT.Columns.Add("TipoCambioFactura", Type.GetType("System.Decimal"))
        DocumentsDT.Columns.Add("ObjetoImpDR", Type.GetType("System.String"))
        ' Each document becomes one row, in list order, and an empty list yields a table with
        ' columns but no rows.
        For Each Item In Documents
            Dim Row As DataRow = DocumentsDT.NewRow

            Row("Id") = Item.Id
            Row("IdDocumento") = Item.IdDocumento
            Row("Serie") = Item.Serie
            Row("Folio") = Item.Folio
            Row("MonedaDR") = Item.MonedaDR
            Row("TipoCambioDR") = Item.TipoCambioDR
            Row("MetodoDePagoDR") = Item.MetodoDePagoDR
            Row("NumParcialidad") = Item.NumParcialidad
            If gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.NoManejar Then
                Row("PropinaAnt") = Item.PropinaAnt
                Row("PropinaPagada") = Item.PropinaPagada
                Row("PropinaInsoluto") = Item.PropinaInsoluto
                Row("GranTotal") = Item.GranTotal
            End If
            Row("ImpSaldoAnt") = Item.ImpSaldoAnt
            Row("ImpPagado") = Item.ImpPagado
            Row("ImpSaldoInsoluto") = Item.ImpSaldoInsoluto
            Row("TipoCambioFactura") = Item.TipoCambioFactura
            Row("ObjetoImpDR") = Item.ObjetoImpDR

            DocumentsDT.Rows.Add(Row)
        Next

        ' Assigning a new table replaces whatever the grid showed before, so any edits made in the
        ' grid and not saved elsewhere are lost.
        DocumentsGrid.DataSource = DocumentsDT
    End Sub

    Private Sub ActualizaMonto()
        Dim total As Double = 0
        Dim totalGeneral As Double = 0
        Dim numDecimales As Integer = 0
        Dim totalPropina As Double = 0

        DocumentosGridView.SetColumnError(MonedaDRGridColumn, "")
        ' Rows are read through the view, by visible data-row index, so the totals follow the
        ' grid's current sort and filter.
        For index = 0 To DocumentosGridView.DataRowCount - 1
            Dim row = DocumentosGridView.GetDataRow(index)
            ' The error is set on the whole column, so it is cleared before the loop and any row
            ' may set it.
            If String.Compare(Me.MonedaButtonEdit.EditValue, DocumentosGridView.GetRowCellValue(index, MonedaDRGridColumn), True) <> 0 AndAlso String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))) Then
                DocumentosGridView.SetColumnError(MonedaDRGridColumn, "Si la moneda es diferente a la moneda de pago es importante especificar el tipo de cambio.")
            End If
            ' AndAlso stops at the first false test, so CDbl only sees a value that is not DBNull
            ' and not empty, and rows with zero or no payment add nothing.
            If Not IsDBNull(row("ImpPagado")) AndAlso Not String.IsNullOrEmpty(row("ImpPagado")) AndAlso CDbl(row("ImpPagado")) <> 0 Then

                Dim tipoCambio As Double = 1
                ' The divisor stays 1 when the currencies match, ignoring case, or when the row's
                ' rate is empty or not above zero. For example, 100 paid at a TipoCambioDR of 0.05
                ' adds 100 / 0.05 = 2000.
                If String.Compare(DocumentosGridView.GetRowCellValue(index, MonedaDRGridColumn), MonedaButtonEdit.EditValue, True) <> 0 Then
                    If Not String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))) Then
                        If CDbl(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn)) > 0 Then
                            tipoCambio = CDbl(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))
                        End If
                    End If
                End If

                total += Convert.ToDouble(row("ImpPagado")) / tipoCambio
            End If
            ' The tip and grand-total sums are skipped entirely when tips are not handled, since
            ' those columns do not exist then.
            If gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.NoManejar Then
                ' The tip uses the same rule as the amount paid: it is divided by TipoCambioDR
                ' only when the currency differs and the rate is above zero.
                If Not IsDBNull(row("PropinaPagada")) AndAlso Not String.IsNullOrEmpty(row("PropinaPagada")) AndAlso CDbl(row("PropinaPagada")) <> 0 Then

                    Dim tipoCambio As Double = 1
                    If String.Compare(DocumentosGridView.GetRowCellValue(index, MonedaDRGridColumn), MonedaButtonEdit.EditValue, True) <> 0 Then
                        If Not String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))) Then
                            If CDbl(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn)) > 0 Then
                                tipoCambio = CDbl(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))
                            End If
                        End If
                    End If

                    totalPropina += Convert.ToDouble(row("PropinaPagada")) / tipoCambio
                End If
                ' The grand total is converted with the same rule and summed separately, and it
                ' only feeds GranTotalSpinEdit.
                If Not IsDBNull(row("GranTotal")) AndAlso Not String.IsNullOrEmpty(row("GranTotal")) AndAlso CDbl(row("GranTotal")) <> 0 Then

                    Dim tipoCambio As New Double
                    tipoCambio = 1
                    If String.Compare(DocumentosGridView.GetRowCellValue(index, MonedaDRGridColumn), MonedaButtonEdit.EditValue, True) <> 0 Then
                        If Not String.IsNullOrEmpty(Convert.ToString(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))) Then
                            If CDbl(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn)) > 0 Then
                                tipoCambio = CDbl(DocumentosGridView.GetRowCellValue(index, TipoCambioDRGridColumn))
                            End If
                        End If
                    End If

                    totalGeneral += Convert.ToDouble(row("GranTotal")) / tipoCambio
                End If

            End If
        Next
        ' The currency key is taken from the control's Text here, while the comparisons above use
        ' its EditValue.
        numDecimales = Decimales(MonedaButtonEdit.Text)

        ' Each total is rounded only once, after summing, so the rows keep their full precision
        ' until then. For example, with 2 decimals, 10.005 and 20.001 give 30.01.
        MontoSpinEdit.EditValue = Math.Round(total, numDecimales)
        GranTotalSpinEdit.EditValue = Math.Round(totalGeneral, numDecimales)
        TotalPropinaSpinEdit.EditValue = Math.Round(totalPropina, numDecimales)

    End Sub

    ''' <summary>
    ''' Falls back to 2 decimals when Moneda matches no Clave in Monedas, and the match is
    ''' case-sensitive, unlike the comparisons in ActualizaMonto.
    ''' </summary>
    Public Function Decimales(Moneda As String) As Integer
        Dim dec As Integer = 2
        Dim Mon As New CLS_CFDIMonedaInfo
        Mon = Me.Monedas.Where(Function(x) x.Clave = Moneda).FirstOrDefault()
        If Mon IsNot Nothing Then
            dec = Mon.Decimales
        End If
        Return dec
    End Function

    ''' <summary>
    ''' Shows a lookup over the CFDIFormaPago catalog and writes the chosen Clave into the field,
    ''' and a cancelled lookup returns Nothing and leaves the field as it was.
    ''' </summary>
    Private Sub PerformHelpForma()
        Dim BookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("CFDIFormaPago")
        Dim myRowHelp = PROCNASA.Funciones.ayudaF4x_(BookDataset.HeaderTable, "", "Forma de Pago", "Clave", "Clave", "Descripcion", "Descripcion", "", "", "", "")
        If Not myRowHelp Is Nothing Then
            FormaPagoButtonEdit.Text = myRowHelp("Clave")
        End If
    End Sub

    ''' <summary>
    ''' Does the same for the CFDIMoneda catalog, and the chosen Clave becomes the payment currency
    ''' that ActualizaMonto compares against.
    ''' </summary>
    Private Sub PerformHelpMoneda()
        Dim BookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("CFDIMoneda")
        Dim myRowHelp = PROCNASA.Funciones.ayudaF4x_(BookDataset.HeaderTable, "", "Moneda", "Clave", "Clave", "Descripcion", "Descripcion", "", "", "", "")
        If Not myRowHelp Is Nothing Then
            MonedaButtonEdit.Text = myRowHelp("Clave")
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the ASCII digits, in their order, so "12-34 5" gives "12345", and a null or empty
    ''' input gives an empty string.
    ''' </summary>
    Private Function SoloNumeros(NumeroCuenta As String) As String
        Dim Numeros As String = "0123456789"
        Dim Cuenta As String = ""
        If Not String.IsNullOrEmpty(NumeroCuenta) Then
            Dim Caracteres() As Char = NumeroCuenta.ToCharArray
            Dim I As Char
            For Each I In Caracteres
                If Numeros.Contains(I) Then
                    Cuenta = Cuenta & I
                End If
            Next
        End If
        Return Cuenta
    End Function

    ''' <summary>
    ''' Looks up the help definitions described as "AYUDA-CFDIPais" and opens the first one on
    ''' Sender, and does nothing when the lookup returns Nothing or an empty list.
    ''' </summary>
    Private Sub PerformCFDIPaisHelp(Sender As Object)
        Dim HelpBal As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim Tabla As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
        Tabla.Description = "AYUDA-CFDIPais"
        Dim lista As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = HelpBal.FindBy(Tabla)
        If Not lista Is Nothing Then
            If lista.Count > 0 Then
                Dim performer As New WinForms.eBook.CLS_PERFORMHELP(Sender, lista(0), False, String.Empty, 0)
                performer.PerformHelp()
            End If
        End If
    End Sub

    ''' <summary>
    ''' MXN, compared without regard to case, and empty input pass without any check. Any other
    ''' currency needs both account keys set, or the method throws with a message that names the
    ''' missing account, so it returns True or throws and never returns False.
    ''' </summary>
    Private Function ValidarMoneda(Moneda As String) As Boolean
        If Not String.IsNullOrEmpty(Moneda) Then
            If String.Compare(Moneda, "MXN", True) <> 0 Then
                If String.IsNullOrEmpty(gSinfGeneralConfig.CveCtaUtilidadUSD) Then
                    Throw New Exception("No tiene configurada la cuenta de utilidad cambiaria. Favor de ir a configuración de CxC")
                End If
                If String.IsNullOrEmpty(gSinfGeneralConfig.CveCtaPerdidaUSD) Then
                    Throw New Exception("No tiene configurada la cuenta de pérdida cambiaria. Favor de ir a configuración de CxC")
                End If
            End If
        End If
        Return True
    End Function
End Class
