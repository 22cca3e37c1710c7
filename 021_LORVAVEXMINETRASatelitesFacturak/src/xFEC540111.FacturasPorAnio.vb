' Loads a year's or one month's issued documents into the invoice grid and generates payments for
' selected operations, as members of the xFEC540111 ribbon form. CargaFacturasPorAnio picks a
' source database and gets documents through ObtenComprobantesAnio or CLS_ComprobanteBAL. It then
' drops unwanted rows, takes out rows whose series is a payment series, and links the rest to
' their payment documents by UUID in a two-table DataSet bound to the grid.
' ProcesoPagosGSMfrm_ItemClick checks every selected operation against the accounting data, hands
' the list to CLS_RecepcionPagos, and refreshes the grid through the search button on success.
' Both entry points share the bEnableEvents flag, which is False while they run so repeated events
' are ignored, and the lazily loaded MOD_General.gGeneralConfig.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessRules
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_UserInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.General
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class xFEC540111

    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Programer message definitions "

#End Region

#Region "IFC-241 Carga de Facturas por año."
    ''' <summary>
    ''' Runs only when bEnableEvents is True and clears it for the whole load, so a second trigger
    ''' during the load does nothing until Finally sets it back. OptionC chooses which rows are
    ''' dropped after loading: 0 or less removes cancelled documents only, and any positive value
    ''' also removes those with Saldo below 1.
    ''' </summary>
    Sub CargaFacturasPorAnio(anio As Integer, OptionC As Integer)
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                If Not Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()
                ' SelectedIndex 0 means no single month, so the whole year is loaded;
                ' ObtenComprobantesAnio uses the same test to choose its month range.
                If MonthComboBoxEdit.SelectedIndex > 0 Then

                    Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información del mes...")

                Else

                    Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información del año...")

                End If

                Dim objInvoiceBal As New BusinessLayer.CLS_ComprobanteBAL
                ' mes is used only by the non-CFDI queries below; the CFDI path reads the month
                ' from the combo index instead.
                Dim mes As String = GetMesNumber(Me.MonthComboBoxEdit.Text)
                Me.Text = String.Format("{0}  [{1}]", IIf(m_IsReciboNet, "Recibos Generados", "Facturas Generadas"), anio)

                ' Years of 2008 or earlier end the load before any query is made, and Finally
                ' still restores the cursor, the wait form and the flag.
                If anio <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' gGeneralConfig is shared module state; it is loaded here only if no earlier
                ' caller has loaded it, and CFDVersion and IdSINFProject are read from it below.
                If IsNothing(MOD_General.gGeneralConfig) Then

                    MOD_General.gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                End If

                Dim _objProyect As New CLS_ProjectInfo

                ' A non-blank name returned here is used directly as the database and skips the
                ' project lookup, leaving _objProyect as the new CLS_ProjectInfo created above.
                Dim MinetraDatabase As String = FindProjectSinfZalrevik("Sinf")

                If String.IsNullOrWhiteSpace(MinetraDatabase) Then

                    ' An IdSINFProject of 0 is replaced by the global ProjectCode and stored back
                    ' in the shared configuration, so later calls reuse that value.
                    If MOD_General.gGeneralConfig.IdSINFProject = 0 Then
                        MOD_General.gGeneralConfig.IdSINFProject = CInt(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode)
                    End If

                    Dim _clientChk As New CLS_LicenseServiceProxy

                    ' The project is read from the local system first, and the license service is
                    ' asked only when that gives Nothing, so _objProyect can still be Nothing
                    ' afterwards.
                    _clientChk.LicenseServiceActive()
                    _objProyect = New CLS_Project().GetProjectFromSys(MOD_General.gGeneralConfig.IdSINFProject)

                    If IsNothing(_objProyect) Then
                        _objProyect = _clientChk.GetProject(MOD_General.gGeneralConfig.IdSINFProject)

                    End If
                End If


                Dim compInvoicesTable As DataTable

                ' An empty Campos loads documents without operation data ("N"). Otherwise they
                ' load with operations ("C"). Campos must be set beforehand, because Trim on
                ' Nothing throws and the Catch then shows the error and ends the load with the grid
                ' left as it was.
                If String.IsNullOrEmpty(Campos.Trim) Then

                    ' Under CFDI the documents are read month by month through
                    ' ObtenComprobantesAnio; any other version uses one CLS_ComprobanteBAL query
                    ' keyed by the month taken from the combo text.
                    If MOD_General.gGeneralConfig.CFDVersion = eCFDVersion.CFDI Then

                        'added verif. for invoice from others database.
                        If _objProyect IsNot Nothing Then
                            ' Database choice order: a project with a positive Id supplies
                            ' EbookDatabase, otherwise the name found at the start, otherwise an
                            ' empty string, which makes ObtenComprobantesAnio use the queries
                            ' without a database argument.
                            If _objProyect.Id > 0 Then
                                'consolidando comprobantes sin poliza
                                compInvoicesTable = ObtenComprobantesAnio(anio, _objProyect.EbookDatabase, "N")
                            ElseIf Not String.IsNullOrWhiteSpace(MinetraDatabase) Then
                                'consolidando comprobantes sin poliza
                                compInvoicesTable = ObtenComprobantesAnio(anio, MinetraDatabase, "N")
                            Else
                                compInvoicesTable = ObtenComprobantesAnio(anio, "", "N")

                            End If
                        Else
                            compInvoicesTable = ObtenComprobantesAnio(anio, "", "N")
                        End If
                    Else
                        compInvoicesTable = objInvoiceBal.GetComprobantesEmitidosTable(anio, mes)
                    End If
                Else
                    ' Same database choice as the branch above, but with "C", so the rows carry
                    ' operation data built from Campos.
                    If MOD_General.gGeneralConfig.CFDVersion = eCFDVersion.CFDI Then
                        If _objProyect IsNot Nothing Then
                            If _objProyect.Id > 0 Then
                                'consolidando comprobantes con poliza
                                compInvoicesTable = ObtenComprobantesAnio(anio, _objProyect.EbookDatabase, "C")
                            ElseIf Not String.IsNullOrWhiteSpace(MinetraDatabase) Then
                                'consolidando comprobantes con poliza
                                compInvoicesTable = ObtenComprobantesAnio(anio, MinetraDatabase, "C") 'Con poliza
                            Else
                                compInvoicesTable = ObtenComprobantesAnio(anio, "", "C")
                            End If
                        Else
                            compInvoicesTable = ObtenComprobantesAnio(anio, "", "C")
                        End If
                    Else
                        compInvoicesTable = objInvoiceBal.GetComprobantesEmitidosWithOperationTable(anio, mes, Campos)
                    End If
                End If

                Dim dtPagos As DataTable

                ' Select returns an array of rows, so removing them from Rows inside this loop
                ' does not disturb the enumeration. Example: with OptionC = 1, a row with Saldo
                ' 0.5 and isCancelled 0 is removed; with OptionC = 0 the same row stays.
                For Each Row As DataRow In compInvoicesTable.Select(IIf(OptionC <= 0, "isCancelled = 1", "Saldo < 1 OR isCancelled = 1"))
                    compInvoicesTable.Rows.Remove(Row)
                Next

                ' dtPagos refers to the same table object, so every change below acts on the
                ' loaded documents.
                dtPagos = compInvoicesTable
                Me.SplashScreenManager1.SetWaitFormDescription("Cargando la información de los pagos...")
                Dim seriesPag As New CLS_SerieBAL()
                ' seriesTable lists the payment series; documents in these series are taken out of
                ' the grid, and only the others have their payments looked up.
                Dim seriesTable As DataTable = seriesPag.GetSeriesPAG()
                Dim subNotFound As Boolean = False

                If dtPagos IsNot Nothing Then

                    Dim subTable = New List(Of DataRow)
                    Dim stringSeries As String = String.Empty

                    ' subNotFound ends True only when FolioSeries matched a series row, because a
                    ' match exits the inner loop right after setting it and each mismatch resets
                    ' it to False.
                    For Each compRow As DataRow In dtPagos.Rows

                        For Each seriesRow As DataRow In seriesTable.Rows

                            If compRow("FolioSeries").ToString = seriesRow("Series").ToString Then

                                subTable.Add(compRow)
                                subNotFound = True
                                Exit For

                            Else
                                subNotFound = False

                            End If

                        Next
                        ' UUIDs of non-matching documents are joined into one quoted,
                        ' comma-separated string. Example: UUIDs A and B give 'A','B'.
                        If Not subNotFound Then

                            If String.IsNullOrEmpty(stringSeries) Then
                                stringSeries = String.Format("'{0}'", compRow("UUID").ToString)
                            Else
                                stringSeries = stringSeries & String.Format(",'{0}'", compRow("UUID").ToString)
                            End If

                        End If

                    Next

                    ' Payment documents for all collected UUIDs are fetched in one call, in the
                    ' received direction.
                    Dim pagosComprobantes As DataTable = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(stringSeries, CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)

                    ' Matched rows are removed only after the loop over dtPagos.Rows, since
                    ' removing them inside that For Each would change the collection being
                    ' enumerated.
                    For Each sRow As DataRow In subTable
                        dtPagos.Rows.Remove(sRow)
                    Next

                    ' An empty result can come back with no columns; a UUID column is added so the
                    ' relation below can still be created.
                    If pagosComprobantes.Columns.Count = 0 Then
                        pagosComprobantes.Columns.Add("UUID", Type.GetType("System.String"))
                    End If

                    ' eCancelacion gets the text from CLS_CancelacionCFDI for each row whose
                    ' EstatusCancelacion is not null; rows with a null status keep eCancelacion
                    ' empty.
                    If dtPagos.Columns.Contains("EstatusCancelacion") Then

                        If Not dtPagos.Columns.Contains("eCancelacion") Then
                            dtPagos.Columns.Add("eCancelacion", GetType(String))
                        End If

                        For Each rowPagos As DataRow In dtPagos.Rows
                            If Not IsDBNull(rowPagos("EstatusCancelacion")) Then
                                rowPagos("eCancelacion") = CLS_CancelacionCFDI.GetEstatusCancelacion(rowPagos("EstatusCancelacion"))

                            End If

                        Next

                    End If

                    ' The grid binding below finds the parent table by the name "Compr", so both
                    ' names must match.
                    dtPagos.TableName = "Compr"
                    pagosComprobantes.TableName = "Pag"

                    Me.SplashScreenManager1.SetWaitFormDescription("Cargando información adicional...")

                    Dim pOBal As New CLS_OperacionBAL
                    ' Pending operations are loaded once for all rows and then searched in memory,
                    ' instead of one query per document.
                    Dim pOTable As DataTable = pOBal.GetOperacionesPendientesTableAll(Campos)

                    For Each compRow As DataRow In dtPagos.Rows

                        ' Matches on Folio and Serie; when several rows match, only the first
                        ' supplies USUARIO and ULTIMOUSR. dtPagos must already have those two
                        ' columns, or the assignment throws and the Catch shows the error.
                        Dim validaUsrResponsable As DataRow() = pOTable.Select(String.Format("Folio = '{0}' AND Serie = '{1}'", compRow("FolioNumber"), compRow("FolioSeries")))

                        If validaUsrResponsable IsNot Nothing AndAlso validaUsrResponsable.Length > 0 Then

                            compRow("USUARIO") = validaUsrResponsable(0)("USUARIO")
                            compRow("ULTIMOUSR") = validaUsrResponsable(0)("ULTIMOUSR")

                        End If

                    Next

                    Dim detailsDataSet As DataSet = New DataSet("Comp")

                    detailsDataSet.Tables.Add(dtPagos)
                    detailsDataSet.Tables.Add(pagosComprobantes)

                    ' The final False creates no constraints, so duplicate UUIDs in Compr and Pag
                    ' rows without a parent are both allowed. Each Compr row reaches its Pag rows
                    ' through the relation named "Pagos".
                    Dim relacionPagos = New DataRelation("Pagos", dtPagos.Columns("UUID"), pagosComprobantes.Columns("UUID"), False)

                    detailsDataSet.Relations.Add(relacionPagos)

                    ' Only the parent table is bound; the payment rows are reached through the
                    ' relation.
                    InvoicesGridControl.DataSource = detailsDataSet.Tables("Compr")
                End If

            Catch ex As Exception
                ' The message is shown and the load ends there, with Finally still restoring the
                ' form.
                MessageBox.Show(ex.Message)
            Finally
                ' Finally runs on every exit, including the early year check and exceptions,
                ' which are shown. In those cases the grid keeps its previous data.
                Me.TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns the issued documents for one selected month, or for months 1 through 12 when no month
    ''' is selected. The first month that returns rows becomes the result and later months are
    ''' merged into it. For example, month 1 with 0 rows, month 2 with 10 and month 3 with 5 give 15
    ''' rows. An exception is passed on to the caller.
    ''' </summary>
    Public Function ObtenComprobantesAnio(anio As Integer, Ebookdatabase As String, Tipo As String) As DataTable
        ' Starts as an empty table with no columns. While it has no rows, each month's result
        ' replaces it instead of being merged into it.
        Dim pagosNOCompTable As New DataTable
        Try
            Dim objInvoiceBal As New BusinessLayer.CLS_ComprobanteBAL
            Dim iniMont As Integer = 1
            Dim finMont As Integer = 12

            ' SelectedIndex is used directly as the month number, so index 3 queries month 3, and
            ' index 0 loops over all twelve months.
            If MonthComboBoxEdit.SelectedIndex > 0 Then

                Dim mont As Integer = MonthComboBoxEdit.SelectedIndex

                ' The table was just created, so this condition holds and the single month's
                ' result is returned as it comes.
                If pagosNOCompTable IsNot Nothing AndAlso pagosNOCompTable.Rows.Count = 0 Then

                    ' Tipo "N" selects the queries without operation data, and any other value
                    ' selects those using Campos. A non-blank Ebookdatabase selects the variants
                    ' ending in 33, which take that database name and, with operations, also
                    ' CamposSimples.
                    pagosNOCompTable = If(Tipo = "N",
                                          If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                             objInvoiceBal.GetComprobantesEmitidosTable33(anio, mont, Ebookdatabase),
                                             objInvoiceBal.GetComprobantesEmitidosTable(anio, mont)),
                                          If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                             objInvoiceBal.GetComprobantesEmitidosWithOperationTable33(anio, mont, Campos, CamposSimples, Ebookdatabase),
                                             objInvoiceBal.GetComprobantesEmitidosWithOperationTable(anio, mont, Campos)))
                Else
                    Dim tmpPagosNOCompTable As DataTable = If(Tipo = "N",
                                                              If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                                                 objInvoiceBal.GetComprobantesEmitidosTable33(anio, mont, Ebookdatabase),
                                                                 objInvoiceBal.GetComprobantesEmitidosTable(anio, mont)),
                                                              If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                                                 objInvoiceBal.GetComprobantesEmitidosWithOperationTable33(anio, mont, Campos, CamposSimples, Ebookdatabase),
                                                                 objInvoiceBal.GetComprobantesEmitidosWithOperationTable(anio, mont, Campos)))

                    ' Merge appends the month's rows, or updates rows with the same key when the
                    ' tables have primary keys.
                    If tmpPagosNOCompTable IsNot Nothing AndAlso tmpPagosNOCompTable.Rows.Count > 0 Then pagosNOCompTable.Merge(tmpPagosNOCompTable)

                End If

            Else

                For mont As Integer = iniMont To finMont

                    ' Until a month returns rows, each month's table replaces the current one, so
                    ' the returned columns are those of the first month that had rows.
                    If pagosNOCompTable IsNot Nothing AndAlso pagosNOCompTable.Rows.Count = 0 Then

                        pagosNOCompTable = If(Tipo = "N",
                                              If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                                 objInvoiceBal.GetComprobantesEmitidosTable33(anio, mont, Ebookdatabase),
                                                 objInvoiceBal.GetComprobantesEmitidosTable(anio, mont)),
                                              If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                                 objInvoiceBal.GetComprobantesEmitidosWithOperationTable33(anio, mont, Campos, CamposSimples, Ebookdatabase),
                                                 objInvoiceBal.GetComprobantesEmitidosWithOperationTable(anio, mont, Campos)))

                    Else

                        Dim tmpPagosNOCompTable As DataTable = If(Tipo = "N",
                                                                  If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                                                     objInvoiceBal.GetComprobantesEmitidosTable33(anio, mont, Ebookdatabase),
                                                                     objInvoiceBal.GetComprobantesEmitidosTable(anio, mont)),
                                                                  If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                                                     objInvoiceBal.GetComprobantesEmitidosWithOperationTable33(anio, mont, Campos, CamposSimples, Ebookdatabase),
                                                                     objInvoiceBal.GetComprobantesEmitidosWithOperationTable(anio, mont, Campos)))

                        ' Months with no rows add nothing and are skipped.
                        If tmpPagosNOCompTable IsNot Nothing AndAlso tmpPagosNOCompTable.Rows.Count > 0 Then pagosNOCompTable.Merge(tmpPagosNOCompTable)

                    End If
                Next

            End If

            ' If no month has rows, the result is month 12's empty table.
            Return pagosNOCompTable

        Catch ex As Exception
            ' Any failure is passed on to the caller, so a partial table is never returned as
            ' complete.
            Throw
        End Try
    End Function

    Private Function ProcesoPagosGSMfrm() As Boolean
        Try

            Dim _clave As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseCode
            Dim _serial As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial

            ' Returns True only when the configured serial equals one of these two fixed values;
            ' any other serial gives False.
            If _serial = "ABCD-EFGH-IJKL-M001" Or _serial = "ABCD-EFGH-IJKL-M000" Then

                Return True
            End If
            Return False
        Catch ex As Exception
            ' After the message the function ends without a Return, so it gives False, the Boolean
            ' default.
            MessageBox.Show("ProcesoPagosGSMfrm: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same bEnableEvents guard as the load: the click is ignored while another guarded
    ''' action runs, and Finally restores the flag.
    ''' </summary>
    Private Sub ProcesoPagosGSMfrm_ItemClick()
        If bEnableEvents Then
            bEnableEvents = False
            Try

                If Not Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()
                Me.SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
                ' The configuration and the SINF connection string must be in place before the
                ' loop, because CLS_PolizaBAL below is given gSinfConnectionString.
                If IsNothing(MOD_General.gGeneralConfig) Then
                    MOD_General.gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                End If
                If Not IsNothing(MOD_General.gGeneralConfig) Then
                    If String.IsNullOrEmpty(MOD_General.gSinfConnectionString) Then
                        'Set ConnectionString para modulo SINF
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If
                Me.SplashScreenManager1.SetWaitFormDescription("Generando el pago...")

                ' rPagos receives the form's wait form and message bar so it can report its own
                ' progress on them.
                Dim rPagos As New CLS_RecepcionPagos With {.SplashScreenManager1 = Me.SplashScreenManager1,
                            .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}
                Dim _lstOperation As List(Of CLS_OperacionInfo) = GetOperations()
                Dim _operacion As CLS_OperacionInfo = Nothing
                Dim cBooks As New Client
                ' Every operation is checked before any payment is generated. The first failure
                ' throws, so a batch with one bad operation produces no payment at all.
                For Each operation As CLS_OperacionInfo In _lstOperation

                    ' idCxCProcesoDeContabilizacion selects the check: 0 uses the client account
                    ' from Client, 2 uses CLS_ContabilizaBAL with an account chosen by currency,
                    ' and any other value skips the checks.
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then

                        Dim _objClient As CLS_ClientInfo = cBooks.GetClient(operation.Receptor.Rfc)


                        If _objClient Is Nothing OrElse String.IsNullOrEmpty(_objClient.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", operation.Receptor.Rfc))

                        Dim objPolizaBal As New CLS_PolizaBAL With {.ConnectionString = MOD_General.gSinfConnectionString}
                        ' Reads the balance of this folio in the client's account; a balance of 0
                        ' or less means the document is already fully paid, and the batch stops.
                        Dim _factCtaConta As Double = Convert.ToDouble(objPolizaBal.GetSaldoFactura(_objClient.CveCtaContable, operation.FolioNumber))

                        ' A missing or "0" cxcFolioPoliza means the document has no accounting
                        ' entry yet.
                        If String.IsNullOrEmpty(operation.cxcFolioPoliza) OrElse operation.cxcFolioPoliza = "0" Then Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", operation.FolioNumber))

                        If _factCtaConta <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                    End If

                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then

                        Dim _objClient As CLS_ClientInfo = Nothing

                        Dim cCont As New CLS_ContabilizaBAL
                        _objClient = cCont.GetClient(operation.Receptor.Rfc, operation.Receptor.NombreComercial)
                        Dim cveCtaCont As String = ""

                        ' For MXN, the client's account is required only under CFDI. For USD, the
                        ' dollar accounts are validated and the foreign-currency account is used.
                        ' For any other currency cveCtaCont stays empty for the balance query.
                        If operation.Moneda = "MXN" Then

                            If String.IsNullOrEmpty(_objClient.CveCtaContable) AndAlso MOD_General.gGeneralConfig.CFDVersion = eCFDVersion.CFDI Then Throw New Exception("El Cliente " & _objClient.RFC & " no Tiene una CveCtaContable. Prefactura: " & operation.FolioSerie & operation.FolioNumber)
                            cveCtaCont = _objClient.CveCtaContable

                        End If

                        If operation.Moneda = "USD" Then

                            ' A non-empty text from ValidaCuentasConfiguradasDolares describes
                            ' missing dollar accounts and becomes part of the error.
                            Dim ValidaCtas As String = cCont.ValidaCuentasConfiguradasDolares(_objClient.RFC, _objClient.NombreComercial)

                            If Not String.IsNullOrEmpty(ValidaCtas) Then
                                Throw New Exception("Factura en Dólares. " & ValidaCtas & " Cliente RFC: " & _objClient.RFC & " Prefactura: " & operation.FolioSerie & operation.FolioNumber)
                            End If

                            cveCtaCont = cCont.ObtenClienteCveCtaContableMonedaExtranjera(_objClient.RFC, _objClient.NombreComercial)

                        End If

                        Dim objPolizaBal As New CLS_PolizaBAL With {.ConnectionString = MOD_General.gSinfConnectionString}
                        Dim _factCtaConta As Double = Convert.ToDouble(objPolizaBal.GetSaldoFactura(cveCtaCont, operation.FolioNumber))

                        If String.IsNullOrEmpty(operation.cxcFolioPoliza) OrElse operation.cxcFolioPoliza = "0" Then Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", operation.FolioNumber))

                        If _factCtaConta <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")

                    End If

                Next

                If _lstOperation IsNot Nothing AndAlso _lstOperation.Count > 0 Then
                    ' _operacion is passed as Nothing; the final message mentions a document only
                    ' when it is not Nothing after this call.
                    If (rPagos.GenerarPagoGSM_copiaFrm(_lstOperation, _operacion, False, 0)) Then

                        ' The flag is set back before the click is raised, because otherwise it
                        ' would stay False until Finally. The search then refreshes the grid with
                        ' the new payment.
                        bEnableEvents = True
                        Me.SearchSimpleButton.PerformClick()

                        ' The wait form is closed before the dialog so it is not left showing
                        ' while the dialog waits for the user.
                        If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
                        Dim _messsagePoliza As String = If(_operacion IsNot Nothing, String.Format(" y el comprobante [{0}-{1}]", _operacion.FolioSerie, _operacion.FolioNumber), "")
                        MessageBox.Show(String.Format("Pago generado correctamente con la poliza [{0}]{1}.", _operacion?.cxcFolioPoliza, _messsagePoliza), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally

                Me.SetProgramMessage("")
                If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
                Me.Cursor = Cursors.Default
                bEnableEvents = True

            End Try
        End If
    End Sub

#End Region

End Class
