' Runs an endless polling loop that turns rows from a generic SQL interface database into stamped
' CFDI invoices and payment complements, or cancels them, and writes the results back to the same
' rows. Each cycle checks the interface connection and runs the import step. It then works through
' pending invoice rows, then pending payment rows, and sleeps five seconds. For each row it
' resolves the client and saves an operation. It then stamps or cancels the comprobante, posts
' accounting entries when configured, prints or mails the result, and writes feedback through the
' DAO. The globals gGeneralConfig, gSystemConfig and InterfaseModule steer most branches, and
' per-row Try blocks keep most row failures from stopping the cycle.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Linq
Imports System.Windows.Forms
Imports CFDLib.Entities
Imports CFDlibSerializer.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Configuraciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.Globalization
Imports DevExpress.XtraSplashScreen

Namespace BusinessLayer.Interfase

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase
        ''' <summary>
        ''' Does not return while it works, because the Do loop ends on the constant-false condition
        ''' 0 = 1. Only an exception that escapes the per-row handlers reaches the outer Catch,
        ''' which shows it in a message box and ends the method, and with it the polling.
        ''' </summary>
        Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas
            Try
                'Establece la cultura de México para asegurar que los símbolos de moneda y elementos de formato sean los correctos
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
                ' Declared outside the loops, so the variable is shared across rows. Each invoice
                ' row assigns a new object at the top of its Try, and the Catch and the feedback
                ' update after the Try read whichever object is current at that moment.
                Dim theInterfaseInfo As CLS_InterfaseGenericOperationInfo = Nothing
                ' One CLS_OperacionBAL serves every row and both phases. The payment phase
                ' switches its ConnectionString, and the invoice phase may set m_ErrorLimites.
                ' This method never restores either value for the next row or cycle.
                Dim theOperacionBAL As New CLS_OperacionBAL
                Dim theComprobanteBAL As New CLS_ComprobanteBAL
                Dim theAddenda As CLS_AddendaInfo
                Dim theAddendaBAL = New CLS_AddendaBAL
                Dim theSerieInfo As CLS_SerieInfo
                ' Holds the print-rule suffix for the final status message. It is cleared before
                ' each use, so a previous row's printer never appears on the next row.
                Dim alerta As String = "" 'Texto para la importación con número y nombre de impresora
                Dim theInterfaseCXCDAO As New CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                ' Read once per run. It is later given to DAOs and BALs whose calls must go to the
                ' system database rather than to the interface database.
                Dim theSystemCnnString As String = CONFIG.SystemConnectionString
                Dim dbSystem As String = CONFIG.DbSystem
                Dim theClienteBAL As New CLS_ClienteBAL
                Dim theProductoBAL As New CLS_ProductoBAL
                ' Loaded only when the global is still empty, so a value set elsewhere is kept. It
                ' is not refreshed between cycles.
                If IsNothing(gGeneralConfig) Then
                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                End If

                ' Each pass is one polling cycle. It never ends on its own, because the Loop Until
                ' condition is always false.
                Do
                    ' Runs at the start of every cycle, before any query against the interface
                    ' database, and outside any Try that would keep the loop going.
                    Me.VerifyInterfaseConnection()
                    Try
                        ' An import failure only posts a dashboard message. The cycle still goes
                        ' on to process whatever invoice and payment rows are already pending.
                        Me.ExecuteImportProcess(Nothing)
                    Catch ex As Exception
                        SetNewMensaje($"Error en importación: {ex.Message}")
                    End Try

                    'Obtiene las facturas a procesar y las almacena en el objeto Facturakoperation
                    Dim theInterfaseDAO As New CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                    ' FacturakConnectionString has to point at the system database before
                    ' GetInvoicesToProcess runs. A fresh DAO is built every cycle.
                    theInterfaseDAO.FacturakConnectionString = theSystemCnnString : Dim invoicesToProcess As DataTable = theInterfaseDAO.GetInvoicesToProcess()
                    ' Dashboard row for the current record. SetNewMensaje assigns it, and every
                    ' later status message reuses it, including the Catch blocks and the feedback
                    ' fallback.
                    Dim dr As DataRow = Nothing

                    '1. Llenar el objeto de operaciòn con los datos de la factura a crear
                    For Each invoice As DataRow In invoicesToProcess.Rows
                        ' Wraps all the work for one invoice, so a failure marks only this row as
                        ' failed and the loop moves on to the next row.
                        Try
                            theInterfaseInfo = New CLS_InterfaseGenericOperationInfo
                            Dim theOperationInfo As New CLS_OperacionInfo
                            Dim theComprobanteInfo As New CLS_ComprobanteInfo
                            Dim theAddendaInfo As CLS_AddendaInfo
                            Dim theClienteInfo As New CLS_ClienteInfo

                            ' IIf evaluates both of its arguments, which is harmless here because
                            ' each is a plain column read. A DBNull column turns into an empty
                            ' string, and the next lines follow the same pattern.
                            theInterfaseInfo.Id = IIf(Not IsDBNull(invoice("Id")), invoice("Id"), "")
                            theInterfaseInfo.NumeroControl = IIf(Not IsDBNull(invoice("NoDeControl")), invoice("NoDeControl"), "")
                            theInterfaseInfo.NumeroOrden = IIf(Not IsDBNull(invoice("NoDeOrden")), invoice("NoDeOrden"), "")
                            theInterfaseInfo.NumeroRemision = IIf(Not IsDBNull(invoice("NoDeRemision")), invoice("NoDeRemision"), "")
                            theInterfaseInfo.Serie.Serie = IIf(Not IsDBNull(invoice("Serie")), invoice("Serie"), "")
                            theInterfaseInfo.FechaFactura = IIf(Not IsDBNull(invoice("Fecha")), invoice("Fecha"), "")
                            'Envía mensaje al Dashboard de la interfase del sistema
                            dr = SetNewMensaje(theInterfaseInfo, 0, False, "Procesando archivo (0).")

                            'Obtiene los datos desde la base de datos de facturak y llena el objeto interfase
                            SetNewMensaje(dr, 888, True, "Obteniendo información de archivo (1).")
                            ' Replaces the partly filled object with the full operation read from
                            ' the interface database. Fields such as IDCliente, RfcEmisor, Estatus
                            ' and esEditable used below come from this result.
                            theInterfaseInfo = theInterfaseDAO.GetGenericSQLOperation(theInterfaseInfo)
                            'Llena el objeto con la clave del cliente
                            theOperationInfo.Receptor.ClaveCliente = theInterfaseInfo.IDCliente
                            'Obtiene el número de folio y la serie a utilizar
                            SetNewMensaje(dr, 888, True, "Obteniendo informacion de folios (2)")
                            ' Must run before theSerieInfo is taken on the next step, because it
                            ' fills in the folio and serie that the operation is saved under.
                            SetFolioNumber(theInterfaseInfo)

                            theSerieInfo = theInterfaseInfo.Serie
                            'Transforma los datos Contenidos en la información de factura en objeto 
                            SetNewMensaje(dr, 1, False, "Guardando información de documento (3)")
                            ' Maps the interface object onto theOperationInfo. Version, Detalle,
                            ' Receptor, CCE, MetodoPago and the other operation fields read below
                            ' all come from this step.
                            SetValuesToOperation(theInterfaseInfo, theOperationInfo)

                            ' For CFDI versions 3.3 and 4.0, the client and product catalogs are
                            ' always filled from the document. For other versions they are filled
                            ' only when AutoSaveClients or AutoSaveProducts is on, so IDCliente
                            ' can still be 0 afterwards. The client call's return value becomes
                            ' IDCliente.
                            If theOperationInfo.Version = "3.3" OrElse theOperationInfo.Version = "4.0" Then
                                theOperationInfo.IDCliente = theClienteBAL.SaveToFillCatalog(theOperationInfo.Receptor)
                                theProductoBAL.SaveToFillCatalog(theOperationInfo.Detalle)
                            Else
                                If gSystemConfig.AutoSaveClients Then theOperationInfo.IDCliente = theClienteBAL.SaveToFillCatalog(theOperationInfo.Receptor)
                                If gSystemConfig.AutoSaveProducts Then theProductoBAL.SaveToFillCatalog(theOperationInfo.Detalle)
                            End If
                            ' When IDCliente is 0, the client is looked up by RFC alone; otherwise
                            ' it is looked up by RFC together with the id. In the CARTA_PORTE
                            ' module the catalog record replaces the whole receptor and supplies
                            ' UsoCFDI.
                            If theOperationInfo.IDCliente = 0 Then
                                theClienteInfo = theClienteBAL.GetClienteByRfc(theOperationInfo.Receptor.Rfc)
                                If Not theClienteInfo Is Nothing Then
                                    theOperationInfo.IDCliente = theClienteInfo.Id
                                    If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                        theOperationInfo.Receptor = theClienteInfo
                                        theOperationInfo.UsoCFDI = theClienteInfo.UsoCFDI
                                    End If
                                End If
                            Else
                                theClienteInfo = theClienteBAL.GetClienteByRfcClave(theOperationInfo.Receptor.Rfc, theOperationInfo.IDCliente)
                                If Not theClienteInfo Is Nothing Then
                                    theOperationInfo.IDCliente = theClienteInfo.Id
                                    If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                        theOperationInfo.Receptor = theClienteInfo
                                        theOperationInfo.UsoCFDI = theClienteInfo.UsoCFDI
                                    End If
                                    ' Applies only to receptor RFC XAXX010101000 under CFDI 4.0
                                    ' when Anio is above 2000. In that case the name (upper-cased)
                                    ' and UsoCFDI are taken from the catalog. Every other receptor
                                    ' keeps the values that came with the document.
                                    If theOperationInfo.Receptor.Rfc = "XAXX010101000" AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 _
                                            AndAlso theOperationInfo.Anio > 2000 Then
                                        theOperationInfo.Receptor.RazonSocial = theClienteInfo.RazonSocial.ToUpper()
                                        theOperationInfo.Receptor.UsoCFDI = theClienteInfo.UsoCFDI
                                    End If
                                End If
                            End If
                            'Aquí guarda la operación en SQL
                            Dim idOperacion As Integer = theOperacionBAL.Save(theSerieInfo, theOperationInfo)
                            ' idOperacion is also kept for the cancellation branch, which combines
                            ' it with the serie to find the comprobante to cancel.
                            theOperationInfo.Id = idOperacion

                            'Establece el Objeto Serie
                            theOperationInfo.Serie = theInterfaseInfo.Serie
                            ' Related documents are added only for relation type 01, using the
                            ' related amount carried on the interface object.
                            If theOperationInfo.TipoRelacionCFDIRelacionado = "01" Then AddDocumentosRelacion(theOperationInfo, theInterfaseInfo.MontoCFDisRelacionados)

                            ' Runs after the operation was saved above.
                            ' SetRelationOperationWithComplemento is called only when a complement
                            ' object exists.
                            AddAditionalFieldsToOperacion(theInterfaseInfo, theOperationInfo)
                            If Not theOperationInfo.Complemento Is Nothing Then SetRelationOperationWithComplemento(theInterfaseInfo, theOperationInfo)
                            ' The foreign trade complement is saved to its own book only when at
                            ' least one CCE entry exists. The operation itself was already saved
                            ' earlier.
                            If Not theOperationInfo.CCE Is Nothing AndAlso theOperationInfo.CCE.Count > 0 Then
                                SetNewMensaje(dr, 1, False, "Guardando información de complemento comercio exterior (3)")
                                theOperacionBAL.SaveTo(CLS_ComercioExteriorBAL.BookName, theOperationInfo)
                            End If
                            SetNewMensaje(dr, 1, True, "Información almacenada correctamente(3)")

                            'Genera Cuenta contable
                            If Not theClienteInfo Is Nothing Then
                                ' The client account is generated in two cases: under CFDI 3.3
                                ' when the client has no CveCtaContable, and under CFDI 4.0
                                ' always. For example, a 3.3 client that already has an account is
                                ' skipped, while the same client under 4.0 still goes through
                                ' CuentaContableClieProdAutomatico.
                                If (String.IsNullOrEmpty(theClienteInfo.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                                    Dim IdClientee As Integer = theClienteInfo.Id
                                    Dim strTipo As String = "C"
                                    ' A failure while creating the account is only written to the
                                    ' event log; the invoice continues. A success is recorded
                                    ' through CLS_BitacoraWelvoNiaBAL with detail index 0.
                                    Try
                                        Me.CuentaContableClieProdAutomatico(strTipo, IdClientee)
                                        Dim _bitacoraBal As New CLS_BitacoraWelvoNiaBAL
                                        _bitacoraBal.Save(FillBitacoraObject(theOperationInfo, "Genera CtaContable a Cliente", 0))
                                    Catch ex As Exception
                                        CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                    End Try
                                End If
                            Else
                                ' A client that cannot be found fails the row here. By this point
                                ' theOperacionBAL.Save has already stored the operation.
                                Throw New Exception($"No encontré al cliente {theOperationInfo.Receptor.Rfc} en el catálogo de clientes")
                            End If

                            If theInterfaseInfo IsNot Nothing Then
                                ' Only for this emisor RFC, the client is fetched again by
                                ' ClaveCliente to copy its email and copies count. Impresiones
                                ' takes CopiasFactura only when that value is above 1: a client
                                ' with 3 copies gives 3, and a client with 1 keeps the existing
                                ' value.
                                If theInterfaseInfo.RfcEmisor = "EJE010101AB1" Then
                                    theClienteInfo = theClienteBAL.GetClienteByClave(theOperationInfo.Receptor.ClaveCliente)
                                    If theClienteInfo IsNot Nothing Then
                                        theOperationInfo.Receptor.Email = theClienteInfo.Email
                                        theOperationInfo.Receptor.CopiasFactura = theClienteInfo.CopiasFactura
                                        theOperationInfo.Impresiones = IIf((theClienteInfo.CopiasFactura > 1), theClienteInfo.CopiasFactura, theOperationInfo.Impresiones)
                                    End If
                                End If
                            End If

                            'Asignamos el objeto  a un DataTable(Para que luego podamos obtener aquellos productos que no esten en la vista de cuentas)
                            If InterfaseModule <> CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                Dim tblWithOutAccount As DataTable = Nothing
                                ' Runs for CFDI 3.3 or 4.0 invoices outside CARTA_PORTE that have
                                ' detail lines. The products-without-account table is fetched
                                ' once, and each detail's Identificacion is matched against its
                                ' Clave column. Each match gets an account created and a log entry
                                ' that carries the detail index. A failure is only logged.
                                If theOperationInfo.Detalle.Count > 0 Then
                                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                        tblWithOutAccount = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta
                                        For count = 0 To theOperationInfo.Detalle.Count - 1
                                            Dim rows() As DataRow = tblWithOutAccount.Select("Clave='" & theOperationInfo.Detalle(count).Identificacion.ToString() & "'")
                                            If Not IsNothing(rows) AndAlso rows.Length > 0 Then
                                                ' Num_Doc from the first matching row is the product
                                                ' id handed to the account generator.
                                                Dim idProducto As Integer = rows(0)("Num_Doc")
                                                Dim strTipo As String = "P"
                                                Try
                                                    Me.CuentaContableClieProdAutomatico(strTipo, idProducto)
                                                    Dim _bitacoraBal As New CLS_BitacoraWelvoNiaBAL
                                                    _bitacoraBal.Save(FillBitacoraObject(theOperationInfo, "Genera CtaContable a Producto", count))
                                                Catch ex As Exception
                                                    CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                                End Try
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            ' Editable rows stop here. They are marked processed with no error,
                            ' feedback is written, and a pre-invoice is printed when
                            ' AutoPrintPreInvoice is on. Continue For then skips stamping and also
                            ' skips the feedback update after the Try, since that update was
                            ' already done here.
                            If theInterfaseInfo.esEditable Then
                                theInterfaseInfo.IsError = False
                                theInterfaseInfo.FacturakProcesado = True
                                theInterfaseDAO.UpdateFeedBackInfo(theInterfaseInfo)
                                SetNewMensaje(dr, 1, True, "Imprimiendo una prefactura...(4)")
                                If gSystemConfig.AutoPrintPreInvoice Then theOperacionBAL.PrintPrefactura(theOperationInfo)
                                SetNewMensaje(dr, 888, False, "Procesado ...OK.")

                                Continue For
                            End If
                            ' Unit conversion runs only when conv has rows and a foreign trade
                            ' complement exists. Every mercancía and every detail line needs a row
                            ' in conv with a matching Id; otherwise First throws and the row fails
                            ' through the outer Catch.
                            If Not conv Is Nothing AndAlso conv.Rows.Count > 0 AndAlso Not theOperationInfo.CCE Is Nothing AndAlso theOperationInfo.CCE.Count > 0 Then
                                For Each mercancia As CLS_Mercancia In theOperationInfo.CCE(0).Mercancias
                                    Dim dr1 As DataRow = conv.Select($"Id = '{mercancia.NoIdentificacion}'").First

                                    ' The quantity is multiplied by Fact and the unit value is
                                    ' divided by it and rounded to two decimals, so the amount
                                    ' stays about the same. For example, Fact 1000 turns quantity
                                    ' 2 and unit value 5000 into 2000 and 5.00.
                                    mercancia.CantidadAduana *= CDbl(dr1.Item("Fact"))
                                    ' A target unit of kg sets UnidadAduana to 1. Any other target
                                    ' unit leaves it unchanged.
                                    If dr1.Item("UnitNew").ToString().ToLower() = "kg" Then mercancia.UnidadAduana = 1
                                    mercancia.ValorUnitarioAduana = Math.Round(mercancia.ValorUnitarioAduana / CDbl(dr1.Item("Fact")), 2)

                                Next

                                For Each item As CLS_OperacionDetalleInfo In theOperationInfo.Detalle
                                    Dim dr1 As DataRow = conv.Select($"Id = '{item.Codigo}'").First

                                    ' Applies the same conversion to the invoice lines, matched by
                                    ' Codigo instead of NoIdentificacion. Unidades takes the
                                    ' UnitNew text as it is.
                                    item.Cantidad *= CDbl(dr1.Item("Fact"))
                                    item.Unidades = dr1.Item("UnitNew").ToString()
                                    item.ValorUnitario = Math.Round(item.ValorUnitario / CDbl(dr1.Item("Fact")), 2)
                                Next
                            End If

                            ' Income documents with MetodoPago PUE are flagged to generate a
                            ' payment. The CARTA_PORTE branch below clears the flag again.
                            If theOperationInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso theOperationInfo.MetodoPago = "PUE" Then theOperationInfo.GenPago = True

                            If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                theOperationInfo.GenPago = False
                                Dim theTipoCFDBal As New CLS_TipoComprobanteBAL
                                ' In CARTA_PORTE, the comprobante type is reloaded from the
                                ' serie's OperationType, and the carta porte data is saved under
                                ' the interface Id before stamping.
                                theOperationInfo.TipoComprobante = theTipoCFDBal.GetTipoComprobante(theSerieInfo.OperationType)
                                InterfaseCartaPorteBal.SaveCartaPorte(theOperationInfo, theInterfaseInfo.Id)
                            End If
                            'Llena el Objeto comprobante y lo Imprime
                            SetNewMensaje(dr, 2, False, "Generando sello digital CFD (4)")
                            ' Retry loop for stamping or cancelling. i counts attempts starting at
                            ' 1 and grows with each failure. With Attemps set to 3, the work is
                            ' tried three times, with a 5 second pause after each of the first two
                            ' failures, and then the row fails. With Attemps at 0 or 1, only one
                            ' try is made.
                            Dim MaxAttemps As Integer = gSystemConfig.Attemps
                            Dim i As Integer = 1
                            ' Becomes True when an attempt reaches the end of the Try, whatever
                            ' IsGenerated held. The loop therefore stops after the first attempt
                            ' that raises no exception.
                            Dim Created As Object = False
                            While Not Created
                                Try
                                    ' Any Estatus other than C builds and stamps the CFDI. Estatus
                                    ' C takes the branch that cancels the existing comprobante.
                                    If theInterfaseInfo.Estatus <> "C" Then
                                        theAddenda = GetAddendaToOperacion(theOperationInfo)
                                        Try
                                            ' When the library rejects a traslado outside its
                                            ' lower and upper limits, m_ErrorLimites is set on the
                                            ' shared BAL and creation is tried once more within
                                            ' the same attempt. Any other error is rethrown with
                                            ' its message only and counts as a failed attempt.
                                            theComprobanteInfo = InterfaseCartaPorteBal.CreateCfdWithLorvavexLibrary(theOperacionBAL, theOperationInfo, theAddenda)
                                        Catch ex As Exception
                                            If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                                theOperacionBAL.m_ErrorLimites = True
                                                theComprobanteInfo = InterfaseCartaPorteBal.CreateCfdWithLorvavexLibrary(theOperacionBAL, theOperationInfo, theAddenda)
                                            Else
                                                Throw New Exception(ex.Message)
                                            End If
                                        End Try
                                        Created = theOperationInfo.IsGenerated
                                        ' An exception thrown while posting the accounting entry
                                        ' is caught by the attempt handler below. The next attempt
                                        ' therefore runs CreateCfdWithLorvavexLibrary again for
                                        ' the same operation.
                                        If gGeneralConfig.CxCContabilizaAutomatica = True Then
                                            ' Posting happens in the same attempt, right after
                                            ' stamping. The invoice data is fetched by serie and
                                            ' by the folio given to the operation during stamping.
                                            Dim theContabilizaBAL = New CLS_ContabilizaBAL
                                            Dim BookSerieSAT As Integer = theSerieInfo.BookId
                                            Dim ComprobanteFolio As String = theOperationInfo.FolioNumber
                                            ' Income comprobantes are posted as invoices and
                                            ' egreso comprobantes as credit notes; other types are
                                            ' not posted. The type is fetched separately for each
                                            ' check.
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(theSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                Dim theDoc = theContabilizaBAL.ObtenInfoFACTURA(theSerieInfo.Serie, ComprobanteFolio)
                                                theContabilizaBAL.ContabilizaFactura("F", theDoc)
                                            End If
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(theSerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then 'Enviamos a Contabilizar las Notas de Crédito
                                                Dim theDoc = theContabilizaBAL.ObtenInfoFACTURA(theSerieInfo.Serie, ComprobanteFolio)
                                                theContabilizaBAL.ContabilizaNotaDeCredito("F", theDoc, Nothing, "")
                                            End If
                                        End If
                                    Else
                                        ' Cancellation branch. The comprobante is looked up by
                                        ' serie and by the operation id saved earlier in this row.
                                        Dim comprobanteInfo As New CLS_ComprobanteInfo

                                        Dim DocumentosAplicados As New List(Of CLS_DoctoRelacionado)
                                        Dim pagoBAL As New CLS_RecepcionPagosBAL
                                        theComprobanteInfo = theComprobanteBAL.GetComprobante(theSerieInfo.Serie, idOperacion)

                                        If IsNothing(theComprobanteInfo) = False Then
                                            ' Cancels the comprobante with the row's reason and
                                            ' substitution folio, then posts the cancellation. If
                                            ' the status is still EnProceso, the dashboard shows
                                            ' that acceptance is pending, but the row continues as
                                            ' a success.
                                            Dim resultado = theComprobanteBAL.CancelaComprobante(theComprobanteInfo, theInterfaseInfo.MotivoCancelacion, theInterfaseInfo.FolioSustitucion, False)
                                            If theComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                                SetNewMensaje(dr, 888, False, "Cancelación en proceso, requiere aceptación.")
                                            End If
                                            ' The folio is copied from the comprobante so that
                                            ' ContabilizaFactCancelada works with the stamped
                                            ' folio rather than the one assigned to this row's
                                            ' operation.
                                            theOperationInfo.FolioNumber = theComprobanteInfo.FolioNumber
                                            ContabilizaFactCancelada(resultado, theOperationInfo)

                                            ' Payments applied to this invoice's UUID are
                                            ' cancelled one by one. Each applied document's
                                            ' OperacionId leads to the payment's ComprobanteId and
                                            ' ComprobanteBookId, which load its comprobante. That
                                            ' comprobante is then cancelled and its cancellation
                                            ' posted.
                                            DocumentosAplicados = pagoBAL.GetDocuByUUID(theComprobanteInfo.UUID)


                                            If DocumentosAplicados.Count > 0 Then
                                                For element = 0 To DocumentosAplicados.Count - 1
                                                    Dim PagoCancel As New CLS_RecepcionPagosBAL
                                                    Dim DrPagosaCancelr As DataRow = PagoCancel.GetNum_DocBookIdByOperationID(DocumentosAplicados.Item(element).OperacionId)
                                                    comprobanteInfo = theComprobanteBAL.GetComprobanteByBookIdNum_Doc(DrPagosaCancelr.Item("ComprobanteId"), DrPagosaCancelr.Item("ComprobanteBookId"))
                                                    theComprobanteBAL.CancelaComprobante(comprobanteInfo, True, Nothing, False)
                                                    ContabilizaPagoCancelado(comprobanteInfo, DocumentosAplicados.Item(element).OperacionId)
                                                Next
                                            End If
                                        Else
                                            ' No comprobante was found for this operation. The
                                            ' operation saved in this run is deleted if it was
                                            ' never generated. The cancelled-comprobantes table is
                                            ' then searched by control number, and the UUID of the
                                            ' first match loads the comprobante.
                                            If theOperationInfo.IsGenerated = False Then theOperacionBAL.Delete(theOperationInfo.BookId, theOperationInfo.Id)
                                            Dim rows() As DataRow = theComprobanteBAL.GetComprobantesCanceladosTable.Select($"noControl = '{theOperationInfo.NumeroControl.ToString()}'")
                                            If rows.Length > 0 Then
                                                theComprobanteInfo = theComprobanteBAL.GetComprobante(rows(0)("UUID").ToString())
                                            End If
                                            If Not IsNothing(theComprobanteInfo) Then
                                                Dim resultado = theComprobanteBAL.CancelaComprobante(theComprobanteInfo, theInterfaseInfo.MotivoCancelacion, theInterfaseInfo.FolioSustitucion, False)
                                                ContabilizaFactCancelada(resultado, theOperationInfo)
                                            Else
                                                ' Nothing was found to cancel, so the row counts as
                                                ' processed with no error. Feedback is written here,
                                                ' and Continue For leaves both the retry loop and
                                                ' this row, skipping the feedback update after the
                                                ' Try.
                                                theInterfaseInfo.IsError = False
                                                theInterfaseInfo.FacturakProcesado = True
                                                theInterfaseDAO.UpdateFeedBackInfo(theInterfaseInfo)
                                                SetNewMensaje(dr, 888, False, "Procesado ...OK.")
                                                Continue For
                                            End If
                                        End If
                                    End If
                                    ' Reached only when nothing earlier in the attempt threw.
                                    Created = True
                                Catch ex As Exception
                                    ' Every failed attempt is logged, including ones followed by a
                                    ' successful retry.
                                    CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                    i += 1
                                    If i <= MaxAttemps Then
                                        System.Threading.Thread.Sleep(5000)
                                    Else
                                        ' Final failure. The exception is wrapped once in
                                        ' CoreException with the header id, serie and control
                                        ' number. The row is marked processed with an error, and
                                        ' the AError move and error mail calls run. Exit While
                                        ' leaves Created False, so the success block is skipped
                                        ' and the feedback update after the Try writes the error.
                                        Dim info = $"FacturaEncabezado_ID:{theInterfaseInfo.Id}  Serie:{theInterfaseInfo.FolioSerie}  NoControl:{theInterfaseInfo.NumeroControl}"
                                        ' IsError is checked first so that a row already wrapped
                                        ' is not wrapped again; it is set to True right after.
                                        If Not theInterfaseInfo.IsError Then ex = New CoreException(ex.Message, info)
                                        theInterfaseInfo.IsError = True
                                        SetNewMensaje(dr, 999, True, ex.Message)
                                        theInterfaseInfo.FacturakProcesado = True
                                        theInterfaseInfo.IsError = True
                                        theInterfaseInfo.FacturakErrorMessage = ex.Message
                                        CoreException.CoreException_MoverArchivosProcesados_AError(theInterfaseInfo)
                                        CoreException.CoreException_EnviarCorreoError(info, ex.Message)
                                        Exit While
                                    End If
                                End Try
                            End While

                            ' Copies folio, serie, XML, UUID and date from the resulting
                            ' comprobante into the interface object. The feedback update after the
                            ' Try writes these values back.
                            If Created Then
                                'Obtiene el objeto y lo actualiza para el feedback
                                theInterfaseInfo.IsGenerated = True
                                theInterfaseInfo.FacturakFolio = theComprobanteInfo.FolioNumber
                                theInterfaseInfo.FacturakSerie = theComprobanteInfo.FolioSeries
                                ' Serie and folio are joined with no separator; for example, serie
                                ' A with folio 125 gives A125.
                                theInterfaseInfo.FacturakSerieFolio = $"{theComprobanteInfo.FolioSeries}{theComprobanteInfo.FolioNumber}"
                                theInterfaseInfo.FacturakXml = theComprobanteInfo.CFDXML
                                theInterfaseInfo.FacturakUUID = theComprobanteInfo.UUID
                                theInterfaseInfo.FacturakFhaHoraCFD = theComprobanteInfo.InvoiceDate
                                SetNewMensaje(dr, 2, True, "Sello generado correctamente(4)")

                                SetNewMensaje(dr, 3, False, "Imprimiendo comprobante (5)")

                                Dim theTipoComprobanteBal As New CLS_TipoComprobanteBAL
                                ' The output route depends on the comprobante type. Income and
                                ' egreso use their own copy counts, mail flags and printers.
                                ' Traslado is only mailed. Any other type goes through SendByMail3
                                ' with mail and printer both forced on.
                                Select Case theTipoComprobanteBal.GetTipoComprobante(theComprobanteInfo.OperationType).TipoCfd
                                    Case TypeCFD.Ingreso
                                        ' An operation that asks for more than one print wins;
                                        ' otherwise the configured default applies. For example,
                                        ' Impresiones 3 prints three copies, while Impresiones 1
                                        ' falls back to NumberOfCopiesFactura.
                                        If theOperationInfo.Impresiones > 1 Then
                                            theComprobanteInfo.Impresiones = CInt(theOperationInfo.Impresiones)
                                        Else
                                            theComprobanteInfo.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                        End If

                                        ' Income documents in CARTA_PORTE are only mailed, through
                                        ' the carta porte BAL. All others use SendByMail3 with
                                        ' both the main and the auxiliary invoice printers.
                                        If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                            InterfaseCartaPorteBal.SendByMail(theComprobanteInfo, gSystemConfig.AutomaticSendToMailFactura)
                                        Else
                                            theComprobanteBAL.SendByMail3(theComprobanteInfo, theOperationInfo, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, "", "")
                                        End If
                                    Case TypeCFD.Egreso
                                        If theOperationInfo.Impresiones > 1 Then
                                            theComprobanteInfo.Impresiones = CInt(theOperationInfo.Impresiones)
                                        Else
                                            theComprobanteInfo.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                        End If
                                        theComprobanteBAL.SendByMail3(theComprobanteInfo, theOperationInfo, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", "", "")
                                    Case TypeCFD.Traslado
                                        InterfaseCartaPorteBal.SendByMail(theComprobanteInfo, gSystemConfig.AutomaticSendToMailFactura)
                                    Case Else
                                        theComprobanteBAL.SendByMail3(theComprobanteInfo, theOperationInfo, True, True, gSystemConfig.PrinterNameFacturas, "", "", "")
                                End Select
                                SetNewMensaje(dr, 3, True, "Impresión/Envio de forma correcta(5)")
                                ' Runs before the success flags below are set. A failure here goes
                                ' to the row Catch, which marks the row as an error.
                                ExecuteFeedBackProcess(theInterfaseInfo, theComprobanteInfo, Nothing)

                                theInterfaseInfo.IsError = False
                                theInterfaseInfo.FacturakProcesado = True
                                theInterfaseInfo.FacturakErrorMessage = ""

                                alerta = ""
                                ' The print rule name and its printer are added in parentheses,
                                ' plus a trailing asterisk when NumeroControl contains ***. For
                                ' example, rule Caja1 on printer P1 with control 10*** shows
                                ' "Procesado ...OK (Caja1/P1).*".
                                If theComprobanteInfo.PrintRule IsNot Nothing Then alerta = $" ({theComprobanteInfo.PrintRule.Nombre.Trim()}/{theComprobanteInfo.PrintRule.PrinterName.Trim()})"
                                SetNewMensaje(dr, 888, False, $"Procesado ...OK{alerta}.{IIf(InStr(theComprobanteInfo.NumeroControl, "***") <> 0, "*", "")}")
                            End If
                        Catch ex As Exception 'Si hay un error entonces agregar un mensaje a la tabla de errores de importación
                            ' Same failure handling as the final retry, used for errors outside
                            ' the retry loop, such as a missing client or a missing conversion
                            ' row. If IsError is already True, the exception is not wrapped again.
                            Dim info = $"FacturaEncabezado_ID:{theInterfaseInfo.Id}  Serie:{theInterfaseInfo.FolioSerie}  NoControl:{theInterfaseInfo.NumeroControl}"
                            If Not theInterfaseInfo.IsError Then ex = New CoreException(ex.Message, info)
                            theInterfaseInfo.IsError = True
                            CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            SetNewMensaje(dr, 999, True, ex.Message)
                            theInterfaseInfo.FacturakProcesado = True
                            theInterfaseInfo.IsError = True
                            theInterfaseInfo.FacturakErrorMessage = ex.Message
                            CoreException.CoreException_MoverArchivosProcesados_AError(theInterfaseInfo)
                            CoreException.CoreException_EnviarCorreoError(info, ex.Message)
                        End Try
                        ' Kept separate so that a row that failed above still gets its feedback
                        ' written. If the write fails, SimpleUpdate is tried with only the Id and
                        ' the error is posted. An error inside SimpleUpdate is not caught here and
                        ' ends the method through the outer Catch.
                        Try
                            theInterfaseDAO.UpdateFeedBackInfo(theInterfaseInfo)
                        Catch ex As Exception
                            CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            theInterfaseDAO.SimpleUpdate(theInterfaseInfo.Id)
                            SetNewMensaje(dr, 999, True, ex.Message)
                        End Try

                    Next
                    ' The interface configuration is reloaded every cycle. Only its SavePrepago
                    ' flag is used, in the payment Catch.
                    Dim cnObj = New CLS_ConfiguracionBAL

                    Dim ConnectionInfo As New CLS_ConfiguracionInfo
                    ConnectionInfo = cnObj.LoadConfiguracionInterfase
                    ' Declared outside the payment loop and not reset for each row. They keep the
                    ' previous row's values until a row's generating branch assigns them again.
                    Dim EmailReceptor As String = Nothing
                    Dim txtFileNamePagos = ""
                    'Obtiene la configuracion general del sistema de facturak para obtener la versión de CFDI que utiliza y comparar si es igual a 4 ó mayor

                    If IsNothing(gGeneralConfig) Then
                        ' Fallback load of the general configuration, this time through
                        ' GenericSQLConnectionString.
                        gGeneralConfig = New CLS_GeneralConfigBAL() With {.ConnectionString = GenericSQLConnectionString}.LoadGeneralConfiguracion()
                    End If
                    ' These flags are declared once per cycle and reset for every row. The
                    ' SavePrePago condition in the Catch below reads them.
                    Dim FacturaCreada As Boolean = False
                    Dim PagoGenerado As Boolean = False
                    Dim uuidCancel As String = String.Empty
                    Dim myDaoInterfase As New CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                    ' Payment rows come from a second DAO. Its FacturakConnectionString is set for
                    ' each row before the FAC2PAG check.
                    Dim invoicesToProcessP = myDaoInterfase.GetInvoicesToProcessPago()
                    ' Payments are handled only under CFDI 3.3 or 4.0. The project and
                    ' configuration checks below throw outside any per-row Try, so they end the
                    ' whole polling loop through the outer Catch and its message box.
                    If (invoicesToProcessP IsNot Nothing AndAlso invoicesToProcessP.Rows.Count > 0) _
                        And (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                        If Not gGeneralConfig Is Nothing Then
                            If gGeneralConfig.IdSINFProject <= 0 Then
                                Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos.")
                            End If
                        Else
                            Throw New Exception("No fue posible cargar la configuración general de facturak.")
                        End If
                        ' Each payment row is generated when Estatus is null or not C, and
                        ' cancelled when it is C. The three flags are reset first, so the Catch
                        ' judges only this row.
                        For Each invoice As DataRow In invoicesToProcessP.Rows
                            Dim theDoctos = New List(Of CLS_Pago)
                            Dim recepcionPagosBAL = New CLS_RecepcionPagosBAL
                            Dim theOperation = New CLS_OperacionInfo
                            Dim operacionID As Integer = 0
                            FacturaCreada = False
                            PagoGenerado = False
                            uuidCancel = String.Empty
                            Try
                                ' FacturaCreada becomes True on entering generation and goes back
                                ' to False once the payment is stamped. The Catch uses it to
                                ' decide whether to call SavePrePago.
                                If IsDBNull(invoice.Item("Estatus")) OrElse invoice.Item("Estatus") <> "C" Then
                                    FacturaCreada = True
                                    ' Every generated payment uses the default payment serie from
                                    ' the general configuration.
                                    Dim SeieIngresosPago As String = gGeneralConfig.SeriePAGDefault
                                    theInterfaseInfo = New CLS_InterfaseGenericOperationInfo
                                    Dim theDocto = New CLS_Pago
                                    Dim theClienteInfo = New CLS_ClienteInfo
                                    Dim theProductoInfo = New CLS_ProductoInfo
                                    Dim theSucursalInfo As New CLS_SurcursalInfo
                                    Dim theSucursalDAO = New CLS_SucursalDAO
                                    Dim theOperacionDAO = New CLS_OperacionDAO
                                    Dim theComprobanteInfo = New CLS_ComprobanteInfo
                                    Dim theSerieBAL = New CLS_SerieBAL()

                                    Dim clienteId As Integer = 0

                                    ' NUM_DOC is the header id used by every later step for this
                                    ' payment: the detail query, the observations lookup, the
                                    ' operation read by payment, and the feedback update.
                                    theDocto.Id = IIf(Not IsDBNull(invoice("NUM_DOC")), invoice("NUM_DOC"), "")
                                    theDocto.CuentaPago = IIf(Not IsDBNull(invoice("CuentaPago")), invoice("CuentaPago"), "")
                                    theDocto.RFC = IIf(Not IsDBNull(invoice("RFC")), invoice("RFC"), "")
                                    ' FechaPago is stored as text in the yyyy-MM-ddTHH:mm:ss
                                    ' pattern. A null value becomes an empty string.
                                    theDocto.FechaPago = IIf(Not IsDBNull(invoice("FechaPago")), Convert.ToDateTime(invoice("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                    theDocto.NoDeControl = IIf(Not IsDBNull(invoice("NoDeControl")), invoice("NoDeControl").ToString(), "")
                                    theOperation.Receptor.Email = IIf(Not IsDBNull(invoice("ReceptorEmail")), invoice("ReceptorEmail"), "")
                                    EmailReceptor = theOperation.Receptor.Email
                                    txtFileNamePagos = IIf(Not IsDBNull(invoice("FacturakFileNameTXT")), invoice("FacturakFileNameTXT"), "")
                                    theInterfaseInfo.Id = theDocto.Id
                                    ' The emisor RFC falls back to the payment's RFC when
                                    ' EmisorRFC is null.
                                    theInterfaseInfo.RfcEmisor = IIf(Not IsDBNull(invoice("EmisorRFC")), invoice("EmisorRFC"), theDocto.RFC)
                                    theInterfaseInfo.Serie.Serie = SeieIngresosPago
                                    theInterfaseInfo.FechaFactura = theDocto.FechaPago
                                    theInterfaseInfo.NumeroControl = IIf(Not IsDBNull(invoice("NoDeControl")), invoice("NoDeControl").ToString().Trim(), "")
                                    theInterfaseInfo.FolioSerie = SeieIngresosPago
                                    ' EsEditable that is null or False gives 0; any other value
                                    ' gives 1.
                                    theInterfaseInfo.esEditable = If(IsDBNull(invoice("EsEditable")) OrElse invoice("EsEditable") = False, 0, 1)
                                    'Envì un mensaje al dashboard de la interfase
                                    dr = SetNewMensaje(theInterfaseInfo, 0, False, "Procesando archivo (0).")

                                    myDaoInterfase.FacturakConnectionString = theSystemCnnString
                                    'Verifica que el documento que se esta tratando de cobrar sí se encuentre importado
                                    If myDaoInterfase.GetInvoiceProcessedFAC2PAG(theDocto.Id, "") = False Then
                                        SetNewMensaje(dr, 999, True, "El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                        Throw New Exception("El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                    End If
                                    SetNewMensaje(dr, 888, True, "Obteniendo información de archivo (1).")
                                    ' The payment header is reloaded from the interface database,
                                    ' followed by its related documents. Observation and
                                    ' extra-numeric fields are then copied one by one onto the
                                    ' interface object for SetValuesToOperation.
                                    theDocto = theInterfaseDAO.GetGenericSQLOperationPago(theDocto)
                                    theDocto.Documentos = theInterfaseDAO.GetGenericSQLOperationPagoDetail(theDocto.Id)
                                    theInterfaseInfo.Observaciones1 = theDocto.Observaciones
                                    theInterfaseInfo.Observaciones2 = theDocto.Observaciones2
                                    theInterfaseInfo.Observaciones3 = theDocto.Observaciones3
                                    theInterfaseInfo.Observaciones4 = theDocto.Observaciones4
                                    theInterfaseInfo.Observaciones5 = theDocto.Observaciones5
                                    theInterfaseInfo.Observaciones6 = theDocto.Observaciones6
                                    theInterfaseInfo.Observaciones7 = theDocto.Observaciones7
                                    theInterfaseInfo.Observaciones8 = theDocto.Observaciones8
                                    theInterfaseInfo.Observaciones9 = theDocto.Observaciones9
                                    theInterfaseInfo.Observaciones10 = theDocto.Observaciones10
                                    theInterfaseInfo.ExtraNumerico1 = theDocto.Extranumerico
                                    theInterfaseInfo.ExtraNumerico2 = theDocto.Extranumerico2
                                    theInterfaseInfo.ExtraNumerico3 = theDocto.Extranumerico3
                                    theInterfaseInfo.ExtraNumerico4 = theDocto.Extranumerico4
                                    theInterfaseInfo.ExtraNumerico5 = theDocto.Extranumerico5
                                    theInterfaseInfo.ExtraNumerico6 = theDocto.Extranumerico6
                                    theInterfaseInfo.ExtraNumerico7 = theDocto.Extranumerico7
                                    theInterfaseInfo.ExtraNumerico8 = theDocto.Extranumerico8
                                    theInterfaseInfo.ExtraNumerico9 = theDocto.Extranumerico9
                                    theInterfaseInfo.ExtraNumerico10 = theDocto.Extranumerico10

                                    theInterfaseInfo.TipoRelacionCFDIRelacionado = theDocto.TipoRelacionCFDIRelacionado
                                    theInterfaseInfo.UUIDCFDIRelacionado = theDocto.UUIDCFDIRelacionado
                                    theInterfaseInfo.IDCliente = theDocto.IDCliente
                                    theInterfaseInfo.Receptor.Email = theOperation.Receptor.Email
                                    theOperation.NumeroControl = invoice("NoDeControl").ToString().Trim()
                                    theOperation.Receptor.Rfc = theDocto.RFC
                                    ' Editable payments are saved with IsGenerated False; all
                                    ' others with True.
                                    If theInterfaseInfo.esEditable Then
                                        theOperation.IsGenerated = False
                                    Else
                                        theOperation.IsGenerated = True
                                    End If
                                    ' Fills the client catalog for every payment regardless of
                                    ' CFDI version, before the lookup below.
                                    theClienteBAL.SaveToFillCatalog(theOperation.Receptor)
                                    ' Same lookup rule as for invoices: RFC alone when IDCliente
                                    ' is 0, otherwise RFC with the id. clienteId stays 0 when
                                    ' nothing matches, and a missing client then throws right
                                    ' after.
                                    If theInterfaseInfo.IDCliente = 0 Then
                                        theClienteInfo = theClienteBAL.GetClienteByRfc(theOperation.Receptor.Rfc)
                                        If Not theClienteInfo Is Nothing Then
                                            theOperation.IDCliente = theClienteInfo.Id
                                            theInterfaseInfo.IDCliente = theClienteInfo.Id
                                            clienteId = theClienteInfo.Id
                                        End If
                                    Else
                                        theClienteInfo = theClienteBAL.GetClienteByRfcClave(theOperation.Receptor.Rfc, theInterfaseInfo.IDCliente)
                                        If Not theClienteInfo Is Nothing Then
                                            theOperation.IDCliente = theClienteInfo.Id
                                            theInterfaseInfo.IDCliente = theClienteInfo.Id
                                            clienteId = theClienteInfo.Id
                                        End If
                                    End If

                                    If Not theClienteInfo Is Nothing Then
                                        ' An account is created only for clients without
                                        ' CveCtaContable, whatever the CFDI version.
                                        If String.IsNullOrEmpty(theClienteInfo.CveCtaContable) Then CreateCuentaContable("C", theClienteInfo.Id)
                                    Else
                                        Throw New Exception($"No encontré al cliente {theDocto.RFC} en el catálogo de clientes")
                                    End If
                                    If theInterfaseInfo IsNot Nothing Then
                                        ' For this emisor RFC, the client key is cut from the
                                        ' payment observations. Substring(7, 6) takes six
                                        ' characters starting at index 7, so "CLIENTE123456X"
                                        ' gives "123456". Text shorter than 13 characters throws,
                                        ' and empty observations or a key with no client also fail
                                        ' the row.
                                        If theInterfaseInfo.RfcEmisor = "EJE010101AB1" Then
                                            'Obtiene la clave del cliente para guardar la información en la operación
                                            Dim dao = New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                                            Dim ClaveCliente As String = dao.GetObservacionesFromPagoDetalle(theDocto.Id)
                                            If Not String.IsNullOrEmpty(ClaveCliente) Then
                                                ClaveCliente = ClaveCliente.Substring(7, 6)
                                                theClienteInfo = theClienteBAL.GetClienteByClave(ClaveCliente)
                                                If theClienteInfo IsNot Nothing Then
                                                    theInterfaseInfo.Receptor.Email = theClienteInfo.Email
                                                    EmailReceptor = theInterfaseInfo.Receptor.Email
                                                Else
                                                    Throw New Exception($"No encontré al cliente {theDocto.RFC} por clave")
                                                End If
                                            Else
                                                Throw New Exception($"No encontré al cliente {theDocto.RFC} por clave")
                                            End If
                                        End If
                                    End If

                                    ' For each related document, the payment-detail products found
                                    ' in the without-account table get an account, keyed by the
                                    ' detail's NUM_DOC. GetCveProdPagoDET is called per document
                                    ' with that document's serie, and the table is fetched once
                                    ' per payment.
                                    If theDocto.Documentos.Count > 0 Then
                                        Dim rowsProdCuenta As DataRow() = Nothing
                                        Dim tblProdSinCuenta As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta
                                        For docum = 0 To theDocto.Documentos.Count - 1
                                            Dim dtCveProd As DataTable = myDaoInterfase.GetCveProdPagoDET(theDocto.Id, theDocto.Documentos(docum).Serie, "")
                                            If (Not (dtCveProd Is Nothing) AndAlso dtCveProd.Rows.Count > 0) Then
                                                For Each row As DataRow In dtCveProd.Rows
                                                    rowsProdCuenta = tblProdSinCuenta.Select($"Clave = '{row("ClaveProducto").ToString().Trim()}'")
                                                    If Not IsNothing(rowsProdCuenta) AndAlso rowsProdCuenta.Length > 0 Then CreateCuentaContable("P", row("NUM_DOC"))
                                                Next
                                            End If
                                        Next
                                    End If

                                    SetNewMensaje(dr, 888, True, "Obteniendo informacion de folios (1.2)")

                                    ' With a SINF project, the global connection string is
                                    ' refreshed for each payment. Without one, a non-empty CxC
                                    ' satellite alert stops the row.
                                    If gGeneralConfig.IdSINFProject > 0 Then
                                        gSinfConnectionString = GetSinfConnectionString()
                                    Else
                                        If Not String.IsNullOrEmpty(GetSatelliteAlert("CxC")) Then
                                            Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                                        End If
                                    End If

                                    theSerieInfo = theInterfaseInfo.Serie

                                    ' Loads the full payment serie. Each related document's own
                                    ' serie must exist, or the row fails. When IdDocumento is
                                    ' present, it fetches the operation data. Otherwise the
                                    ' control number is used, and the value at index 2 becomes
                                    ' IdDocumento, which must not come back empty.
                                    theSerieInfo = theSerieBAL.GetSeriesBySerie(theSerieInfo.Serie)
                                    Dim DoctoCount = 0
                                    For Each docto As CLS_DoctoRelacionado In theDocto.Documentos
                                        Dim inSerieDocto = theSerieBAL.GetSeriesBySerie(docto.Serie)
                                        If inSerieDocto Is Nothing Then Throw New Exception($"La Serie {docto.Serie} no existe")
                                        If Not String.IsNullOrEmpty(docto.IdDocumento) Then
                                            Dim sNoControl = GetOperations(docto.IdDocumento, inSerieDocto.BookId, inSerieDocto.Serie, theSystemCnnString)
                                            theDocto.Documentos.Item(DoctoCount).ResidenciaFiscal = sNoControl(5)
                                            theDocto.Documentos.Item(DoctoCount).NumRegIdTrib = sNoControl(6)
                                            If Not String.IsNullOrEmpty(sNoControl(8)) Then
                                                ' Order numbers from the related documents are
                                                ' joined with "|": OC1 followed by OC2 gives
                                                ' OC1|OC2. Empty values are not added.
                                                theInterfaseInfo.NumeroOrden += IIf(String.IsNullOrEmpty(theInterfaseInfo.NumeroOrden), sNoControl(8), $"|{sNoControl(8)}")
                                            End If
                                        Else


                                            Dim sNoControl = GetOperationsByNoControl(docto.NoControl, inSerieDocto.BookId, inSerieDocto.Serie, "")
                                            theDocto.Documentos.Item(DoctoCount).IdDocumento = sNoControl(2)
                                            theDocto.Documentos.Item(DoctoCount).ResidenciaFiscal = sNoControl(5)
                                            theDocto.Documentos.Item(DoctoCount).NumRegIdTrib = sNoControl(6)
                                            If Not String.IsNullOrEmpty(sNoControl(8)) Then
                                                theInterfaseInfo.NumeroOrden += IIf(String.IsNullOrEmpty(theInterfaseInfo.NumeroOrden), sNoControl(8), $"|{sNoControl(8)}")
                                            End If


                                            If theDocto.Documentos.Item(DoctoCount).IdDocumento = "" Then Throw New Exception($"La factura relacionada [{docto.NoControl}] no tiene UUID")

                                        End If
                                        ' Tracks docto's position in Documentos, so the item can
                                        ' be updated by index while the loop iterates.
                                        DoctoCount += 1
                                        Dim documentosBAL As New CLS_PolizaBAL(DefaultBookPoliza)
                                        documentosBAL.ConnectionString = gSinfConnectionString
                                    Next
                                    ' The first related document's residence and tax id are used
                                    ' for the whole payment. With no related documents, this index
                                    ' throws and the row fails.
                                    theInterfaseInfo.ResidenciaFiscal = theDocto.Documentos(0).ResidenciaFiscal
                                    theInterfaseInfo.NumRegIdTrib = theDocto.Documentos(0).NumRegIdTrib
                                    If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.Ninguno Then
                                        ' Propina is filled only when TipoPagoClientes is not
                                        ' Ninguno. A blank TotalPropina gives zero.
                                        theInterfaseInfo.Propina = If(String.IsNullOrWhiteSpace(theDocto.TotalPropina), Decimal.Zero, Convert.ToDecimal(theDocto.TotalPropina))
                                    End If

                                    'Cargo la informacion del objeto de interfase al objeto de operacion de Lorvavex
                                    SetNewMensaje(dr, 1, False, "Guardando información de documento (1.3)")
                                    ' The operation is first saved on the system database to
                                    ' obtain IdOp. The BAL's ConnectionString is then pointed at
                                    ' the interface database to read the operation by payment, and
                                    ' back at the system database before the second save. The
                                    ' order of these switches decides which database each call
                                    ' reads or writes.
                                    SetValuesToOperation(theInterfaseInfo, theOperation)

                                    theOperacionBAL.ConnectionString = theSystemCnnString
                                    Dim IdOp As Integer = theOperacionBAL.Save(theSerieInfo, theOperation)
                                    theOperation.Id = IdOp
                                    theOperation.Serie = theSerieInfo

                                    SetNewMensaje(dr, 1, True, "Información almacenada correctamente(1.3)")

                                    SetNewMensaje(dr, 888, False, "Llenando Operación (2)")
                                    theOperacionBAL.ConnectionString = GenericSQLConnectionString

                                    Dim theOperations = New List(Of CLS_OperacionInfo)
                                    theOperations.Add(theOperacionBAL.GetOperacionByComprobantePago(theDocto.Id, ""))
                                    theDoctos.Add(theDocto)

                                    ' The branch of the fetched operation must exist. Its postal
                                    ' code becomes ExpedidoEn, and the client's UsoCFDI plus the
                                    ' residence and tax id are set, with empty strings in place of
                                    ' missing values.
                                    theSucursalInfo = theSucursalDAO.GetSucursal(theOperations(0).Sucursal.Id)

                                    If theSucursalInfo Is Nothing Then Throw New Exception($"No se puede encontrar la sucursal [{theOperations(0).Sucursal.Id}]")
                                    theOperations(0).ExpedidoEn.CodigoPostal = theSucursalInfo.CodigoPostal.ToString().Trim()
                                    theOperations(0).UsoCFDI = IIf(String.IsNullOrEmpty(theClienteInfo.UsoCFDI), "", theClienteInfo.UsoCFDI)
                                    theOperations(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(theInterfaseInfo.ResidenciaFiscal), "", theInterfaseInfo.ResidenciaFiscal)
                                    theOperations(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(theInterfaseInfo.NumRegIdTrib), "", theInterfaseInfo.NumRegIdTrib)
                                    ' CreateOperacionPago returns a new object, so IdOp, the
                                    ' receptor's regime and fiscal address, the client id and the
                                    ' email are set on it again before it is saved.
                                    theOperation = recepcionPagosBAL.CreateOperacionPago(theOperations(0), "", "")
                                    theOperation.Id = IdOp
                                    theOperation.Receptor.RegimenFiscalReceptor = theClienteInfo.RegimenFiscalReceptor
                                    If Not theClienteInfo.DomicilioFical Is Nothing Then theOperation.Receptor.DomicilioFical = theClienteInfo.DomicilioFical
                                    ' Editable payments get folio 0.
                                    If theInterfaseInfo.esEditable Then theOperation.FolioNumber = 0
                                    If clienteId > 0 Then theOperation.IDCliente = theClienteInfo.Id
                                    If Not String.IsNullOrEmpty(EmailReceptor) Then theOperation.Receptor.Email = EmailReceptor
                                    theOperacionBAL.ConnectionString = theSystemCnnString
                                    ' operacionID holds the result of the second save. If stamping
                                    ' fails later, the Catch passes it to SavePrePago.
                                    operacionID = theOperacionBAL.Save(theOperation)
                                    ' Cleared before recepcionPagosBAL.Save, whose return value
                                    ' then becomes the payment Id at the end of the stamping
                                    ' branch.
                                    theDoctos.Item(0).Id = 0
                                    Dim theComprobanteInfoCFDPago As CLS_ComprobanteInfo
                                    ' Non-editable payments are stamped here. Editable ones go to
                                    ' SavePrePago with operation id 0, and Continue For then skips
                                    ' the feedback update after the Try.
                                    If Not theInterfaseInfo.esEditable Then
                                        SetNewMensaje(dr, 2, False, "Generando sello digital CFD (3)")
                                        Dim theAddendaPago As CLS_AddendaInfo = GetAddendaToOperacion(theOperation)

                                        Dim ListaPagosCFD40 As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
                                        Try
                                            ' CFDI 3.3 uses ConvertPagotoCFDPago; any other
                                            ' version uses ConvertPagotoCFDPago40. Errors from
                                            ' conversion or stamping are rethrown with their
                                            ' message only, so the Catch sees no stamp and may
                                            ' save a pre-payment.
                                            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                                ListaPagosCFD40 = recepcionPagosBAL.ConvertPagotoCFDPago(theDoctos)
                                            Else
                                                ListaPagosCFD40 = recepcionPagosBAL.ConvertPagotoCFDPago40(theDoctos)
                                            End If
                                            theComprobanteInfoCFDPago = recepcionPagosBAL.CreateCfdWithLorvavexLibrary2(theOperation, ListaPagosCFD40, theAddendaPago, Nothing)
                                        Catch ex As Exception
                                            Throw New Exception(ex.Message)
                                        End Try
                                        ' These three assignments mark the payment as stamped, so
                                        ' a later error in this row no longer leads the Catch to
                                        ' save a pre-payment.
                                        PagoGenerado = True
                                        FacturaCreada = False
                                        uuidCancel = theComprobanteInfoCFDPago.UUID
                                        ' The operation takes its book id from the stamped
                                        ' comprobante before its status is updated. The
                                        ' comprobante takes its serie's OperationType before it is
                                        ' saved.
                                        theOperation.BookId = theComprobanteInfoCFDPago.OperationBookId
                                        SetNewMensaje(dr, 2, True, "Sello digital CFD Generado(3)")
                                        'Actualiza el objeto de operacion con los datos generados
                                        Dim theOperacionInfoDAO As New CLS_OperacionDAO
                                        theOperacionInfoDAO.ConnectionString = theSystemCnnString
                                        theOperacionInfoDAO.UpdateStatusGenerado(theOperation, "")
                                        Dim inSerie = theSerieBAL.GetSeriesBySerie(theComprobanteInfoCFDPago.FolioSeries)
                                        theComprobanteInfoCFDPago.OperationType = inSerie.OperationType
                                        SetNewMensaje(dr, 888, False, "Guardando Comprobante (4)")
                                        theComprobanteBAL.Save(theComprobanteInfoCFDPago, DateTime.MinValue)
                                        'Se genera la póliza contable

                                        theSerieInfo = theSerieBAL.GetSeriesBySerie(theDocto.Documentos(0).Serie)
                                        If String.IsNullOrWhiteSpace(theDocto.Documentos(0).Folio) Then
                                            theDocto.Documentos(0).Folio = myDaoInterfase.GetFoliobyNoControl(theSerieInfo.BookId, theDocto.Documentos(0).NoControl, theSystemCnnString)
                                        End If

                                        If gGeneralConfig.CxCContabilizaAutomatica = True Then
                                            ' Posting runs only when automatic posting is on and
                                            ' CuentaPagoDefault is not blank. That account
                                            ' replaces the payment's own account, and the
                                            ' resulting poliza folio is stored on the operation.
                                            If Not gGeneralConfig.CuentaPagoDefault Is Nothing AndAlso Not String.IsNullOrWhiteSpace(gGeneralConfig.CuentaPagoDefault) Then
                                                SetNewMensaje(dr, 888, False, "Contabilizando pago (5)")
                                                theDocto.CuentaPago = gGeneralConfig.CuentaPagoDefault
                                                theOperation.cxcFolioPoliza = recepcionPagosBAL.GenerarPolizaPago(theDocto, False, theOperation.IDCliente, Nothing, theComprobanteInfoCFDPago.FechaTimbrado)
                                                theOperacionBAL.UpdateFolioPolizaCXC(theOperation, theOperation.IsCancelled)
                                            End If

                                        End If
                                        ' The saved payment Id is what UpdatePagoGen,
                                        ' EnvioCorreoPago and Save_Pago use below. UpdatePagoGen
                                        ' links it to the stamped comprobante's id and book and to
                                        ' the operation.
                                        theDoctos.Item(0).Id = recepcionPagosBAL.Save(theDoctos)
                                        If Not theComprobanteInfoCFDPago Is Nothing Then recepcionPagosBAL.UpdatePagoGen(theDoctos.Item(0), theComprobanteInfoCFDPago.Id, theComprobanteInfoCFDPago.ComprobanteBookId, theOperation.Id)
                                    Else
                                        SavePrePago(theInterfaseInfo, theInterfaseDAO, theOperacionBAL, theDoctos, recepcionPagosBAL, theOperation, dr, 0)
                                        Continue For
                                    End If

                                    theInterfaseInfo.IsError = False
                                    theInterfaseInfo.FacturakProcesado = True
                                    theInterfaseInfo.IsError = False
                                    theInterfaseInfo.FacturakErrorMessage = ""


                                    'Obtiene el objeto y lo actualiza para el feedback
                                    theInterfaseInfo.FacturakFolio = theComprobanteInfoCFDPago.FolioNumber
                                    theInterfaseInfo.FacturakSerie = theComprobanteInfoCFDPago.FolioSeries
                                    theInterfaseInfo.FacturakSerieFolio = theComprobanteInfoCFDPago.FolioSeries & theComprobanteInfoCFDPago.FolioNumber
                                    theInterfaseInfo.FacturakXml = theComprobanteInfoCFDPago.CFDXML
                                    theInterfaseInfo.FacturakUUID = theComprobanteInfoCFDPago.UUID
                                    theInterfaseInfo.FacturakFhaHoraCFD = theComprobanteInfoCFDPago.FechaTimbrado
                                    SetNewMensaje(dr, 3, False, "Imprimiendo comprobante (6)")

                                    Dim envioPagoCorrecto As Boolean = True
                                    ' A mail is sent when either automatic mail or automatic print
                                    ' is on for payments.
                                    If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                        Try
                                            Dim ComplementoBAL As New CLS_RecepcionPagosBAL
                                            Dim emailDest = String.Empty

                                            emailDest += If(Not String.IsNullOrEmpty(EmailReceptor), EmailReceptor, String.Empty)

                                            ' The receptor address is joined with DefaultMail
                                            ' using ";". With receptor "A" and default "B" the
                                            ' result is "A;B". With no receptor it is "B". If both
                                            ' are equal, or both are empty, it is empty. A send
                                            ' error is shown as the row's error.
                                            emailDest = If(String.Compare(emailDest, gSystemConfig.DefaultMail) <> 0, $"{emailDest}{If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(emailDest), $";{gSystemConfig.DefaultMail}", gSystemConfig.DefaultMail), String.Empty)}", String.Empty)
                                            ComplementoBAL.EnvioCorreoPago(theDoctos.Item(0).Id, emailDest, True, False, False, "", "")
                                        Catch ex As Exception
                                            envioPagoCorrecto = False
                                            SetNewMensaje(dr, 999, True, ex.Message)
                                        End Try
                                    End If

                                    ' The success status is posted only when sending worked or was
                                    ' not attempted. A send error stays as the row's message, but
                                    ' the row still counts as processed without error.
                                    If envioPagoCorrecto Then
                                        SetNewMensaje(dr, 3, True, "Impresión/Envio de forma correcta(6)")
                                    End If
                                    ' Runs for every stamped payment, including those whose mail
                                    ' failed.
                                    ExecuteFeedBackProcess(theInterfaseInfo, theComprobanteInfoCFDPago, Nothing)
                                    ' A failure sending to Zalrevik is only logged in the bitácora
                                    ' and does not fail the payment.
                                    Try
                                        If Not IsNothing(gGeneralConfig) Then
                                            ' Sending requires a saved general configuration (Id
                                            ' above 0), a project id and the automatic-sending
                                            ' flag. The connection string comes from
                                            ' GetSinfConnectionString.
                                            If gGeneralConfig.Id > 0 AndAlso gGeneralConfig.IdZalrevikProject > 0 Then
                                                gZalrevikConnectionString = GetSinfConnectionString()
                                                If Not String.IsNullOrEmpty(gZalrevikConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                    Dim o = New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                    o.Save_Pago("Clientes", gZalrevikConnectionString, theDoctos.Item(0).Id, theComprobanteInfoCFDPago.UUID)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim theBitacora As New CLS_Bitacora
                                        ' Errors are pushed to the bitácora under gUsuario.ID.
                                        theBitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Error, ex.Message)
                                    End Try
                                    SetNewMensaje(dr, 888, False, "Procesado ...OK.")
                                Else
                                    ' Cancellation branch for payment rows with Estatus C. The
                                    ' payment is found by its control number within the book of
                                    ' the default payment serie.
                                    theInterfaseInfo = New CLS_InterfaseGenericOperationInfo

                                    Dim ContadorSeguro = 0
                                    Dim theComprobanteInfo = New CLS_ComprobanteInfo
                                    Dim SeieIngresosPago As String = gGeneralConfig.SeriePAGDefault
                                    Dim theSeriePagoInfo = New CLS_SerieInfo
                                    Dim theSerieBAL = New CLS_SerieBAL

                                    theSeriePagoInfo = theSerieBAL.GetSeriesBySerie(SeieIngresosPago)
                                    Dim clienteId = 0
                                    Dim theDoctoRel = New CLS_Pago
                                    Dim theClienteInfo = New CLS_ClienteInfo
                                    theInterfaseInfo.Id = IIf(Not IsDBNull(invoice("NUM_DOC")), invoice("NUM_DOC"), "")
                                    theInterfaseInfo.Serie.Serie = theSeriePagoInfo.Serie
                                    theInterfaseInfo.NumeroControl = invoice("NoDeControl").ToString().Trim()
                                    theInterfaseInfo.FacturakFileNameTXT = IIf(Not IsDBNull(invoice("FacturakFileNameTXT")), invoice("FacturakFileNameTXT"), "")
                                    'Envì un mensaje al dashboard de la interfase
                                    dr = SetNewMensaje(theInterfaseInfo, 0, False, "Procesando archivo (0).")

                                    Dim recepPagosBal = New CLS_RecepcionPagosBAL

                                    ' A NumDoc of "0" makes the row fail before any comprobante is
                                    ' read.
                                    Dim NumDoc As String = recepPagosBal.GetNumDocByNoControl(invoice("NoDeControl"), theSeriePagoInfo.BookId)
                                    theInterfaseInfo.MotivoCancelacion = IIf(Not IsDBNull(invoice("MotivoCancelacion")), invoice("MotivoCancelacion"), "")
                                    theInterfaseInfo.FolioSustitucion = IIf(Not IsDBNull(invoice("FolioSustitucion")), invoice("FolioSustitucion"), "")
                                    ' Every error in this branch is rethrown with the prefix
                                    ' "Error Al Cancelar pago: ". For example, a missing payment
                                    ' shows "Error Al Cancelar pago: Este pago podría no existir."
                                    Try
                                        If NumDoc = "0" Then Throw New Exception("Este pago podría no existir.")
                                        SetNewMensaje(dr, 888, False, "Obteniendo Comprobante.")
                                        Dim ComplementoInfo = recepPagosBal.GetComplementoByNumDoc(NumDoc)

                                        ' The complement supplies the comprobante id and book id,
                                        ' which load the full comprobante. A complement that is
                                        ' missing or has Id 0 fails the row.
                                        If Not ComplementoInfo Is Nothing AndAlso ComplementoInfo.Id > 0 Then
                                            theComprobanteInfo.Id = ComplementoInfo.ComprobanteId
                                            theComprobanteInfo.ComprobanteBookId = ComplementoInfo.ComprobanteBookId
                                            theComprobanteInfo = theComprobanteBAL.GetComprobante(theComprobanteInfo)

                                            If Not theComprobanteInfo Is Nothing Then
                                                ' isOk keeps the result of the cancel call and stays
                                                ' 0 when no call is made, which also blocks the
                                                ' acuse mail below. ContadorSeguro becomes 1 only
                                                ' when a cancellation is confirmed, and it controls
                                                ' the final OK message.
                                                Dim isOk = 0
                                                SetNewMensaje(dr, 888, False, "Cancelando pago.")
                                                ' For already-cancelled 3.0/3.2/3.3/4.0 comprobantes,
                                                ' nothing is sent if the SAT cancellation is
                                                ' confirmed; otherwise the cancellation is retried
                                                ' through the PAC. Other versions are reported as
                                                ' already cancelled and the row fails.
                                                If theComprobanteInfo.IsCancelled = True Then

                                                    If theComprobanteInfo.Version = "3.2" OrElse theComprobanteInfo.Version = "3.0" OrElse theComprobanteInfo.Version = "3.3" OrElse theComprobanteInfo.Version = "4.0" Then

                                                        If theComprobanteInfo.isCancelledSAT = True Then
                                                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                            SetNewMensaje(dr, 888, False, "El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT.")

                                                            ContadorSeguro = 1
                                                        Else
                                                            SetNewMensaje(dr, 888, False, "El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.")
                                                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                            isOk = theComprobanteBAL.CancelaCFDIRetry(theComprobanteInfo, True, "", False)
                                                            If isOk > 0 Then
                                                                SetNewMensaje(dr, 888, False, "Comprobante CFDI Cancelado correctamente en el SAT")
                                                                ContadorSeguro = 1
                                                            End If
                                                        End If
                                                    Else
                                                        SetNewMensaje(dr, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                        Throw New Exception("El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                    End If
                                                Else
                                                    ' Not yet cancelled, so it is cancelled with the
                                                    ' row's reason and substitution folio. A result
                                                    ' above 0 counts as success.
                                                    isOk = theComprobanteBAL.CancelaComprobante(theComprobanteInfo, theInterfaseInfo.MotivoCancelacion, theInterfaseInfo.FolioSustitucion, True)
                                                    If isOk > 0 Then 'Timbrado OK
                                                        SetNewMensaje(dr, 888, False, "Factura(PAGO), cancelada correctamente")
                                                        ContadorSeguro = 1
                                                    End If
                                                End If

                                                ' The payment header is rebuilt from the row and
                                                ' reloaded so the client can be resolved. clienteId
                                                ' stays 0 when no client matches, and it is passed
                                                ' to the cancellation poliza.
                                                theDoctoRel.Id = IIf(Not IsDBNull(invoice("NUM_DOC")), invoice("NUM_DOC"), "")
                                                theDoctoRel.CuentaPago = IIf(Not IsDBNull(invoice("CuentaPago")), invoice("CuentaPago"), "")
                                                theDoctoRel.RFC = IIf(Not IsDBNull(invoice("RFC")), invoice("RFC"), "")
                                                theDoctoRel.FechaPago = IIf(Not IsDBNull(invoice("FechaPago")), Convert.ToDateTime(invoice("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                                theDoctoRel.NoDeControl = IIf(Not IsDBNull(invoice("NoDeControl")), invoice("NoDeControl").ToString(), "")

                                                theDoctoRel = theInterfaseDAO.GetGenericSQLOperationPago(theDoctoRel)

                                                If theDoctoRel.IDCliente = 0 Then
                                                    theClienteInfo = theClienteBAL.GetClienteByRfc(theDoctoRel.RFC)
                                                    If Not theClienteInfo Is Nothing Then
                                                        clienteId = theClienteInfo.Id
                                                    End If
                                                Else
                                                    theClienteInfo = theClienteBAL.GetClienteByRfcClave(theDoctoRel.RFC, theDoctoRel.IDCliente)
                                                    If Not theClienteInfo Is Nothing Then
                                                        clienteId = theClienteInfo.Id
                                                    End If
                                                End If

                                                Dim InterfaseCancelDAO As New CLS_InterphasePagosDAL
                                                ' Cancellation posting happens only when
                                                ' GetSeCancelo returns True. A comprobante with
                                                ' serie PAG reloads that serie before the operation
                                                ' is looked up by UUID.
                                                Dim seCanceloFact = InterfaseCancelDAO.GetSeCancelo()
                                                Dim GenConfigBAL = New CLS_GeneralConfigBAL
                                                Dim OGen = GenConfigBAL.LoadGeneralConfiguracion()

                                                If seCanceloFact = True Then
                                                    If theComprobanteInfo.FolioSeries = "PAG" Then theSeriePagoInfo = theSerieBAL.GetSeriesBySerie("PAG")
                                                    SetNewMensaje(dr, 888, False, "Contabilizando pago cancelado.")
                                                    If IsNothing(OGen) Then OGen = GenConfigBAL.LoadGeneralConfiguracion()
                                                    Dim theBook As CLS_OperacionInfo = theOperacionBAL.GetOperacionPolizaCXCByUUID(theSeriePagoInfo, theComprobanteInfo.UUID)
                                                    If Not theBook Is Nothing Then
                                                        ' A cancellation poliza is generated only once. An
                                                        ' empty or "0" cxcFolioPolizaCanc allows it, built
                                                        ' from the complement with the cancellation flag
                                                        ' True, and the new folio is stored. An existing
                                                        ' folio, or a missing operation, fails the row.
                                                        If String.IsNullOrEmpty(theBook.cxcFolioPolizaCanc) OrElse theBook.cxcFolioPolizaCanc = "0" Then
                                                            Dim PolizaPago = recepPagosBal.GenerarPolizaPago(ComplementoInfo, True, clienteId, Nothing, DateTime.MinValue)
                                                            theBook.cxcFolioPolizaCanc = PolizaPago
                                                            theOperacionBAL.UpdateFolioPolizaCXC(theBook, True)
                                                            SetNewMensaje(dr, 888, False, "Pago cancelado Contabilizado.")
                                                        Else
                                                            SetNewMensaje(dr, 888, False, "La Cancelación del PAGO ya está Contabilizado: " & theBook.cxcFolioPolizaCanc)
                                                            Throw New Exception("La Cancelación del PAGO ya está Contabilizado: " & theBook.cxcFolioPolizaCanc)
                                                        End If
                                                    Else
                                                        SetNewMensaje(dr, 999, True, "No se encontró la Operación, No se Contabilizó.")
                                                        Throw New Exception("No se encontró la Operación, No se Contabilizó.")
                                                    End If
                                                End If
                                                ' Errors from the Zalrevik cancellation are shown on
                                                ' the dashboard and do not fail the row.
                                                If seCanceloFact AndAlso Not OGen Is Nothing AndAlso OGen.IdZalrevikProject > 0 AndAlso OGen.IsAutomaticSending2Zalrevik = True Then
                                                    SetNewMensaje(dr, 888, False, "Enviando a Zalrevik.")
                                                    ' The license service is activated before the
                                                    ' project is read. The project comes from the local
                                                    ' system first and from the license proxy when not
                                                    ' found there. Its ebook settings build the
                                                    ' connection string for StartCancelacion.
                                                    Dim theLicenseProxy As New CLS_LicenseServiceProxy
                                                    theLicenseProxy.LicenseServiceActive()
                                                    'Download the project
                                                    Dim projectInfo = New CLS_Project().GetProjectFromSys(OGen.IdZalrevikProject)
                                                    If projectInfo Is Nothing Then projectInfo = theLicenseProxy.GetProject(OGen.IdZalrevikProject)
                                                    Dim strConnection = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase)
                                                    Dim o = New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                    Dim treeNodeTemp = 0
                                                    Try
                                                        ' Created here only to be passed to
                                                        ' StartCancelacion.
                                                        Dim SplashScreenManager1 As New DevExpress.XtraSplashScreen.SplashScreenManager
                                                        o.StartCancelacion(theComprobanteInfo.UUID, strConnection, SplashScreenManager1, "Clientes", treeNodeTemp)
                                                    Catch ex As Exception
                                                        SetNewMensaje(dr, 999, True, ex.Message)
                                                    End Try
                                                End If


                                                'Envio Automático de Cancelación de pagos.
                                                If isOk > 0 AndAlso OGen.IsAutoSendAcuse = True Then
                                                    SetNewMensaje(dr, 888, False, "Enviando Acuse.")
                                                    If Not theComprobanteInfo Is Nothing Then
                                                        If theComprobanteInfo.Id > 0 Then
                                                            theComprobanteInfo = theComprobanteBAL.GetComprobante(theComprobanteInfo)
                                                            Dim AcuseCan = If(IsDBNull(theComprobanteInfo.AcuseCancelado), "", theComprobanteInfo.AcuseCancelado)
                                                            If AcuseCan <> "" Then
                                                                Dim pagosBAL = New CLS_RecepcionPagosBAL
                                                                pagosBAL.EnvioCorreoPago(NumDoc, "", False, False, False, "", "")
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                            Else
                                                SetNewMensaje(dr, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                                Throw New Exception("No se encontró el Pago, este pago podría no existir.")
                                            End If

                                            ' On success, the feedback fields are filled from the
                                            ' cancelled comprobante, using FechaTimbrado as the
                                            ' date.
                                            theInterfaseInfo.IsError = False
                                            theInterfaseInfo.FacturakProcesado = True

                                            theInterfaseInfo.IsError = False
                                            theInterfaseInfo.FacturakErrorMessage = ""
                                            'Obtiene el objeto y lo actualiza para el feedback
                                            theInterfaseInfo.FacturakFolio = theComprobanteInfo.FolioNumber
                                            theInterfaseInfo.FacturakSerie = theComprobanteInfo.FolioSeries
                                            theInterfaseInfo.FacturakSerieFolio = theComprobanteInfo.FolioSeries & theComprobanteInfo.FolioNumber
                                            theInterfaseInfo.FacturakXml = theComprobanteInfo.CFDXML
                                            theInterfaseInfo.FacturakUUID = theComprobanteInfo.UUID
                                            theInterfaseInfo.FacturakFhaHoraCFD = theComprobanteInfo.FechaTimbrado

                                            If ContadorSeguro > 0 Then SetNewMensaje(dr, 888, False, "Procesado ...OK.")
                                        Else
                                            Throw New Exception("No encontré el objeto Comprobante del pago")
                                        End If
                                    Catch ex As Exception
                                        Throw New Exception($"Error Al Cancelar pago: {ex.Message}")
                                    End Try
                                End If

                            Catch ex As Exception 'Si hay un error entonces agregar un mensaje a la tabla de errores de importación
                                ' A pre-payment is saved only when the configuration asks for it,
                                ' the stamping branch was entered, and this row's payment was not
                                ' stamped. FacturaCreada goes back to False right after a
                                ' successful stamp. operacionID is still 0 if the failure happened
                                ' before the operation Save.
                                If Not ConnectionInfo Is Nothing AndAlso ConnectionInfo.SavePrepago AndAlso FacturaCreada AndAlso Not PagoGenerado AndAlso String.IsNullOrEmpty(uuidCancel) Then
                                    SavePrePago(theInterfaseInfo, theInterfaseDAO, theOperacionBAL, theDoctos, recepcionPagosBAL, theOperation, dr, operacionID)
                                End If
                                With theInterfaseInfo
                                    ' The info text uses Serie.Serie here, whereas the invoice
                                    ' phase uses FolioSerie.
                                    Dim info = $"PagoEncabezado_ID:{theInterfaseInfo.Id}  Serie:{theInterfaseInfo.Serie.Serie}  NoControl:{theInterfaseInfo.NumeroControl}"
                                    If Not .IsError Then ex = New CoreException(ex.Message, info)
                                    .IsError = True
                                    CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                    SetNewMensaje(dr, 999, True, ex.Message)
                                    .FacturakProcesado = True
                                    .IsError = True
                                    .FacturakErrorMessage = ex.Message
                                    ' The file name comes from txtFileNamePagos, which only the
                                    ' generating branch assigns, and it is set before the file
                                    ' move call that reads it.
                                    .FacturakFileNameTXT = txtFileNamePagos
                                    CoreException.CoreException_MoverArchivosProcesados_AErrorPago(theInterfaseInfo)
                                    CoreException.CoreException_EnviarCorreoError(info, ex.Message)
                                End With
                            End Try

                            Try
                                ' As with invoices, feedback is written even for failed rows, with
                                ' SimpleUpdatePago as the fallback. An error in the fallback ends
                                ' the method through the outer Catch.
                                theInterfaseDAO.UpdateFeedBackPagoInfo(theInterfaseInfo)
                            Catch ex As Exception
                                CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                theInterfaseDAO.SimpleUpdatePago(theInterfaseInfo.Id)
                                SetNewMensaje(dr, 999, True, ex.Message)
                            End Try
                        Next
                    ElseIf (invoicesToProcessP IsNot Nothing AndAlso invoicesToProcessP.Rows.Count > 0) Then
                        ' Pending payments under a CFDI version other than 3.3 or 4.0 throw
                        ' outside the per-row handlers, which stops the polling loop.
                        SetNewMensaje(dr, 999, True, "Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                        Throw New Exception("Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                    End If
                    ' Pause between cycles, so the interface tables are polled every five seconds
                    ' plus processing time.
                    Threading.Thread.Sleep(5000)
                Loop Until 0 = 1
            Catch ex As Exception
                ' Reached only by errors outside the row handlers, such as a failed connection
                ' check, the payment configuration checks or a failing fallback update. After the
                ' message box, the method returns and polling stops.
                MessageBox.Show(ex.Message)
            End Try
        End Sub

    End Class

End Namespace
