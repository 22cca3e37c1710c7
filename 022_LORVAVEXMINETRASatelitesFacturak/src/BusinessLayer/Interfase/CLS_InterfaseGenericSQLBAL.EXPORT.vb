' Runs an endless polling loop over the generic SQL interface that, on each pass, runs the import
' step, then handles every pending invoice row and every pending payment row. For each row the
' code picks the issuing company's configuration and points the global database setting at that
' company's database before doing the row's other work. An invoice row is saved as an operation,
' then stamped, cancelled or left as an editable prefactura, then accounted, printed or mailed,
' and reported back. A payment row is either stamped as a payment complement or cancelled. The
' globals gSystemConfig, gGeneralConfig, PROCNASA.GLOBAL.CONFIG.DbSystem and m_InterfaseDAO are
' shared by every row and keep the last row's values into the next one. A failure inside a row is
' caught, logged and reported, and the loop goes on; any other failure ends the loop and shows a
' message box.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos

Namespace BusinessLayer.Interfase
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase


    ''' <summary>
    ''' The sub has no Exit Do and no Return, so it only leaves the Do While True loop when an
    ''' exception escapes to the outer Catch. That Catch shows the message and lets the sub end. A
    ''' caller therefore blocks here for as long as the polling runs.
    ''' </summary>
    Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa
        Try
            ' Sets the thread culture to es-MX before any parsing or formatting. The implicit
            ' conversions, Convert.ToDateTime and the "{2:c2}" currency format below all use it,
            ' so a zero saldo is shown as "$0.00".
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
            ' The folio object is declared outside both loops. The payment Catch reads whatever
            ' this variable holds when the failure happens, which can be the previous row's object
            ' if the row fails before a new one is assigned.
            Dim oFolioData As CLS_InterfaseGenericOperationInfo = Nothing
            Dim oSerieInfo As CLS_SerieInfo
            Dim sMsgError As String = ""
            ' This is only the starting value. It is overwritten with the company's connection
            ' string each time a row's company is found.
            Dim sCadenaConexion As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim sDBSystem As String = PROCNASA.GLOBAL.CONFIG.DbSystem
            ' One client BAL and one product BAL serve every invoice and payment row on every
            ' pass.
            Dim oClienteBAL As New CLS_ClienteBAL
            Dim oProductoBal As New CLS_ProductoBAL

            'Obtiene los proyectos con configurado la interfase 
            Dim oListaConfigInterfase As List(Of CLS_ConfiguracionInfo) = CLS_ConfiguracionBAL.GetProjectConfigurationList
            'Verifica que gGeneralConfig se encuentra cargada en la variable gGeneralConfig
            If IsNothing(gGeneralConfig) Then
                ' Loads the general configuration only if the global is still empty at startup.
                ' Each invoice and payment row loads it again after switching to that row's
                ' company database.
                gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If
            ' The interface's own configuration, kept for the rows whose issuer RFC matches no company.
            Dim oConfigInterfase = gSystemConfig
            ' Each pass ends with a five-second Sleep. The real interval is that pause plus the
            ' time the pass takes.
            Do While (True)

                ' Runs outside the inner Try blocks, so an exception here reaches the outer Catch
                ' and stops the whole polling loop.
                VerifyInterfaseConnection()

                Try
                    ' The company list used here and by every row was loaded once before the loop.
                    ' Configuration changes made while the loop runs are not picked up until the
                    ' sub is started again.
                    ExecuteImportProcess(oListaConfigInterfase)
                Catch ex As Exception
                    ' An import failure is only reported. The pass still goes on to invoices and
                    ' payments.
                    SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                End Try

                'FOLIOS SERIES
                'Preparar conexion para obtener la informacion de empresas que tienen configurada la interfase
                m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)

                ' Fetches the invoice header rows still waiting, across all companies, from the
                ' interface database. The DAO is created again on each pass.
                Dim odtComprobantes As DataTable = m_InterfaseDAO.GetInvoicesToProcessMultiEmpresa()


                ' Holds the message row of the invoice being processed. After the invoice loop,
                ' the payment section starts from this same row (see oDtRowMsgPagos), so early
                ' payment messages attach to the last invoice's row.
                Dim oDtRowMsgHeader As DataRow = Nothing
                ' Each row has its own Try. A failing row is reported and marked, and the loop
                ' moves to the next row. Rows that reach a Continue For skip the
                ' UpdateFeedBackInfo block at the end of the iteration, so those paths call
                ' UpdateFeedBackInfo themselves first.
                For Each oDtRowInvoice As DataRow In odtComprobantes.Rows
                    ' Created before the Try so the Catch can read UUID, serie, folio and date
                    ' from it even when stamping never ran. In that case those values are empty.
                    Dim oComprobante As New CLS_ComprobanteInfo
                    Try
                        ' A fresh folio object per row, so no field from the previous invoice
                        ' carries over.
                        oFolioData = New CLS_InterfaseGenericOperationInfo
                        Dim oOperacion As New CLS_OperacionInfo
                        Dim oCliente As New CLS_ClienteInfo

                        ' Id is copied only when the column is not DBNull. The text columns below
                        ' rely on DBNull.ToString returning an empty string.
                        If Not IsDBNull(oDtRowInvoice("Id")) Then oFolioData.Id = oDtRowInvoice("Id")

                        ' Trimmed here because these values are later compared and written back as
                        ' keys.
                        oFolioData.NumeroControl = oDtRowInvoice("NoDeControl").ToString.Trim
                        oFolioData.NumeroOrden = oDtRowInvoice("NoDeOrden").ToString.Trim
                        oFolioData.NumeroRemision = oDtRowInvoice("NoDeRemision").ToString.Trim
                        oFolioData.Serie.Serie = oDtRowInvoice("Serie").ToString.Trim

                        ' A null Fecha leaves FechaFactura at the object's default instead of
                        ' failing the row.
                        If Not IsDBNull(oDtRowInvoice("Fecha")) Then oFolioData.FechaFactura = oDtRowInvoice("Fecha")
                        ' RFC is assigned without a DBNull check. A null RFC makes this assignment
                        ' throw, and the row goes straight to the Catch.
                        oFolioData.RfcEmisor = oDtRowInvoice("RFC")

                        ' This overload creates a new message row for the folio and returns it.
                        ' Later calls pass that row back with a step code and a done flag to
                        ' update the same entry. The codes used across the steps are 0, 1, 2, 3
                        ' and 888, and 999 on every error.
                        oDtRowMsgHeader = SetNewMensaje(oFolioData, 0, False, String.Format("Procesando registro (0)."))

                        ' Matches the row to a configured company. When a match is found, DbSystem
                        ' is switched first, so SystemConnectionString read on the next line
                        ' already points at that company's database. The DAO's Facturak connection
                        ' is then moved to it. The switch stays in effect for later rows and for
                        ' the payment section until another row changes it.
                        gSystemConfig = GetCompanyFacturakDatabase(oDtRowInvoice, oListaConfigInterfase)
                        If gSystemConfig IsNot Nothing Then
                            PROCNASA.GLOBAL.CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                            sCadenaConexion = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                            m_InterfaseDAO.FacturakConnectionString = sCadenaConexion
                        Else
                            ' The interface's own configuration is restored before the
                            ' ImportProcess check. That way the feedback decision uses the
                            ' interface setting and not the previous row's company setting.
                            gSystemConfig = oConfigInterfase
                            ' Enviar mensaje de retroalimentación.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ' Every feedback list in this sub has the same seven entries in
                                ' order: file name, UUID, serie, folio, result code, "title
                                ' (detail)" text, and stamp date. Entries that are unknown at that
                                ' point are left empty.
                                Dim oListError As New List(Of String)
                                oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                oListError.Add(String.Empty)
                                oListError.Add(oFolioData.Serie.Serie)
                                oListError.Add(oDtRowInvoice("NoFacturaFolio").ToString)
                                oListError.Add("007")
                                oListError.Add(String.Format("{0} ({1})", "Error en RF emisor", "El RFC emisor del encabezado no se encuentra en la configuracion general  de Facturak."))
                                oListError.Add("")
                                ' The first two optional parameters are omitted, so only the list
                                ' form of feedback is sent.
                                ExecuteFeedBackProcess(, , oListError)
                            End If
                            ' Always thrown after the optional feedback, so the row ends in the
                            ' Catch. In the DraroTro process that Catch sends a second, "002"
                            ' feedback for the same file.
                            Throw New Exception(String.Format("No fue posible cargar la configuracion general de Facturak de este RFC Emisor [{0}]. Favor de revisar el campo RFC de FacturaEncabezado.", oDtRowInvoice("RFC").ToString))
                        End If
                        Dim oGeneralConfigBAL As New CLS_GeneralConfigBAL
                        ' Reloaded after the database switch so gGeneralConfig holds the row's
                        ' company settings. The CFD version and automatic accounting checks below
                        ' depend on this.
                        gGeneralConfig = oGeneralConfigBAL.LoadGeneralConfiguracion

                        SetNewMensaje(oDtRowMsgHeader, 888, True, String.Format("Obteniendo información de archivo (1)."))

                        'Recupera las operaciones del proyecto de interfase
                        oFolioData = m_InterfaseDAO.GetGenericSQLOperation(oFolioData)


                        oOperacion.Receptor.ClaveCliente = oFolioData.IDCliente

                        ' The series and document-type checks below run only in the DraroTro
                        ' process. Each failure sends a coded feedback and then throws.
                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                            Dim oFileBal As New DataLayer.Interfaces.CLS_FilesGenericDAO(sCadenaConexion)
                            ' Looks up the catalog row for the invoice's series in the company
                            ' database. If no row comes back, the next line's indexer throws and
                            ' the row fails.
                            Dim row As DataRow = oFileBal.GetCatalogoSeries(oDtRowInvoice("Serie").ToString.Trim)
                            Dim sTipoComprobante As String = ""
                            ' A series whose CFDType is 1 rejects only TipoDocumento "CR". Any
                            ' other document type passes this check.
                            If row("CFDType") = 1 Then
                                If oDtRowInvoice("TipoDocumento").ToString = "CR" Then
                                    sTipoComprobante = "Nota Crédito"
                                    Dim oListError As New List(Of String)
                                    oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                    oListError.Add(String.Empty)
                                    oListError.Add(oFolioData.Serie.Serie)
                                    oListError.Add(oDtRowInvoice("NoFacturaFolio").ToString)
                                    oListError.Add("027")
                                    ' The detail shows the series' TypeDescription next to the
                                    ' document type text built above, so the operator can see
                                    ' which two values disagree.
                                    oListError.Add(String.Format("{0} ({1})", "Error en tipo de comprobante de la serie", String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", row("TypeDescription"), sTipoComprobante)))
                                    oListError.Add("")
                                    ExecuteFeedBackProcess(, , oListError)
                                    Throw New Exception(String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", row("TypeDescription"), sTipoComprobante))
                                End If
                            End If
                            ' A series whose CFDType is 2 rejects TipoDocumento F, CA, CP and RH.
                            ' For example, a type-2 series with "CA" gives sTipoComprobante "NOTA
                            ' CARGO", feedback code 027, and an exception.
                            If row("CFDType") = 2 Then
                                If oDtRowInvoice("TipoDocumento").ToString = "F" Or oDtRowInvoice("TipoDocumento").ToString = "CA" Or oDtRowInvoice("TipoDocumento").ToString = "CP" Or oDtRowInvoice("TipoDocumento").ToString = "RH" Then
                                    If oDtRowInvoice("TipoDocumento").ToString = "F" Then
                                        sTipoComprobante = "FACTURA"
                                    End If
                                    If oDtRowInvoice("TipoDocumento").ToString = "CA" Then
                                        sTipoComprobante = "NOTA CARGO"
                                    End If
                                    If oDtRowInvoice("TipoDocumento").ToString = "RH" Then
                                        sTipoComprobante = "REC. HONORARIOS"
                                    End If
                                    If oDtRowInvoice("TipoDocumento").ToString = "CP" Then
                                        sTipoComprobante = "CARTA PORTE"
                                    End If
                                    Dim oListError As New List(Of String)
                                    oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                    oListError.Add(String.Empty)
                                    oListError.Add(oFolioData.Serie.Serie)
                                    oListError.Add(oDtRowInvoice("NoFacturaFolio").ToString)
                                    oListError.Add("027")
                                    oListError.Add(String.Format("{0} ({1})", "Error en tipo de comprobante de la serie", String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", row("TypeDescription"), sTipoComprobante)))
                                    oListError.Add("")
                                    ExecuteFeedBackProcess(, , oListError)
                                    Throw New Exception(String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", row("TypeDescription"), sTipoComprobante))
                                End If
                            End If

                            ' When the series' OperationType equals the value from GetNC, the
                            ' related-document relation type and UUID must both be filled. If
                            ' either is empty, feedback code 026 is sent and the row fails.
                            If row("OperationType") = oFileBal.GetNC Then
                                If String.IsNullOrEmpty(oFolioData.TipoRelacionCFDIRelacionado) Or String.IsNullOrEmpty(oFolioData.UUIDCFDIRelacionado) Then
                                    Dim oListError As New List(Of String)
                                    oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                    oListError.Add(String.Empty)
                                    oListError.Add(oFolioData.Serie.Serie)
                                    oListError.Add(oDtRowInvoice("NoFacturaFolio").ToString)
                                    oListError.Add("026")
                                    oListError.Add(String.Format("{0} ({1})", "Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito", "Se encuentra vacio el TipoRelacionn(Posicion 17 )  o CFDIsRelacionados(Posicion 18 )  para la serie de Nota de Crédito."))
                                    oListError.Add("")
                                    ExecuteFeedBackProcess(, , oListError)
                                    Throw New Exception("Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito.")
                                End If
                            End If
                        End If

                        SetNewMensaje(oDtRowMsgHeader, 888, True, String.Format("Obteniendo informacion de folios (2)"))
                        ' In the DraroTro process FacturakFolio is preset from the row's
                        ' NoFacturaFolio before SetFolioNumber runs; the other process calls
                        ' SetFolioNumber without it.
                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                            oFolioData.FacturakFolio = oDtRowInvoice("NoFacturaFolio").ToString
                            SetFolioNumber(oFolioData)
                            ' The series is read after SetFolioNumber so oSerieInfo reflects
                            ' whatever that call set on the folio data. The Save below numbers the
                            ' operation with it.
                            oSerieInfo = oFolioData.Serie()
                        Else
                            'SERIES Y FOLIOS PARA EL DESTINO
                            SetFolioNumber(oFolioData)
                            oSerieInfo = oFolioData.Serie()
                        End If

                        ' Runs before SetValuesToOperation and before any save. If it throws, the
                        ' row fails before anything is written to the company database.
                        ValidClavProdAndTipFactor(oFolioData)

                        SetNewMensaje(oDtRowMsgHeader, 1, False, String.Format("Guardando información de documento (3)"))
                        ' Copies the interface folio data into the operation that is saved and
                        ' stamped below.
                        SetValuesToOperation(oFolioData, oOperacion)

                        ' For version "3.3" the receptor and detail lines always go to the
                        ' catalogs. Otherwise the AutoSaveClients and AutoSaveProducts flags
                        ' decide. This runs before the client lookup so that a receptor saved here
                        ' can be found by RFC.
                        If oOperacion.Version = "3.3" Then
                            oClienteBAL.SaveToFillCatalog(oOperacion.Receptor)
                            oProductoBal.SaveToFillCatalog(oOperacion.Detalle)
                        Else
                            If gSystemConfig.AutoSaveClients Then oClienteBAL.SaveToFillCatalog(oOperacion.Receptor)
                            If gSystemConfig.AutoSaveProducts Then oProductoBal.SaveToFillCatalog(oOperacion.Detalle)
                        End If

                        ' With no client key, the client is found by RFC alone. With a key, RFC
                        ' and key must both match. In either case the found Id replaces IDCliente,
                        ' and a miss leaves oCliente as Nothing, which is handled further down.
                        If oOperacion.IDCliente = 0 Then
                            oCliente = oClienteBAL.GetClienteByRfc(oOperacion.Receptor.Rfc)
                            If oCliente IsNot Nothing Then oOperacion.IDCliente = oCliente.Id
                        Else
                            oCliente = oClienteBAL.GetClienteByRfcClave(oOperacion.Receptor.Rfc, oOperacion.IDCliente)
                            If oCliente IsNot Nothing Then oOperacion.IDCliente = oCliente.Id
                        End If


                        'Grabando factura/Importación
                        Dim oComprobanteBAL As New CLS_OperacionBAL
                        ' Saves the operation under the series and returns its Id. The
                        ' cancellation branch later uses iBookIdLast to find this operation's
                        ' comprobante.
                        Dim iBookIdLast As Integer = oComprobanteBAL.Save(oSerieInfo, oOperacion)
                        oOperacion.Id = iBookIdLast
                        oOperacion.Serie = oFolioData.Serie

                        ' Related documents are added only for relation type "01", using the
                        ' amount the interface supplied for the related CFDIs.
                        If oOperacion.TipoRelacionCFDIRelacionado = "01" Then AddDocumentosRelacion(oOperacion, oFolioData.MontoCFDisRelacionados)

                        AddAditionalFieldsToOperacion(oFolioData, oOperacion)

                        'Guardando Complemento de comercio exterior
                        If oOperacion.CCE IsNot Nothing AndAlso oOperacion.CCE.Count > 0 Then
                            SetNewMensaje(oDtRowMsgHeader, 1, False, String.Format("Guardando información de complemento comercio exterior (3)"))
                            oComprobanteBAL.SaveTo(Complementos.CLS_ComercioExteriorBAL.BookName, oOperacion)
                        End If

                        SetNewMensaje(oDtRowMsgHeader, 1, True, String.Format("Información almacenada correctamente(3)"))

                        'Generando Cuenta contable cliente en automático
                        If oCliente IsNot Nothing Then
                            ' With CFDI33 an account is generated only when the client has none.
                            ' With CFDI40 the generation is attempted on every row. For any other
                            ' version nothing is generated.
                            If (String.IsNullOrEmpty(oCliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or (gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                                Dim iNum_Doc As Integer = oCliente.Id
                                Dim sTipo As String = "C"
                                Try
                                    ' A failure here is written to the event log and does not fail
                                    ' the row. The bitacora entry is saved only when the
                                    ' generation succeeds.
                                    CuentaContableClieProdAutomatico(sTipo, iNum_Doc)
                                    Dim oBitacoraBl As New Interfaces.CLS_BitacoraWelvoNiaBAL
                                    oBitacoraBl.Save(FillBitacoraObject(oOperacion, "Genera CtaContable a Cliente", 0))
                                Catch ex As Exception
                                    'No generar error ni imprimir mensaje
                                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                End Try
                            End If
                        Else
                            ' When no client was found, the row fails at this point. The operation
                            ' saved above stays saved.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                Dim oListError As New List(Of String)
                                oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                oListError.Add(String.Empty)
                                oListError.Add(oFolioData.Serie.Serie)
                                oListError.Add(oDtRowInvoice("NoFacturaFolio").ToString)
                                oListError.Add("009")
                                oListError.Add(String.Format("{0} ({1})", "Error en el cliente, capturado en encabezado", "No se encontró al cliente en el catálogo de clientes o no se pudo dar de alta."))
                                oListError.Add("")
                                ExecuteFeedBackProcess(, , oListError)
                            End If
                            Throw New Exception(String.Format("No encontré al cliente {0} en el catálogo de clientes", oOperacion.Receptor.Rfc))
                        End If

                        'verificar si ya tiene registrada la cuenta   de sus productos y crearla
                        Dim odtProductos As New DataTable
                        odtProductos = Nothing

                        ' Product accounts are only considered for CFDI33 or CFDI40 and only when
                        ' the operation has detail lines.
                        If oOperacion.Detalle.Count > 0 Then
                            'Generando Cuenta contable de producto en automático
                            If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                                ' Fetches the products that have no accounting account, once per
                                ' invoice. Each detail line is then matched against this table.
                                odtProductos = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                For i As Integer = 0 To oOperacion.Detalle.Count - 1

                                    ' Single quotes in the product key are doubled so the filter
                                    ' stays valid. For example, key AB'1 becomes the filter
                                    ' Clave='AB''1'.
                                    Dim filasin() As DataRow = odtProductos.Select("Clave='" & oOperacion.Detalle(i).Identificacion.ToString().Replace("'", "''") & "'")

                                    ' Select returns an array that may be empty. Only the first
                                    ' matching row's Num_Doc is used to create the account.
                                    If IsNothing(filasin) = False Then
                                        If filasin.Length > 0 Then

                                            Dim iNum_Doc As Integer = filasin(0)("Num_Doc")
                                            Dim sTipoproduct As String = "P"

                                            Try

                                                ' Unlike the client case above, a failure here is
                                                ' swallowed without an event-log entry, and the next
                                                ' detail line is tried.
                                                CuentaContableClieProdAutomatico(sTipoproduct, iNum_Doc)
                                                Dim oBitacoraBl As New Interfaces.CLS_BitacoraWelvoNiaBAL
                                                oBitacoraBl.Save(FillBitacoraObject(oOperacion, "Genera CtaContable a Producto", i))

                                            Catch ex As Exception
                                                'No generar error ni imprimir mensaje
                                            End Try

                                        End If
                                    End If

                                Next
                            End If
                        End If

                        ' va a entrar en este proceso cuando el documento es editable
                        If oFolioData.esEditable = True Then
                            '* Marcando factura como procesado sin errores
                            oFolioData.IsError = False
                            ' An editable document is marked as processed without errors and
                            ' reported right away. Continue For below skips the feedback update at
                            ' the end of the loop.
                            oFolioData.FacturakProcesado = True
                            m_InterfaseDAO.UpdateFeedBackInfo(oFolioData)

                            '* Imprimiendo pre-factura
                            SetNewMensaje(oDtRowMsgHeader, 1, True, String.Format("Imprimiendo una prefactura...(4)"))
                            ' Only a prefactura is printed for an editable document. No seal,
                            ' accounting or mail steps run for it.
                            oComprobanteBAL.PrintPrefactura(oOperacion)
                            SetNewMensaje(oDtRowMsgHeader, 888, False, String.Format("Procesado ...OK."))
                            Continue For
                        End If

                        ' Only for Ingreso with MetodoPago "PUE" is GenPago set before stamping.
                        ' Every other case leaves it as SetValuesToOperation set it.
                        If oOperacion.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                            If oOperacion.MetodoPago = "PUE" Then oOperacion.GenPago = True
                        End If

                        SetNewMensaje(oDtRowMsgHeader, 2, False, String.Format("Generando sello digital CFD (4)"))

                        Dim oComprobanteBalCFDI As New CLS_ComprobanteBAL
                        ' verificar si ya esta cancelado en Facturak
                        If oFolioData.Estatus <> "C" Then
                            Dim oAddenda As AddendasBusiness.CLS_AddendaInfo = GetAddendaToOperacion(oOperacion)
                            Try
                                ' If the error text contains the lower/upper limit message,
                                ' m_ErrorLimites is set and the stamp is tried once more. A second
                                ' failure is not caught here and goes straight to the row's Catch.
                                oComprobante = oComprobanteBAL.CreateCfdWithLorvavexLibrary2(oOperacion, oAddenda)
                            Catch ex As Exception
                                If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                    oComprobanteBAL.m_ErrorLimites = True
                                    oComprobante = oComprobanteBAL.CreateCfdWithLorvavexLibrary2(oOperacion, oAddenda)
                                Else
                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        ' Removes line breaks and a fixed set of "Class.Method:"
                                        ' prefixes so the feedback carries only the message. For
                                        ' example, "CLS_SerieDAO.GetSerieBySerie: no existe"
                                        ' becomes " no existe". Replace is case-sensitive, so only
                                        ' these exact spellings are removed.
                                        Dim sMessage As String = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                                        Dim oListError As New List(Of String)
                                        oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                        oListError.Add(String.Empty)
                                        oListError.Add(oFolioData.Serie.Serie)
                                        oListError.Add(oDtRowInvoice("NoFacturaFolio").ToString)
                                        oListError.Add("002")
                                        oListError.Add(String.Format("{0} ({1})", "Error de timbrado", sMessage))
                                        oListError.Add("")
                                        ExecuteFeedBackProcess(, , oListError)
                                    End If
                                    ' Throws again with the message only. In the DraroTro process
                                    ' the row Catch then sends another "002" feedback built from
                                    ' the same text.
                                    Throw New Exception(ex.Message)
                                End If
                            End Try

                            'Modificación de Contabilización Automática
                            If gGeneralConfig.CxCContabilizaAutomatica Then

                                Dim sReturnMSG As String = ""

                                Dim oContaBL As New CLS_ContabilizaBAL
                                Dim iBookId As Integer = oSerieInfo.BookId
                                ' The number of the stamped operation, used with the series to
                                ' fetch the book document for accounting.
                                Dim iNumDoc As String = oOperacion.FolioNumber


                                ' Ingreso documents go to ContabilizaFactura and Egreso documents
                                ' to ContabilizaNotaDeCredito. Any other type is left unaccounted.
                                ' The type is resolved from the series' OperationType.
                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then

                                    Dim oFact As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oContaBL.ObtenInfoFACTURA(oSerieInfo.Serie, iNumDoc)
                                    sReturnMSG = oContaBL.ContabilizaFactura(iNumDoc, oFact)
                                End If

                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then

                                    Dim oNotaCred As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oContaBL.ObtenInfoFACTURA(oSerieInfo.Serie, iNumDoc)
                                    sReturnMSG = oContaBL.ContabilizaNotaDeCredito(iNumDoc, oNotaCred)
                                End If

                            End If

                        Else
                            'Timbrar Cancelación
                            Dim oComprobCancel As New CLS_ComprobanteInfo

                            Dim oDocRelacionadoList As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                            Dim odocRelacionadoBal As New Complementos.CLS_RecepcionPagosBAL
                            ' Looks for the comprobante of the operation just saved (iBookIdLast)
                            ' in the row's series. When found, it is cancelled here and the flow
                            ' goes on to print and mail it below.
                            oComprobante = oComprobanteBalCFDI.GetComprobante(oSerieInfo.Serie, iBookIdLast)
                            If Not IsNothing(oComprobante) Then

                                ' The returned book id identifies the cancellation record.
                                ' ContabilizaFactCancelada uses it to post the reversal.
                                Dim iRefBookId As Integer = oComprobanteBalCFDI.CancelaComprobante(oComprobante, Nothing, Nothing, False)
                                oOperacion.FolioNumber = oComprobante.FolioNumber


                                ContabilizaFactCancelada(iRefBookId, oOperacion)

                                ' Every payment that references the cancelled invoice's UUID is
                                ' cancelled and accounted too, one at a time.
                                oDocRelacionadoList = odocRelacionadoBal.GetDocuByUUID(oComprobante.UUID)
                                If oDocRelacionadoList.Count > 0 Then
                                    For i As Integer = 0 To oDocRelacionadoList.Count - 1
                                        'Se crea una instancia por cada referencia de pago y 
                                        'obtiene el Num_Doc y BookId del pago cancelado.
                                        Dim oPagoDetalleBal As New Complementos.CLS_RecepcionPagosBAL
                                        ' Maps the payment's operation Id to the ComprobanteId and
                                        ' ComprobanteBookId of its stamped complement. The UUID to
                                        ' cancel is loaded from those two values.
                                        Dim row As DataRow = oPagoDetalleBal.GetNum_DocBookIdByOperationID(oDocRelacionadoList(i).OperacionId)
                                        'Una vez obtenido el Id y BookId del comprobante se obtiene su 
                                        'UUID para poder cancelarlo en Facturak.
                                        oComprobCancel = oComprobanteBalCFDI.GetComprobanteByBookIdNum_Doc(row("ComprobanteId"), row("ComprobanteBookId"))
                                        Dim iRefBookIdPago As Integer = oComprobanteBalCFDI.CancelaComprobante(oComprobCancel, True, Nothing, False)
                                        ContabilizaPagoCancelado(oComprobCancel, oDocRelacionadoList(i).OperacionId)
                                    Next
                                End If
                            Else
                                ' No comprobante exists for the operation saved this pass. The
                                ' operation is deleted unless it is already generated, and the
                                ' earlier cancelled comprobante is searched for by NumeroControl.
                                If Not oOperacion.IsGenerated Then oComprobanteBAL.Delete(oOperacion.BookId, oOperacion.Id)

                                Dim odtComprobantesCanceFact As DataTable = oComprobanteBalCFDI.GetComprobantesCanceladosTable
                                ' The control number is quote-escaped for the filter. Only the
                                ' first matching cancelled row's UUID is used.
                                Dim oFilaCancelada() As DataRow = odtComprobantesCanceFact.Select(String.Format("noControl = '{0}'", oOperacion.NumeroControl.ToString.Replace("'", "''")))
                                ' When no row matches, oComprobante keeps the Nothing returned
                                ' above, and the Else branch below runs.
                                If oFilaCancelada.Length > 0 Then oComprobante = oComprobanteBalCFDI.GetComprobante(oFilaCancelada(0)("UUID").ToString)
                                If Not IsNothing(oComprobante) Then
                                    oOperacion.FolioNumber = oComprobante.FolioNumber
                                    Dim iRefBookId As Integer = oComprobanteBalCFDI.CancelaComprobante(oComprobante, Nothing, Nothing, False)
                                    ContabilizaFactCancelada(iRefBookId, oOperacion)

                                    ' This branch reports code 001 with the found comprobante's
                                    ' data. The flow then goes on to the folio update, print and
                                    ' mail steps below like a stamped invoice.
                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        Dim oListError As New List(Of String)
                                        oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                        oListError.Add(oComprobante.UUID)
                                        oListError.Add(oComprobante.FolioSeries)
                                        oListError.Add(oComprobante.FolioNumber)
                                        oListError.Add("001")
                                        oListError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                        oListError.Add(oComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                        ExecuteFeedBackProcess(, , oListError)
                                    End If
                                Else
                                    '* Marcando factura como procesado sin errores
                                    oFolioData.IsError = False
                                    oFolioData.FacturakProcesado = True
                                    m_InterfaseDAO.UpdateFeedBackInfo(oFolioData)
                                    SetNewMensaje(oDtRowMsgHeader, 888, False, String.Format("Procesado ...OK."))

                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        Dim oListError As New List(Of String)
                                        oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                                        oListError.Add(oComprobante.UUID)
                                        oListError.Add(oComprobante.FolioSeries)
                                        oListError.Add(oComprobante.FolioNumber)
                                        oListError.Add("001")
                                        oListError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                        oListError.Add(oComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                        ExecuteFeedBackProcess(, , oListError)
                                    End If

                                    ' Skips the seal-result copy, the printing and the end-of-loop
                                    ' feedback update for this row.
                                    Continue For
                                End If
                            End If


                        End If
                        ' From here on the folio data carries the stamped comprobante's series,
                        ' number, XML, date and UUID. The feedback step writes these back to the
                        ' interface database.
                        oFolioData.IsGenerated = True

                        'ACTUALIZAR EL ESTADO DE LA VARIABLE QUE CONTROLA SI YA SE TIMBRO
                        oFolioData.FacturakFolio = oComprobante.FolioNumber
                        oFolioData.FacturakSerie = oComprobante.FolioSeries
                        ' Series and number are joined with no separator. For example, series "A"
                        ' and folio "125" give "A125".
                        oFolioData.FacturakSerieFolio = String.Format("{0}{1}", oComprobante.FolioSeries, oComprobante.FolioNumber)
                        oFolioData.FacturakXml = oComprobante.CFDXML
                        oFolioData.FacturakFhaHoraCFD = oComprobante.InvoiceDate
                        oFolioData.FacturakUUID = oComprobante.UUID
                        SetNewMensaje(oDtRowMsgHeader, 2, True, String.Format("Sello generado correctamente(4)"))

                        Dim sProceso As String = ""
                        ' sProceso stays empty outside the DraroTro process and is passed to
                        ' SendByMail3.
                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then sProceso = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString

                        ' Printing and mailing follow the comprobante type resolved from its
                        ' OperationType and not the operation's own type.
                        SetNewMensaje(oDtRowMsgHeader, 3, False, String.Format("Imprimiendo comprobante (5)"))

                        Select Case New CLS_TipoComprobanteBAL().GetTipoComprobante(oComprobante.OperationType).TipoCfd
                            Case TypeCFD.Ingreso
                                ' A document asking for more than one copy keeps its own count. A
                                ' count of 0 or 1 falls back to the configured copies, for example
                                ' NumberOfCopiesFactura for an Ingreso.
                                If oOperacion.Impresiones > 1 Then
                                    oComprobante.Impresiones = oOperacion.Impresiones
                                Else
                                    oComprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                End If
                                oComprobanteBalCFDI.SendByMail3(oComprobante, oOperacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, sProceso, oDtRowInvoice("FacturakFileNameTXT").ToString)
                            Case TypeCFD.Egreso
                                If oOperacion.Impresiones > 1 Then
                                    oComprobante.Impresiones = oOperacion.Impresiones
                                Else
                                    oComprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                End If
                                oComprobanteBalCFDI.SendByMail3(oComprobante, oOperacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", sProceso, oDtRowInvoice("FacturakFileNameTXT").ToString)
                            Case Else
                                ' Types other than Ingreso and Egreso are always sent to mail and
                                ' printer with the invoice printer, whatever the automatic-send
                                ' flags say.
                                oComprobanteBalCFDI.SendByMail3(oComprobante, oOperacion, True, True, gSystemConfig.PrinterNameFacturas, "", sProceso, oDtRowInvoice("FacturakFileNameTXT").ToString)
                        End Select
                        SetNewMensaje(oDtRowMsgHeader, 3, True, String.Format("Impresión/Envio de forma correcta(5)"))

                        ' The DraroTro process gets the list form of feedback; others get the folio
                        ' and the comprobante.
                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                            Dim oListError As New List(Of String)
                            oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                            oListError.Add(oComprobante.UUID)
                            oListError.Add(oComprobante.FolioSeries)
                            oListError.Add(oComprobante.FolioNumber)
                            oListError.Add("001")
                            oListError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                            oListError.Add(oComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                            ExecuteFeedBackProcess(, , oListError)
                        Else
                            ExecuteFeedBackProcess(oFolioData, oComprobante, Nothing)
                        End If
                        '* Marcando factura como procesado sin errores
                        oFolioData.IsError = False
                        oFolioData.FacturakProcesado = True
                        ' Clears any message left from an earlier failed attempt on this folio
                        ' before the final feedback update.
                        oFolioData.FacturakErrorMessage = ""

                        Dim sPrinter As String = ""
                        ' Adds the print rule name and printer to the OK message when a rule was
                        ' applied. For example, rule "Caja" on printer "P1" gives " (Caja/P1)".
                        If oComprobante.PrintRule IsNot Nothing Then sPrinter = String.Format(" ({0}/{1})", oComprobante.PrintRule.Nombre.Trim, oComprobante.PrintRule.PrinterName.Trim)
                        ' A control number containing "***" adds a trailing "*". For example, the
                        ' message becomes "Procesado ...OK (Caja/P1).*".
                        SetNewMensaje(oDtRowMsgHeader, 888, False, String.Format("Procesado ...OK{0}.{1}", sPrinter, IIf(InStr(oComprobante.NumeroControl, "***") <> 0, "*", "")))
                    Catch ex As Exception
                        ' In the DraroTro process every row failure sends a "002" feedback using
                        ' whatever series, folio, UUID and stamp date the comprobante holds at
                        ' that moment. These are empty if stamping never happened.
                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                            Dim sMessage As String = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")

                            Dim Folio As String = ""
                            Dim Serie As String = ""
                            Dim Uuid As String = ""
                            Dim FechaTimbrado As String = ""
                            If Not oComprobante Is Nothing Then
                                If Not String.IsNullOrEmpty(oComprobante.UUID) Then Uuid = oComprobante.UUID
                                If Not String.IsNullOrEmpty(oComprobante.FechaTimbrado) Then FechaTimbrado = oComprobante.FechaTimbrado.ToString("yyyy/MM/dd")
                                If Not String.IsNullOrEmpty(oComprobante.FolioSeries) Then Serie = oComprobante.FolioSeries
                                If Not String.IsNullOrEmpty(oComprobante.FolioNumber) Then Folio = oComprobante.FolioNumber
                            End If
                            Dim oListError As New List(Of String)
                            oListError.Add(oDtRowInvoice("FacturakFileNameTXT").ToString)
                            oListError.Add(Uuid)
                            oListError.Add(Serie)
                            oListError.Add(Folio)
                            oListError.Add("002")
                            oListError.Add(String.Format("{0} ({1})", "Error de timbrado", sMessage))
                            oListError.Add(FechaTimbrado)
                            ExecuteFeedBackProcess(, , oListError)
                        End If
                        ' Identifies the failing row in the log and the error mail. For example:
                        ' "FacturaEncabezado_ID:15  Serie:A  NoControl:X1".
                        Dim sAdditionalInfo As String = String.Format("FacturaEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", oFolioData.Id, oFolioData.FolioSerie, oFolioData.NumeroControl)
                        ' The exception is wrapped in a CoreException with the row details only
                        ' while the folio is not flagged yet. The flag is then set, so later
                        ' messages use the wrapped exception's text.
                        If Not oFolioData.IsError Then
                            ex = New CoreException(ex.Message, sAdditionalInfo)
                        End If
                        oFolioData.IsError = True
                        SetNewMensaje(oDtRowMsgHeader, 999, True, ex.Message)
                        ' A failed row is still marked as processed, with the error flag and
                        ' message set, so the feedback update records it as finished with an
                        ' error.
                        oFolioData.FacturakProcesado = True
                        oFolioData.IsError = True
                        oFolioData.FacturakErrorMessage = ex.Message

                        ' Moves the row's processed files to the error location and mails the
                        ' error with the row details.
                        CoreException.CoreException_MoverArchivosProcesados_AError(oFolioData)
                        CoreException.CoreException_EnviarCorreoError(sAdditionalInfo, String.Format("{0}", ex.Message))
                    End Try
                    Try
                        ' Writes the row's final state back to the interface for both success and
                        ' error. If this fails, SimpleUpdate marks the row by Id, and an exception
                        ' from that fallback reaches the outer Catch and ends the loop.
                        m_InterfaseDAO.UpdateFeedBackInfo(oFolioData)
                    Catch ex As Exception
                        '* Marcando factura como procesado con errores
                        m_InterfaseDAO.SimpleUpdate(oFolioData.Id)
                        SetNewMensaje(oDtRowMsgHeader, 999, True, ex.Message)
                    End Try
                Next


                '##########################################################################################################
                'Timbrado de PAGOS
                '##########################################################################################################
                Dim oConfigBal As New CLS_ConfiguracionBAL
                ' The interface configuration is reloaded on each pass. In this section it is only
                ' read for the SavePrepago flag in the payment Catch.
                Dim oConfigInfo As New CLS_ConfiguracionInfo
                oConfigInfo = oConfigBal.LoadConfiguracionInterfase
                ' These three flags are declared once per pass and not reset per payment row. The
                ' payment Catch checks them before calling SavePrePago.
                Dim isGenerated As Boolean = False
                Dim iDatosGenerado As Boolean = False
                Dim mGenerado As String = String.Empty
                ' Holds the receptor email of the current payment. It is used as the first
                ' recipient when the stamped payment is mailed.
                Dim notificarError As String = Nothing
                ' The payment's TXT file name. The payment Catch copies it into the folio data
                ' before moving files to the error location.
                Dim pagoFileNameTXT As String = ""
                ' A separate DAO for the payment queries. Its Facturak connection string is moved
                ' to each payment's company below.
                Dim m_InterfaseDATA_DAO_Pagos As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                'Obtener los pagos pendientes de timbrar
                Dim odtPagos As DataTable = m_InterfaseDATA_DAO_Pagos.GetInvoicesToProcessPago()

                ' The payment section runs only when the pending-payment query returns at least
                ' one row.
                If Not odtPagos Is Nothing AndAlso odtPagos.Rows.Count > 0 Then
                    ' Until a payment row creates its own message row, its messages update the
                    ' last invoice's row.
                    Dim oDtRowMsgPagos As DataRow = oDtRowMsgHeader
                    For Each oDtPagoRow As DataRow In odtPagos.Rows
                        Dim ldocumentosCol As New List(Of EntityObjects.Complementos.CLS_Pago)
                        Dim odocRecepcionBal As New Complementos.CLS_RecepcionPagosBAL
                        Dim oOperacionPagoInfo As New CLS_OperacionInfo
                        Dim oOperacionBAL As New CLS_OperacionBAL
                        Dim iPagoBookId As Integer = 0

                        Try

                            ' Picks the company from the payment row. A payment with no matching
                            ' company fails immediately with a generic message and without
                            ' feedback.
                            gSystemConfig = GetCompanyFacturakDatabasePago(oDtPagoRow, oListaConfigInterfase)

                            If gSystemConfig IsNot Nothing Then
                                PROCNASA.GLOBAL.CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                sCadenaConexion = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                m_InterfaseDATA_DAO_Pagos.FacturakConnectionString = sCadenaConexion
                            Else
                                Throw New Exception("No fue posible cargar la configuracion general de Facturak.")
                            End If

                            ' Unlike the invoice path, the payment BALs receive the company
                            ' connection string explicitly instead of depending only on the global
                            ' setting.
                            odocRecepcionBal = New Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = sCadenaConexion}
                            Dim odocGeneralConfigBal As New CLS_GeneralConfigBAL With {.ConnectionString = sCadenaConexion}
                            gGeneralConfig = odocGeneralConfigBal.LoadGeneralConfiguracion()
                            ' Payments are only processed for CFDI33 or CFDI40 companies. Any
                            ' other version fails the row, with a message that names only 3.3.
                            If gGeneralConfig.CFDVersion <> LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                Throw New Exception($"El proyecto de Facturak para la empresa {oDtPagoRow("EmisorRFC")} no tiene CFDI versión 3.3")
                            ElseIf (gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                                ' A null or non-"C" Estatus stamps a new payment. "C" takes the
                                ' cancellation branch further down.
                                If IsDBNull(oDtPagoRow("Estatus")) OrElse Not oDtPagoRow("Estatus") = "C" Then
                                    ' Each payment starts with the company's default payment
                                    ' series. The payment's own series and book come from this
                                    ' value.
                                    Dim sSeriePago As String = gGeneralConfig.SeriePAGDefault 'Por default se asigna pero se requiere la serie

                                    oFolioData = New CLS_InterfaseGenericOperationInfo
                                    Dim oOperacionPago As New EntityObjects.Complementos.CLS_Pago
                                    Dim oClienteInfo As New CLS_ClienteInfo
                                    Dim oProductoInfo As New CLS_ProductoInfo
                                    Dim oSucursal As New CLS_SurcursalInfo
                                    Dim oSucursalDAO As New CLS_SucursalDAO
                                    Dim oOperacionDAO As New CLS_OperacionDAO
                                    Dim oComprobante33 As New CLS_ComprobanteInfo
                                    Dim oSeriesInfoPago As New CLS_SerieInfo
                                    Dim oSerieBalPago As New CLS_SerieBAL
                                    Dim iIdClienteBAL As Integer = 0

                                    ' Fails the row only when the file has no CuentaPago and no
                                    ' default account is returned for "C001". Because And does not
                                    ' short-circuit, the default account is queried even when
                                    ' CuentaPago is present.
                                    If IsDBNull(oDtPagoRow("CuentaPago")) And String.IsNullOrEmpty(New DataLayer.Complementos.CLS_RecepcionPagosDAO().VerificaCtaContable("C001")) Then
                                        Throw New Exception($"No se declaró CuentaPago en el archivo y CtaContable default no encontrada en la configuración general")
                                    End If

                                    ' IIf evaluates both branches before choosing, so each
                                    ' fallback expression on these lines runs even when the column
                                    ' has a value. On the next line, for example,
                                    ' VerificaCtaContable queries the database every time.
                                    oOperacionPago.Id = IIf(Not IsDBNull(oDtPagoRow("NUM_DOC")), oDtPagoRow("NUM_DOC"), "")
                                    oOperacionPago.CuentaPago = IIf(Not IsDBNull(oDtPagoRow("CuentaPago")), oDtPagoRow("CuentaPago"), New DataLayer.Complementos.CLS_RecepcionPagosDAO().VerificaCtaContable("C001"))
                                    oOperacionPago.RFC = IIf(Not IsDBNull(oDtPagoRow("RFC")), oDtPagoRow("RFC"), "")
                                    ' The date is stored as text in year-month-day, a literal "T",
                                    ' then 24-hour time. A null FechaPago is meant to fall back to
                                    ' the current time.
                                    oOperacionPago.FechaPago = IIf(Not IsDBNull(oDtPagoRow("FechaPago")), Convert.ToDateTime(oDtPagoRow("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), Convert.ToDateTime(DateTime.Now).ToString("yyyy-MM-ddTHH:mm:ss"))
                                    oOperacionPago.NoDeControl = IIf(Not IsDBNull(oDtPagoRow("NoDeControl")), oDtPagoRow("NoDeControl").ToString, "")
                                    oOperacionPagoInfo.Receptor.Email = IIf(Not IsDBNull(oDtPagoRow("ReceptorEmail")), oDtPagoRow("ReceptorEmail"), "")
                                    oOperacionPagoInfo.ExportacionSAT = IIf(Not IsDBNull(oDtPagoRow("Exportacion")), oDtPagoRow("Exportacion"), "")

                                    notificarError = oOperacionPagoInfo.Receptor.Email 'Guardar el correo en caso de error para que se envie la notificación del error
                                    pagoFileNameTXT = IIf(Not IsDBNull(oDtPagoRow("FacturakFileNameTXT")), oDtPagoRow("FacturakFileNameTXT"), "")

                                    oFolioData.Id = oOperacionPago.Id
                                    oFolioData.RfcEmisor = IIf(Not IsDBNull(oDtPagoRow("EmisorRFC")), oDtPagoRow("EmisorRFC"), oOperacionPago.RFC)
                                    oFolioData.Serie.Serie = sSeriePago
                                    oFolioData.FechaFactura = oOperacionPago.FechaPago
                                    oFolioData.NumeroControl = IIf(Not IsDBNull(oDtPagoRow("NoDeControl")), oDtPagoRow("NoDeControl").ToString.Trim, "")
                                    oFolioData.FolioSerie = sSeriePago
                                    ' A payment is editable only when EsEditable is present and
                                    ' not False. A null value is meant to fall back to not
                                    ' editable.
                                    oFolioData.esEditable = IIf((IsDBNull(oDtPagoRow("EsEditable")) Or oDtPagoRow("EsEditable") = False), False, True)
                                    oFolioData.Exportacion = oOperacionPagoInfo.ExportacionSAT

                                    ' The payment gets its own message row from here on, replacing
                                    ' the one inherited from the invoice section.
                                    oDtRowMsgPagos = SetNewMensaje(oFolioData, 0, False, String.Format("Procesando archivo (0)."))
                                    Dim sFechaHora As String = ""
                                    If gGeneralConfig IsNot Nothing Then
                                        ' Stamping payments needs a positive SINF project id in
                                        ' the company's general configuration. Otherwise code 014
                                        ' is sent and the row fails.
                                        If gGeneralConfig.IdSINFProject <= 0 Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                oListError.Add(String.Empty)
                                                oListError.Add(oFolioData.Serie.Serie)
                                                oListError.Add("")
                                                oListError.Add("014")
                                                oListError.Add(String.Format("{0} ({1})", "Error en SINF", "No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos."))
                                                oListError.Add("")
                                                ExecuteFeedBackProcess(, , oListError)
                                            End If
                                            Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos.")
                                        End If
                                    Else
                                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                                    End If

                                    ' Checks that the invoice behind this payment was processed in
                                    ' the company database. If not, the row fails with code 015.
                                    If Not m_InterfaseDATA_DAO_Pagos.GetInvoiceProcessedFAC2PAG(oOperacionPago.Id, sCadenaConexion) Then
                                        SetNewMensaje(oDtRowMsgPagos, 999, True, "El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim oListError As New List(Of String)
                                            oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                            oListError.Add(String.Empty)
                                            oListError.Add(oFolioData.Serie.Serie)
                                            oListError.Add("")
                                            oListError.Add("015")
                                            oListError.Add(String.Format("{0} ({1})", "Error en el Folio y/o Serie", "El Folio y/o Serie de la factura relacionada a este pago podría no existir."))
                                            oListError.Add("")
                                            ExecuteFeedBackProcess(, , oListError)
                                        End If
                                        Throw New Exception("El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                    End If

                                    SetNewMensaje(oDtRowMsgPagos, 888, True, String.Format("Obteniendo información de archivo (1)."))
                                    ' Loads the payment header through the invoice DAO and then
                                    ' its related documents by payment Id. The loops below require
                                    ' these documents.
                                    oOperacionPago = m_InterfaseDAO.GetGenericSQLOperationPago(oOperacionPago)
                                    oOperacionPago.Documentos = m_InterfaseDAO.GetGenericSQLOperationPagoDetail(oOperacionPago.Id)


                                    ' The observation and extra numeric fields are copied so
                                    ' SetValuesToOperation passes them to the saved operation.
                                    oFolioData.Observaciones1 = oOperacionPago.Observaciones
                                    oFolioData.Observaciones2 = oOperacionPago.Observaciones2
                                    oFolioData.Observaciones3 = oOperacionPago.Observaciones3
                                    oFolioData.Observaciones4 = oOperacionPago.Observaciones4
                                    oFolioData.Observaciones5 = oOperacionPago.Observaciones5
                                    oFolioData.Observaciones6 = oOperacionPago.Observaciones6
                                    oFolioData.Observaciones7 = oOperacionPago.Observaciones7
                                    oFolioData.Observaciones8 = oOperacionPago.Observaciones8
                                    oFolioData.Observaciones9 = oOperacionPago.Observaciones9
                                    oFolioData.Observaciones10 = oOperacionPago.Observaciones10
                                    oFolioData.ExtraNumerico1 = oOperacionPago.Extranumerico
                                    oFolioData.ExtraNumerico2 = oOperacionPago.Extranumerico2
                                    oFolioData.ExtraNumerico3 = oOperacionPago.Extranumerico3
                                    oFolioData.ExtraNumerico4 = oOperacionPago.Extranumerico4
                                    oFolioData.ExtraNumerico5 = oOperacionPago.Extranumerico5
                                    oFolioData.ExtraNumerico6 = oOperacionPago.Extranumerico6
                                    oFolioData.ExtraNumerico7 = oOperacionPago.Extranumerico7
                                    oFolioData.ExtraNumerico8 = oOperacionPago.Extranumerico8
                                    oFolioData.ExtraNumerico9 = oOperacionPago.Extranumerico9
                                    oFolioData.ExtraNumerico10 = oOperacionPago.Extranumerico10
                                    oFolioData.TipoRelacionCFDIRelacionado = oOperacionPago.TipoRelacionCFDIRelacionado
                                    oFolioData.UUIDCFDIRelacionado = oOperacionPago.UUIDCFDIRelacionado
                                    oFolioData.IDCliente = oOperacionPago.IDCliente

                                    oOperacionPagoInfo.NumeroControl = oDtPagoRow("NoDeControl").ToString.Trim
                                    oOperacionPagoInfo.Receptor.Rfc = oOperacionPago.RFC
                                    ' IsGenerated is the inverse of esEditable. An editable
                                    ' payment is saved as not generated and only gets a
                                    ' prefactura.
                                    If oFolioData.esEditable Then
                                        oOperacionPagoInfo.IsGenerated = False
                                    Else
                                        oOperacionPagoInfo.IsGenerated = True
                                    End If

                                    ' The client lookup follows the invoice rule: RFC alone when
                                    ' no key is given, RFC plus key otherwise. iIdClienteBAL keeps
                                    ' the Id for the two saves and the accounting entry.
                                    If oFolioData.IDCliente = 0 Then
                                        oClienteInfo = oClienteBAL.GetClienteByRfc(oOperacionPagoInfo.Receptor.Rfc)
                                        If oClienteInfo IsNot Nothing Then
                                            oOperacionPagoInfo.IDCliente = oClienteInfo.Id
                                            oFolioData.IDCliente = oClienteInfo.Id
                                            iIdClienteBAL = oClienteInfo.Id
                                        End If
                                    Else
                                        oClienteInfo = oClienteBAL.GetClienteByRfcClave(oOperacionPagoInfo.Receptor.Rfc, oFolioData.IDCliente)
                                        If oClienteInfo IsNot Nothing Then
                                            oOperacionPagoInfo.IDCliente = oClienteInfo.Id
                                            oFolioData.IDCliente = oClienteInfo.Id
                                            iIdClienteBAL = oClienteInfo.Id
                                        End If
                                    End If

                                    ' A payment without a catalog client fails with code 009
                                    ' before anything is saved.
                                    If oClienteInfo Is Nothing Then
                                        SetNewMensaje(oDtRowMsgPagos, 999, True, "No se encontró el cliente en el catálogo de clientes.")

                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim oListError As New List(Of String)
                                            oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                            oListError.Add(String.Empty)
                                            oListError.Add(oFolioData.Serie.Serie)
                                            oListError.Add("")
                                            oListError.Add("009")
                                            oListError.Add(String.Format("{0} ({1})", "Error en el cliente, capturado en encabezado", "No se encontró al cliente en el catálogo de clientes o no se pudo dar de alta."))
                                            oListError.Add("")
                                            ExecuteFeedBackProcess(, , oListError)
                                        End If
                                        Throw New Exception("No se encontró el cliente en el catálogo de clientes.")
                                    End If

                                    'Generando Cuenta contable cliente en automático
                                    If String.IsNullOrEmpty(oClienteInfo.CveCtaContable) Then
                                        ' Unlike the invoice path, the payment path creates the
                                        ' client account only when the client has none, whatever
                                        ' the CFD version.
                                        Call CreateCuentaContable("C", oClienteInfo.Id)
                                    End If

                                    'verificar si ya tiene registrada la cuenta   de sus productos y crearla
                                    If oOperacionPago.Documentos.Count > 0 Then
                                        'Generando Cuenta contable de producto en automático
                                        Dim filasin() As DataRow = Nothing
                                        Dim odtProductos As New DataTable
                                        odtProductos = Nothing
                                        ' Loaded once per payment. Each related document's product
                                        ' keys are matched against this table.
                                        odtProductos = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()

                                        For i As Integer = 0 To oOperacionPago.Documentos.Count - 1

                                            ' Fetches the product keys of the related documents in
                                            ' this serie. The account is created from the detail
                                            ' row's NUM_DOC and not from the matched product row.
                                            Dim odt As DataTable = m_InterfaseDATA_DAO_Pagos.GetCveProdPagoDET(oOperacionPago.Id, oOperacionPago.Documentos(i).Serie, sCadenaConexion)

                                            If odt IsNot Nothing AndAlso odt.Rows.Count > 0 Then
                                                For Each row As DataRow In odt.Rows
                                                    ' Doubles single quotes in the product key, the same
                                                    ' escaping as in the invoice path.
                                                    filasin = odtProductos.Select("Clave='" & CStr(row("ClaveProducto")).Replace("'", "''") & "'")

                                                    If IsNothing(filasin) = False Then
                                                        If filasin.Length > 0 Then

                                                            Dim iNum_Doc As Integer = row("NUM_DOC")
                                                            Dim sTipoPago As String = "P"
                                                            Call CreateCuentaContable(sTipoPago, iNum_Doc)
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        Next
                                    End If


                                    SetNewMensaje(oDtRowMsgPagos, 888, True, String.Format("Obteniendo informacion de folios (1.2)"))

                                    'SERIES Y FOLIOS PARA EL DESTINO
                                    Dim iBookId As Integer = 0

                                    If gGeneralConfig.IdSINFProject > 0 Then
                                        ' The SINF connection string is refreshed for every
                                        ' payment so later accounting uses the company's project.
                                        gSinfConnectionString = GetSinfConnectionString()
                                    Else
                                        ' The CxC satellite alert check runs only when no SINF
                                        ' project is set. A non-empty alert fails the row with
                                        ' code 016.
                                        Dim sAlerta As String = GetSatelliteAlert("CxC")
                                        If Not String.IsNullOrEmpty(sAlerta) Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                oListError.Add(String.Empty)
                                                oListError.Add(oFolioData.Serie.Serie)
                                                oListError.Add("")
                                                oListError.Add("016")
                                                oListError.Add(String.Format("{0} ({1})", "Error conexión con el proyecto CxC", "No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago."))
                                                oListError.Add("")
                                                ExecuteFeedBackProcess(, , oListError)
                                            End If
                                            Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                                        End If
                                    End If

                                    ' The payment series comes from the default serie set on the
                                    ' folio data. GetSeriesBySerie replaces it with the full
                                    ' series record, including its BookId.
                                    oSerieInfo = oFolioData.Serie
                                    oSerieInfo = oSerieBalPago.GetSeriesBySerie(oSerieInfo.Serie)

                                    Dim iFolio As Integer = 0
                                    Dim dMontoPagos As Double = 0
                                    ' iFolio counts up with the For Each, so Documentos(iFolio) is
                                    ' always the related document currently in the loop. That is
                                    ' how the values found here are written back into the list.
                                    For Each oDocumentoRelacionado As EntityObjects.Complementos.CLS_DoctoRelacionado In oOperacionPago.Documentos

                                        ' Each related document's series must exist in the
                                        ' company. An unknown series stops the whole payment with
                                        ' code 017.
                                        oSeriesInfoPago = oSerieBalPago.GetSeriesBySerie(oDocumentoRelacionado.Serie)
                                        If oSeriesInfoPago Is Nothing Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                oListError.Add(String.Empty)
                                                oListError.Add(oFolioData.Serie.Serie)
                                                oListError.Add("")
                                                oListError.Add("017")
                                                oListError.Add(String.Format("{0} ({1})", "Error en serie documentos relacionados", "La serie del documento relacionado no existe."))
                                                oListError.Add("")
                                                ExecuteFeedBackProcess(, , oListError)
                                            End If
                                            Throw New Exception($"La serie {oDocumentoRelacionado.Serie} no existe")
                                        End If

                                        Dim oOperaciones As List(Of String)
                                        If Not String.IsNullOrWhiteSpace(oDocumentoRelacionado.IdDocumento) Then
                                            ' In the list returned, index 5 is ResidenciaFiscal
                                            ' and index 6 is NumRegIdTrib. Index 8 is the order
                                            ' value added to NumeroOrden. Indexes 2, 4 and 7 feed
                                            ' the balance query below.
                                            oOperaciones = GetOperations(oDocumentoRelacionado.IdDocumento, oSeriesInfoPago.BookId, oSeriesInfoPago.Serie, sCadenaConexion)
                                            oOperacionPago.Documentos(iFolio).ResidenciaFiscal = oOperaciones(5)
                                            oOperacionPago.Documentos(iFolio).NumRegIdTrib = oOperaciones(6)
                                            ' Order values are joined with "|". For example, "OC1"
                                            ' and then "OC2" give "OC1|OC2".
                                            If Not String.IsNullOrEmpty(oOperaciones(8)) Then oFolioData.NumeroOrden += IIf(String.IsNullOrEmpty(oFolioData.NumeroOrden), oOperaciones(8), "|" & oOperaciones(8)) 'Si tienen numero de orden LA o el ID del archivo NV agregar para mandar a imprimirlo
                                        Else
                                            ' Without IdDocumento, the related invoice is found by
                                            ' control number and its index-2 value fills
                                            ' IdDocumento. An empty result means no UUID and fails
                                            ' with code 018.
                                            oOperaciones = GetOperationsByNoControl(oDocumentoRelacionado.NoControl, oSeriesInfoPago.BookId, oSeriesInfoPago.Serie, sCadenaConexion)
                                            oOperacionPago.Documentos(iFolio).IdDocumento = oOperaciones(2)
                                            oOperacionPago.Documentos(iFolio).ResidenciaFiscal = oOperaciones(5)
                                            oOperacionPago.Documentos(iFolio).NumRegIdTrib = oOperaciones(6)
                                            If Not String.IsNullOrEmpty(oOperaciones(8)) Then oFolioData.NumeroOrden += IIf(String.IsNullOrEmpty(oFolioData.NumeroOrden), oOperaciones(8), "|" & oOperaciones(8)) 'Si tienen numero de orden LA o el ID del archivo NV agregar para mandar a imprimirlo
                                            If oOperacionPago.Documentos(iFolio).IdDocumento = String.Empty Then
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim oListError As New List(Of String)
                                                    oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                    oListError.Add(String.Empty)
                                                    oListError.Add(oFolioData.Serie.Serie)
                                                    oListError.Add("")
                                                    oListError.Add("018")
                                                    oListError.Add(String.Format("{0} ({1})", "Error UUID Factura relacionada", "La factura relacionada no tiene UUID."))
                                                    oListError.Add("")
                                                    ExecuteFeedBackProcess(, , oListError)
                                                End If
                                                Throw New Exception($"La factura relacionada [{oDocumentoRelacionado.NoControl}] no tiene UUID")
                                            End If
                                        End If

                                        ' The open balance of the related invoice, computed from
                                        ' the identifiers in the list. A balance of zero or less
                                        ' blocks the payment.
                                        Dim ImporteSaldoInsoluto As Double = GetSaldoFacturak(oOperaciones(2), oOperaciones(4), oOperaciones(7))
                                        dMontoPagos += ImporteSaldoInsoluto

                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ' In the DraroTro process the paid, previous and
                                            ' remaining amounts and the installment number are
                                            ' checked against the invoice. Any returned message
                                            ' fails the payment with code 030.
                                            Dim ErrorCantidad As String = GetValidaCantidadesPagadas(oOperaciones(2), oOperaciones(7), oDocumentoRelacionado.ImpPagado, oDocumentoRelacionado.ImpSaldoAnt, oDocumentoRelacionado.ImpSaldoInsoluto, oDocumentoRelacionado.NumParcialidad)
                                            If Not String.IsNullOrEmpty(ErrorCantidad) Then
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                oListError.Add(String.Empty)
                                                oListError.Add(oFolioData.Serie.Serie)
                                                oListError.Add("")
                                                oListError.Add("030")
                                                oListError.Add(String.Format("{0} ({1})", "Error al validar cantidades a pagar en el detalle del pago", ErrorCantidad))
                                                oListError.Add("")
                                                ExecuteFeedBackProcess(, , oListError)
                                                Throw New Exception(ErrorCantidad)
                                            End If
                                        End If

                                        'Se verifica que el Valor aún no este pagado.
                                        If ImporteSaldoInsoluto <= 0 Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                oListError.Add(String.Empty)
                                                oListError.Add(oFolioData.Serie.Serie)
                                                oListError.Add("")
                                                oListError.Add("019")
                                                oListError.Add(String.Format("{0} ({1})", "Error Factura pagada", "Se selecciono al menos una factura pagada en su totalidad."))
                                                oListError.Add("")
                                                ExecuteFeedBackProcess(, , oListError)
                                            End If
                                            Throw New Exception(String.Format("Se selecciono al menos una factura pagada en su totalidad. Cliente: {0}, Folio: {1}, Saldo: {2:c2}", oClienteInfo.CveCtaContable, oOperaciones(3), ImporteSaldoInsoluto))
                                        End If
                                        iFolio += 1

                                    Next

                                    ' The first related document's fiscal residence and tax id
                                    ' represent the whole payment. A payment with no related
                                    ' documents throws here and fails.
                                    oFolioData.ResidenciaFiscal = oOperacionPago.Documentos(0).ResidenciaFiscal
                                    oFolioData.NumRegIdTrib = oOperacionPago.Documentos(0).NumRegIdTrib
                                    SetNewMensaje(oDtRowMsgPagos, 1, False, String.Format("Guardando información de documento (1.3)"))

                                    SetValuesToOperation(oFolioData, oOperacionPagoInfo)

                                    Dim BDEmpresa As String = PROCNASA.GLOBAL.CONFIG.DbSystem

                                    If iIdClienteBAL > 0 Then oOperacionPagoInfo.IDCliente = iIdClienteBAL
                                    ' First save: stores the payment as an operation under the
                                    ' payment series. The Id returned is later put back on the
                                    ' rebuilt operation.
                                    iBookId = oOperacionBAL.Save(oSerieInfo, oOperacionPagoInfo)
                                    oOperacionPagoInfo.Id = iBookId
                                    oOperacionPagoInfo.Serie = oSerieInfo
                                    SetNewMensaje(oDtRowMsgPagos, 1, True, String.Format("Información almacenada correctamente(1.3)"))

                                    SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Llenando Operación (2)"))
                                    Dim Facturas As New List(Of CLS_OperacionInfo)
                                    ' The operation of the related invoice is read from the
                                    ' interface database. Its branch, receptor and CFDI relation
                                    ' are used to build the payment operation.
                                    Facturas.Add(oOperacionBAL.GetOperacionByComprobantePago(oOperacionPago.Id, GenericSQLConnectionString))
                                    ldocumentosCol.Add(oOperacionPago)


                                    ' The branch's postal code becomes the place of issue. A
                                    ' missing branch fails the payment with code 020.
                                    oSucursal = oSucursalDAO.GetSucursal(Facturas.Item(0).Sucursal.Id)
                                    If oSucursal Is Nothing Then
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim oListError As New List(Of String)
                                            oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                            oListError.Add(String.Empty)
                                            oListError.Add(oFolioData.Serie.Serie)
                                            oListError.Add("")
                                            oListError.Add("020")
                                            oListError.Add(String.Format("{0} ({1})", "Error en sucursal", "No se puede encontrar la sucursal."))
                                            oListError.Add("")
                                            ExecuteFeedBackProcess(, , oListError)
                                        End If
                                        Throw New Exception($"No se puede encontrar la sucursal [{Facturas.Item(0).Sucursal.Id}]")
                                    End If

                                    Facturas.Item(0).ExpedidoEn.CodigoPostal = oSucursal.CodigoPostal.ToString.Trim
                                    ' Empty values are stored as "" so the builder below never
                                    ' receives Nothing for these three fields.
                                    Facturas.Item(0).UsoCFDI = IIf(String.IsNullOrEmpty(oClienteInfo.UsoCFDI), "", oClienteInfo.UsoCFDI)
                                    Facturas.Item(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(oFolioData.ResidenciaFiscal), "", oFolioData.ResidenciaFiscal)
                                    Facturas.Item(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(oFolioData.NumRegIdTrib), "", oFolioData.NumRegIdTrib)

                                    ' CreateOperacionPago returns a new operation that replaces
                                    ' the one saved above. The lines after it restore the saved Id
                                    ' and copy the receptor's tax regime and address.
                                    oOperacionPagoInfo = odocRecepcionBal.CreateOperacionPago(Facturas.Item(0).ExpedidoEn.CodigoPostal.ToString.Trim, Facturas.Item(0).Receptor.Rfc.ToString.Trim, Facturas.Item(0).Receptor.RazonSocial.ToString.Trim, Facturas.Item(0).ResidenciaFiscal, Facturas.Item(0).NumRegIdTrib, Facturas.Item(0).UUIDCFDIRelacionado.ToString.Trim, Facturas.Item(0).NumeroControl, Facturas.Item(0), "")
                                    oOperacionPagoInfo.Id = iBookId
                                    oOperacionPagoInfo.Receptor.RegimenFiscalReceptor = Facturas.Item(0).Receptor.RegimenFiscalReceptor


                                    If oClienteInfo.DomicilioFical IsNot Nothing Then oOperacionPagoInfo.Receptor.DomicilioFical = oClienteInfo.DomicilioFical
                                    If iIdClienteBAL > 0 Then oOperacionPagoInfo.IDCliente = iIdClienteBAL
                                    ' Second save, with the single-argument overload. Its result
                                    ' is kept for SavePrePago in the Catch.
                                    iPagoBookId = oOperacionBAL.Save(oOperacionPagoInfo)
                                    Dim oComprobanteBAL As New CLS_ComprobanteBAL
                                    Dim oComprobante As New CLS_ComprobanteInfo
                                    ' The payment's Id is zeroed before stamping. The Save below
                                    ' replaces it with the stored complement's Id, which the mail
                                    ' and Zalrevik steps then use.
                                    ldocumentosCol.Item(0).Id = 0
                                    ' A non-editable payment is stamped, stored, accounted and
                                    ' linked to its complement. An editable one gets a prepayment
                                    ' save and a prefactura, and Continue For then skips the
                                    ' feedback update at the end of the loop.
                                    If oFolioData.esEditable = False Then
                                        SetNewMensaje(oDtRowMsgPagos, 2, False, String.Format("Generando sello digital CFD (3)"))
                                        Dim oAddenda As AddendasBusiness.CLS_AddendaInfo = GetAddendaToOperacion(oOperacionPagoInfo)
                                        Try
                                            ' The payment list is converted to the CFD payment
                                            ' form and stamped together with any addenda.
                                            oComprobante = odocRecepcionBal.CreateCfdWithLorvavexLibrary2(oOperacionPagoInfo, odocRecepcionBal.ConvertPagotoCFDPago(ldocumentosCol), oAddenda, Nothing)
                                        Catch ex As Exception
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim sMessage As String = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                oListError.Add(String.Empty)
                                                oListError.Add(oFolioData.Serie.Serie)
                                                oListError.Add("")
                                                oListError.Add("002")
                                                oListError.Add(String.Format("{0} ({1})", "Error de timbrado", sMessage))
                                                oListError.Add("")
                                                ExecuteFeedBackProcess(, , oListError)
                                            End If
                                            ' Throws again with the message only, so the payment
                                            ' Catch sends its own "002" feedback as well.
                                            Throw New Exception(ex.Message)
                                        End Try
                                        ' Records that the stamp happened and keeps its UUID. The
                                        ' Catch checks these before saving a prepayment.
                                        iDatosGenerado = True
                                        isGenerated = False
                                        mGenerado = oComprobante.UUID
                                        oOperacionPagoInfo.BookId = oComprobante.OperationBookId
                                        SetNewMensaje(oDtRowMsgPagos, 2, True, String.Format("Sello digital CFD Generado(3)"))

                                        'Actualiza el estatus del pago a Generado
                                        Dim oOperacionDAOGen As New CLS_OperacionDAO() With {.ConnectionString = sCadenaConexion}
                                        ' Marks the saved operation as generated in the company
                                        ' database before the comprobante itself is stored.
                                        oOperacionDAOGen.UpdateStatusGenerado(oOperacionPagoInfo, "")
                                        'GUARDAR EL COMPROBANTE DEL PAGO
                                        Dim ocomprobante33Bal As New CLS_ComprobanteBAL() With {.ConnectionString = sCadenaConexion}
                                        Dim oSeriesInfo33 As New CLS_SerieInfo
                                        Dim oSerieBalPago33 As New CLS_SerieBAL
                                        ' The stored comprobante takes its OperationType from the
                                        ' series it was stamped in, which may differ from the
                                        ' payment operation's series.
                                        oSeriesInfo33 = oSerieBalPago33.GetSeriesBySerie(oComprobante.FolioSeries)
                                        oComprobante.OperationType = oSeriesInfo33.OperationType

                                        SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Guardando Comprobante (4)"))
                                        ocomprobante33Bal.Save(oComprobante, Date.MinValue)
                                        ' The first related document's folio is filled from its
                                        ' control number when blank. The accounting entry built
                                        ' next needs it.
                                        oSerieInfo = oSerieBalPago.GetSeriesBySerie(oOperacionPago.Documentos(0).Serie)
                                        If String.IsNullOrWhiteSpace(oOperacionPago.Documentos(0).Folio) Then
                                            oOperacionPago.Documentos(0).Folio = m_InterfaseDATA_DAO_Pagos.GetFoliobyNoControl(oSerieInfo.BookId, oOperacionPago.Documentos(0).NoControl, sCadenaConexion)
                                        End If

                                        SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Contabilizando pago (5)"))
                                        ' Generates the accounting entry for the payment (False is
                                        ' the cancellation flag used at the cancellation site).
                                        ' The folio it returns is stored on the operation by
                                        ' UpdateFolioPolizaCXC.
                                        oOperacionPagoInfo.cxcFolioPoliza = odocRecepcionBal.GenerarPolizaPago(oOperacionPago, False, iIdClienteBAL, Nothing, Date.MinValue)


                                        ldocumentosCol(0).Id = odocRecepcionBal.Save(ldocumentosCol)
                                        oOperacionBAL.UpdateFolioPolizaCXC(oOperacionPagoInfo, oOperacionPagoInfo.IsCancelled)

                                        If oComprobante IsNot Nothing Then
                                            ' Links the stored complement to the stamped
                                            ' comprobante's Id and book and to the payment
                                            ' operation's Id.
                                            odocRecepcionBal.UpdatePagoGen(ldocumentosCol(0), oComprobante.Id, oComprobante.ComprobanteBookId, oOperacionPagoInfo.Id)
                                        End If
                                    Else
                                        SavePrePago(oFolioData, m_InterfaseDAO, oOperacionBAL, ldocumentosCol, odocRecepcionBal, oOperacionPagoInfo, oDtRowMsgPagos, 0)
                                        oOperacionBAL.PrintPrefactura(oOperacionPagoInfo)
                                        Continue For
                                    End If

                                    oFolioData.IsError = False
                                    oFolioData.FacturakProcesado = True
                                    oFolioData.IsError = False
                                    oFolioData.FacturakErrorMessage = ""
                                    ' Copies the stamp results so the feedback step writes series,
                                    ' folio, XML, UUID and stamp date back to the interface.
                                    oFolioData.FacturakFolio = oComprobante.FolioNumber
                                    oFolioData.FacturakSerie = oComprobante.FolioSeries
                                    oFolioData.FacturakSerieFolio = String.Format("{0}{1}", oComprobante.FolioSeries, oComprobante.FolioNumber)
                                    oFolioData.FacturakXml = oComprobante.CFDXML
                                    oFolioData.FacturakUUID = oComprobante.UUID
                                    oFolioData.FacturakFhaHoraCFD = oComprobante.FechaTimbrado

                                    SetNewMensaje(oDtRowMsgPagos, 3, False, String.Format("Imprimiendo comprobante (6)"))
                                    Dim sProceso As String = ""
                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then sProceso = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString
                                    ' Mailing runs only if automatic mail or automatic print of
                                    ' payments is enabled. Any failure is swallowed so it cannot
                                    ' undo a stamped payment.
                                    If (gSystemConfig.AutomaticSendToMailPagos) OrElse (gSystemConfig.AutomaticSendToPrinterPagos) Then
                                        Try

                                            Dim oRecepcionPagosBal33 As New Complementos.CLS_RecepcionPagosBAL
                                            Dim currentEmail As String = String.Empty
                                            ' Recipients are the receptor email, then the default
                                            ' mail joined with ";". For example, receptor R and
                                            ' default D give "R;D", an empty receptor gives "D",
                                            ' and a receptor text that already contains D stays
                                            ' unchanged.
                                            currentEmail += If(Not String.IsNullOrEmpty(notificarError), notificarError, String.Empty)
                                            currentEmail += If(Not currentEmail.Contains(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(currentEmail), $";{gSystemConfig.DefaultMail}", gSystemConfig.DefaultMail), String.Empty), String.Empty)
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                oRecepcionPagosBal33.EnvioCorreoPago(ldocumentosCol(0).Id, currentEmail, True, False, False, sProceso, oDtPagoRow("FacturakFileNameTXT").ToString)
                                            Else
                                                oRecepcionPagosBal33.EnvioCorreoPago(ldocumentosCol(0).Id, currentEmail, True, False, False, "", "")
                                            End If

                                        Catch ex As Exception
                                            ' No arrojar mensaje
                                        End Try
                                    End If
                                    SetNewMensaje(oDtRowMsgPagos, 3, True, String.Format("Impresión/Envio de forma correcta(6)"))

                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        Dim oListError As New List(Of String)
                                        oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                        oListError.Add(oComprobante.UUID)
                                        oListError.Add(oComprobante.FolioSeries)
                                        oListError.Add(oComprobante.FolioNumber)
                                        oListError.Add("001")
                                        oListError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                        oListError.Add(oComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                        ExecuteFeedBackProcess(, , oListError)
                                    Else
                                        ExecuteFeedBackProcess(oFolioData, oComprobante, Nothing)
                                    End If

                                    Try

                                        ' The Zalrevik send runs only with a positive
                                        ' IdZalrevikProject, a non-empty connection string and
                                        ' IsAutomaticSending2Zalrevik. Failures go to the bitacora
                                        ' and do not fail the payment.
                                        If gGeneralConfig IsNot Nothing Then
                                            ' Also requires a general configuration with a
                                            ' positive Id.
                                            If gGeneralConfig.Id > 0 Then
                                                'ENVÍO AUTOMÁTICO A ZALREVIK
                                                If Not gGeneralConfig.IdZalrevikProject <= 0 Then
                                                    ' The Zalrevik connection string is taken from
                                                    ' GetSinfConnectionString, the same call used for
                                                    ' the SINF project.
                                                    gZalrevikConnectionString = GetSinfConnectionString()
                                                    If (Not String.IsNullOrEmpty(gZalrevikConnectionString)) AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                        Dim oIO_XML_Core As New Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                        Dim idZalrevik As Integer = oIO_XML_Core.Save_Pago("Clientes", gZalrevikConnectionString, ldocumentosCol(0).Id, oComprobante.UUID)
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        ' A Zalrevik failure is recorded under the current user
                                        ' and the payment still counts as processed.
                                        Dim oBitacora As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                        oBitacora.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.AutomaticSend2Zalrevik, ex.Message)
                                    End Try
                                    SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Procesado ...OK."))
                                Else
                                    'File CANCELACION


                                    oFolioData = New CLS_InterfaseGenericOperationInfo
                                    Dim oComprobante33 As New CLS_ComprobanteInfo
                                    Dim sSerieCancelacionPago As String = gGeneralConfig.SeriePAGDefault 'Por default se asigna pero se requiere la serie
                                    Dim oSeriesInfoPago As New CLS_SerieInfo
                                    Dim oSerieBalPago As New CLS_SerieBAL
                                    Dim iCancelOK As Integer = 0
                                    Dim iIdClienteBAL As Integer = 0

                                    Dim oOperacionPagoC As New EntityObjects.Complementos.CLS_Pago
                                    Dim oClienteInfo As New CLS_ClienteInfo


                                    '*Inicializando Información del archivo TXT
                                    oSeriesInfoPago = oSerieBalPago.GetSeriesBySerie(sSerieCancelacionPago)
                                    oFolioData.Id = IIf(Not IsDBNull(oDtPagoRow("NUM_DOC")), oDtPagoRow("NUM_DOC"), "")
                                    oFolioData.Serie.Serie = oSeriesInfoPago.Serie
                                    oFolioData.NumeroControl = oDtPagoRow("NoDeControl").ToString.Trim
                                    oFolioData.FacturakFileNameTXT = IIf(Not IsDBNull(oDtPagoRow("FacturakFileNameTXT")), oDtPagoRow("FacturakFileNameTXT"), "")

                                    oDtRowMsgPagos = SetNewMensaje(oFolioData, 0, False, String.Format("Procesando archivo (0)."))


                                    'Obteniendo el NumDoc del Pago a cancelar por su NoDeControl
                                    Dim oRecepcionPagosCancelBal As New Complementos.CLS_RecepcionPagosBAL
                                    ' Looks up the payment's document number by control number
                                    ' within the series' book. "0" means it was not found.
                                    Dim iNumDoc As String = oRecepcionPagosCancelBal.GetNumDocByNoControl(oDtPagoRow("NoDeControl"), oSeriesInfoPago.BookId)
                                    Dim iCancelarTimbrado As Integer = 0
                                    Try
                                        If iNumDoc = "0" Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim oListError As New List(Of String)
                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                ' The comprobante is still empty here, so this
                                                ' feedback carries blank UUID, serie and folio.
                                                oListError.Add(oComprobante33.UUID)
                                                oListError.Add(oComprobante33.FolioSeries)
                                                oListError.Add(oComprobante33.FolioNumber)
                                                oListError.Add("021")
                                                oListError.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", "Este pago a cancelar podría no existir."))
                                                oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                ExecuteFeedBackProcess(, , oListError)
                                            End If
                                            Throw New Exception("Este pago podría no existir.")
                                        Else
                                            SetNewMensaje(oDtRowMsgPagos, 1, True, String.Format("Obteniendo Comprobante."))
                                            ' The complement must exist with a positive Id.
                                            ' Otherwise the row fails with "No se encontró el
                                            ' objeto Comprobante".
                                            Dim ocomplemento As EntityObjects.Complementos.CLS_Pago = oRecepcionPagosCancelBal.GetComplementoByNumDoc(iNumDoc)
                                            If Not ocomplemento Is Nothing AndAlso ocomplemento.Id > 0 Then
                                                Dim ocomprobante33Bal As New CLS_ComprobanteBAL
                                                oComprobante33.Id = ocomplemento.ComprobanteId
                                                oComprobante33.ComprobanteBookId = ocomplemento.ComprobanteBookId
                                                ' The comprobante is loaded from the complement's
                                                ' ComprobanteId and ComprobanteBookId.
                                                oComprobante33 = ocomprobante33Bal.GetComprobante(oComprobante33)

                                                If Not oComprobante33 Is Nothing Then
                                                    '* Cancelando Comprobante
                                                    iCancelarTimbrado = 0
                                                    SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Cancelando pago."))
                                                    'Verificar si ya cuenta el pago con el timbrado de cancelación

                                                    If oComprobante33.IsCancelled Then
                                                        ' And binds tighter than Or, so this reads (not 3.2
                                                        ' and not 3.0) or 3.3. For example, version "4.0"
                                                        ' continues, while "3.2" fails with code 022.
                                                        If oComprobante33.Version <> "3.2" AndAlso oComprobante33.Version <> "3.0" OrElse oComprobante33.Version = "3.3" Then
                                                            ' Already cancelled in the SAT: nothing is sent and
                                                            ' the row counts as cancelled. Otherwise the
                                                            ' cancellation is sent again through
                                                            ' CancelaCFDIRetry, and iCancelOK is set only when
                                                            ' that returns more than zero.
                                                            If oComprobante33.isCancelledSAT Then
                                                                ' El comprobante CFDI, ya esta cancelado correctamente en el sistema y tambien en el SAT.
                                                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT."))
                                                                iCancelOK = 1
                                                            Else
                                                                SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT."))
                                                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                iCancelarTimbrado = ocomprobante33Bal.CancelaCFDIRetry(oComprobante33, True, "", False)
                                                                If iCancelarTimbrado > 0 Then
                                                                    SetNewMensaje(oDtRowMsgPagos, 2, True, String.Format("Comprobante CFDI Cancelado correctamente en el SAT"))
                                                                    iCancelOK = 1
                                                                End If
                                                            End If
                                                        Else
                                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                Dim oListError As New List(Of String)
                                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                                oListError.Add(oComprobante33.UUID)
                                                                oListError.Add(oComprobante33.FolioSeries)
                                                                oListError.Add(oComprobante33.FolioNumber)
                                                                oListError.Add("022")
                                                                oListError.Add(String.Format("{0} ({1})", "Error el Comprobante CFD, ya está Cancelado", "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC."))
                                                                oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                ExecuteFeedBackProcess(, , oListError)
                                                            End If
                                                            SetNewMensaje(oDtRowMsgPagos, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                            Throw New Exception("El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                        End If
                                                    Else
                                                        ' A comprobante that is not cancelled yet is
                                                        ' cancelled here. A positive result counts as
                                                        ' success and later allows the receipt to be sent.
                                                        iCancelarTimbrado = ocomprobante33Bal.CancelaComprobante(oComprobante33, True, Nothing, False)
                                                        If iCancelarTimbrado > 0 Then
                                                            SetNewMensaje(oDtRowMsgPagos, 2, True, String.Format("Factura(PAGO), cancelada correctamente"))
                                                            iCancelOK = 1
                                                        End If
                                                    End If


                                                    ' Rebuilds the payment header from the row so the
                                                    ' client can be resolved for the reversal entry.
                                                    oOperacionPagoC.Id = IIf(Not IsDBNull(oDtPagoRow("NUM_DOC")), oDtPagoRow("NUM_DOC"), "")
                                                    oOperacionPagoC.CuentaPago = IIf(Not IsDBNull(oDtPagoRow("CuentaPago")), oDtPagoRow("CuentaPago"), "")
                                                    oOperacionPagoC.RFC = IIf(Not IsDBNull(oDtPagoRow("RFC")), oDtPagoRow("RFC"), "")
                                                    oOperacionPagoC.FechaPago = IIf(Not IsDBNull(oDtPagoRow("FechaPago")), Convert.ToDateTime(oDtPagoRow("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                                    oOperacionPagoC.NoDeControl = IIf(Not IsDBNull(oDtPagoRow("NoDeControl")), oDtPagoRow("NoDeControl").ToString, "")

                                                    oOperacionPagoC = m_InterfaseDAO.GetGenericSQLOperationPago(oOperacionPagoC)
                                                    ' Same client rule as the stamping path. The
                                                    ' resulting Id is only used for the reversal
                                                    ' accounting entry.
                                                    If oOperacionPagoC.IDCliente = 0 Then
                                                        oClienteInfo = oClienteBAL.GetClienteByRfc(oOperacionPagoC.RFC)
                                                        If oClienteInfo IsNot Nothing Then
                                                            iIdClienteBAL = oClienteInfo.Id
                                                        End If
                                                    Else
                                                        oClienteInfo = oClienteBAL.GetClienteByRfcClave(oOperacionPagoC.RFC, oOperacionPagoC.IDCliente)
                                                        If oClienteInfo IsNot Nothing Then
                                                            iIdClienteBAL = oClienteInfo.Id
                                                        End If
                                                    End If


                                                    Dim odocInterphasePagosDal As New DataLayer.Complementos.CLS_InterphasePagosDAL
                                                    'Con esta clase se obtiene el estatus para saber si el pago se marcó como cancelado
                                                    Dim bSeCancelo As Boolean = odocInterphasePagosDal.GetSeCancelo
                                                    If bSeCancelo Then
                                                        ' A comprobante in series "PAG" switches the lookup
                                                        ' to that series' book before the accounting
                                                        ' operation is searched.
                                                        If oComprobante33.FolioSeries = "PAG" Then
                                                            oSeriesInfoPago = oSerieBalPago.GetSeriesBySerie("PAG")
                                                        End If
                                                        SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Contabilizando pago cancelado."))

                                                        Dim oOperacionGeneralConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = sCadenaConexion}
                                                        ' Loaded here only if the global is still empty.
                                                        ' Otherwise the company configuration loaded earlier
                                                        ' for this row is used.
                                                        If gGeneralConfig Is Nothing Then gGeneralConfig = oOperacionGeneralConfigBAL.LoadGeneralConfiguracion()

                                                        Dim oOperacionBAL_C As New CLS_OperacionBAL
                                                        Dim oOperacionInfo_C As CLS_OperacionInfo = oOperacionBAL_C.GetOperacionPolizaCXCByUUID(oSeriesInfoPago, oComprobante33.UUID)
                                                        If oOperacionInfo_C IsNot Nothing Then
                                                            ' A reversal entry is generated only when none
                                                            ' exists yet, meaning the folio is empty or "0". An
                                                            ' existing folio fails the row with code 021 and
                                                            ' names that folio.
                                                            If String.IsNullOrEmpty(oOperacionInfo_C.cxcFolioPolizaCanc) OrElse oOperacionInfo_C.cxcFolioPolizaCanc = "0" Then
                                                                Dim fPolCXCCancel As String = oRecepcionPagosCancelBal.GenerarPolizaPago(ocomplemento, True, iIdClienteBAL, Nothing, Date.MinValue)
                                                                oOperacionInfo_C.cxcFolioPolizaCanc = fPolCXCCancel
                                                                oOperacionBAL_C.UpdateFolioPolizaCXC(oOperacionInfo_C, True)
                                                                SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Pago cancelado Contabilizado."))
                                                            Else
                                                                'Si hay poliza cancelada ya Se canceló
                                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                    Dim oListError As New List(Of String)
                                                                    oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                                    oListError.Add(oComprobante33.UUID)
                                                                    oListError.Add(oComprobante33.FolioSeries)
                                                                    oListError.Add(oComprobante33.FolioNumber)
                                                                    oListError.Add("021")
                                                                    oListError.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", String.Concat("La Cancelación del PAGO ya está Contabilizado: ", oOperacionInfo_C.cxcFolioPolizaCanc)))
                                                                    oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                    ExecuteFeedBackProcess(, , oListError)
                                                                End If
                                                                SetNewMensaje(oDtRowMsgPagos, 888, False, String.Concat("La Cancelación del PAGO ya está Contabilizado: ", oOperacionInfo_C.cxcFolioPolizaCanc))
                                                                Throw New Exception(String.Concat("La Cancelación del PAGO ya está Contabilizado: ", oOperacionInfo_C.cxcFolioPolizaCanc))
                                                            End If
                                                        Else
                                                            ' No accounting operation was found for the UUID, so
                                                            ' nothing is reversed and the row fails with code
                                                            ' 021.
                                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                Dim oListError As New List(Of String)
                                                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                                oListError.Add(oComprobante33.UUID)
                                                                oListError.Add(oComprobante33.FolioSeries)
                                                                oListError.Add(oComprobante33.FolioNumber)
                                                                oListError.Add("021")
                                                                oListError.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", "No se encontró la Operación, No se Contabilizó."))
                                                                oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                ExecuteFeedBackProcess(, , oListError)
                                                            End If
                                                            SetNewMensaje(oDtRowMsgPagos, 999, True, "No se encontró la Operación, No se Contabilizó.")
                                                            Throw New Exception("No se encontró la Operación, No se Contabilizó.")
                                                        End If
                                                    End If


                                                    If bSeCancelo Then
                                                        ' The Zalrevik cancel needs a positive project id
                                                        ' and automatic sending to be enabled.
                                                        If gGeneralConfig IsNot Nothing _
                                                        AndAlso gGeneralConfig.IdZalrevikProject > 0 _
                                                        AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                            SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Enviando a Zalrevik."))
                                                            Dim oClsLicenseServiceProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                                            oClsLicenseServiceProxy.LicenseServiceActive()
                                                            Dim oClsProject As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                                                            ' The project is read from the local system first.
                                                            ' The license service is asked only when that
                                                            ' returns Nothing.
                                                            Dim oProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = oClsProject.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                                                            If oProjectInfo Is Nothing Then oProjectInfo = oClsLicenseServiceProxy.GetProject(gGeneralConfig.IdZalrevikProject)
                                                            ' The Zalrevik connection string is built from the
                                                            ' project's server, user, password and database.
                                                            Dim CadenaConexion = SqlHelper.BuildSQLConnectionString(oProjectInfo.EbookServer, oProjectInfo.EbookUser, oProjectInfo.EbookPassword, oProjectInfo.EbookDatabase)
                                                            Dim oIO_XML_Core As New Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                                                            Dim iIdZalrevikCancelado As Integer = 0
                                                            ' A Zalrevik failure is reported (code 029 in the
                                                            ' DraroTro process) and shown, but not rethrown, so
                                                            ' the row still ends as processed.
                                                            Try
                                                                ' StartCancelacion receives a new DevExpress splash
                                                                ' screen manager along with the UUID and the
                                                                ' connection string.
                                                                Dim SplashScreenManager As New DevExpress.XtraSplashScreen.SplashScreenManager()
                                                                Dim row As Hashtable = oIO_XML_Core.StartCancelacion(oComprobante33.UUID, CadenaConexion, SplashScreenManager, "Clientes", iIdZalrevikCancelado)
                                                            Catch ex As Exception
                                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                    Dim oListError As New List(Of String)
                                                                    oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                                    oListError.Add(oComprobante33.UUID)
                                                                    oListError.Add(oComprobante33.FolioSeries)
                                                                    oListError.Add(oComprobante33.FolioNumber)
                                                                    oListError.Add("029")
                                                                    oListError.Add(String.Format("{0} ({1})", "Error al cancelar en Zalrevik", ex.Message.Replace(vbLf, "").Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")))
                                                                    oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                    ExecuteFeedBackProcess(, , oListError)
                                                                End If
                                                                SetNewMensaje(oDtRowMsgPagos, 999, True, ex.Message)
                                                            End Try
                                                        End If
                                                    End If

                                                    ' The cancellation receipt is mailed only after a
                                                    ' successful cancellation in this run and only when
                                                    ' IsAutoSendAcuse is on.
                                                    If iCancelarTimbrado > 0 AndAlso gGeneralConfig.IsAutoSendAcuse Then
                                                        SetNewMensaje(oDtRowMsgPagos, 888, False, String.Format("Enviando Acuse."))
                                                        If ocomprobante33Bal IsNot Nothing Then
                                                            If oComprobante33 IsNot Nothing AndAlso oComprobante33.Id > 0 Then
                                                                ' Reloaded so AcuseCancelado reflects the
                                                                ' cancellation just done. The DBNull guard on the
                                                                ' next line treats a missing receipt as empty.
                                                                oComprobante33 = ocomprobante33Bal.GetComprobante(oComprobante33)
                                                                If (If(IsDBNull(oComprobante33.AcuseCancelado), "", oComprobante33.AcuseCancelado)) <> "" Then
                                                                    'Preparar el Envio del Correo del Acuse de Cancelación
                                                                    Dim oRecepcionPagosBal As New Complementos.CLS_RecepcionPagosBAL()
                                                                    'Con esta línea realizamos el envio automático del Acuse de Cancelación del Pago.
                                                                    oRecepcionPagosBal.EnvioCorreoPago(iNumDoc, "", False, False, False, "", "")
                                                                End If

                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                        Dim oListError As New List(Of String)
                                                        oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                        oListError.Add(oComprobante33.UUID)
                                                        oListError.Add(oComprobante33.FolioSeries)
                                                        oListError.Add(oComprobante33.FolioNumber)
                                                        oListError.Add("024")
                                                        oListError.Add(String.Format("{0} ({1})", "Error de Cancelacion", "No se encontró el Pago, este pago podría no existir."))
                                                        oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                        ExecuteFeedBackProcess(, , oListError)
                                                    End If
                                                    SetNewMensaje(oDtRowMsgPagos, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                                    Throw New Exception("No se encontró el Pago, este pago podría no existir.")
                                                End If

                                                ''Marcando factura como procesado sin errores
                                                oFolioData.IsError = False
                                                oFolioData.FacturakProcesado = True
                                                oFolioData.IsError = False
                                                oFolioData.FacturakErrorMessage = ""
                                                oFolioData.FacturakFolio = oComprobante33.FolioNumber
                                                oFolioData.FacturakSerie = oComprobante33.FolioSeries
                                                oFolioData.FacturakSerieFolio = String.Concat(oComprobante33.FolioSeries, oComprobante33.FolioNumber)
                                                oFolioData.FacturakXml = oComprobante33.CFDXML
                                                oFolioData.FacturakUUID = oComprobante33.UUID
                                                oFolioData.FacturakFhaHoraCFD = oComprobante33.FechaTimbrado
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim oListError As New List(Of String)
                                                    oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                                    oListError.Add(oComprobante33.UUID)
                                                    oListError.Add(oComprobante33.FolioSeries)
                                                    oListError.Add(oComprobante33.FolioNumber)
                                                    oListError.Add("001")
                                                    oListError.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                                    oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                    ' Only the DraroTro process sends feedback for a
                                                    ' cancelled payment.
                                                    ExecuteFeedBackProcess(oFolioData, oComprobante33, oListError)
                                                End If
                                                ' The OK message is shown only when a cancellation
                                                ' succeeded in this run or had already been
                                                ' confirmed in the SAT.
                                                If iCancelOK > 0 Then SetNewMensaje(oDtRowMsgPagos, 3, True, String.Format("Procesado ...OK."))
                                            Else
                                                Throw New Exception("No se encontró el objeto Comprobante")
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' A cancellation failure sends code 024 with the cleaned
                                        ' message. It is then thrown again with the prefix "Error
                                        ' Al Cancelar pago: ", so the payment Catch sends its own
                                        ' "002" feedback too.
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim oListError As New List(Of String)
                                            oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                            oListError.Add(oComprobante33.UUID)
                                            oListError.Add(oComprobante33.FolioSeries)
                                            oListError.Add(oComprobante33.FolioNumber)
                                            oListError.Add("024")
                                            oListError.Add(String.Format("{0} ({1})", "Error de Cancelacion", ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")))
                                            oListError.Add(oComprobante33.FechaTimbrado.ToString("yyyy/MM/dd"))
                                            ExecuteFeedBackProcess(oFolioData, oComprobante33, oListError)
                                        End If
                                        Throw New Exception(String.Concat("Error Al Cancelar pago: ", ex.Message))
                                    End Try


                                End If


                            End If


                        Catch ex As Exception
                            ' In the DraroTro process every payment failure sends a "002" feedback
                            ' built from the folio data's UUID, series, number and stamp date,
                            ' which are empty when not set.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                Dim Serie As String = ""
                                Dim Folio As String = ""
                                Dim Uuid As String = ""
                                Dim FechaTimbrado As String = ""
                                If Not oFolioData Is Nothing Then
                                    If Not String.IsNullOrEmpty(oFolioData.UUID) Then Uuid = oFolioData.UUID
                                    If Not String.IsNullOrEmpty(oFolioData.FechaTimbrado) Then FechaTimbrado = oFolioData.FechaTimbrado.ToString("yyyy/MM/dd")
                                    If Not String.IsNullOrEmpty(oFolioData.FolioSerie) Then Serie = oFolioData.FolioSerie
                                    If Not String.IsNullOrEmpty(oFolioData.FolioNumber) Then Folio = oFolioData.FolioNumber
                                End If
                                Dim sMessage As String = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "").Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "").Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "").Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")
                                Dim oListError As New List(Of String)
                                oListError.Add(oDtPagoRow("FacturakFileNameTXT").ToString)
                                oListError.Add(Uuid)
                                oListError.Add(Serie)
                                oListError.Add(Folio)
                                oListError.Add("002")
                                oListError.Add(String.Format("{0} ({1})", "Error de timbrado", sMessage))
                                oListError.Add(FechaTimbrado)
                                ExecuteFeedBackProcess(, , oListError)
                            End If
                            ' A prepayment is saved only if the interface enables SavePrepago and
                            ' the flags show no completed stamp (no UUID recorded).
                            If oConfigInfo IsNot Nothing AndAlso oConfigInfo.SavePrepago Then
                                If (isGenerated) And (iDatosGenerado = False) And (String.IsNullOrEmpty(mGenerado)) Then
                                    SavePrePago(oFolioData, m_InterfaseDAO, oOperacionBAL, ldocumentosCol, odocRecepcionBal, oOperacionPagoInfo, oDtRowMsgPagos, iPagoBookId)
                                End If
                            End If

                            ' Identifies the payment in the log and the error mail. For example:
                            ' "PagoEncabezado_ID:7  Serie:P  NoControl:X2".
                            Dim sAdditionalInfo As String = String.Format("PagoEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", oFolioData.Id, oFolioData.Serie.Serie, oFolioData.NumeroControl)
                            ' As in the invoice Catch, the exception is wrapped with the payment
                            ' details only while the folio is not flagged yet.
                            If Not oFolioData.IsError Then
                                ex = New CoreException(ex.Message, sAdditionalInfo)
                            End If
                            oFolioData.IsError = True
                            ' Payment failures also go to the Windows event log, which the invoice
                            ' Catch does not do.
                            CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            SetNewMensaje(oDtRowMsgPagos, 999, True, ex.Message)
                            oFolioData.FacturakProcesado = True
                            oFolioData.IsError = True
                            oFolioData.FacturakErrorMessage = ex.Message

                            ' The file name comes from pagoFileNameTXT so that the right TXT file
                            ' is moved to the error location.
                            oFolioData.FacturakFileNameTXT = pagoFileNameTXT
                            CoreException.CoreException_MoverArchivosProcesados_AErrorPago(oFolioData)
                            CoreException.CoreException_EnviarCorreoError(sAdditionalInfo, String.Format("{0}", ex.Message))
                        End Try
                        Try
                            ' Writes the payment's final state back to the interface. If that
                            ' fails, SimpleUpdatePago marks it by Id, and a failure of the
                            ' fallback ends the loop through the outer Catch.
                            m_InterfaseDAO.UpdateFeedBackPagoInfo(oFolioData)
                        Catch ex As Exception
                            '** Marcando factura como procesado con errores
                            CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            m_InterfaseDAO.SimpleUpdatePago(oFolioData.Id)
                            SetNewMensaje(oDtRowMsgPagos, 999, True, ex.Message)
                        End Try

                    Next

                Else

                    If Not odtPagos Is Nothing AndAlso odtPagos.Rows.Count > 0 Then
                        SetNewMensaje(oDtRowMsgHeader, 999, True, "Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                        Throw New Exception("Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                    End If
                End If

                ' Waits five seconds before the next pass.
                System.Threading.Thread.Sleep(5000)
            Loop
        Catch ex As Exception
            ' Reached when any exception escapes the per-row handlers. The message is shown and
            ' the sub returns, which stops the polling.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
End Namespace
