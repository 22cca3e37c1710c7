' Builds invoice tables for a year and generates a payment from the chosen operations on a form
' that derives from eBookGeneralRibbonForm. ObtenComprobantesAnio picks one of four
' CLS_ComprobanteBAL queries by Tipo and by whether a database name is given. It runs that query
' for one month or for each of the twelve months and merges the results.
' ProcesoPagosGSMfrm_ItemClick loads the general configuration and the connection string when they
' are missing. It then checks every operation against the accounting books before handing the list
' to CLS_RecepcionPagos, and refreshes the search afterwards.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Presentation.Common.enumerations
Imports LORVAVEX.MINETRA.CoreFoundation.Presentation.Common.SystemClass
Imports LORVAVEX.MINETRA.CoreFoundation.Presentation.ControlsExtensions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix
Imports LORVAVEX.PROCNASA.GLOBAL

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Comprobantes"
    ''' <summary>
    ''' Returns the issued invoices of one year, either for the month chosen in MonthComboBoxEdit
    ''' or, when none is chosen, for months 1 to 12 merged into one table.
    ''' </summary>
    Public Function ObtenComprobantesAnio(anio As Integer, Ebookdatabase As String, Tipo As String) As DataTable
        ' dt starts with no rows and no columns, so the first query result that is kept supplies
        ' the schema that later months merge into.
        Dim dt As New DataTable
        Dim deftable As DataTable
        Try
            Dim dbComprobante As New CLS_ComprobanteBAL()
            ' The combo index is used directly as the month number, so the item at index n must be
            ' month n; index 0 or -1 takes the whole-year path.
            If MonthComboBoxEdit.SelectedIndex > 0 Then
                Dim mes As Integer = MonthComboBoxEdit.SelectedIndex
                If Not dt Is Nothing AndAlso dt.Rows.Count = 0 Then
                    ' While dt has no rows it is replaced outright rather than merged. Tipo "N"
                    ' uses the plain query and any other value uses the query with the Campos
                    ' members. A non-blank Ebookdatabase switches to the "33" variant that also
                    ' takes the database name.
                    dt = If(Tipo = "N",
                If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                    dbComprobante.GetComprobantesEmitidosTable33(anio, mes, Ebookdatabase),
                    dbComprobante.GetComprobantesEmitidosTable(anio, mes)),
                If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                     dbComprobante.GetComprobantesEmitidosWithOperationTable33(anio, mes, Campos, CamposSimples, Ebookdatabase),
                     dbComprobante.GetComprobantesEmitidosWithOperationTable(anio, mes, Campos)))
                Else
                    deftable = If(Tipo = "N",
                If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                    dbComprobante.GetComprobantesEmitidosTable33(anio, mes, Ebookdatabase),
                    dbComprobante.GetComprobantesEmitidosTable(anio, mes)),
                    If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                     dbComprobante.GetComprobantesEmitidosWithOperationTable33(anio, mes, Campos, CamposSimples, Ebookdatabase),
                     dbComprobante.GetComprobantesEmitidosWithOperationTable(anio, mes, Campos)))
                    ' Empty or Nothing results are not merged, so a month with no invoices adds
                    ' nothing.
                    If Not deftable Is Nothing AndAlso deftable.Rows.Count > 0 Then
                        dt.Merge(deftable)
                    End If
                End If
            Else
                ' Example: months 1 and 2 return no rows, so each replaces dt in turn. Month 3
                ' returns 5 rows and becomes dt. Month 4 returns 2 rows, which are merged for 7 in
                ' all.
                Dim mes As Integer = 1
                While mes <= 12
                    If Not dt Is Nothing AndAlso dt.Rows.Count = 0 Then
                        dt = If(Tipo = "N",
                    If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                         dbComprobante.GetComprobantesEmitidosTable33(anio, mes, Ebookdatabase),
                         dbComprobante.GetComprobantesEmitidosTable(anio, mes)),
                    If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                     dbComprobante.GetComprobantesEmitidosWithOperationTable33(anio, mes, Campos, CamposSimples, Ebookdatabase),
                     dbComprobante.GetComprobantesEmitidosWithOperationTable(anio, mes, Campos)))
                    Else
                        ' Once dt holds rows, every later month is built the same way but merged
                        ' instead of replacing dt.
                        deftable = If(Tipo = "N",
                               If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                    dbComprobante.GetComprobantesEmitidosTable33(anio, mes, Ebookdatabase),
                                    dbComprobante.GetComprobantesEmitidosTable(anio, mes)),
                               If(Not String.IsNullOrWhiteSpace(Ebookdatabase),
                                dbComprobante.GetComprobantesEmitidosWithOperationTable33(anio, mes, Campos, CamposSimples, Ebookdatabase),
                                dbComprobante.GetComprobantesEmitidosWithOperationTable(anio, mes, Campos)))
                        If Not deftable Is Nothing AndAlso deftable.Rows.Count > 0 Then
                            dt.Merge(deftable)
                        End If
                    End If
                    mes += 1
                End While
            End If
            ' The caller gets the table that the month loop built up.
            Return dt
        Catch ex As Exception
            ' Any exception is passed on to the caller, so a partial table is never returned as
            ' complete.
            Throw
        End Try
    End Function

#End Region

#Region "Pagos"
    ''' <summary>
    ''' Returns True only when CONFIG.LicenseSerial equals one of the two literals. On an exception
    ''' it shows the message and falls out of the function, so the Boolean default False is
    ''' returned.
    ''' </summary>
    Private Function ProcesoPagosGSMfrm() As Boolean
        Try
            Dim licence As String = CONFIG.LicenseCode
            Dim serial As String = CONFIG.LicenseSerial
            If serial = "XXXX-XXXX-XXXX-X001" Or serial = "XXXX-XXXX-XXXX-X000" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosGSMfrm: " & ex.Message)
            Exit Try
        End Try
    End Function

    Private Sub ProcesoPagosGSMfrm_ItemClick()

        ' bEnableEvents acts as a reentrancy guard: it is cleared for the whole run and restored
        ' in Finally, so a repeated click while the payment is running is ignored.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' The wait form is shown only if it is not already visible, and every path closes
                ' it again in Finally.
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")

                ' -- Si no está abierta la configuración la abre
                If gGeneralConfig Is Nothing Then
                    ' The general configuration is loaded only once and cached in gGeneralConfig
                    ' for later calls.
                    Dim dbGeneralConfig As New CLS_GeneralConfigBAL()
                    gGeneralConfig = dbGeneralConfig.LoadGeneralConfiguracion()
                End If

                ' -- Valida la configuración general
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                Else
                    ' GetSinfConnectionString is called only when gSinfConnectionString is empty.
                    ' The balance queries below use that string.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        ' -- Carga la configuración de conexión con sinformacion
                        GetSinfConnectionString()
                    End If
                End If

                SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
                ' The payment generator receives the form's splash manager and status bar item so
                ' it can report its own progress.
                Dim pagoGSM As New CLS_RecepcionPagos() With {
                    .SplashScreenManager1 = SplashScreenManager1,
                    .ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
                }

                Dim lstOperacions As List(Of CLS_OperacionInfo) = GetOperations()

                Dim nuevaOperacion As CLS_OperacionInfo = Nothing
                Dim dbc As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
                ' Every operation is checked before any payment is generated. The first failure
                ' throws, the Catch shows its message, and GenerarPagoGSM_copiaFrm is never
                ' reached. Configuration values other than 0 and 2 skip these checks.
                For cnt As Integer = 0 To lstOperacions.Count - 1
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                        ' In mode 0 the client is looked up by RFC alone, and a client without an
                        ' accounting account stops the whole run.
                        Dim cliente As DefaultBooks.CLS_ClientInfo = dbc.GetClient(lstOperacions(cnt).Receptor.Rfc)
                        If cliente Is Nothing OrElse String.IsNullOrEmpty(cliente.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lstOperacions(cnt).Receptor.Rfc))
                        Else
                            Dim dbPoliza As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}
                            ' The balance is read by account and folio number before the posting
                            ' check, but the posting error takes precedence when both apply.
                            Dim saldoFactura As Double = dbPoliza.GetSaldoFactura(cliente.CveCtaContable, lstOperacions(cnt).FolioNumber)
                            ' An empty cxcFolioPoliza or "0" means the invoice has no posting yet.
                            ' A balance of zero or less means it is already fully paid.
                            If String.IsNullOrEmpty(lstOperacions(cnt).cxcFolioPoliza) OrElse lstOperacions(cnt).cxcFolioPoliza = "0" Then
                                Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lstOperacions(cnt).FolioNumber))
                            ElseIf saldoFactura <= 0.0 Then
                                Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                            End If
                        End If
                    ElseIf gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                        ' In mode 2 the client is looked up by RFC and trade name through
                        ' CLS_ContabilizaBAL, and the account depends on the invoice currency.
                        Dim cliente As DefaultBooks.CLS_ClientInfo = Nothing
                        Dim contabiliza As New CLS_ContabilizaBAL
                        cliente = contabiliza.GetClient(lstOperacions(cnt).Receptor.Rfc, lstOperacions(cnt).Receptor.NombreComercial)

                        'Se obtiene la CveCtaContable para facturas de pesos nacionales y dólares
                        Dim CveCtaContable As String = ""

                        'Factura pesos, verificar si el cliente tiene CveCtaContable, si no tiene se despliega un error para que sea asignada.
                        If lstOperacions(cnt).Moneda = "MXN" Then
                            ' For MXN invoices a missing account is an error only under CFDI40.
                            ' Otherwise the empty account is used as is for the balance query.
                            If String.IsNullOrEmpty(cliente.CveCtaContable) Then
                                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                    Throw New Exception("El Cliente " & cliente.RFC & " no Tiene una CveCtaContable. Prefactura: " & lstOperacions(cnt).FolioSerie & lstOperacions(cnt).FolioNumber)
                                End If
                            End If

                            CveCtaContable = cliente.CveCtaContable
                        End If

                        'Factura dólares, obtiene la CveCtaContable y valida que existan las cuentas contables de cheques dólares y caja dólares
                        If lstOperacions(cnt).Moneda = "USD" Then
                            ' For USD invoices a non-empty message from
                            ' ValidaCuentasConfiguradasDolares stops the run. Otherwise the
                            ' client's foreign-currency account replaces the MXN one.
                            Dim Mensaje As String = contabiliza.ValidaCuentasConfiguradasDolares(cliente.RFC, cliente.NombreComercial)
                            If Not String.IsNullOrEmpty(Mensaje) Then
                                Throw New Exception("Factura en Dólares. " & Mensaje & " Cliente RFC: " & cliente.RFC & " Prefactura: " & lstOperacions(cnt).FolioSerie & lstOperacions(cnt).FolioNumber)
                            Else
                                CveCtaContable = contabiliza.ObtenClienteCveCtaContableMonedaExtranjera(cliente.RFC, cliente.NombreComercial)
                            End If
                        End If

                        Dim dbPoliza As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL() With {.ConnectionString = gSinfConnectionString}
                        ' For currencies other than MXN and USD, CveCtaContable stays empty when
                        ' the balance is queried.
                        Dim saldoFactura As Double = dbPoliza.GetSaldoFactura(CveCtaContable, lstOperacions(cnt).FolioNumber)
                        If String.IsNullOrEmpty(lstOperacions(cnt).cxcFolioPoliza) OrElse lstOperacions(cnt).cxcFolioPoliza = "0" Then
                            Throw New Exception(String.Format("La factura [{0}] no está contabilizada. Favor de contabilizar primero la factura.", lstOperacions(cnt).FolioNumber))
                        ElseIf saldoFactura <= 0.0 Then
                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                        End If
                    End If
                Next

                ' If there are no operations the generator is not called and no message is shown;
                ' only the Finally cleanup runs. nuevaOperacion goes in as Nothing, and the
                ' message below reads it afterwards.
                If (lstOperacions IsNot Nothing AndAlso lstOperacions.Count > 0) AndAlso
                    pagoGSM.GenerarPagoGSM_copiaFrm(lstOperacions, nuevaOperacion, False, 0) Then

                    ' The flag is restored before the programmatic search click rather than left
                    ' to Finally, so it is already true while that click runs.
                    bEnableEvents = True
                    SearchSimpleButton.PerformClick()
                    ' The wait form is closed before the dialog is shown.
                    If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                    ' -- Carga el comprobante generado con el pago
                    Dim msg As String = If(nuevaOperacion IsNot Nothing, $" y el comprobante [{nuevaOperacion.FolioSerie}-{nuevaOperacion.FolioNumber}]", "")
                    ' If nuevaOperacion is still Nothing, the comprobante part is left out and the
                    ' poliza brackets are empty because of the ?. access.
                    MessageBox.Show($"Pago generado correctamente con la poliza [{nuevaOperacion?.cxcFolioPoliza}]{msg}.",
                                    "Información",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                ' Validation errors and generator failures end up here as a plain message box, and
                ' Finally still runs afterwards.
                MessageBox.Show(ex.Message)
                Exit Try
            Finally
                ' Cleanup runs on success, on failure and on an empty list, restoring the status
                ' text, wait form, cursor and event flag.
                SetProgramMessage(String.Empty)
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub
#End Region
End Class
