Imports CLS_Mercancia = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Mercancia
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

#Region "Metodos"

#Region "Facturas"

        ''' <summary>
        ''' Blocks its caller for as long as it runs: the Do loop has no exit condition, so the
        ''' method returns only after an exception escapes the per-row handlers and lands in the
        ''' outer Catch. Anything thrown by VerifyInterfaseConnection, GetInvoicesToProcess, the
        ''' configuration loads or the payment-section checks ends polling this way, while errors
        ''' inside a row are recorded on that row and the loop carries on.
        ''' </summary>
        Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas
            Try
                Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
                ' Holds the control object of whichever row is being processed. It is declared
                ' outside both loops because the Catch handlers read its Id, series and control
                ' number, set its error fields and pass it to the final feedback update; each
                ' invoice and payment row replaces it with a fresh instance near the start of its
                ' Try.
                Dim ObjInterfase As CLS_InterfaseGenericOperationInfo = Nothing
                ' One instance serves every row of every cycle, so state set on it persists:
                ' m_ErrorLimites, turned on by the traslado-limit retry, and ConnectionString, set
                ' in the payment section, are not reset anywhere in this method and stay as left
                ' for later rows and cycles.
                Dim oOperacionBAL As New CLS_OperacionBAL()

                Dim oComprobanteBL As New CLS_ComprobanteBAL(), oAddendaBL As New CLS_AddendaBAL()
                Dim SerieInfo As CLS_SerieInfo
                Dim extraPrintRuleInfo As String = ""

                ' Interface DAO bound to the generic SQL connection; the payment section replaces
                ' it with a new instance for the issuer-specific observations lookup.
                Dim nSQLData As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                ' The system connection string is handed to the feedback DAOs on each cycle and to
                ' the DAO that marks a stamped payment as generated.
                Dim feSystemConnectionString As String = Config.SystemConnectionString
                Dim feDbSystem As String = Config.DbSystem
                Dim Client_BL As New CLS_ClienteBAL()
                Dim Producto_BAL As New CLS_ProductoBAL()

                ' Two separate general configurations are used: CP_gGeneralConfig supplies the CFD
                ' version and its Id, while MOD_General.gGeneralConfig supplies the SINF and
                ' Zalrevik project ids, the payment series and the accounting switches. Each is
                ' loaded only if still Nothing, here and again before the payment section of every
                ' cycle, so a load that returned Nothing is tried again later.
                If IsNothing(CP_gGeneralConfig) Then
                    CP_gGeneralConfig = (New CLS_GeneralConfig_BAL).GetGeneralConfig()
                End If

                If IsNothing(MOD_General.gGeneralConfig) Then
                    ' This configuration is read through the generic SQL connection, not through
                    ' the system connection.
                    Dim GeneralConfig_BAL As New CLS_GeneralConfigBAL With {.ConnectionString = Me.GenericSQLConnectionString}
                    MOD_General.gGeneralConfig = GeneralConfig_BAL.LoadGeneralConfiguracion
                End If

                ' One polling cycle: connection check, import, invoice rows, payment rows, then a
                ' five-second pause. The import runs first so that rows it brings in are returned
                ' by GetInvoicesToProcess and GetInvoicesToProcessPago in the same cycle.
                Do
                    VerifyInterfaseConnection()

                    ' An import failure is only reported on the status list; the cycle still
                    ' processes whatever rows are pending.
                    Try
                        'importa a la tabla de Facturas el contenido del archivo 
                        ExecuteImportProcess(Nothing)
                    Catch ex As Exception
                        SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                    End Try

                    'Obtener el log de operaciones a procesar
                    Dim nSqlDataFeedBack As New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                    ' A new feedback DAO per cycle, pointed at the system database; the same
                    ' instance then loads each invoice's full operation, writes every row's
                    ' feedback, and loads the header and detail of each payment.
                    nSqlDataFeedBack.FacturakConnectionString = feSystemConnectionString
                    Dim dtInvoice As DataTable = nSqlDataFeedBack.GetInvoicesToProcess

                    ' Handle to the status line of the row being processed. SetNewMensaje called
                    ' with a control object opens a line and returns it; the overload taking the
                    ' handle updates that line with a step code, a flag and a text. It keeps the
                    ' previous row's handle until the next row opens its own.
                    Dim currentRowMsj As DataRow = Nothing

                    ' Everything for one invoice row runs inside this Try, so a failure marks only
                    ' that row as errored and the loop continues with the next one.
                    For Each row As DataRow In dtInvoice.Rows

                        Try
                            ObjInterfase = New CLS_InterfaseGenericOperationInfo
                            Dim OperacionInfo As New CLS_OperacionInfo
                            Dim comprobanteInfo As New CLS_ComprobanteInfo
                            Dim oAddendaInfo As CLS_AddendaInfo
                            Dim oCliente As New CLS_ClienteInfo
                            'Obteniendo Procesable
                            ObjInterfase.Id = IIf(Not IsDBNull(row("Id")), row("Id"), "")
                            ObjInterfase.NumeroControl = IIf(Not IsDBNull(row("NoDeControl")), row("NoDeControl"), "")
                            ObjInterfase.NumeroOrden = IIf(Not IsDBNull(row("NoDeOrden")), row("NoDeOrden"), "")
                            ObjInterfase.NumeroRemision = IIf(Not IsDBNull(row("NoDeRemision")), row("NoDeRemision"), "")
                            ObjInterfase.Serie.Serie = IIf(Not IsDBNull(row("Serie")), row("Serie"), "")
                            ObjInterfase.FechaFactura = IIf(Not IsDBNull(row("Fecha")), row("Fecha"), "")

                            ' Opens a new status line for this row; its handle is reused by every
                            ' later message about the row, including the error messages in the
                            ' Catch.
                            currentRowMsj = SetNewMensaje(ObjInterfase, 0, False, "Procesando archivo (0).")
                            'Obteniendo el objeto operacion
                            SetNewMensaje(currentRowMsj, 888, True, "Obteniendo información de archivo (1).")
                            ' The DAO returns the fully populated control object built from the
                            ' keys above and it replaces ObjInterfase, so values set before this
                            ' call survive only as far as the DAO carries them over.
                            ObjInterfase = nSqlDataFeedBack.GetGenericSQLOperation(ObjInterfase)

                            OperacionInfo.Receptor.ClaveCliente = OperacionInfo.IDCliente
                            'Obteniendo las series de la operacion
                            SetNewMensaje(currentRowMsj, 888, True, "Obteniendo informacion de folios (2)")
                            ' SetFolioNumber works on ObjInterfase; its Serie is captured
                            ' afterwards because Save, the accounting step and the cancellation
                            ' lookup all use the series as it stands after folio assignment.
                            Me.SetFolioNumber(ObjInterfase)
                            Dim oSeriesInfo As CLS_SerieInfo = ObjInterfase.Serie

                            SetNewMensaje(currentRowMsj, 1, False, "Guardando información de documento (3)")

                            ' From here on the code works on OperacionInfo, filled from the
                            ' control object: version, receiver, detail lines, foreign-trade data,
                            ' complement, payment method and print count all come from this copy.
                            Me.SetValuesToOperation(ObjInterfase, OperacionInfo)

                            'TIMBRADO DE FACTURAS 
                            If OperacionInfo.Version = "3.3" Then
                                ' For version 3.3 the receiver and products are always written to
                                ' the catalogs and the client id returned by the save becomes
                                ' IDCliente; for other versions saving depends on the
                                ' AutoSaveClients and AutoSaveProducts switches and the returned
                                ' id is not kept.
                                OperacionInfo.IDCliente = Client_BL.SaveToFillCatalog(OperacionInfo.Receptor)
                                Producto_BAL.SaveToFillCatalog(OperacionInfo.Detalle)
                            Else
                                If MOD_General.gSystemConfig.AutoSaveClients Then
                                    Client_BL.SaveToFillCatalog(OperacionInfo.Receptor)
                                End If
                                'Solo registra los productos en el catálogo de productos en el caso que al realizar la importación del archivo se haya seleccionado esta opción.
                                If MOD_General.gSystemConfig.AutoSaveProducts Then
                                    Producto_BAL.SaveToFillCatalog(OperacionInfo.Detalle)
                                End If
                            End If

                            'Se obtiene el id del cliente
                            If OperacionInfo.IDCliente = 0 Then
                                ' With no client id yet the client is found by RFC alone,
                                ' otherwise by RFC plus the id as key, and the found client's Id
                                ' replaces IDCliente. A lookup returning Nothing leaves IDCliente
                                ' as it was, but oCliente being Nothing later ends the row with
                                ' the "No encontré al cliente" error before anything is stamped.
                                oCliente = Client_BL.GetClienteByRfc(OperacionInfo.Receptor.Rfc)

                                If oCliente IsNot Nothing Then OperacionInfo.IDCliente = oCliente.Id

                            Else
                                oCliente = Client_BL.GetClienteByRfcClave(OperacionInfo.Receptor.Rfc, OperacionInfo.IDCliente)

                                If oCliente IsNot Nothing Then OperacionInfo.IDCliente = oCliente.Id

                            End If

                            ' Persists the operation under the series and returns the new document
                            ' id. OperacionInfo.Id takes it so the later Delete refers to this
                            ' document, and the cancellation branch uses the same Id_Doc to look
                            ' up the issued voucher.
                            Dim Id_Doc As Integer = oOperacionBAL.Save(oSeriesInfo, OperacionInfo)
                            OperacionInfo.Id = Id_Doc
                            ' The series is copied after Save so the operation carries the folio
                            ' data assigned by SetFolioNumber into the stamping call.
                            OperacionInfo.Serie = ObjInterfase.Serie

                            ' Related documents are attached only for relation type 01, passing
                            ' the related amounts loaded with the control object; any other type
                            ' skips this step.
                            If OperacionInfo.TipoRelacionCFDIRelacionado = "01" Then
                                'Los comprobantes relacionados solo aplican sobre notas de credito.
                                Me.AddDocumentosRelacion(OperacionInfo, ObjInterfase.MontoCFDisRelacionados) 'NotadeCredito COMPLEMENTO, 
                            End If

                            'Casos especiales
                            'Add. MultiCFD
                            Me.AddAditionalFieldsToOperacion(ObjInterfase, OperacionInfo) 'Multi Cfd, Timbrados por usuario

                            ' Links the saved operation to its complement only when one is
                            ' present.
                            If OperacionInfo.Complemento Is Nothing = False Then
                                Me.SetRelationOperationWithComplemento(ObjInterfase, OperacionInfo) 'Enlaza la operacion con el complemento
                            End If

                            'Valida si existen informacion estructurada del complemento de comercio exterior
                            If OperacionInfo.CCE IsNot Nothing AndAlso OperacionInfo.CCE.Count > 0 Then
                                ' Foreign-trade data is written to its own book, named by
                                ' CLS_ComercioExteriorBAL.BookName, only when at least one entry
                                ' exists; an empty or missing list skips both the message and the
                                ' save.
                                SetNewMensaje(currentRowMsj, 1, False, "Guardando información de complemento comercio exterior (3)")
                                oOperacionBAL.SaveTo(CLS_ComercioExteriorBAL.BookName, OperacionInfo)
                            End If

                            SetNewMensaje(currentRowMsj, 1, True, "Información almacenada correctamente(3)")

                            'Se agrega cuenta contable automatica al momento de generar la factura
                            If oCliente IsNot Nothing Then
                                ' An accounting account is created for the client only when it has
                                ' no account key and the configured version is CFDI 3.3. A failure
                                ' goes to the Windows Application event log under the WelvoNia
                                ' source and does not stop the invoice; success is recorded in the
                                ' bitácora with index 0, whereas each product entry below carries
                                ' its detail line index.
                                If String.IsNullOrEmpty(oCliente.CveCtaContable) AndAlso CP_gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                                    Dim cveCliente As Integer = oCliente.Id
                                    Dim TipoBookClie As String = "C"

                                    Try
                                        Me.CuentaContableClieProdAutomatico(TipoBookClie, cveCliente)
                                        Dim bitacoraDAL As New CLS_BitacoraWelvoNiaBAL()
                                        bitacoraDAL.Save(Me.FillBitacoraObject(OperacionInfo, "Genera CtaContable a Cliente", 0))
                                    Catch ex As Exception
                                        LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                    End Try

                                End If

                            Else
                                ' Thrown inside the row Try, so the row is marked as errored, its
                                ' files moved to the error location and the error mailed; nothing
                                ' has been stamped at this point, although the operation is
                                ' already saved.
                                Throw New Exception($"No encontré al cliente {OperacionInfo.Receptor.Rfc} en el catálogo de clientes")
                            End If

                            'Se actualiza el Email y la Copias de Factura (Facturas Alpha)
                            If Not IsNothing(ObjInterfase) Then
                                ' For one hard-coded issuer RFC, the receiver's email and copy
                                ' count are refreshed from the client found by ClaveCliente. The
                                ' print count is replaced only when the client asks for more than
                                ' one copy: CopiasFactura 3 sets Impresiones to 3, while 0 or 1
                                ' keeps the value already on the operation. No client found leaves
                                ' everything unchanged.
                                If ObjInterfase.RfcEmisor = "ADR531130N5A" Then
                                    oCliente = Client_BL.GetClienteByClave(OperacionInfo.Receptor.ClaveCliente)

                                    If Not IsNothing(oCliente) Then
                                        OperacionInfo.Receptor.Email = oCliente.Email
                                        OperacionInfo.Receptor.CopiasFactura = oCliente.CopiasFactura

                                        'Si existe copia de facturas en la tabla de clientes
                                        OperacionInfo.Impresiones = IIf(Not oCliente.CopiasFactura <= 1, oCliente.CopiasFactura, OperacionInfo.Impresiones)

                                    End If
                                End If
                            End If

                            'Se agrega cuenta contable automatica al momento de generar la factura
                            Dim dtProdSinCuenta As DataTable = Nothing
                            ' Product accounts are created only for operations with detail lines
                            ' under CFDI 3.3. The table of products lacking an account is loaded
                            ' once per invoice and each detail line is matched by Identificacion
                            ' against its Clave column; a match passes the product's Num_Doc to
                            ' CuentaContableClieProdAutomatico. With three lines where only the
                            ' second matches, one account is created and its bitácora entry
                            ' carries index 1.
                            If OperacionInfo.Detalle.Count > 0 Then
                                If CP_gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                    dtProdSinCuenta = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                    For i = 0 To OperacionInfo.Detalle.Count - 1
                                        Dim rows_prod() As DataRow = dtProdSinCuenta.Select("Clave='" & OperacionInfo.Detalle.Item(i).Identificacion.ToString + "'")
                                        If Not IsNothing(rows_prod) AndAlso rows_prod.Length > 0 Then 'Si existe el producto                              
                                            ' CInt runs before the inner Try, so a Num_Doc that is
                                            ' not an integer ends the whole row instead of only
                                            ' being logged.
                                            Dim cveProducto As Integer = CInt(rows_prod(0)("Num_Doc"))
                                            Dim TipoBookProd As String = "P"

                                            ' Errors here are logged, so a
                                            ' product whose account fails still lets the invoice
                                            ' continue.
                                            Try
                                                Me.CuentaContableClieProdAutomatico(TipoBookProd, cveProducto)
                                                Dim bitacoraDAL As New CLS_BitacoraWelvoNiaBAL()
                                                bitacoraDAL.Save(Me.FillBitacoraObject(OperacionInfo, "Genera CtaContable a Producto", i))
                                            Catch ex As Exception
                                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                            End Try

                                        End If
                                    Next
                                End If
                            End If

                            'Procedimiento normal de un cfdx
                            If ObjInterfase.esEditable Then
                                ' Editable documents are not stamped: the row is marked processed
                                ' without error and its feedback written here, a pre-invoice is
                                ' printed when AutoPrintPreInvoice is on, and Continue For skips
                                ' stamping, delivery and the feedback update at the end of the
                                ' loop body.
                                ObjInterfase.IsError = False
                                ObjInterfase.FacturakProcesado = True
                                nSqlDataFeedBack.UpdateFeedBackInfo(ObjInterfase)

                                SetNewMensaje(currentRowMsj, 1, True, "Imprimiendo una prefactura...(4)")
                                If MOD_General.gSystemConfig.AutoPrintPreInvoice Then
                                    oOperacionBAL.PrintPrefactura(OperacionInfo)
                                End If

                                SetNewMensaje(currentRowMsj, 888, False, "Procesado ...OK.")

                                Continue For

                            Else
                                'Se agrego validación de nulos en el datatable para que no presente error
                                If conv IsNot Nothing AndAlso conv.Rows.Count > 0 Then
                                    If OperacionInfo.CCE IsNot Nothing AndAlso OperacionInfo.CCE.Count > 0 Then
                                        For Each mercancia As CLS_Mercancia In OperacionInfo.CCE.Item(0).Mercancias
                                            Dim rwProd As DataRow = conv.Select("Id = '" & mercancia.NoIdentificacion & "'").First
                                            ' Quantity is multiplied and unit value divided by the
                                            ' same factor, so the line amount stays the same up to
                                            ' rounding: CantidadAduana 10 with Fact 1000 becomes
                                            ' 10000, and ValorUnitarioAduana 5000 becomes 5000 /
                                            ' 1000 = 5.00. A UnitNew of kg in any letter case sets
                                            ' UnidadAduana to 1.
                                            mercancia.CantidadAduana = Convert.ToDouble(mercancia.CantidadAduana) * CDbl(rwProd("Fact"))
                                            If rwProd("UnitNew").ToString().ToLower() = "kg" Then
                                                mercancia.UnidadAduana = 1
                                            End If

                                            mercancia.ValorUnitarioAduana = Math.Round((Convert.ToDouble(mercancia.ValorUnitarioAduana) / CDbl(rwProd("Fact"))), 2)
                                        Next


                                        ' Detail lines follow the same rule on Codigo and also
                                        ' take UnitNew as their unit text: Cantidad 2 with Fact 12
                                        ' becomes 24, and ValorUnitario 120 becomes 120 / 12 =
                                        ' 10.00, rounded to two decimals.
                                        For Each detalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                                            Dim rowProd As DataRow
                                            rowProd = conv.Select("Id = '" & detalle.Codigo & "'").First
                                            detalle.Cantidad = Convert.ToDouble(detalle.Cantidad) * CDbl(rowProd("Fact"))
                                            detalle.Unidades = rowProd("UnitNew").ToString()
                                            detalle.ValorUnitario = Math.Round(Convert.ToDouble(detalle.ValorUnitario) / CDbl(rowProd("Fact")), 2)
                                        Next
                                    End If
                                End If


                            End If

                            ' An income voucher with payment method PUE is flagged with GenPago
                            ' before stamping; any other type or method leaves GenPago as loaded.
                            If OperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                                If OperacionInfo.MetodoPago = "PUE" Then
                                    OperacionInfo.GenPago = True
                                End If
                            End If

                            SetNewMensaje(currentRowMsj, 2, False, "Generando sello digital CFD (4)")

                            ' The attempt limit comes from system configuration and infoAttemp
                            ' counts the attempt in progress. Each failed attempt increments it
                            ' and waits five seconds while it is still within the limit. With
                            ' Attemps = 3: the first attempt fails, 2 ≤ 3 waits; the second fails,
                            ' 3 ≤ 3 waits; the third fails, 4 > 3 and the row is given up, three
                            ' attempts in all. Attemps of 0 or 1 allows a single attempt.
                            Dim attemps As Integer = MOD_General.gSystemConfig.Attemps
                            Dim infoAttemp As Integer = 1
                            Dim comprobanteGenerado As Boolean = False

                            ' The loop ends either when an attempt finishes without throwing or
                            ' through Exit While once attempts are exhausted; in the latter case
                            ' comprobanteGenerado stays False and the feedback block below is
                            ' skipped.
                            While Not comprobanteGenerado
                                Try
                                    ' Rows whose status is not C are stamped; C goes to the
                                    ' cancellation branch. Both branches run inside the retry, so
                                    ' a failure in either one is retried the same way.
                                    If ObjInterfase.Estatus <> "C" Then

                                        ' The addenda is rebuilt on every attempt from the current
                                        ' operation.
                                        oAddendaInfo = GetAddendaToOperacion(OperacionInfo)

                                        Try
                                            ' A failure whose message mentions the traslado lower
                                            ' and upper limit sets m_ErrorLimites on the shared
                                            ' operation object and repeats the creation once
                                            ' within the same attempt; a second failure, or any
                                            ' other error, is rethrown as a new Exception carrying
                                            ' only the message and counts as a failed attempt.
                                            comprobanteInfo = oOperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, oAddendaInfo)
                                        Catch ex As Exception
                                            If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                                oOperacionBAL.m_ErrorLimites = True
                                                comprobanteInfo = oOperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, oAddendaInfo)
                                            Else
                                                Throw New Exception(ex.Message)
                                            End If
                                        End Try

                                        comprobanteGenerado = OperacionInfo.IsGenerated

                                        ' With automatic CxC accounting on, the invoice is posted
                                        ' right after stamping. The voucher type of the series
                                        ' picks the posting: income calls ContabilizaFactura,
                                        ' expense calls ContabilizaNotaDeCredito, any other type
                                        ' posts nothing, and both first read the book document by
                                        ' series and folio. A posting error fails the attempt, and
                                        ' the retry then runs the voucher creation again for the
                                        ' same operation.
                                        If MOD_General.gGeneralConfig.CxCContabilizaAutomatica Then

                                            Dim oPolizaInfo As String = ""
                                            Dim DFContaBAL As New CLS_ContabilizaBAL()
                                            Dim DFBookId As Integer = oSeriesInfo.BookId
                                            Dim DFNum_Doc As String = OperacionInfo.FolioNumber

                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSeriesInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                Dim DF_Book_Doc As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = DFContaBAL.ObtenInfoFACTURA(oSeriesInfo.Serie, DFNum_Doc)
                                                oPolizaInfo = DFContaBAL.ContabilizaFactura(DFNum_Doc, DF_Book_Doc)
                                            End If

                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSeriesInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                                Dim DF_Book_Doc As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = DFContaBAL.ObtenInfoFACTURA(oSeriesInfo.Serie, DFNum_Doc)
                                                oPolizaInfo = DFContaBAL.ContabilizaNotaDeCredito(DFNum_Doc, DF_Book_Doc)
                                            End If

                                        End If

                                    Else
                                        'Cancelacion 
                                        Dim oCancelacionCFDI As New CLS_ComprobanteInfo()
                                        Dim DiFacturas As New List(Of CLS_DoctoRelacionado)
                                        Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
                                        ' Cancellation looks up the issued voucher by series and
                                        ' the document id saved above. Found: it is cancelled, the
                                        ' cancellation posted and related payments cancelled. Not
                                        ' found: the saved operation is removed if never stamped,
                                        ' and the cancelled-vouchers list is searched by control
                                        ' number instead.
                                        comprobanteInfo = oComprobanteBL.GetComprobante(oSeriesInfo.Serie, Id_Doc)

                                        If Not IsNothing(comprobanteInfo) Then
                                            Dim idBitacora As Integer
                                            ' CancelaComprobante returns a bitácora id, which
                                            ' ContabilizaFactCancelada needs to post the
                                            ' cancellation.
                                            idBitacora = oComprobanteBL.CancelaComprobante(comprobanteInfo, False)


                                            ' A cancellation still waiting for acceptance is only
                                            ' reported; posting and related-payment cancellation
                                            ' still run.
                                            If comprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                                SetNewMensaje(currentRowMsj, 888, False, "Cancelación en proceso, requiere aceptación.")
                                            End If

                                            ' The operation takes the voucher's folio so the
                                            ' cancellation posting refers to the stamped folio.
                                            OperacionInfo.FolioNumber = comprobanteInfo.FolioNumber
                                            Me.ContabilizaFactCancelada(idBitacora, OperacionInfo)

                                            'Revisar si existen documentos relacionados para la cancelacion de los mismos
                                            DiFacturas = RecepcionPagosBAL.GetDocuByUUID(comprobanteInfo.UUID)

                                            ' Every payment document tied to the cancelled
                                            ' invoice's UUID is cancelled too: its operation id
                                            ' yields a row with the voucher id and book id, that
                                            ' voucher is cancelled with True as second argument,
                                            ' and the payment cancellation is posted against the
                                            ' operation id. An empty list skips this step.
                                            If DiFacturas.Count > 0 Then
                                                'Buscamos si eso serie y operacion existe
                                                For index2 As Integer = 0 To DiFacturas.Count - 1
                                                    Dim IDBL As New CLS_RecepcionPagosBAL
                                                    Dim num_dc As DataRow = IDBL.GetNum_DocBookIdByOperationID(DiFacturas(index2).OperacionId)
                                                    oCancelacionCFDI = oComprobanteBL.GetComprobanteByBookIdNum_Doc(num_dc("ComprobanteId"), num_dc("ComprobanteBookId"))

                                                    Dim idBitacora1 As Integer = oComprobanteBL.CancelaComprobante(oCancelacionCFDI, True)
                                                    Me.ContabilizaPagoCancelado(oCancelacionCFDI, DiFacturas(index2).OperacionId)
                                                Next
                                            End If

                                        Else
                                            ' Not found by series and id: an operation that was
                                            ' never stamped is deleted first, then the
                                            ' cancelled-vouchers table is searched by control
                                            ' number and only the first match's UUID is used to
                                            ' load a voucher.
                                            If Not OperacionInfo.IsGenerated Then
                                                'Elimina la factura
                                                oOperacionBAL.Delete(OperacionInfo.BookId, OperacionInfo.Id)
                                            End If

                                            'Busca en cancelados
                                            Dim CanceladosDT As DataTable = oComprobanteBL.GetComprobantesCanceladosTable()
                                            Dim CanceladosRows() As DataRow = CanceladosDT.Select(String.Format("noControl = '{0}'", OperacionInfo.NumeroControl.ToString()))

                                            If CanceladosRows.Length > 0 Then
                                                comprobanteInfo = oComprobanteBL.GetComprobante(CanceladosRows(0).Item("UUID").ToString)
                                            End If

                                            ' A voucher found this way is cancelled and its
                                            ' cancellation posted, without the related-payment
                                            ' step. With none found, the row is closed as
                                            ' processed without error, its feedback written here,
                                            ' and Continue For skips delivery and the final
                                            ' feedback update.
                                            If Not IsNothing(comprobanteInfo) Then
                                                Dim idBitacora As Integer = oComprobanteBL.CancelaComprobante(comprobanteInfo, False)
                                                Me.ContabilizaFactCancelada(idBitacora, OperacionInfo)

                                            Else
                                                'Se Elimina la facturó del sat
                                                ObjInterfase.IsError = False
                                                ObjInterfase.FacturakProcesado = True
                                                nSqlDataFeedBack.UpdateFeedBackInfo(ObjInterfase)
                                                SetNewMensaje(currentRowMsj, 888, False, "Procesado ...OK.")
                                                Continue For

                                            End If

                                        End If

                                    End If

                                    ' Reached only when the branch finished without throwing, so
                                    ' this ends the retry loop after one successful attempt.
                                    comprobanteGenerado = True

                                Catch ex As Exception
                                    'Registrando Error en bitácora
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")

                                    ' Every failed attempt is logged before being counted, so a
                                    ' row given up after three attempts leaves three event-log
                                    ' entries.
                                    infoAttemp = infoAttemp + 1

                                    'Tiempo de espera 
                                    If infoAttemp <= attemps Then
                                        ' Fixed five-second pause between attempts; the thread
                                        ' blocks, so all other rows wait too.
                                        Threading.Thread.Sleep(5000)

                                    Else
                                        ' Last attempt failed: the exception is wrapped in a
                                        ' CoreException carrying the row's id, folio series and
                                        ' control number unless the row was already flagged, then
                                        ' the row is marked processed with error, its files moved
                                        ' to the error location and an error mail sent. Exit While
                                        ' leaves comprobanteGenerado False, so only the final
                                        ' feedback update runs for this row.
                                        Dim infoObject As String = String.Format("FacturaEncabezado_ID:{0}  Serie:{1}  NoControl:{2}",
                                                        ObjInterfase.Id, ObjInterfase.FolioSerie, ObjInterfase.NumeroControl)
                                        'Ingresar en una tabla la exception que se ha generado  al procesar una FacturaEncabezado.
                                        'FacturaEncabezado_ID, Serie, NoControl, Mensaje
                                        If Not ObjInterfase.IsError Then ex = New CoreException(ex.Message, infoObject)

                                        ObjInterfase.IsError = True
                                        SetNewMensaje(currentRowMsj, 999, True, ex.Message)
                                        ObjInterfase.FacturakProcesado = True
                                        ObjInterfase.IsError = True
                                        ObjInterfase.FacturakErrorMessage = ex.Message

                                        CoreException.CoreException_MoverArchivosProcesados_AError(ObjInterfase)
                                        CoreException.CoreException_EnviarCorreoError(infoObject, ex.Message)

                                        Exit While

                                    End If

                                End Try

                            End While

                            'Procesamiento feedback
                            If comprobanteGenerado Then
                                ' Success feedback taken from the voucher: folio, series, series
                                ' and folio joined without separator (series A and folio 125 give
                                ' A125), XML, UUID and invoice date. In the cancellation branch
                                ' comprobanteInfo is the cancelled voucher, so these fields
                                ' describe it.
                                ObjInterfase.IsGenerated = True
                                ObjInterfase.FacturakFolio = comprobanteInfo.FolioNumber
                                ObjInterfase.FacturakSerie = comprobanteInfo.FolioSeries
                                ObjInterfase.FacturakSerieFolio = String.Format("{0}{1}",
                                    comprobanteInfo.FolioSeries,
                                    comprobanteInfo.FolioNumber)
                                ObjInterfase.FacturakXml = comprobanteInfo.CFDXML
                                ObjInterfase.FacturakUUID = comprobanteInfo.UUID
                                ObjInterfase.FacturakFhaHoraCFD = comprobanteInfo.InvoiceDate

                                SetNewMensaje(currentRowMsj, 2, True, "Sello generado correctamente(4)")

                                SetNewMensaje(currentRowMsj, 3, False, "Imprimiendo comprobante (5)")

                                Dim TypeComprobante As New CLS_TipoComprobanteBAL()
                                ' Delivery depends on the voucher type of its own operation type.
                                ' Income and expense vouchers use their configured copy counts,
                                ' mail and printer switches and printer names, and income also
                                ' passes the auxiliary invoice printer. Any other type is both
                                ' mailed and printed on the invoice printer.
                                Dim TypeComprobanteInfo As CLS_TipoComprobanteInfo = TypeComprobante.GetTipoComprobante(comprobanteInfo.OperationType)

                                Select Case TypeComprobanteInfo.TipoCfd
                                    Case TypeCFD.Ingreso
                                        ' The operation's print count wins only above 1:
                                        ' Impresiones 3 prints three copies, while 0 or 1 falls
                                        ' back to NumberOfCopiesFactura.
                                        If OperacionInfo.Impresiones <= 1 Then
                                            comprobanteInfo.Impresiones = MOD_General.gSystemConfig.NumberOfCopiesFactura
                                        Else
                                            comprobanteInfo.Impresiones = OperacionInfo.Impresiones
                                        End If

                                        oComprobanteBL.SendByMail3(comprobanteInfo, OperacionInfo, MOD_General.gSystemConfig.AutomaticSendToMailFactura,
                                                MOD_General.gSystemConfig.AutomaticSendToPrinterFactura, MOD_General.gSystemConfig.PrinterNameFacturas,
                                                MOD_General.gSystemConfig.PrinterNameFacturasAux, "", "")
                                    Case TypeCFD.Egreso
                                        ' Same rule for expense vouchers, falling back to
                                        ' NumberOfCopiesNotas.
                                        If OperacionInfo.Impresiones <= 1 Then
                                            comprobanteInfo.Impresiones = MOD_General.gSystemConfig.NumberOfCopiesNotas
                                        Else
                                            comprobanteInfo.Impresiones = OperacionInfo.Impresiones
                                        End If
                                        oComprobanteBL.SendByMail3(comprobanteInfo, OperacionInfo,
                                            MOD_General.gSystemConfig.AutomaticSendToMailNota, MOD_General.gSystemConfig.AutomaticSendToPrinterNota,
                                            MOD_General.gSystemConfig.PrinterNameNotas, "", "", "")
                                    Case Else
                                        oComprobanteBL.SendByMail3(comprobanteInfo, OperacionInfo, True, True, MOD_General.gSystemConfig.PrinterNameFacturas, "", "", "")
                                End Select

                                SetNewMensaje(currentRowMsj, 3, True, "Impresión/Envio de forma correcta(5)")

                                ' Runs the feedback process with the voucher, then clears the
                                ' error state; the update after this Try writes these values.
                                Me.ExecuteFeedBackProcess(ObjInterfase, comprobanteInfo, Nothing)
                                ObjInterfase.IsError = False
                                ObjInterfase.FacturakProcesado = True
                                ObjInterfase.FacturakErrorMessage = ""

                                extraPrintRuleInfo = ""

                                ' Appends the print rule's trimmed name and printer: a rule R1 on
                                ' printer P1 gives " (R1/P1)", so the status reads "Procesado
                                ' ...OK (R1/P1).". No rule leaves the suffix empty.
                                If comprobanteInfo.PrintRule IsNot Nothing Then
                                    extraPrintRuleInfo = String.Format(" ({0}/{1})", comprobanteInfo.PrintRule.Nombre.Trim, comprobanteInfo.PrintRule.PrinterName.Trim)
                                End If

                                ' A trailing * is added when the voucher's control number contains
                                ' ***; InStr returns 0 only when it is absent.
                                SetNewMensaje(currentRowMsj, 888, False, String.Format("Procesado ...OK{0}.{1}", extraPrintRuleInfo, IIf(InStr(comprobanteInfo.NumeroControl, "***") <> 0, "*", "")))

                            End If

                        Catch ex As Exception
                            ' Row-level handler for anything not caught earlier, such as a missing
                            ' client or a failed conversion lookup. It mirrors the handling used
                            ' when attempts run out and also writes the Application event log; the
                            ' IsError check keeps a row already flagged by the retry handler from
                            ' being wrapped again.
                            Dim infoObject As String = String.Format("FacturaEncabezado_ID:{0}  Serie:{1}  NoControl:{2}",
                                                       ObjInterfase.Id, ObjInterfase.FolioSerie, ObjInterfase.NumeroControl)

                            'Ingresar en una tabla la exception que se ha generado  al procesar una factura.
                            'FacturaEncabezado_ID, Serie, NoControl, Mensaje

                            If Not ObjInterfase.IsError Then ex = New CoreException(ex.Message, infoObject)
                            ObjInterfase.IsError = True

                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")

                            SetNewMensaje(currentRowMsj, 999, True, ex.Message)
                            ObjInterfase.FacturakProcesado = True
                            ObjInterfase.IsError = True
                            ObjInterfase.FacturakErrorMessage = ex.Message
                            CoreException.CoreException_MoverArchivosProcesados_AError(ObjInterfase)

                            CoreException.CoreException_EnviarCorreoError(infoObject, ex.Message)

                        End Try

                        Try
                            ' Writes the row's final state for every row that did not leave
                            ' through Continue For, failed rows included. If the write fails the
                            ' error is logged, SimpleUpdate marks the row by id instead, and the
                            ' error is shown on the row's status line.
                            nSqlDataFeedBack.UpdateFeedBackInfo(ObjInterfase)

                        Catch ex As Exception
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            nSqlDataFeedBack.SimpleUpdate(ObjInterfase.Id)

                            SetNewMensaje(currentRowMsj, 999, True, ex.Message)
                        End Try

                    Next

                    'Obteniendo si existe configuracion de SavePrePago
                    Dim ConfiguracionBAL As New CLS_ConfiguracionBAL()
                    ' The interface configuration is read once per cycle; its SavePrepago switch
                    ' is what the payment error handler checks.
                    Dim ConfiguracionInfo As New CLS_ConfiguracionInfo()
                    ConfiguracionInfo = ConfiguracionBAL.LoadConfiguracionInterfase()

                    'Pagos
                    Dim emailPago As String = Nothing
                    ' emailPago and archivoTXT live for the whole cycle; each payment row
                    ' overwrites archivoTXT first, while emailPago is overwritten only by rows
                    ' going through stamping.
                    Dim archivoTXT As String = ""

                    ' Repeats the loads from before the loop in case either configuration is still
                    ' Nothing, since the payment section reads both.
                    If MOD_General.gGeneralConfig Is Nothing Then
                        Dim GeneralConfig_BAL As New CLS_GeneralConfigBAL With {.ConnectionString = Me.GenericSQLConnectionString}
                        MOD_General.gGeneralConfig = GeneralConfig_BAL.LoadGeneralConfiguracion
                    End If

                    If CP_gGeneralConfig Is Nothing Then
                        CP_gGeneralConfig = (New CLS_GeneralConfig_BAL).GetGeneralConfig()
                    End If


                    'Recepción de pagos
                    'Obteniendo las filas
                    Dim nSQLDataPagosDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                    ' Pending payment rows come from the interface DAO of the Satelites layer, a
                    ' different class from the per-cycle feedback DAO.
                    Dim DTPagos As DataTable = nSQLDataPagosDAO.GetInvoicesToProcessPago()

                    ' And, unlike AndAlso, always evaluates its right side, so
                    ' CP_gGeneralConfig.CFDVersion is read on every cycle even when no payment
                    ' rows exist. Payments are processed only under CFDI 3.3; other versions with
                    ' rows pending go to the Else.
                    If DTPagos IsNot Nothing AndAlso DTPagos.Rows.Count > 0 And CP_gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                        Dim ErrorMessage As String = ""
                        Dim IdSinf As Integer
                        ' These checks sit outside the per-row Try: a missing general
                        ' configuration or an SINF project id of 0 or less throws to the outer
                        ' handler, which shows the message and stops polling.
                        If MOD_General.gGeneralConfig IsNot Nothing Then
                            IdSinf = MOD_General.gGeneralConfig.IdSINFProject
                        Else
                            Throw New Exception("No fue posible cargar la configuración general de facturak.")
                        End If

                        If IdSinf <= 0 Then
                            Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos.")
                        End If

                        ' Each payment row runs in its own Try; its failures are recorded on the
                        ' row and the loop goes on.
                        For Each dRow As DataRow In DTPagos.Rows

                            ' Per-row state read by the Catch: DiFacturas holds the one payment
                            ' being processed, FolioPago stays 0 until the second Save, and the
                            ' three pre-payment variables decide whether a failure saves a
                            ' pre-payment.
                            Dim DiFacturas As New List(Of CLS_Pago)
                            Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
                            Dim OperacionInfoPago As New CLS_OperacionInfo
                            Dim FolioPago As Integer = 0
                            Dim CveProductoAutomatico As Integer = 0
                            Dim contSavePrePago As Boolean = False
                            Dim ImportadoPrePAgo As Boolean = False
                            Dim PagoGUUID As String = String.Empty

                            Try
                                ' Read before anything else so the error handler can attach the
                                ' file name even when the row fails early.
                                archivoTXT = IIf(Not IsDBNull(dRow("FacturakFileNameTXT")), dRow("FacturakFileNameTXT"), "")
                                ' A null status or any status other than C imports and stamps the
                                ' payment; C cancels an issued payment in the Else. The comparison
                                ' is on Object values and is late-bound.
                                If IsDBNull(dRow("Estatus")) OrElse dRow("Estatus") <> "C" Then

                                    ImportadoPrePAgo = True     'Para no importar cancelados

                                    ' Payment vouchers always use the default payment series from
                                    ' the general configuration, not a series from the row.
                                    Dim SeriePAG As String = MOD_General.gGeneralConfig.SeriePAGDefault
                                    'Obteneter Pago Header
                                    ObjInterfase = New CLS_InterfaseGenericOperationInfo()
                                    Dim PagoInfo As New CLS_Pago
                                    Dim oCliente As New CLS_ClienteInfo()
                                    Dim oProducto As New CLS_ProductoInfo()
                                    Dim SurcursalInfo As New CLS_SurcursalInfo()
                                    Dim SururcalBalDAO As New CLS_SucursalDAO()
                                    Dim BalOperacionDAO As New CLS_OperacionDAO()
                                    Dim ComprobanteInfo As New CLS_ComprobanteInfo()
                                    Dim SerieBAL As New CLS_SerieBAL()
                                    Dim FacturasUUID As List(Of String)
                                    Dim Folio As Integer
                                    Dim oAddendaInfo As CLS_AddendaInfo

                                    PagoInfo.Id = IIf(Not IsDBNull(dRow("NUM_DOC")), dRow("NUM_DOC"), "")
                                    PagoInfo.CuentaPago = IIf(Not IsDBNull(dRow("CuentaPago")), dRow("CuentaPago"), "")
                                    PagoInfo.RFC = IIf(Not IsDBNull(dRow("RFC")), dRow("RFC"), "")
                                    ' FechaPago is formatted as yyyy-MM-ddTHH:mm:ss: four-digit
                                    ' year, month, day, a literal T, then 24-hour time.
                                    PagoInfo.FechaPago = IIf(Not IsDBNull(dRow("FechaPago")), Convert.ToDateTime(dRow("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                    PagoInfo.NoDeControl = IIf(Not IsDBNull(dRow("NoDeControl")), dRow("NoDeControl").ToString(), "")
                                    OperacionInfoPago.Receptor.Email = IIf(Not IsDBNull(dRow("ReceptorEmail")), dRow("ReceptorEmail"), "")

                                    'Correo del cliente de la tabla de pagos, sin esta asignación solo enviaba al correo que tenia en clientes.
                                    emailPago = OperacionInfoPago.Receptor.Email

                                    ObjInterfase.Id = PagoInfo.Id 'Se guarda el id del documento en el objeto de control (Archivo TXT)
                                    ' The issuer RFC falls back to the payment's RFC when the row
                                    ' has none.
                                    ObjInterfase.RfcEmisor = IIf(Not IsDBNull(dRow("EmisorRFC")), dRow("EmisorRFC"), PagoInfo.RFC)
                                    ObjInterfase.Serie.Serie = SeriePAG
                                    ObjInterfase.FechaFactura = PagoInfo.FechaPago
                                    ObjInterfase.NumeroControl = IIf(Not IsDBNull(dRow("NoDeControl")), dRow("NoDeControl").ToString.Trim, "")
                                    ObjInterfase.FolioSerie = SeriePAG
                                    ' A null EsEditable counts as not editable, so such rows are
                                    ' stamped; only a true value makes the payment editable.
                                    ObjInterfase.esEditable = Not (IsDBNull(dRow("EsEditable")) OrElse dRow("EsEditable") = False)

                                    currentRowMsj = SetNewMensaje(ObjInterfase, 0, False, "Procesando archivo (0).")

                                    nSQLDataPagosDAO.FacturakConnectionString = feSystemConnectionString

                                    'Validacion si la factura relacionada aun sigue en el SAT.
                                    Dim valOperacionExists As Boolean = nSQLDataPagosDAO.GetInvoiceProcessedFAC2PAG(CStr(PagoInfo.Id), "")

                                    ' The related invoice must exist on the Facturak side,
                                    ' otherwise the row fails. ImportadoPrePAgo is already set
                                    ' here, so the handler may save a pre-payment when SavePrepago
                                    ' is on.
                                    If Not valOperacionExists Then
                                        SetNewMensaje(currentRowMsj, 999, True, "El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                        Throw New Exception($"El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                    End If

                                    SetNewMensaje(currentRowMsj, 888, True, "Obteniendo información de archivo (1).")

                                    ' Header and detail are reloaded through the feedback DAO; the
                                    ' returned object replaces PagoInfo, so values read from the
                                    ' row above remain only as far as the DAO keeps them.
                                    PagoInfo = nSqlDataFeedBack.GetGenericSQLOperationPago(PagoInfo)

                                    'Se obtiene el detalle del pago.
                                    PagoInfo.Documentos = nSqlDataFeedBack.GetGenericSQLOperationPagoDetail(PagoInfo.Id)

                                    'Asignación de valores extras.
                                    ObjInterfase.Observaciones1 = PagoInfo.Observaciones
                                    ' Observations and extra numbers are copied onto the control
                                    ' object so SetValuesToOperation carries them into the saved
                                    ' payment operation.
                                    ObjInterfase.Observaciones2 = PagoInfo.Observaciones2
                                    ObjInterfase.Observaciones3 = PagoInfo.Observaciones3
                                    ObjInterfase.Observaciones4 = PagoInfo.Observaciones4
                                    ObjInterfase.Observaciones5 = PagoInfo.Observaciones5
                                    ObjInterfase.Observaciones6 = PagoInfo.Observaciones6
                                    ObjInterfase.Observaciones7 = PagoInfo.Observaciones7
                                    ObjInterfase.Observaciones8 = PagoInfo.Observaciones8
                                    ObjInterfase.Observaciones9 = PagoInfo.Observaciones9
                                    ObjInterfase.Observaciones10 = PagoInfo.Observaciones10
                                    ObjInterfase.ExtraNumerico1 = PagoInfo.Extranumerico
                                    ObjInterfase.ExtraNumerico2 = PagoInfo.Extranumerico2
                                    ObjInterfase.ExtraNumerico3 = PagoInfo.Extranumerico3
                                    ObjInterfase.ExtraNumerico4 = PagoInfo.Extranumerico4
                                    ObjInterfase.ExtraNumerico5 = PagoInfo.Extranumerico5
                                    ObjInterfase.ExtraNumerico6 = PagoInfo.Extranumerico6
                                    ObjInterfase.ExtraNumerico7 = PagoInfo.Extranumerico7
                                    ObjInterfase.ExtraNumerico8 = PagoInfo.Extranumerico8
                                    ObjInterfase.ExtraNumerico9 = PagoInfo.Extranumerico9
                                    ObjInterfase.ExtraNumerico10 = PagoInfo.Extranumerico10
                                    ObjInterfase.TipoRelacionCFDIRelacionado = PagoInfo.TipoRelacionCFDIRelacionado
                                    ObjInterfase.UUIDCFDIRelacionado = PagoInfo.UUIDCFDIRelacionado
                                    ' A client id of 0 means the client is searched by RFC only,
                                    ' below.
                                    ObjInterfase.IDCliente = PagoInfo.IDCliente

                                    ObjInterfase.Receptor.Email = OperacionInfoPago.Receptor.Email  'Se pasa el email del cliente de la tabla de origen

                                    'Se asigna información a la variable de operacionInfopago
                                    OperacionInfoPago.NumeroControl = dRow("NoDeControl").ToString.Trim

                                    OperacionInfoPago.Receptor.Rfc = PagoInfo.RFC
                                    ' Editable payments start as not generated; all others are
                                    ' marked generated before saving.
                                    If ObjInterfase.esEditable = True Then
                                        OperacionInfoPago.IsGenerated = False
                                    Else
                                        OperacionInfoPago.IsGenerated = True
                                    End If

                                    'Se guarda el cliente
                                    Client_BL.SaveToFillCatalog(OperacionInfoPago.Receptor)

                                    'Se obtiene el id del cliente
                                    If ObjInterfase.IDCliente = 0 Then
                                        ' Same client lookup as for invoices.
                                        ' CveProductoAutomatico takes the client's Id only when
                                        ' found, and a value above 0 later forces that id onto the
                                        ' rebuilt payment operation.
                                        oCliente = Client_BL.GetClienteByRfc(OperacionInfoPago.Receptor.Rfc)
                                        If oCliente IsNot Nothing Then
                                            OperacionInfoPago.IDCliente = oCliente.Id
                                            ObjInterfase.IDCliente = oCliente.Id
                                            CveProductoAutomatico = oCliente.Id
                                        End If
                                    Else
                                        oCliente = Client_BL.GetClienteByRfcClave(OperacionInfoPago.Receptor.Rfc, ObjInterfase.IDCliente)
                                        If oCliente IsNot Nothing Then
                                            OperacionInfoPago.IDCliente = oCliente.Id
                                            ObjInterfase.IDCliente = oCliente.Id
                                            CveProductoAutomatico = oCliente.Id
                                        End If
                                    End If

                                    'Se agrega cuenta contable automatica al momento de generar la factura
                                    If oCliente IsNot Nothing Then
                                        ' A client without an account key gets one from
                                        ' CreateCuentaContable. There is no local Try, so an
                                        ' exception from it ends the row; a missing client ends it
                                        ' with the "No encontré al cliente" error.
                                        If String.IsNullOrEmpty(oCliente.CveCtaContable) Then

                                            CreateCuentaContable("C", oCliente.Id)

                                        End If
                                    Else
                                        Throw New Exception($"No encontré al cliente {PagoInfo.RFC} en el catálogo de clientes")
                                    End If

                                    'Se actualiza el Email y la Copias de Factura (Facturas Alpha)
                                    If Not IsNothing(ObjInterfase) Then
                                        ' For one hard-coded issuer RFC, the client is identified
                                        ' again from the payment detail's observations: the six
                                        ' characters starting at index 7 are taken as the client
                                        ' key. Empty observations end the row, and a text shorter
                                        ' than 13 characters makes Substring throw, which also
                                        ' ends it. A client found by that key replaces oCliente
                                        ' and its email becomes emailPago.
                                        If ObjInterfase.RfcEmisor = "ADR531130N5A" Then
                                            'Se actualiza el email del cliente
                                            nSQLData = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                                            Dim Observaciones As String = nSQLData.GetObservacionesFromPagoDetalle(PagoInfo.Id)

                                            If Not String.IsNullOrEmpty(Observaciones) Then
                                                ' Example: observations "ABCDEFG123456XYZ" give the
                                                ' key "123456".
                                                Observaciones = Observaciones.Substring(7, 6)
                                                Dim oClienteClave As CLS_ClienteInfo = Client_BL.GetClienteByClave(Observaciones)

                                                If Not IsNothing(oClienteClave) Then
                                                    oCliente = oClienteClave
                                                    ObjInterfase.Receptor.Email = oCliente.Email

                                                    emailPago = ObjInterfase.Receptor.Email
                                                End If
                                            Else
                                                Throw New Exception($"No encontré al cliente {PagoInfo.RFC} por clave")
                                            End If

                                        End If
                                    End If

                                    'Se agrega cuenta contable automatica a los productos
                                    If PagoInfo.Documentos.Count > 0 Then
                                        ' For each related document, product keys come from
                                        ' GetCveProdPagoDET by payment id and the document's
                                        ' series; each key found in the table of products without
                                        ' an account, loaded once per payment, gets an account
                                        ' from CreateCuentaContable with the product's NUM_DOC.
                                        Dim oProductoAutoInfo() As DataRow = Nothing
                                        Dim DTProductos As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()

                                        For j = 0 To PagoInfo.Documentos.Count - 1
                                            Dim DT As DataTable = nSQLDataPagosDAO.GetCveProdPagoDET(ObjInterfase.Id, PagoInfo.Documentos(j).Serie, "")

                                            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then

                                                For Each row As DataRow In DT.Rows
                                                    oProductoAutoInfo = DTProductos.Select(String.Format("Clave = '{0}'", row("ClaveProducto").ToString.Trim))

                                                    If Not IsNothing(oProductoAutoInfo) AndAlso oProductoAutoInfo.Length > 0 Then

                                                        CreateCuentaContable("P", row("NUM_DOC"))

                                                    End If
                                                Next

                                            End If
                                        Next

                                    End If

                                    SetNewMensaje(currentRowMsj, 888, True, "Obteniendo informacion de folios (1.2)")

                                    Dim serieIdPAG As Integer = 0

                                    ' With an SINF project configured, its connection string is
                                    ' resolved into the global used by the accounting calls below;
                                    ' otherwise a non-empty CxC satellite alert ends the row.
                                    If MOD_General.gGeneralConfig.IdSINFProject > 0 Then
                                        MOD_General.gSinfConnectionString = GetSinfConnectionString()
                                    Else
                                        If Not String.IsNullOrEmpty(GetSatelliteAlert("CxC")) Then
                                            Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                                        End If
                                    End If

                                    SerieInfo = ObjInterfase.Serie
                                    ' The payment series object is resolved by name; it decides
                                    ' where the payment operation is saved.
                                    SerieInfo = SerieBAL.GetSeriesBySerie(SerieInfo.Serie)
                                    ' countRelacionados advances in step with the For Each, so
                                    ' Documentos(countRelacionados) is always the document dr
                                    ' being visited.
                                    Dim countRelacionados As Integer = 0  ' Contador de Documentos Relacionados
                                    Dim saldoTotalfacturas As Double = 0.0
                                    ' Each related document needs an existing series. With a UUID
                                    ' the invoice is found by GetOperations; without one it is
                                    ' found by control number and its UUID taken from element 2,
                                    ' and a missing UUID ends the row. Elements 5 and 6 fill
                                    ' residence and tax registration, and a non-empty element 8 is
                                    ' appended to NumeroOrden with a | separator: O1 then O2 gives
                                    ' O1|O2.
                                    For Each dr As CLS_DoctoRelacionado In PagoInfo.Documentos
                                        Dim SerieInfoDR As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(dr.Serie)
                                        If IsNothing(SerieInfoDR) Then
                                            Throw New Exception(String.Format("La Serie {0} no existe", dr.Serie))
                                        End If

                                        'Búsqueda por IdDocumento (UUID)
                                        If Not String.IsNullOrEmpty(dr.IdDocumento) Then
                                            FacturasUUID = Me.GetOperations(dr.IdDocumento, SerieInfoDR.BookId, SerieInfoDR.Serie, Me.GenericSQLConnectionString)
                                            'para pasar la residenciafiscal y numregistrofiscal de los datos de facturas a la tabla temporal
                                            PagoInfo.Documentos(countRelacionados).ResidenciaFiscal = FacturasUUID(5)
                                            PagoInfo.Documentos(countRelacionados).NumRegIdTrib = FacturasUUID(6)
                                            If Not String.IsNullOrEmpty(FacturasUUID(8)) Then
                                                ObjInterfase.NumeroOrden += IIf(String.IsNullOrEmpty(ObjInterfase.NumeroOrden), FacturasUUID(8), "|" & FacturasUUID(8))
                                            End If
                                        Else
                                            'Búsqueda por NoControl
                                            FacturasUUID = Me.GetOperationsByNoControl(dr.NoControl, SerieInfoDR.BookId, SerieInfoDR.Serie, "")
                                            PagoInfo.Documentos(countRelacionados).IdDocumento = FacturasUUID(2)
                                            'para pasar la residenciafiscal y numregistrofiscal de los datos de facturas a la tabla temporal
                                            PagoInfo.Documentos(countRelacionados).ResidenciaFiscal = FacturasUUID(5)
                                            PagoInfo.Documentos(countRelacionados).NumRegIdTrib = FacturasUUID(6)
                                            If Not String.IsNullOrEmpty(FacturasUUID(8)) Then
                                                ObjInterfase.NumeroOrden += IIf(String.IsNullOrEmpty(ObjInterfase.NumeroOrden), FacturasUUID(8), "|" & FacturasUUID(8))
                                            End If
                                            If PagoInfo.Documentos(countRelacionados).IdDocumento = "" Then
                                                Throw New Exception($"La factura relacionada [{dr.NoControl}] no tiene UUID")
                                            End If
                                        End If
                                        countRelacionados += 1

                                        Dim sBL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(DefaultBookPoliza) With {.ConnectionString = MOD_General.gSinfConnectionString}

                                        ' Each related invoice must still have a positive balance,
                                        ' read with elements 2, 4 and 7 of its lookup result;
                                        ' saldoTotalfacturas adds up the balances checked.
                                        ' Balances 1500 and 0 make the second document throw,
                                        ' ending the row.
                                        Dim saldoAnterior As Double = Convert.ToDouble(Me.GetSaldoFacturak(FacturasUUID(2), FacturasUUID(4), FacturasUUID(7)))
                                        saldoTotalfacturas += saldoAnterior

                                        If saldoAnterior <= 0 Then
                                            Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                                        End If

                                    Next

                                    ' The first related document's residence and registration are
                                    ' used for the whole payment; with no documents, Documentos(0)
                                    ' throws and the row fails.
                                    ObjInterfase.ResidenciaFiscal = PagoInfo.Documentos(0).ResidenciaFiscal
                                    ObjInterfase.NumRegIdTrib = PagoInfo.Documentos(0).NumRegIdTrib

                                    'Se envia la información del cliente y las facturas relacionadas
                                    If MOD_General.gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoPagoCliente.NuevoPago Then
                                        ' The tip total is carried over unless payments are
                                        ' configured as NuevoPago.
                                        ObjInterfase.Propina = PagoInfo.TotalPropina
                                    End If


                                    'GuardarDocumento
                                    SetNewMensaje(currentRowMsj, 1, False, "Guardando información de documento (1.3)")
                                    ' First save: the payment becomes an operation in the payment
                                    ' series and Save returns its document id, kept in Folio and
                                    ' restored on the rebuilt operation below.
                                    Me.SetValuesToOperation(ObjInterfase, OperacionInfoPago)
                                    Folio = oOperacionBAL.Save(SerieInfo, OperacionInfoPago)
                                    OperacionInfoPago.Id = Folio
                                    OperacionInfoPago.Serie = SerieInfo
                                    SetNewMensaje(currentRowMsj, 1, True, "Información almacenada correctamente(1.3)")

                                    'obtener la informacion para que pueda ser usada en la generacion del comprobante
                                    SetNewMensaje(currentRowMsj, 888, False, "Llenando Operación (2)")
                                    Dim oOperacion As New List(Of CLS_OperacionInfo)
                                    ' Sets the shared operation object's connection string to the
                                    ' generic SQL connection; it stays set for later rows and
                                    ' cycles.
                                    oOperacionBAL.ConnectionString = GenericSQLConnectionString
                                    ' The saved operation is read back by payment id so the
                                    ' voucher is built from stored data, including branch,
                                    ' receiver and related UUID.
                                    oOperacion.Add(oOperacionBAL.GetOperacionByComprobantePago(CStr(PagoInfo.Id), ""))

                                    ' DiFacturas holds this single payment; it is converted into
                                    ' the payment data for stamping and saved as the payment
                                    ' record.
                                    DiFacturas.Add(PagoInfo)

                                    ' The branch must exist; its postal code becomes the place of
                                    ' issue.
                                    SurcursalInfo = SururcalBalDAO.GetSucursal(oOperacion(0).Sucursal.Id)

                                    If SurcursalInfo Is Nothing Then
                                        Throw New Exception(String.Format("No se puede encontrar la sucursal [{0}]", oOperacion(0).Sucursal.Id))
                                    End If

                                    oOperacion(0).ExpedidoEn.CodigoPostal = SurcursalInfo.CodigoPostal.ToString.Trim
                                    ' Use of CFDI comes from the client record; an empty value is
                                    ' passed as an empty string.
                                    oOperacion(0).UsoCFDI = IIf(String.IsNullOrEmpty(oCliente.UsoCFDI), "", oCliente.UsoCFDI)

                                    oOperacion(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(ObjInterfase.ResidenciaFiscal), "", ObjInterfase.ResidenciaFiscal)
                                    oOperacion(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(ObjInterfase.NumRegIdTrib), "", ObjInterfase.NumRegIdTrib)

                                    ' CreateOperacionPago builds a new payment operation from the
                                    ' stored one, trimming postal code, RFC, name and related
                                    ' UUID; it replaces OperacionInfoPago, so Id is set back to
                                    ' Folio afterwards.
                                    OperacionInfoPago = RecepcionPagosBAL.CreateOperacionPago(oOperacion(0).ExpedidoEn.CodigoPostal.ToString.Trim,
                                                              oOperacion(0).Receptor.Rfc.ToString.Trim,
                                                              oOperacion(0).Receptor.RazonSocial.ToString.Trim,
                                                              oOperacion(0).ResidenciaFiscal,
                                                              oOperacion(0).NumRegIdTrib,
                                                              oOperacion(0).UUIDCFDIRelacionado.ToString.Trim,
                                                              oOperacion(0).NumeroControl,
                                                              oOperacion(0), "")
                                    OperacionInfoPago.Id = Folio

                                    ' Editable payments get folio number 0 on the rebuilt
                                    ' operation.
                                    If ObjInterfase.esEditable = True Then
                                        OperacionInfoPago.FolioNumber = 0
                                    End If

                                    ' The client id and email found earlier override what the
                                    ' rebuilt operation carries.
                                    If CveProductoAutomatico > 0 Then OperacionInfoPago.IDCliente = oCliente.Id
                                    If String.IsNullOrEmpty(emailPago) = False Then OperacionInfoPago.Receptor.Email = emailPago

                                    ' Second save of the rebuilt operation; FolioPago is what the
                                    ' error handler later passes to SavePrePago.
                                    FolioPago = oOperacionBAL.Save(OperacionInfoPago)

                                    ' The payment record's own id is cleared before stamping;
                                    ' RecepcionPagosBAL.Save assigns it after posting.
                                    DiFacturas(0).Id = 0

                                    'Timbrando 3.3
                                    If Not ObjInterfase.esEditable Then
                                        'Generar el XML del pago
                                        SetNewMensaje(currentRowMsj, 2, False, "Generando sello digital CFD (3)")
                                        ' Stamping the payment: the addenda is built from the
                                        ' rebuilt operation and DiFacturas is converted into the
                                        ' payment data. A failure is rethrown with its message
                                        ' only and, since the pre-payment variables are still
                                        ' unchanged, lets the handler save a pre-payment when
                                        ' configured.
                                        oAddendaInfo = GetAddendaToOperacion(OperacionInfoPago)
                                        Try
                                            ComprobanteInfo = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionInfoPago, RecepcionPagosBAL.ConvertPagotoCFDPago(DiFacturas), oAddendaInfo, Nothing)
                                        Catch ex As Exception
                                            Throw New Exception(ex.Message)
                                        End Try

                                        ' Once a UUID exists these values stop any later failure
                                        ' of this row from saving a pre-payment.
                                        contSavePrePago = True      'Para no generar Pre-Pagos
                                        ImportadoPrePAgo = False    'Para no generar Pre-Pagos
                                        PagoGUUID = ComprobanteInfo.UUID    'Para no generar Pre-Pagos

                                        ' The book id of the issued voucher is copied onto the
                                        ' operation, which is then marked generated in the system
                                        ' database.
                                        OperacionInfoPago.BookId = ComprobanteInfo.OperationBookId
                                        SetNewMensaje(currentRowMsj, 2, True, "Sello digital CFD Generado(3)")
                                        'Actualizar status de generado
                                        Dim BalFacturaDAO As New CLS_OperacionDAO()
                                        BalFacturaDAO.ConnectionString = feSystemConnectionString
                                        BalFacturaDAO.UpdateStatusGenerado(OperacionInfoPago, "")

                                        'Guardar el comprobante
                                        Dim serieInfoPAG As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                                        ' The voucher takes the operation type of its own folio
                                        ' series before being saved, with Date.MinValue passed as
                                        ' the date.
                                        ComprobanteInfo.OperationType = serieInfoPAG.OperationType

                                        SetNewMensaje(currentRowMsj, 888, False, "Guardando Comprobante (4)")
                                        oComprobanteBL.Save(ComprobanteInfo, Date.MinValue)


                                        ' SerieInfo now points at the first related document's
                                        ' series; its BookId is used to fill a blank folio from
                                        ' the control number.
                                        SerieInfo = SerieBAL.GetSeriesBySerie(PagoInfo.Documentos(0).Serie)

                                        ' IMPORTANTE Agregar el Folio al PagoDocumento
                                        If String.IsNullOrWhiteSpace(PagoInfo.Documentos(0).Folio) Then
                                            PagoInfo.Documentos(0).Folio = nSQLDataPagosDAO.GetFoliobyNoControl(SerieInfo.BookId, PagoInfo.Documentos(0).NoControl, feSystemConnectionString)
                                        End If

                                        'Actualizando la póliza que se genera en la tabla de operaciones en el campo cxcFolioPoliza
                                        SetNewMensaje(currentRowMsj, 888, False, "Contabilizando pago (5)")
                                        ' Order matters: the payment policy is generated first and
                                        ' its folio kept on the operation, then the payment record
                                        ' is saved and gets its id, then the policy folio is
                                        ' stored on the operation, and finally the payment is
                                        ' linked to the voucher ids and the operation id.
                                        OperacionInfoPago.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPago(PagoInfo, False, OperacionInfoPago.IDCliente, Nothing, Date.MinValue)

                                        DiFacturas(0).Id = RecepcionPagosBAL.Save(DiFacturas)

                                        oOperacionBAL.UpdateFolioPolizaCXC(OperacionInfoPago, OperacionInfoPago.IsCancelled)

                                        'Actualizar datos de facturas
                                        If Not IsNothing(ComprobanteInfo) Then
                                            RecepcionPagosBAL.UpdatePagoGen(DiFacturas(0), ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId, OperacionInfoPago.Id)
                                        End If

                                    Else    'Si es pre-pago

                                        'Guardar Pre-pago
                                        SavePrePago(ObjInterfase, nSqlDataFeedBack, oOperacionBAL, DiFacturas, RecepcionPagosBAL, OperacionInfoPago, currentRowMsj, 0)
                                        ' Editable payments are saved as pre-payments with folio 0
                                        ' and skip stamping, delivery and the final feedback
                                        ' update.
                                        Continue For

                                    End If

                                    ' Success feedback; unlike invoices, the date recorded is the
                                    ' stamping date.
                                    ObjInterfase.IsError = False
                                    ObjInterfase.FacturakProcesado = True

                                    'Agrego variable para guardar en tabla de error ya que el registro ya fue procesado
                                    ObjInterfase.IsError = False
                                    ObjInterfase.FacturakErrorMessage = ""
                                    ObjInterfase.FacturakFolio = ComprobanteInfo.FolioNumber
                                    ObjInterfase.FacturakSerie = ComprobanteInfo.FolioSeries
                                    ' Series and folio joined without separator: PAG and 17 give
                                    ' PAG17.
                                    ObjInterfase.FacturakSerieFolio = String.Concat(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                                    ObjInterfase.FacturakXml = ComprobanteInfo.CFDXML
                                    ObjInterfase.FacturakUUID = ComprobanteInfo.UUID
                                    ObjInterfase.FacturakFhaHoraCFD = ComprobanteInfo.FechaTimbrado
                                    SetNewMensaje(currentRowMsj, 3, False, "Imprimiendo comprobante (6)")

                                    ' A mail or print failure is shown as the row's error; the
                                    ' payment still counts as processed.
                                    Dim envioPagoCorrecto As Boolean = True
                                    ' Mail is sent only when automatic mailing or printing of
                                    ' payments is on.
                                    If MOD_General.gSystemConfig.AutomaticSendToMailPagos OrElse MOD_General.gSystemConfig.AutomaticSendToPrinterPagos Then
                                        Try
                                            'Si se envia confiduracion automatica y envio por correo (ENVIA EL PDF PORQUE NO SE HA TIMBRADO EL PAGO "PRE_PAGO")


                                            Dim oRecepcionPagosBAL As New CLS_RecepcionPagosBAL()

                                            Dim ListaCorreos As String = String.Empty
                                            ListaCorreos += If(Not String.IsNullOrEmpty(emailPago), emailPago, String.Empty)
                                            ' Builds the recipient list from the payment email and
                                            ' the configured default: A and D give A;D, an empty
                                            ' payment email gives D, both empty give an empty
                                            ' list, and a payment email equal to the default also
                                            ' gives an empty list because the comparison returns
                                            ' 0.
                                            ListaCorreos = If(String.Compare(ListaCorreos, MOD_General.gSystemConfig.DefaultMail) <> 0, String.Format("{0}{1}", ListaCorreos, If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(ListaCorreos), $";{MOD_General.gSystemConfig.DefaultMail}", MOD_General.gSystemConfig.DefaultMail), String.Empty)), String.Empty)

                                            ' Sent by payment record id, which was set when the
                                            ' payment record was saved.
                                            oRecepcionPagosBAL.EnvioCorreoPago(DiFacturas(0).Id, ListaCorreos, True, False, False, "", "")
                                        Catch ex As Exception
                                            envioPagoCorrecto = False
                                            SetNewMensaje(currentRowMsj, 999, True, ex.Message)
                                        End Try

                                    End If
                                    ' The success text is shown only when delivery did not fail,
                                    ' leaving the error on the status line otherwise.
                                    If envioPagoCorrecto Then
                                        SetNewMensaje(currentRowMsj, 3, True, "Impresión/Envio de forma correcta(6)")
                                    End If

                                    'Esta linea manda a bitácora de cambios
                                    Me.ExecuteFeedBackProcess(ObjInterfase, ComprobanteInfo, Nothing)

                                    ' Zalrevik failures go to the server log and do not fail the
                                    ' payment.
                                    Try
                                        'Inicio Obtener si existe sistema sinf y almacenar en Zalrevik
                                        If CP_gGeneralConfig IsNot Nothing Then
                                            ' Sending to Zalrevik needs CP_gGeneralConfig loaded
                                            ' with Id above 0, a Zalrevik project id above 0, a
                                            ' non-empty connection string from
                                            ' GetSinfConnectionString and automatic sending
                                            ' switched on. The payment is sent by record id and
                                            ' UUID.
                                            If CP_gGeneralConfig.Id > 0 Then 'Obtenemos la configuración generarl de CCE
                                                'SIFEI Zalrevik
                                                If MOD_General.gGeneralConfig.IdZalrevikProject > 0 Then
                                                    MOD_General.gZalrevikConnectionString = GetSinfConnectionString()
                                                    If Not String.IsNullOrEmpty(MOD_General.gZalrevikConnectionString) Then
                                                        If MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                            'Start sending
                                                            Dim ZalrevikImplementation As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                                                            Dim ZalrevikResult As Integer = ZalrevikImplementation.Save_Pago("Clientes", MOD_General.gZalrevikConnectionString, CStr(DiFacturas(0).Id), ComprobanteInfo.UUID)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim serverBiitacora As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora()
                                        serverBiitacora.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ERROR, ex.Message)
                                    End Try
                                    'Final Obtener si existe sistema sinf y almacenar en Zalrevik

                                    SetNewMensaje(currentRowMsj, 888, False, "Procesado ...OK.")

                                Else
                                    ' Cancellation of an issued payment: a fresh control object
                                    ' keyed by NUM_DOC in the default payment series, with control
                                    ' number and file name from the row.
                                    ObjInterfase = New CLS_InterfaseGenericOperationInfo()
                                    Dim Impresiones As Integer = 0
                                    Dim ComprobanteInfo As New CLS_ComprobanteInfo
                                    Dim SeriePAGCancel As String = MOD_General.gGeneralConfig.SeriePAGDefault
                                    Dim oSeriesInfo As New CLS_SerieInfo
                                    Dim SerieBAL As New CLS_SerieBAL
                                    oSeriesInfo = SerieBAL.GetSeriesBySerie(SeriePAGCancel)
                                    Dim NumDoc As Integer = Nothing
                                    Dim PagoInfo As New CLS_Pago
                                    Dim oCliente As New CLS_ClienteInfo

                                    ObjInterfase.Id = IIf(Not IsDBNull(dRow("NUM_DOC")), dRow("NUM_DOC"), "")
                                    ObjInterfase.Serie.Serie = oSeriesInfo.Serie
                                    ObjInterfase.NumeroControl = dRow("NoDeControl").ToString.Trim
                                    ObjInterfase.FacturakFileNameTXT = IIf(Not IsDBNull(dRow("FacturakFileNameTXT")), dRow("FacturakFileNameTXT"), "")

                                    currentRowMsj = SetNewMensaje(ObjInterfase, 0, False, "Procesando archivo (0).")

                                    Dim ReceptorPagosBAL As New CLS_RecepcionPagosBAL()
                                    ' The payment is located by control number in the payment
                                    ' series book; the value "0" means not found and ends the row.
                                    Dim DevolverNumDoc As String = ReceptorPagosBAL.GetNumDocByNoControl(dRow("NoDeControl"), oSeriesInfo.BookId)

                                    ' Any failure in the cancellation is rethrown prefixed with
                                    ' "Error Al Cancelar pago:"; ImportadoPrePAgo is False on this
                                    ' path, so no pre-payment is saved.
                                    Try
                                        If DevolverNumDoc = "0" Then
                                            Throw New Exception($"Este pago podría no existir.")
                                        Else
                                            SetNewMensaje(currentRowMsj, 888, False, "Obteniendo Comprobante.")
                                            Dim ComplementoPago As CLS_Pago = ReceptorPagosBAL.GetComplementoByNumDoc(DevolverNumDoc)

                                            ' The payment complement must have an id above 0; its
                                            ' voucher id and book id are then used to load the
                                            ' voucher.
                                            If ComplementoPago IsNot Nothing AndAlso ComplementoPago.Id > 0 Then
                                                ComprobanteInfo.Id = ComplementoPago.ComprobanteId
                                                ComprobanteInfo.ComprobanteBookId = ComplementoPago.ComprobanteBookId
                                                ComprobanteInfo = oComprobanteBL.GetComprobante(ComprobanteInfo)
                                                If ComprobanteInfo IsNot Nothing Then
                                                    Dim solicitud As Integer = 0

                                                    SetNewMensaje(currentRowMsj, 888, False, "Cancelando pago.")
                                                    'Comprobar si ya está Cancelado
                                                    If ComprobanteInfo.IsCancelled Then

                                                        ' True for versions 3.0, 3.2, 3.3 and 4.0. Any other
                                                        ' version goes to the Else, which reports the
                                                        ' document as already cancelled and throws.
                                                        If Not (ComprobanteInfo.Version <> "3.2" AndAlso ComprobanteInfo.Version <> "3.0") OrElse ComprobanteInfo.Version = "3.3" OrElse ComprobanteInfo.Version = "4.0" Then
                                                            ' An already cancelled voucher is either reported as
                                                            ' cancelled at the SAT too, or sent again to the PAC
                                                            ' through CancelaCFDIRetry, where a positive request
                                                            ' number counts as success. Impresiones = 1 marks a
                                                            ' confirmed cancellation and enables the final OK
                                                            ' message.
                                                            If ComprobanteInfo.isCancelledSAT Then

                                                                CLS_ComprobanteBAL.SetCanceloDocumento(True)

                                                                SetNewMensaje(currentRowMsj, 888, False, "El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT.")
                                                                Impresiones = 1

                                                            Else
                                                                'La cancelación solamente sucede en el sistema local o local
                                                                'No canceló en el SAT (se pasa por Reintento del PAC)

                                                                SetNewMensaje(currentRowMsj, 888, False, "El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.")

                                                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                solicitud = oComprobanteBL.CancelaCFDIRetry(ComprobanteInfo, True)

                                                                If solicitud > 0 Then
                                                                    SetNewMensaje(currentRowMsj, 888, False, "Comprobante CFDI Cancelado correctamente en el SAT")
                                                                    Impresiones = 1
                                                                End If

                                                            End If
                                                        Else
                                                            SetNewMensaje(currentRowMsj, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                            Throw New Exception($"El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")

                                                        End If

                                                    Else
                                                        ' A voucher not yet cancelled is cancelled now, and
                                                        ' a request number above 0 counts as success.
                                                        ' solicitud stays 0 when the SAT already had the
                                                        ' cancellation, so no acknowledgement is mailed in
                                                        ' that case.
                                                        solicitud = oComprobanteBL.CancelaComprobante(ComprobanteInfo, True)

                                                        If solicitud > 0 Then
                                                            SetNewMensaje(currentRowMsj, 888, False, "Factura(PAGO), cancelada correctamente")
                                                            Impresiones = 1
                                                        End If
                                                    End If

                                                    ' The payment is rebuilt from the row and reloaded;
                                                    ' its client id, or the RFC when the id is 0, finds
                                                    ' the client whose Id becomes NumDoc for posting.
                                                    ' NumDoc stays 0 when no client is found.
                                                    PagoInfo.Id = IIf(Not IsDBNull(dRow("NUM_DOC")), dRow("NUM_DOC"), "")
                                                    PagoInfo.CuentaPago = IIf(Not IsDBNull(dRow("CuentaPago")), dRow("CuentaPago"), "")
                                                    PagoInfo.RFC = IIf(Not IsDBNull(dRow("RFC")), dRow("RFC"), "")
                                                    PagoInfo.FechaPago = IIf(Not IsDBNull(dRow("FechaPago")), Convert.ToDateTime(dRow("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                                    PagoInfo.NoDeControl = IIf(Not IsDBNull(dRow("NoDeControl")), dRow("NoDeControl").ToString, "")

                                                    'OJO: Se obtienen datos de la Tabla FACTURAK
                                                    PagoInfo = nSqlDataFeedBack.GetGenericSQLOperationPago(PagoInfo)
                                                    If PagoInfo.IDCliente = 0 Then
                                                        oCliente = Client_BL.GetClienteByRfc(PagoInfo.RFC)
                                                        If Not IsNothing(oCliente) Then NumDoc = oCliente.Id
                                                    Else
                                                        oCliente = Client_BL.GetClienteByRfcClave(PagoInfo.RFC, PagoInfo.IDCliente)
                                                        If Not IsNothing(oCliente) Then NumDoc = oCliente.Id
                                                    End If

                                                    'Servidor para Contabilización Pagos
                                                    Dim nDAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_InterphasePagosDAL
                                                    ' GetSeCancelo controls both the cancellation
                                                    ' accounting and the Zalrevik sending below.
                                                    Dim SeDebeContabilizar = nDAL.GetSeCancelo()
                                                    Dim negocioBal As New CLS_GeneralConfigBAL()
                                                    Dim oGeneralConfigInfo As CLS_GeneralConfigInfo = negocioBal.LoadGeneralConfiguracion()
                                                    ' Cancellation posting: PAG vouchers use the PAG
                                                    ' series, the operation is found by UUID, and its
                                                    ' cancellation is posted once. An empty or "0"
                                                    ' cancellation folio posts and stores the new folio;
                                                    ' any other value, or no operation, ends the row
                                                    ' with an error, so reprocessing an already posted
                                                    ' cancellation is reported as an error.
                                                    If SeDebeContabilizar Then

                                                        If ComprobanteInfo.FolioSeries = "PAG" Then oSeriesInfo = SerieBAL.GetSeriesBySerie("PAG")

                                                        SetNewMensaje(currentRowMsj, 888, False, "Contabilizando pago cancelado.")
                                                        ' Loads the configuration again only when the first
                                                        ' load returned Nothing.
                                                        If IsNothing(oGeneralConfigInfo) Then
                                                            oGeneralConfigInfo = negocioBal.LoadGeneralConfiguracion()
                                                        End If


                                                        Dim InfoPago As CLS_OperacionInfo = oOperacionBAL.GetOperacionPolizaCXCByUUID(oSeriesInfo, ComprobanteInfo.UUID)
                                                        If InfoPago IsNot Nothing Then
                                                            'Se contabiliza el pago cancelado (solo una vez)
                                                            If String.IsNullOrEmpty(InfoPago.cxcFolioPolizaCanc) OrElse InfoPago.cxcFolioPolizaCanc = "0" Then
                                                                Dim FolioPoliza As String = ReceptorPagosBAL.GenerarPolizaPago(ComplementoPago, True, NumDoc, Nothing, Date.MinValue)
                                                                InfoPago.cxcFolioPolizaCanc = FolioPoliza
                                                                oOperacionBAL.UpdateFolioPolizaCXC(InfoPago, True)
                                                                SetNewMensaje(currentRowMsj, 888, False, "Pago cancelado Contabilizado.")

                                                            Else
                                                                SetNewMensaje(currentRowMsj, 888, False, $"La Cancelación del PAGO ya está Contabilizado: {InfoPago.cxcFolioPolizaCanc}")
                                                                Throw New Exception($"La Cancelación del PAGO ya está Contabilizado: {InfoPago.cxcFolioPolizaCanc}")
                                                            End If
                                                        Else
                                                            SetNewMensaje(currentRowMsj, 999, True, "No se encontró la Operación, No se Contabilizó.")
                                                            Throw New Exception("No se encontró la Operación, No se Contabilizó.")
                                                        End If

                                                    End If

                                                    If SeDebeContabilizar Then
                                                        ' The Zalrevik cancellation needs a Zalrevik project
                                                        ' id above 0 and automatic sending. The project is
                                                        ' read from the system, or from the license service
                                                        ' when not found there, and its Ebook server, user,
                                                        ' password and database build the connection string
                                                        ' passed to StartCancelacion.
                                                        If Not IsNothing(oGeneralConfigInfo) AndAlso oGeneralConfigInfo.IdZalrevikProject > 0 AndAlso oGeneralConfigInfo.IsAutomaticSending2Zalrevik Then
                                                            'Comprobar al servidore s que Active esta
                                                            SetNewMensaje(currentRowMsj, 888, False, "Enviando a Zalrevik.")
                                                            Dim licenseBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                                                            licenseBal.LicenseServiceActive()

                                                            'Trabajar con la información del proyecto de sistema que trajo el servidor (Inicio)
                                                            Dim projectSysBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                                                            Dim projectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = projectSysBal.GetProjectFromSys(oGeneralConfigInfo.IdZalrevikProject)

                                                            If IsNothing(projectInfo) Then
                                                                ' Sistema
                                                                projectInfo = licenseBal.GetProject(oGeneralConfigInfo.IdZalrevikProject)
                                                            End If

                                                            Dim zalrevikConnectionString As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer,
                                                                                                                                       projectInfo.EbookUser,
                                                                                                                                       projectInfo.EbookPassword,
                                                                                                                                       projectInfo.EbookDatabase)

                                                            'FIN Trabajar con la información del proyecto de sistema que trajo el servidor 

                                                            'Start sending
                                                            Dim bl As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                                                            Dim idBitacora As Integer = 0
                                                            Try
                                                                Dim socket As New DevExpress.XtraSplashScreen.SplashScreenManager()
                                                                ' A failure in the Zalrevik cancellation only
                                                                ' updates the status message; the row continues.
                                                                Dim ZalrevikTraceMessages As Hashtable = bl.StartCancelacion(ComprobanteInfo.UUID, zalrevikConnectionString, socket, "Clientes", idBitacora)
                                                            Catch ex As Exception
                                                                SetNewMensaje(currentRowMsj, 999, True, ex.Message)

                                                            End Try

                                                        End If
                                                    End If

                                                    'LINEAS AGREGADAS para ENVIO DE ACUSE DE CANCELACION(PAGO)
                                                    If solicitud > 0 Then
                                                        ' The cancellation acknowledgement is mailed only
                                                        ' when this run got a request number above 0 and
                                                        ' automatic acknowledgement sending is on. The
                                                        ' voucher is reloaded to read AcuseCancelado, and
                                                        ' only a non-empty value sends the mail by payment
                                                        ' document number with an empty recipient list.
                                                        If oGeneralConfigInfo.IsAutoSendAcuse Then
                                                            SetNewMensaje(currentRowMsj, 888, False, "Enviando Acuse.")
                                                            If ComprobanteInfo IsNot Nothing AndAlso ComprobanteInfo.Id > 0 Then
                                                                ComprobanteInfo = oComprobanteBL.GetComprobante(ComprobanteInfo)

                                                                Dim NameAcuse As String = If(IsDBNull(ComprobanteInfo.AcuseCancelado), "", ComprobanteInfo.AcuseCancelado)

                                                                If NameAcuse <> "" Then
                                                                    Dim ReceptorPagos As New CLS_RecepcionPagosBAL()

                                                                    ReceptorPagos.EnvioCorreoPago(CInt(DevolverNumDoc), "", False, False, False, "", "")
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                Else
                                                    SetNewMensaje(currentRowMsj, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                                    Throw New Exception($"No se encontró el Pago, este pago podría no existir.")
                                                End If

                                                ' Success feedback for the cancelled payment, taken
                                                ' from the reloaded voucher.
                                                ObjInterfase.IsError = False
                                                ObjInterfase.FacturakProcesado = True

                                                ObjInterfase.IsError = False
                                                ObjInterfase.FacturakErrorMessage = ""
                                                ObjInterfase.FacturakFolio = ComprobanteInfo.FolioNumber
                                                ObjInterfase.FacturakSerie = ComprobanteInfo.FolioSeries
                                                ObjInterfase.FacturakSerieFolio = String.Concat(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                                                ObjInterfase.FacturakXml = ComprobanteInfo.CFDXML
                                                ObjInterfase.FacturakUUID = ComprobanteInfo.UUID
                                                ObjInterfase.FacturakFhaHoraCFD = ComprobanteInfo.FechaTimbrado

                                                ' The OK text appears only when a cancellation was
                                                ' confirmed; otherwise the last status message
                                                ' stays.
                                                If Impresiones > 0 Then
                                                    SetNewMensaje(currentRowMsj, 888, False, "Procesado ...OK.")
                                                End If

                                            Else
                                                Throw New Exception("No encontré el objeto Comprobante del pago")
                                            End If

                                        End If
                                    Catch ex As Exception
                                        Throw New Exception($"Error Al Cancelar pago: {ex.Message}")
                                    End Try

                                End If

                            Catch ex As Exception
                                ' Payment error handler: it may save a pre-payment, then marks the
                                ' row errored, logs it, records the file name, moves the files
                                ' with the payment-specific method and mails the error. The info
                                ' text uses the control object's Serie.Serie where the invoice
                                ' handler uses FolioSerie.
                                If ConfiguracionInfo IsNot Nothing Then
                                    If ConfiguracionInfo.SavePrepago Then
                                        ' A pre-payment is saved only when this row entered the
                                        ' stamping branch, this row has not been
                                        ' stamped, and no UUID was obtained. FolioPago is still 0
                                        ' if the failure happened before the second Save.
                                        If ImportadoPrePAgo And Not contSavePrePago And String.IsNullOrEmpty(PagoGUUID) Then  'Para activar pre-pagos si así se requiere
                                            SavePrePago(ObjInterfase, nSqlDataFeedBack, oOperacionBAL, DiFacturas, RecepcionPagosBAL, OperacionInfoPago, currentRowMsj, FolioPago)
                                        End If
                                    End If
                                End If
                                Dim infoObject As String = String.Format("PagoEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", ObjInterfase.Id, ObjInterfase.Serie.Serie, ObjInterfase.NumeroControl)

                                'Ingresar en una tabla la exception que se ha generado  al procesar una FacturaEncabezado.
                                'FacturaEncabezado_ID, Serie, NoControl, Mensaje

                                If Not ObjInterfase.IsError Then ex = New CoreException(ex.Message, infoObject)
                                ObjInterfase.IsError = True

                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                SetNewMensaje(currentRowMsj, 999, True, ex.Message)

                                'Para poder modificar PagoEncabezado, se agrega la siguiente linea
                                ObjInterfase.FacturakProcesado = True
                                ObjInterfase.IsError = True
                                ObjInterfase.FacturakErrorMessage = ex.Message
                                ' archivoTXT is set at the start of each payment row and is declared
                                ' for the whole cycle.
                                ObjInterfase.FacturakFileNameTXT = archivoTXT

                                ' Relies on FacturakFileNameTXT, set just above, to locate the
                                ' payment's file.
                                CoreException.CoreException_MoverArchivosProcesados_AErrorPago(ObjInterfase)

                                CoreException.CoreException_EnviarCorreoError(infoObject, ex.Message)

                            End Try

                            ' Final write for every payment row not skipped by Continue For,
                            ' failed rows included; a failed write falls back to SimpleUpdatePago
                            ' by id.
                            Try
                                'Para poder modificar el FacturakProcessed, se agrega la siguiente linea
                                nSqlDataFeedBack.UpdateFeedBackPagoInfo(ObjInterfase)

                            Catch ex As Exception
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                nSqlDataFeedBack.SimpleUpdatePago(ObjInterfase.Id)
                                SetNewMensaje(currentRowMsj, 999, True, ex.Message)
                            End Try

                        Next

                    Else

                        ' Payment rows pending under a version other than CFDI 3.3 throw outside
                        ' the row handlers, which stops polling through the outer handler.
                        If DTPagos IsNot Nothing AndAlso DTPagos.Rows.Count > 0 Then
                            SetNewMensaje(currentRowMsj, 999, True, "Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                            Throw New Exception($"Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                        End If

                    End If


                    ' Pause between cycles; the thread blocks for the whole five seconds.
                    System.Threading.Thread.Sleep(5000)

                Loop

            Catch ex As Exception
                ' Reached only by exceptions outside the row handlers; after the message is shown
                ' the method returns and polling stops.
                MessageBox.Show(ex.Message)
            End Try

        End Sub

#End Region


#End Region

    End Class

End Namespace
