' Loads the issued invoices of a year, or of the month picked in MonthComboBoxEdit, into
' InvoicesGridControl, and generates a payment for selected operations after checking their
' accounting balance. CargaFacturasPorAnio chooses the data source from the CFD version and the
' project database name, calling ObtenComprobantesAnio for CFDI 4.0. It then drops cancelled rows
' (and, if asked, settled rows) and payment-series rows, attaches payment complements by UUID and
' binds a two-table DataSet linked by a "Pagos" relation. Both Subs share the bEnableEvents
' re-entry guard, the cached gGeneralConfig and the splash wait form, and restore all three in
' Finally. ProcesoPagosGSMfrm_ItemClick validates every operation before handing the batch to
' CLS_RecepcionPagos, then triggers SearchSimpleButton.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' OptionC selects the filter applied at the removal step: 0 or less removes only cancelled
    ''' rows, and any positive value also removes rows whose Saldo is below 1.
    ''' </summary>
    Public Sub CargaFacturasPorAnio(ByVal anio As Integer, OptionC As Integer)
        ' This guard sits before the Try, so a call made while a load is running returns at once
        ' and does not reset the flag or the cursor.
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            ' Index 0 stands for the whole year. Any higher index is also used as the month number
            ' by ObtenComprobantesAnio.
            If MonthComboBoxEdit.SelectedIndex > 0 Then
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")
            Else
                SplashScreenManager1.SetWaitFormDescription("Cargando la información del año...")
            End If

            Dim comprEmitidos As New CLS_ComprobanteBAL
            ' The month number comes from the combo text and only feeds the non-CFDI40 calls. The
            ' CFDI40 path reads SelectedIndex instead.
            Dim mesNumero As String = GetMesNumber(MonthComboBoxEdit.Text)

            ' With m_IsReciboNet False and anio 2023 the title becomes "Facturas Generadas
            ' [2023]". The title is set before the year check, so a rejected year still appears in
            ' it.
            Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), anio)

            ' Exit Sub inside the Try still runs the Finally block, so the wait form closes and
            ' bEnableEvents is set back to True.
            If (anio <= 2008) Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' The configuration is loaded only once and cached in gGeneralConfig, which
            ' ProcesoPagosGSMfrm_ItemClick also reads and fills.
            If gGeneralConfig Is Nothing Then
                Dim generalConfigService As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
                gGeneralConfig = generalConfigService.LoadGeneralConfiguracion()
            End If
            Dim objProjectInfo As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            ' The project lookup runs only when no Sinf database name is found. An IdSINFProject
            ' of 0 falls back to ProjectCode, and when GetProjectFromSys finds nothing the license
            ' service proxy's GetProject is tried.
            Dim NombreBasedeDatosSinf As String = FindProjectSinfZalrevik("Sinf")
            If (String.IsNullOrWhiteSpace(NombreBasedeDatosSinf)) Then
                If (gGeneralConfig.IdSINFProject = 0) Then
                    gGeneralConfig.IdSINFProject = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode
                End If
                Dim prxCLS_LicenseServiceProxyInstance As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                prxCLS_LicenseServiceProxyInstance.LicenseServiceActive()
                Dim ClsProject As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                objProjectInfo = ClsProject.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                If (objProjectInfo Is Nothing) Then
                    objProjectInfo = prxCLS_LicenseServiceProxyInstance.GetProject(gGeneralConfig.IdSINFProject)
                End If
            End If

            ' For CFDI40 the database is chosen in this order: the project's EbookDatabase when
            ' the project Id is above 0, then the Sinf name, then an empty string, which makes
            ' ObtenComprobantesAnio use the non-33 queries. An empty Campos selects type "N", and
            ' otherwise type "C" with operation fields.
            Dim eListaComprobantes As DataTable
            If (String.IsNullOrEmpty(Campos.Trim)) Then
                If (gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                    If (objProjectInfo IsNot Nothing AndAlso objProjectInfo.Id > 0) Then
                        eListaComprobantes = ObtenComprobantesAnio(anio, objProjectInfo.EbookDatabase, "N")
                    Else
                        If Not String.IsNullOrWhiteSpace(NombreBasedeDatosSinf) Then
                            eListaComprobantes = ObtenComprobantesAnio(anio, NombreBasedeDatosSinf, "N")
                        Else
                            eListaComprobantes = ObtenComprobantesAnio(anio, "", "N")
                        End If
                    End If
                Else
                    eListaComprobantes = comprEmitidos.GetComprobantesEmitidosTable(anio, mesNumero)

                End If
            Else
                If (gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then

                    If (objProjectInfo IsNot Nothing AndAlso objProjectInfo.Id > 0) Then
                        eListaComprobantes = ObtenComprobantesAnio(anio, objProjectInfo.EbookDatabase, "C")
                    Else
                        If Not String.IsNullOrWhiteSpace(NombreBasedeDatosSinf) Then
                            eListaComprobantes = ObtenComprobantesAnio(anio, NombreBasedeDatosSinf, "C")
                        Else
                            eListaComprobantes = ObtenComprobantesAnio(anio, "", "C")

                        End If
                    End If
                Else
                    eListaComprobantes = comprEmitidos.GetComprobantesEmitidosWithOperationTable(anio, mesNumero, Campos)

                End If

            End If

            ' Quita las prefacturas y las facturas canceladas y firmadas del año o Mes Solicitados. 
            '  27-08-2021

            Dim ListaConPre As DataTable = eListaComprobantes
            ' Select returns a fixed array, so removing rows in the loop does not disturb it.
            ' ListaConPre is the same table object, so rows are removed in place. With OptionC =
            ' 1, a row that is not cancelled but has Saldo 0.5 is removed, while with OptionC = 0
            ' it stays.
            Dim nr As DataRow() = ListaConPre.Select(If(OptionC <= 0, "isCancelled = 1", "Saldo < 1 OR isCancelled = 1"))
            Dim i As Integer
            For i = 0 To nr.Length - 1
                Dim Row As DataRow = nr(i)
                ListaConPre.Rows.Remove(Row)
            Next
            eListaComprobantes = ListaConPre


            SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")

            Dim eliminado = False
            If eListaComprobantes IsNot Nothing Then


                ' Rows whose FolioSeries matches a series from GetSeriesPAG are only collected
                ' here and removed after the loop, because removing from Rows during For Each
                ' enumeration throws. They are also left out of the UUID list.
                Dim serieManager = New CLS_SerieBAL
                Dim seriesPAG As DataTable = serieManager.GetSeriesPAG
                Dim removerRows As List(Of DataRow) = New List(Of DataRow)
                Dim eUUIDspreserie As String = String.Empty
                Dim eListaReceptorPagos As DataTable
                For Each eRowC As DataRow In eListaComprobantes.Rows
                    eliminado = False
                    For Each ePagoRow As DataRow In seriesPAG.Rows
                        If (eRowC("FolioSeries").ToString = ePagoRow("Series").ToString) Then
                            removerRows.Add(eRowC)
                            eliminado = True
                            Exit For
                        Else
                            eliminado = False
                        End If
                    Next
                    If (eliminado) Then
                        Continue For
                    End If

                    ' Builds a quoted, comma-separated list: UUIDs A and B give "'A','B'". If
                    ' every row was skipped, the list stays empty.
                    If (String.IsNullOrEmpty(eUUIDspreserie)) Then
                        eUUIDspreserie = String.Format("'{0}'", eRowC("UUID").ToString)
                    Else
                        eUUIDspreserie = eUUIDspreserie & String.Format(",'{0}'", eRowC("UUID").ToString)
                    End If
                Next

                ' Listas donde se encuentran los uuiid de pagos y se busca su complemento
                Dim eLReceptorPagos = New MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
                eListaReceptorPagos = eLReceptorPagos.GetComprobantesByUUIDs(eUUIDspreserie, CLS_ComprobanteInfo.eCFDDirection.emitidos)

                For Each eRowC As DataRow In removerRows
                    eListaComprobantes.Rows.Remove(eRowC)
                Next
                ' If the lookup returns a table with no columns, a string UUID column is added so
                ' the "Pagos" DataRelation below can still be created.
                If (eListaReceptorPagos.Columns.Count = 0) Then
                    eListaReceptorPagos.Columns.Add("UUID", Type.GetType("System.String"))
                End If

                ' Asigna a Estatus cancelación el texto:
                '  19-03-2022
                If eListaComprobantes.Columns.Contains("EstatusCancelacion") Then
                    If (Not eListaComprobantes.Columns.Contains("eCancelacion")) Then
                        eListaComprobantes.Columns.Add("eCancelacion", GetType(System.String))
                    End If
                    For Each eRowC As DataRow In eListaComprobantes.Rows
                        If (Not IsDBNull(eRowC("EstatusCancelacion"))) Then
                            eRowC("eCancelacion") = Facturak.BusinessLayer.CLS_CancelacionCFDI.GetEstatusCancelacion(eRowC("EstatusCancelacion"))
                        End If
                    Next
                End If

                ' The two tables need different names to sit in one DataSet, and the grid binding
                ' looks up "Compr" by name.
                eListaComprobantes.TableName = "Compr"
                eListaReceptorPagos.TableName = "Pag"

                ' Carga el vendedor e ingesan al campo USUARIO
                SplashScreenManager1.SetWaitFormDescription("Cargando información adicional...")
                ' Declared As Object, so GetOperacionesPendientesTableAll is late bound. For each
                ' invoice, the filter is built from its folio and series (for example Folio =
                ' '125' AND Serie = 'A'), and USUARIO and ULTIMOUSR are copied from the first
                ' match. Rows with no match keep their values.
                Dim operacionesManager As Object = New CLS_OperacionBAL
                Dim ListaOper As DataTable = operacionesManager.GetOperacionesPendientesTableAll(Campos)
                For Each eRowC As DataRow In eListaComprobantes.Rows
                    Dim rows As DataRow() = ListaOper.Select($"Folio = '{eRowC("FolioNumber")}' AND Serie = '{eRowC("FolioSeries")}'")
                    If ((rows IsNot Nothing AndAlso rows.Length > 0)) Then
                        eRowC("USUARIO") = rows(0)("USUARIO")
                        eRowC("ULTIMOUSR") = rows(0)("ULTIMOUSR")
                    End If
                Next

                Dim capitania As New DataSet("Comp")

                capitania.Tables.Add(eListaComprobantes)
                capitania.Tables.Add(eListaReceptorPagos)

                ' you can take a DataColumn variable instead..
                Dim o As Object = New DataRelation("Pagos", eListaComprobantes.Columns("UUID"), eListaReceptorPagos.Columns("UUID"), False)
                capitania.Relations.Add(o)

                InvoicesGridControl.DataSource = capitania.Tables("Compr")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Runs on success, on error and on the early year exit. It clears check marks, clears
            ' the status text, closes the wait form, re-enables events and restores the cursor.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            If (SplashScreenManager1.IsSplashFormVisible) Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' With a month selected, only that month is loaded. Otherwise months 1 through 12 are
    ''' queried and merged. An exception is passed on to the caller.
    ''' </summary>
    Public Function ObtenComprobantesAnio(anio As Integer, Ebookdatabase As String, Tipo As String) As DataTable
        ' The table starts empty, so the first month that returns rows replaces it, and later
        ' months are merged in. For example, if January gives 0 rows it is assigned but stays
        ' empty, February's 5 rows then replace it, and March's 3 rows are merged for a total of
        ' 8.
        Dim eListaComprobantes As New DataTable
        Try
            Dim comprEmitidos As New CLS_ComprobanteBAL

            If (MonthComboBoxEdit.SelectedIndex > 0) Then
                Dim mesNumero As Integer = MonthComboBoxEdit.SelectedIndex
                If (eListaComprobantes IsNot Nothing AndAlso eListaComprobantes.Rows.Count = 0) Then
                    ' Type "N" calls the plain table queries, and any other type calls the
                    ' WithOperation variants with Campos. A non-blank Ebookdatabase chooses the
                    ' ...33 variants, which also receive the database name (and CamposSimples for
                    ' type "C").
                    eListaComprobantes = If(Tipo = "N", If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable33(anio, mesNumero, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable(anio, mesNumero)), If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable33(anio, mesNumero, Campos, CamposSimples, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable(anio, mesNumero, Campos)))
                Else

                    Dim eListaSiguiente As DataTable = If(Tipo = "N", If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable33(anio, mesNumero, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable(anio, mesNumero)), If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable33(anio, mesNumero, Campos, CamposSimples, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable(anio, mesNumero, Campos)))
                    If (eListaSiguiente IsNot Nothing AndAlso eListaSiguiente.Rows.Count > 0) Then
                        eListaComprobantes.Merge(eListaSiguiente)
                    End If
                End If
            Else
                For iMes As Integer = 1 To 12
                    If (eListaComprobantes IsNot Nothing AndAlso eListaComprobantes.Rows.Count = 0) Then
                        eListaComprobantes = If(Tipo = "N", If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable33(anio, iMes, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable(anio, iMes)), If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable33(anio, iMes, Campos, CamposSimples, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable(anio, iMes, Campos)))
                    Else

                        Dim eListaSiguiente As DataTable = If(Tipo = "N", If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable33(anio, iMes, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosTable(anio, iMes)), If(Not String.IsNullOrWhiteSpace(Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable33(anio, iMes, Campos, CamposSimples, Ebookdatabase), comprEmitidos.GetComprobantesEmitidosWithOperationTable(anio, iMes, Campos)))
                        If (eListaSiguiente IsNot Nothing AndAlso eListaSiguiente.Rows.Count > 0) Then
                            eListaComprobantes.Merge(eListaSiguiente)
                        End If
                    End If

                Next
            End If
            Return eListaComprobantes
        Catch ex As Exception
            ' Rethrows with the original stack so that the caller's Catch reports the message.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Se acompleto el formulario con los requisitos del cliente  27-04-2020
    ''' </summary>
    Private Function ProcesoPagosGSMfrm() As Boolean
        ' Returns True only when LicenseSerial equals one of the two literals. On an exception the
        ' message is shown and the function ends without a Return, so it yields the Boolean
        ' default, False.
        Try
            Dim LicenseCode As String = PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim LicenseSerial As String = PROCNASA.GLOBAL.CONFIG.LicenseSerial
            If LicenseSerial = "ABCD-EFGH-IJKL-M001" Or LicenseSerial = "ABCD-EFGH-IJKL-M000" Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosGSMfrm: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shares the bEnableEvents guard with CargaFacturasPorAnio. The Sinf connection string is
    ''' fetched only when empty, and a configuration that cannot be loaded aborts with an exception.
    ''' </summary>
    Private Sub ProcesoPagosGSMfrm_ItemClick()
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Try
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            If gGeneralConfig Is Nothing Then
                Dim eGeneralConfigService As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = eGeneralConfigService.LoadGeneralConfiguracion()
            End If
            If gGeneralConfig IsNot Nothing Then
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If
            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

            ' The payment generator receives this form's splash manager and status bar item so it
            ' can report progress on this window.
            Dim ePagosSOLBENO As New CLS_RecepcionPagos
            ePagosSOLBENO.SplashScreenManager1 = Me.SplashScreenManager1
            ePagosSOLBENO.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem

            Dim operations = GetOperations()
            Dim CompPago As CLS_OperacionInfo = Nothing
            Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            ' Validation runs over every operation before any payment is generated, so one failing
            ' operation aborts the whole batch. Modes of idCxCProcesoDeContabilizacion other than
            ' 0 and 2 skip validation.
            For i As Integer = 0 To operations.Count - 1

                'Sub valida de factura pagada contablemente
                If (gGeneralConfig.idCxCProcesoDeContabilizacion = 0) Then
                    ' In mode 0 the client must have an account. The invoice needs a
                    ' cxcFolioPoliza that is neither empty nor "0", and a balance of 0 or less
                    ' from GetSaldoFactura rejects it as fully paid.
                    Dim Cliente As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = ClienteBAL.GetClient(operations.Item(i).Receptor.Rfc)
                    If (Cliente Is Nothing OrElse String.IsNullOrEmpty(Cliente.CveCtaContable)) Then
                        Throw New Exception($"El cliente con rfc [{operations.Item(i).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                    End If
                    Dim MgrSaldoFact As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    Dim SaldoFactura As Double = CDbl(MgrSaldoFact.GetSaldoFactura(Cliente.CveCtaContable, operations.Item(i).FolioNumber))
                    If String.IsNullOrEmpty(operations.Item(i).cxcFolioPoliza) OrElse operations.Item(i).cxcFolioPoliza = "0" Then Throw New Exception($"La factura [{operations.Item(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                    If SaldoFactura <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                End If

                If (gGeneralConfig.idCxCProcesoDeContabilizacion = 2) Then

                    Dim eCliente As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = Nothing

                    Dim ContaMgr As New BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                    eCliente = ContaMgr.GetClient(operations.Item(i).Receptor.Rfc, operations.Item(i).Receptor.NombreComercial)
                    Dim CveCtaContable As String = ""
                    ' In mode 2 the account depends on currency. MXN uses the client's
                    ' CveCtaContable, which must be present under CFDI40. USD uses the
                    ' foreign-currency account once ValidaCuentasConfiguradasDolares returns an
                    ' empty message. Any other currency leaves the account as "" for the balance
                    ' query.
                    If operations.Item(i).Moneda = "MXN" Then
                        If String.IsNullOrEmpty(eCliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            Throw New Exception("El Cliente " & eCliente.RFC & " no Tiene una CveCtaContable. " &
                               "Prefactura: " & operations.Item(i).FolioSerie & operations.Item(i).FolioNumber)
                        Else
                            CveCtaContable = eCliente.CveCtaContable
                        End If
                    End If
                    If operations.Item(i).Moneda = "USD" Then
                        Dim Mensaje As String = ContaMgr.ValidaCuentasConfiguradasDolares(eCliente.RFC, eCliente.NombreComercial)
                        If Not String.IsNullOrEmpty(Mensaje) Then
                            Throw New Exception("Factura en Dólares. " & Mensaje & " Cliente RFC: " & eCliente.RFC & " " &
                                                "Prefactura: " & operations.Item(i).FolioSerie & operations.Item(i).FolioNumber)
                        Else
                            CveCtaContable = ContaMgr.ObtenClienteCveCtaContableMonedaExtranjera(eCliente.RFC, eCliente.NombreComercial)
                        End If
                    End If
                    ' Applies the same posting and balance checks as mode 0, using the account
                    ' chosen above.
                    Dim MgrSaldoFact2 As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                    Dim SaldoFactura As Double = CDbl(MgrSaldoFact2.GetSaldoFactura(CveCtaContable, operations.Item(i).FolioNumber))
                    If String.IsNullOrEmpty(operations.Item(i).cxcFolioPoliza) OrElse operations.Item(i).cxcFolioPoliza = "0" Then Throw New Exception($"La factura [{operations.Item(i).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                    If SaldoFactura <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                End If
            Next i

            If operations IsNot Nothing AndAlso operations.Count > 0 Then

                ' CompPago is passed in so the generated payment can be reported in the message
                ' below.
                Dim resultado As Boolean = ePagosSOLBENO.GenerarPagoSOLBENO_copiaFrm(operations, CompPago, False, 0)

                If resultado Then
                    ' The flag is re-enabled before the click, so that code guarded by
                    ' bEnableEvents, such as CargaFacturasPorAnio, is not skipped when the click
                    ' is handled.
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()

                    ' The wait form is closed before the dialog is shown. The Finally block closes
                    ' it again only if it is still visible.
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    ' When CompPago is Nothing, the extra text is empty and the null-conditional
                    ' leaves the poliza blank instead of throwing.
                    Dim txtpagofact As String = If(CompPago IsNot Nothing, $" y el comprobante [{CompPago.FolioSerie}-{CompPago.FolioNumber}]", "")
                    MessageBox.Show($"Pago generado correctamente con la poliza [{CompPago?.cxcFolioPoliza}]{txtpagofact}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
End Class
