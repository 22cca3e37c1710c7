' Runs an endless polling service that turns pending invoice and payment rows of a generic SQL
' interface into Facturak operations and CFDIs, each for the company that issued it. Every row
' first selects its company's configuration by RFC and points the shared global DbSystem,
' gSystemConfig and gGeneralConfig at it. Only then is the row read, validated, saved, stamped or
' cancelled, booked, printed or mailed, and written back. Under the DraroTro_To_Facturak import
' process, each outcome is also reported through ExecuteFeedBackProcess with a three-digit code. A
' failing row is marked and logged without stopping the pass, and each pass ends with a
' five-second pause.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Globalization
Imports LORVAVEX.Minetra.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.Minetra.Satelites.Facturak.EntityObjects
Imports LORVAVEX.Minetra.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
Imports System.ServiceModel
Imports LORVAVEX.Minetra.Satelites.Facturak.Business.CLS_IoXMLBAL
Imports LORVAVEX.Minetra.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer.Interfase

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

#Region "Methods"

        ''' <summary>
        ''' Blocks its calling thread for as long as it runs, because it loops with five-second
        ''' sleeps, and it changes that thread's culture. Row by row it also rewrites shared state:
        ''' the PROCNASA global DbSystem, gSystemConfig, gGeneralConfig, gSinfConnectionString and
        ''' m_InterfaseDAO. Any other code reading these while it runs sees whichever company the
        ''' current row selected.
        ''' </summary>
        Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa
            Try
                ' The es-MX culture governs every CDate, CDec, CLng and Convert.ToDateTime
                ' conversion below. It also governs the {2:c2} currency text in the
                ' fully-paid-invoice message. Interface values are therefore parsed and formatted
                ' by Mexican conventions rather than the machine's own.
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
                ' Declared outside both loops so that the row handlers and the write-back after
                ' them always see the record of the row in progress. Each invoice or payment row
                ' replaces it with a new instance before reading any column.
                Dim oInterfaseFile As EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
                Dim infoSerie As CLS_SerieInfo
                Dim mensajeSaldos As String = ""
                Dim SystemConnectionString As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                Dim DataBaseName As String = PROCNASA.[GLOBAL].CONFIG.DbSystem
                Dim oAddenda As CLS_AddendaInfo
                ' Created once and reused for every invoice and payment row of every pass.
                Dim ClienteBAL As New CLS_ClienteBAL
                Dim ProductoBAL As New CLS_ProductoBAL
                ' Read once, before the loop, so the company list stays fixed while the method
                ' runs. The same list is passed to the import step, to the invoice company lookup
                ' and to the payment company lookup.
                Dim configs As List(Of CLS_ConfiguracionInfo) = CLS_ConfiguracionBAL.GetProjectConfigurationList

                ' Loaded here only when nothing has loaded it yet. Afterwards every invoice row
                ' and every payment row reloads it for its own company.
                If IsNothing(gGeneralConfig) Then
                    gGeneralConfig = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
                End If
                ' The interface's own configuration, kept for the rows whose issuer RFC matches no company.
                Dim interfaseConfig = gSystemConfig

                ' This loop has no exit condition. It ends only when an exception reaches the
                ' handler at the end of the method, which writes it to the event log and returns.
                ' So anything thrown outside a row's own Try stops all further passes.
                ' That covers the connection check, reading the pending rows, loading the
                ' interface configuration, or a failing fallback update.
                Do
                    ' Se verifica que la interfase tenga conexion con la base de datos
                    VerifyInterfaseConnection()
                    ' A failed import is only shown as a message through the string overload of
                    ' SetNewMensaje. The rows already pending in the interface are still processed
                    ' in this pass.
                    Try
                        ExecuteImportProcess(configs)
                    Catch ex As Exception
                        SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                    End Try
                    ' A fresh DAO on the interface connection string for every pass. Its
                    ' FacturakConnectionString is then set per row to the company database chosen
                    ' for that row.
                    m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                    ' Pending invoice rows; each one is processed independently below. An empty
                    ' table simply moves on to the payment rows.
                    Dim dt As DataTable = m_InterfaseDAO.GetInvoicesToProcessMultiEmpresa
                    ' dr is shared by the invoice loop and the payment loop, and it always holds
                    ' the status line of the most recent row.
                    Dim dr As DataRow = Nothing
                    ' Assigned only when a row's company configuration is found. It keeps that
                    ' value for later rows of the same pass, including the payment loop.
                    Dim SystemConnectionStrin As String
                    For Each row As DataRow In dt.Rows
                        ' Starts as an empty object so the row handler can read its fields even
                        ' when the row fails before any CFD exists. It is replaced by the stamped
                        ' comprobante or by the one found for a cancellation.
                        Dim tmpComprobante As New CLS_ComprobanteInfo()
                        Try
                            ' Rebuilt before any column is read, so a failure in this row never
                            ' reports or writes back the values of the previous row.
                            oInterfaseFile = New EntityObjects.CLS_InterfaseGenericOperationInfo
                            Dim Operaciones As New CLS_OperacionInfo
                            ' objCliente is always overwritten by one of the client lookups
                            ' further down before it is tested. A Nothing there therefore means
                            ' the lookup found no client.
                            Dim objCliente As New CLS_ClienteInfo

                            ' A null Id leaves the property as the new record has it, and the
                            ' write-back after the row uses that value to update the interface
                            ' row.
                            If Not IsDBNull(row("Id")) Then
                                oInterfaseFile.Id = CInt(row("Id"))
                            End If

                            ' ToString turns DBNull into an empty string, so these three values
                            ' are never Nothing, only possibly empty.
                            oInterfaseFile.NumeroControl = row("NoDeControl").ToString.Trim
                            oInterfaseFile.NumeroOrden = row("NoDeOrden").ToString.Trim
                            oInterfaseFile.NumeroRemision = row("NoDeRemision").ToString.Trim

                            oInterfaseFile.Serie.Serie = row("Serie").ToString.Trim

                            If Not IsDBNull(row("Fecha")) Then
                                oInterfaseFile.FechaFactura = CDate(row("Fecha"))
                            End If
                            ' Stored exactly as read, without the Trim applied to the other text
                            ' columns.
                            oInterfaseFile.RfcEmisor = row("RFC")
                            ' Creates this row's status entry. The returned DataRow is passed to
                            ' every later SetNewMensaje call for the row, including those in the
                            ' handler.
                            dr = SetNewMensaje(oInterfaseFile, 0, False, "Procesando registro (0).")
                            ' Picks the configuration of the company that issued the row from
                            ' configs and overwrites the shared gSystemConfig. Every later check
                            ' in this row reads that company's settings: ImportProcess, AutoSave
                            ' flags, copies, printers and mail switches.
                            gSystemConfig = GetCompanyFacturakDatabase(row, configs)

                            If (Not gSystemConfig Is Nothing) Then
                                ' DbSystem is set before SystemConnectionString is read, and the
                                ' value read goes to the DAO and, for DraroTro, to the serie
                                ' lookup. The global switch stays in effect for later rows until
                                ' another row changes it.
                                PROCNASA.[GLOBAL].CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                SystemConnectionStrin = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                                m_InterfaseDAO.FacturakConnectionString = SystemConnectionStrin
                            Else
                                ' Without this, gSystemConfig would be Nothing at this point, and
                                ' the row handler, which tests it for Nothing, would skip its
                                ' DraroTro feedback. It also keeps a previous row's company from
                                ' applying to this one.
                                gSystemConfig = interfaseConfig
                                ' Only the DraroTro_To_Facturak process gets a dedicated feedback
                                ' entry; other processes only get the exception below.
                                If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                    ' Every feedback list in this method has seven strings in one
                                    ' order, as in the success entries further down. The order is:
                                    ' source file name, UUID, folio series, folio number,
                                    ' three-digit result code, "label (detail)" text, and stamp
                                    ' date as yyyy/MM/dd. Failures before stamping leave the UUID
                                    ' and date empty.
                                    Dim lstFeedBack As New List(Of String)
                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                    lstFeedBack.Add("")
                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                    lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                    lstFeedBack.Add("007")
                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en RF emisor", "El RFC emisor del encabezado no se encuentra en la configuracion general  de Facturak."))
                                    lstFeedBack.Add("")
                                    ' Passing Nothing for record and comprobante together with a
                                    ' list is the DraroTro form of the feedback call. The other
                                    ' processes pass the record and comprobante and no list.
                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                End If

                                ' The row's company is unknown, so the 007 feedback above goes
                                ' out through the interface's own configuration.
                                Throw New Exception(String.Format("No fue posible cargar la configuracion general de Facturak de este RFC Emisor [{0}]. Favor de revisar el campo RFC de FacturaEncabezado.", row("RFC").ToString()))
                            End If

                            ' Reloaded for every row, after the database switch above. The later
                            ' checks of CFDVersion and CxCContabilizaAutomatica therefore use this
                            ' load, not the one made for an earlier row.
                            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion

                            SetNewMensaje(dr, 888, True, "Obteniendo información de archivo (1).")
                            ' Replaces the record with the one returned for these keys. The
                            ' relation type and UUID, Estatus, esEditable, client id, reason and
                            ' substitute folio used later all come from this result, not from the
                            ' row.
                            oInterfaseFile = m_InterfaseDAO.GetGenericSQLOperation(oInterfaseFile)

                            ' Seeds the receptor key with the interface's client id;
                            ' SetValuesToOperation fills the rest of the operation later.
                            Operaciones.Receptor.ClaveCliente = oInterfaseFile.IDCliente

                            'validaciones para DraroTro (incidencia 5483)
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ' SystemConnectionStrin was set for this row at the company switch
                                ' above, because a row without a company configuration has already
                                ' thrown.
                                Dim FilesgenericDAO As New CLS_FilesGenericDAO(SystemConnectionStrin)
                                'buscamos si la serie existe
                                Dim serieRow As DataRow = FilesgenericDAO.GetCatalogoSeries(row("Serie").ToString().Trim())
                                ' An unknown serie fails the row without a dedicated entry; under
                                ' DraroTro the row handler then reports it as code 002.
                                If serieRow Is Nothing Then Throw New Exception(String.Format("No se encontro la serie '{0}'", row("Serie").ToString().Trim()))
                                ' Holds the header's document type for the 027 message only. It
                                ' stays empty for every combination that passes both checks.
                                Dim tipoComprobanteString = ""

                                'si el tipocomprobante de la serie no coincide con el tipo de documento
                                If (serieRow("CFDType") = 1 AndAlso row("TipoDocumento").ToString() = "CR") Then
                                    'validamos si el CFDType de la serie es 1, y el TipoDoc es CR
                                    tipoComprobanteString = "Nota Crédito"
                                    ' A serie whose CFDType is 1 may not carry a CR document, so
                                    ' the row gets a 027 entry and fails. Any TipoDocumento not
                                    ' named in these two checks passes, whatever the CFDType.
                                    Dim lstFeedBack As New List(Of String)
                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                    lstFeedBack.Add("")
                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                    lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                    lstFeedBack.Add("027")
                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en tipo de comprobante de la serie",
                                                                  String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", serieRow("TypeDescription"), tipoComprobanteString)))
                                    lstFeedBack.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                    ' The exception carries the same text as the 027 entry, so the
                                    ' error mail, the event status and the written-back error
                                    ' message match the feedback.
                                    Throw New Exception(String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", serieRow("TypeDescription"), tipoComprobanteString))
                                ElseIf (serieRow("CFDType") = 2 AndAlso (row("TipoDocumento").ToString() = "F" Or row("TipoDocumento").ToString() = "CA" Or row("TipoDocumento").ToString() = "CP" Or row("TipoDocumento").ToString() = "RH")) Then
                                    'si el CFDType es 2 y el TipoDoc es F(Factura), CA(nota de cargo), CP(carta porte), RH(recibo de honorarios)
                                    If row("TipoDocumento").ToString() = "F" Then
                                        ' This branch covers CFDType 2 with F, CA, CP or RH, and
                                        ' the four Ifs only choose the text for the message.
                                        ' Example: CFDType 2 with RH puts [REC. HONORARIOS] into
                                        ' the 027 entry.
                                        tipoComprobanteString = "FACTURA"
                                    End If
                                    If row("TipoDocumento").ToString() = "CA" Then
                                        tipoComprobanteString = "NOTA CARGO"
                                    End If
                                    If row("TipoDocumento").ToString() = "RH" Then
                                        tipoComprobanteString = "REC. HONORARIOS"
                                    End If
                                    If row("TipoDocumento").ToString() = "CP" Then
                                        tipoComprobanteString = "CARTA PORTE"
                                    End If

                                    Dim lstFeedBack As New List(Of String)
                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                    lstFeedBack.Add("")
                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                    lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                    lstFeedBack.Add("027")
                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en tipo de comprobante de la serie",
                                                                  String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", serieRow("TypeDescription"), tipoComprobanteString)))
                                    lstFeedBack.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                    Throw New Exception(String.Format("Tipo de comprobante de la serie [{0}] no coincide con el tipo de documento del  encabezado [{1}].", serieRow("TypeDescription"), tipoComprobanteString))
                                End If

                                ' For a serie whose OperationType equals GetNC(), both
                                ' TipoRelacionCFDIRelacionado and UUIDCFDIRelacionado from the
                                ' interface must be filled. Either one empty gives a 026 entry and
                                ' fails the row.
                                If serieRow("OperationType") = FilesgenericDAO.GetNC() AndAlso (String.IsNullOrEmpty(oInterfaseFile.TipoRelacionCFDIRelacionado) Or String.IsNullOrEmpty(oInterfaseFile.UUIDCFDIRelacionado)) Then
                                    Dim lstFeedBack As New List(Of String)
                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                    lstFeedBack.Add("")
                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                    lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                    lstFeedBack.Add("026")
                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito", "Se encuentra vacio el TipoRelacionn(Posicion 17 )  o CFDIsRelacionados(Posicion 18 )  para la serie de Nota de Crédito."))
                                    lstFeedBack.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                    Throw New Exception("Error en el TipoRelacion o CFDIsRelacionados relacionado Nota de Crédito.")
                                End If
                            End If
                            SetNewMensaje(dr, 888, True, "Obteniendo informacion de folios (2)")

                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ' DraroTro_To_Facturak keeps the folio given in the input. An empty
                                ' or non-numeric NoFacturaFolio makes CLng throw, and the row
                                ' fails before anything is saved.
                                oInterfaseFile.FacturakFolio = CLng(row("NoFacturaFolio").ToString())
                                ' Both branches run SetFolioNumber; the DraroTro branch differs
                                ' only in presetting FacturakFolio from the input before the call.
                                SetFolioNumber(oInterfaseFile)
                                ' infoSerie is captured after SetFolioNumber. The operation save,
                                ' the cancellation lookup and the automatic booking below all use
                                ' it.
                                infoSerie = oInterfaseFile.Serie
                            Else
                                SetFolioNumber(oInterfaseFile)
                                infoSerie = oInterfaseFile.Serie
                            End If

                            ' Runs before any of the saves below, so a product key or tax factor
                            ' rejection fails the row before anything is written to the catalogs
                            ' or operations.
                            ValidClavProdAndTipFactor(oInterfaseFile)

                            SetNewMensaje(dr, 1, False, "Guardando información de documento (3)")
                            ' Copies the interface record into Operaciones. From here on,
                            ' receptor, details, version, payment method and relation data are
                            ' read from Operaciones.
                            SetValuesToOperation(oInterfaseFile, Operaciones)

                            ' For versions 3.3 and 4.0 the client and product catalogs are always
                            ' filled from the document. For any other version this happens only
                            ' when AutoSaveClients or AutoSaveProducts is on. Example: version 3.2
                            ' with AutoSaveClients off keeps the IDCliente that
                            ' SetValuesToOperation set.
                            If Operaciones.Version = "3.3" Or Operaciones.Version = "4.0" Then
                                Operaciones.IDCliente = ClienteBAL.SaveToFillCatalog(Operaciones.Receptor)
                                ProductoBAL.SaveToFillCatalog(Operaciones.Detalle)
                            Else
                                If gSystemConfig.AutoSaveClients Then
                                    Operaciones.IDCliente = ClienteBAL.SaveToFillCatalog(Operaciones.Receptor)
                                End If
                                If gSystemConfig.AutoSaveProducts Then
                                    ProductoBAL.SaveToFillCatalog(Operaciones.Detalle)
                                End If
                            End If

                            ' With no client id yet, the client is looked up by RFC alone;
                            ' otherwise by RFC and id together. A lookup that finds no client
                            ' leaves objCliente as Nothing, and that selects the error branch
                            ' further down.
                            If Operaciones.IDCliente = 0 Then
                                objCliente = ClienteBAL.GetClienteByRfc(Operaciones.Receptor.Rfc)
                                If (Not objCliente Is Nothing) Then
                                    Operaciones.IDCliente = objCliente.Id
                                End If
                            Else
                                objCliente = ClienteBAL.GetClienteByRfcClave(Operaciones.Receptor.Rfc, Operaciones.IDCliente)
                                If (Not objCliente Is Nothing) Then
                                    Operaciones.IDCliente = objCliente.Id
                                End If
                            End If

                            ' Aqui creamos la factura, o creamos la prefactura
                            Dim OperacionBal As New CLS_OperacionBAL
                            ' The returned Id is kept on Operaciones. It is also the key used
                            ' below to find this row's comprobante when the row is a cancellation.
                            Dim Id As Integer = OperacionBal.Save(infoSerie, Operaciones)
                            Operaciones.Id = Id
                            Operaciones.Serie = oInterfaseFile.Serie

                            ' Only relation type 01 adds the related documents, with their amounts
                            ' taken from MontoCFDisRelacionados.
                            If Operaciones.TipoRelacionCFDIRelacionado = "01" Then
                                AddDocumentosRelacion(Operaciones, oInterfaseFile.MontoCFDisRelacionados)
                            End If

                            AddAditionalFieldsToOperacion(oInterfaseFile, Operaciones)

                            ' The foreign-trade complement is saved into its own book only when
                            ' the operation carries at least one entry. A Nothing list and an
                            ' empty list both skip it.
                            If Not Operaciones.CCE Is Nothing Then
                                If Operaciones.CCE.Count > 0 Then
                                    SetNewMensaje(dr, 1, False, "Guardando información de complemento comercio exterior (3)")
                                    OperacionBal.SaveTo(Complementos.CLS_ComercioExteriorBAL.BookName, Operaciones)
                                End If
                            End If
                            SetNewMensaje(dr, 1, True, "Información almacenada correctamente(3)")

                            If objCliente IsNot Nothing Then
                                ' The test reads as (no account and CFDI 3.3) or CFDI 4.0. Under
                                ' 4.0 the account routine therefore runs even when the client
                                ' already has an account.
                                If (String.IsNullOrEmpty(objCliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or
                                    gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                    Dim IdCliente As Integer = objCliente.Id
                                    Dim EsCteOProveedor As String = "C"
                                    ' "C" here and "P" for products are the two kinds passed to
                                    ' CuentaContableClieProdAutomatico. A failure is only written
                                    ' to the event log, and the invoice continues.
                                    Try
                                        CuentaContableClieProdAutomatico(EsCteOProveedor, IdCliente)

                                        Dim bitacoraBAL As New Interfaces.CLS_BitacoraWelvoNiaBAL
                                        bitacoraBAL.Save(FillBitacoraObject(Operaciones, "Genera CtaContable a Cliente", 0))
                                    Catch ex As Exception
                                        PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message,
                                                                        "WelvoNia",
                                                                        EventLogEntryType.Error,
                                                                        "Application")
                                    End Try
                                End If
                            Else
                                ' Reached when neither client lookup matched. Under DraroTro the
                                ' row gets a 009 entry, then fails after its operation has already
                                ' been saved above.
                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                    Dim lstFeedBack As New List(Of String)
                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                    lstFeedBack.Add("")
                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                    lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                    lstFeedBack.Add("009")
                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en el cliente, capturado en encabezado", "No se encontró al cliente en el catálogo de clientes o no se pudo dar de alta."))
                                    lstFeedBack.Add("")
                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                End If
                                Throw New Exception(String.Format("No encontré al cliente {0} en el catálogo de clientes", Operaciones.Receptor.Rfc))
                            End If

                            Dim rowProductos As DataRow() = Nothing
                            Dim tableProductos As DataTable = Nothing
                            ' Each detail line whose Identificacion appears in the table of
                            ' products without an account gets an account created and logged. The
                            ' table is read once per row and reused for all lines, and a failure
                            ' on one product is logged while the others continue.
                            If Operaciones.Detalle.Count > 0 Then
                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                    tableProductos = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                    For indiceProducto As Integer = 0 To Operaciones.Detalle.Count - 1
                                        ' Single quotes are doubled for the DataTable filter, and
                                        ' only the first matching row's Num_Doc is used. Example:
                                        ' key AB'12 becomes the filter Clave='AB''12'.
                                        rowProductos = tableProductos.Select("Clave='" & Operaciones.Detalle(indiceProducto).Identificacion.ToString().Replace("'", "''") & "'")

                                        If Not IsNothing(rowProductos) Then
                                            If Not rowProductos.Length = 0 Then
                                                Dim IdProducto As Integer = rowProductos(0).Item("Num_Doc")
                                                Dim EsProducto As String = "P"
                                                Try
                                                    CuentaContableClieProdAutomatico(EsProducto, IdProducto)

                                                    Dim bitacoraBAL As New Interfaces.CLS_BitacoraWelvoNiaBAL
                                                    bitacoraBAL.Save(FillBitacoraObject(Operaciones, "Genera CtaContable a Producto", indiceProducto))
                                                Catch ex As Exception
                                                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                                End Try
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Editable rows stop as prefacturas: no CFD is stamped, and the status
                            ' is written back here because Continue For skips the write-back after
                            ' the row's Try. If printing throws, the row handler takes over and
                            ' the row is written back again as an error.
                            If oInterfaseFile.esEditable = True Then
                                oInterfaseFile.IsError = False
                                oInterfaseFile.FacturakProcesado = True
                                m_InterfaseDAO.UpdateFeedBackInfo(oInterfaseFile)
                                SetNewMensaje(dr, 1, True, "Imprimiendo una prefactura...(4)")
                                OperacionBal.PrintPrefactura(Operaciones)

                                SetNewMensaje(dr, 888, False, "Procesado ...OK.")
                                Continue For
                            Else
                                ' A non-editable income document with payment method PUE is
                                ' flagged with GenPago before stamping.
                                If Operaciones.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso Operaciones.MetodoPago = "PUE" Then
                                    Operaciones.GenPago = True
                                End If
                            End If


                            SetNewMensaje(dr, 2, False, "Generando sello digital CFD (4)")

                            Dim ComprobantesBal As New CLS_ComprobanteBAL()
                            Dim msg As String = String.Empty
                            ' Any Estatus other than C stamps a new CFD; C takes the cancellation
                            ' branch below.
                            If Not oInterfaseFile.Estatus = "C" Then
                                ' The addenda is chosen once and reused if the stamping is
                                ' retried.
                                oAddenda = GetAddendaToOperacion(Operaciones)
                                Try
                                    ' Returns the stamped comprobante, which supplies the folio,
                                    ' UUID, XML and dates recorded, printed and reported below.
                                    tmpComprobante = OperacionBal.CreateCfdWithLorvavexLibrary2(Operaciones, oAddenda)
                                Catch ex As Exception
                                    ' A tax-limit error gets one retry, with m_ErrorLimites set on
                                    ' the same OperacionBal. If the retry also fails, its
                                    ' exception goes directly to the row handler without the 002
                                    ' entry built in this Else.
                                    If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                        OperacionBal.m_ErrorLimites = True
                                        tmpComprobante = OperacionBal.CreateCfdWithLorvavexLibrary2(Operaciones, oAddenda)
                                    Else
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ' Line breaks and a fixed list of Class.Method:
                                            ' prefixes are removed, so the feedback shows only the
                                            ' message text. Example:
                                            ' "CLS_SerieDAO.GetSerieBySerie: no existe" becomes "
                                            ' no existe".
                                            Dim ErrorMessage As String = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "") _
                                                .Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "") _
                                                .Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "") _
                                                .Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")

                                            Dim lstFeedBack As New List(Of String)
                                            lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                            lstFeedBack.Add("")
                                            lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                            lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                            lstFeedBack.Add("002")
                                            lstFeedBack.Add(String.Format("{0} ({1})", "Error de timbrado", ErrorMessage))
                                            lstFeedBack.Add("")
                                            ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                        End If

                                        ' Rethrowing as a plain Exception keeps only the message.
                                        ' Under DraroTro the row handler then sends another 002
                                        ' entry for the same row.
                                        Throw New Exception(ex.Message)
                                    End If
                                End Try

                                Try
                                    ' Booking errors are kept in msg instead of failing the row at
                                    ' once. The stamped CFD is therefore still recorded, printed,
                                    ' mailed and reported, and msg turns the row into an error
                                    ' only afterwards.
                                    If gGeneralConfig.CxCContabilizaAutomatica = True Then
                                        Dim cxcBAL As New Procesos.CLS_ContabilizaBAL()

                                        Dim bookId As Integer = infoSerie.BookId
                                        Dim folio As String = Operaciones.FolioNumber


                                        ' Income types are booked with ContabilizaFactura and
                                        ' egress types with ContabilizaNotaDeCredito, both from
                                        ' the document read back by serie and folio. Any other
                                        ' TipoCfd is not booked here.
                                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(infoSerie.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                            Dim bookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
                                            bookDocument = cxcBAL.ObtenInfoFACTURA(infoSerie.Serie, folio)
                                            cxcBAL.ContabilizaFactura("F", bookDocument)
                                        End If

                                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(infoSerie.OperationType).TipoCfd = TypeCFD.Egreso Then
                                            Dim bookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
                                            bookDocument = cxcBAL.ObtenInfoFACTURA(infoSerie.Serie, folio)
                                            cxcBAL.ContabilizaNotaDeCredito("F", bookDocument, Nothing, "")
                                        End If

                                    End If

                                Catch ex As Exception
                                    msg = ex.Message
                                End Try
                            Else


                                Dim tmpComprobanteRP As New CLS_ComprobanteInfo
                                Dim lstdoctos As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                                Dim RecpagoBAL As New Complementos.CLS_RecepcionPagosBAL

                                ' Looks for a comprobante stored under this row's serie and the
                                ' operation Id saved above.
                                tmpComprobante = ComprobantesBal.GetComprobante(infoSerie.Serie, Id)

                                If Not IsNothing(tmpComprobante) Then
                                    Dim tmpIsCanceladoSINTimbrar As Boolean = False
                                    ' An OperationType of 6 sets the flag passed as the last
                                    ' argument to CancelaComprobante; any other value passes
                                    ' False.
                                    If tmpComprobante.OperationType = 6 Then
                                        tmpIsCanceladoSINTimbrar = True
                                    End If
                                    ' Cancels with the row's MotivoCancelacion and
                                    ' FolioSustitucion, then books the cancellation from the
                                    ' result. This branch then continues to the recording,
                                    ' printing and final feedback below, as a stamped row does.
                                    Dim vResult As Integer = ComprobantesBal.CancelaComprobante(tmpComprobante, oInterfaseFile.MotivoCancelacion, oInterfaseFile.FolioSustitucion, tmpIsCanceladoSINTimbrar)
                                    ' FolioNumber is copied onto the operation before
                                    ' ContabilizaFactCancelada receives it.
                                    Operaciones.FolioNumber = tmpComprobante.FolioNumber
                                    ContabilizaFactCancelada(vResult, Operaciones)
                                Else
                                    ' With no comprobante under that Id, the operation just saved
                                    ' is deleted unless it is marked as generated. The
                                    ' cancellation is then looked for in the
                                    ' cancelled-comprobantes table by NumeroControl.
                                    If Not Operaciones.IsGenerated Then
                                        OperacionBal.Delete(Operaciones.BookId, Operaciones.Id)
                                    End If
                                    ' rowProductos is reused here for the matching cancelled rows.
                                    ' Quotes in the control number are doubled for the filter, and
                                    ' only the first match's UUID is used.
                                    rowProductos = ComprobantesBal.GetComprobantesCanceladosTable.Select(String.Format("noControl = '{0}'", Operaciones.NumeroControl.ToString().Replace("'", "''")))
                                    If rowProductos.Length > 0 Then
                                        tmpComprobante = ComprobantesBal.GetComprobante(rowProductos(0)("UUID").ToString())
                                    End If
                                    If Not IsNothing(tmpComprobante) Then
                                        Operaciones.FolioNumber = tmpComprobante.FolioNumber
                                        ' This cancellation passes no reason, no substitute folio
                                        ' and False as the last argument.
                                        Dim vResult = ComprobantesBal.CancelaComprobante(tmpComprobante, Nothing, Nothing, False)
                                        ContabilizaFactCancelada(vResult, Operaciones)

                                        'validaciones para DraroTro (incidencia 5483)
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ' Reports 001 with the cancelled comprobante's UUID,
                                            ' series, folio and stamp date. The row then also
                                            ' falls through to printing and to the final DraroTro
                                            ' entry below.
                                            Dim lstFeedBack As New List(Of String)
                                            lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                            lstFeedBack.Add(tmpComprobante.UUID)
                                            lstFeedBack.Add(tmpComprobante.FolioSeries)
                                            lstFeedBack.Add(tmpComprobante.FolioNumber)
                                            lstFeedBack.Add("001")
                                            lstFeedBack.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                            lstFeedBack.Add(tmpComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                            ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                        End If
                                    Else
                                        ' No comprobante was found by either route, so the row is
                                        ' recorded as processed without error. It is reported as
                                        ' 001 with the interface serie and folio, and it is
                                        ' written back here because Continue For skips the
                                        ' write-back after the Try.
                                        oInterfaseFile.IsError = False
                                        oInterfaseFile.FacturakProcesado = True
                                        m_InterfaseDAO.UpdateFeedBackInfo(oInterfaseFile)
                                        SetNewMensaje(dr, 888, False, "Procesado ...OK.")

                                        'validaciones para DraroTro (incidencia 5483)
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim lstFeedBack As New List(Of String)
                                            lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                            lstFeedBack.Add("")
                                            lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                            lstFeedBack.Add(row("NoFacturaFolio").ToString())
                                            lstFeedBack.Add("001")
                                            lstFeedBack.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                            lstFeedBack.Add("")
                                            ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                        End If

                                        Continue For
                                    End If
                                End If

                            End If


                            ' New CFDs and cancelled comprobantes share the same recording from
                            ' tmpComprobante. Example: series A with folio 15 gives
                            ' FacturakSerieFolio A15.
                            oInterfaseFile.IsGenerated = True
                            oInterfaseFile.FacturakFolio = tmpComprobante.FolioNumber
                            oInterfaseFile.FacturakSerie = tmpComprobante.FolioSeries
                            oInterfaseFile.FacturakSerieFolio = (tmpComprobante.FolioSeries & tmpComprobante.FolioNumber)
                            oInterfaseFile.FacturakXml = tmpComprobante.CFDXML
                            oInterfaseFile.FacturakFhaHoraCFD = tmpComprobante.InvoiceDate
                            oInterfaseFile.FacturakUUID = tmpComprobante.UUID

                            SetNewMensaje(dr, 2, True, "Sello generado correctamente(4)")

                            ' The process name is sent only for DraroTro; SendByMail3 receives it
                            ' together with the source file name.
                            Dim msg_importacion As String = ""
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                msg_importacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString()
                            End If
                            ' Impresion y envio de CFD
                            SetNewMensaje(dr, 3, False, "Imprimiendo comprobante (5)")
                            ' The type of the resulting comprobante selects copies, mail and print
                            ' switches, and printers. Income uses the Factura settings plus the
                            ' auxiliary printer, and egress uses the Nota settings. Any other type
                            ' is always mailed and printed on the invoice printer.
                            Select Case New CLS_TipoComprobanteBAL().GetTipoComprobante(tmpComprobante.OperationType).TipoCfd
                                Case TypeCFD.Ingreso
                                    ' A copy count above 1 on the operation wins; 0 or 1 falls
                                    ' back to the configured count. Example: Impresiones 3 prints
                                    ' three copies, while Impresiones 1 uses
                                    ' NumberOfCopiesFactura.
                                    If Operaciones.Impresiones > 1 Then
                                        tmpComprobante.Impresiones = Operaciones.Impresiones
                                    Else
                                        tmpComprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                    End If
                                    ComprobantesBal.SendByMail3(tmpComprobante, Operaciones, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, msg_importacion, row("FacturakFileNameTXT").ToString())
                                Case TypeCFD.Egreso
                                    If Operaciones.Impresiones > 1 Then
                                        tmpComprobante.Impresiones = Operaciones.Impresiones
                                    Else
                                        tmpComprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    End If
                                    ComprobantesBal.SendByMail3(tmpComprobante, Operaciones, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", msg_importacion, row("FacturakFileNameTXT").ToString())
                                Case Else
                                    ComprobantesBal.SendByMail3(tmpComprobante, Operaciones, True, True, gSystemConfig.PrinterNameFacturas, "", msg_importacion, row("FacturakFileNameTXT").ToString())
                            End Select

                            SetNewMensaje(dr, 3, True, "Impresión/Envio de forma correcta(5)")

                            'validaciones para DraroTro (incidencia 5483)
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ' Success entry with UUID, series, folio and stamp date from
                                ' tmpComprobante. For the other processes, the record and
                                ' comprobante are passed instead of a list.
                                Dim lstFeedBack As New List(Of String)
                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                lstFeedBack.Add(tmpComprobante.UUID)
                                lstFeedBack.Add(tmpComprobante.FolioSeries)
                                lstFeedBack.Add(tmpComprobante.FolioNumber)
                                lstFeedBack.Add("001")
                                lstFeedBack.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                lstFeedBack.Add(tmpComprobante.FechaTimbrado.ToString("yyyy/MM/dd"))
                                ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                            Else
                                ExecuteFeedBackProcess(oInterfaseFile, tmpComprobante, Nothing)
                            End If

                            ' Marked as processed before msg is checked. If msg is thrown next,
                            ' the row handler overwrites these fields with the error.
                            oInterfaseFile.IsError = False
                            oInterfaseFile.FacturakProcesado = True
                            oInterfaseFile.FacturakErrorMessage = ""


                            Dim pr As String = ""
                            If (tmpComprobante.PrintRule IsNot Nothing) Then
                                ' Appends the print rule to the final status, plus a star when
                                ' NumeroControl contains ***. Example: rule Local on printer P1
                                ' with control X***9 gives "Procesado ...OK (Local/P1).*".
                                pr = String.Format(" ({0}/{1})", tmpComprobante.PrintRule.Nombre.Trim, tmpComprobante.PrintRule.PrinterName.Trim)
                            End If
                            If Not String.IsNullOrEmpty(msg) Then
                                Throw New Exception(msg)
                            Else
                                SetNewMensaje(dr, 888, False, String.Format("Procesado ...OK{0}.{1}", pr, IIf(InStr(tmpComprobante.NumeroControl, "***") <> 0, "*", "")))
                            End If


                        Catch ex As Exception
                            ' Catches every failure of the invoice row. For the
                            ' DraroTro_To_Facturak import it sends a 002 feedback built from
                            ' whatever tmpComprobante already holds, so a failure after stamping
                            ' still reports the UUID and folio.
                            Dim ErrorMessage As String = ""
                            'validaciones para DraroTro (incidencia 5483)
                            If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then

                                ErrorMessage = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "") _
                                                .Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "") _
                                                .Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "") _
                                                .Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")

                                Dim lstFeedBack As New List(Of String)
                                Dim strUUID As String = ""
                                Dim strSerie As String = ""
                                Dim strNoControl As String = ""
                                Dim strFechaTimbrado As String = ""
                                ' Each field stays empty unless the comprobante holds it. A
                                ' failure before stamping therefore sends an entry with blank
                                ' UUID, series, folio and date.
                                If Not tmpComprobante Is Nothing Then
                                    If Not String.IsNullOrEmpty(tmpComprobante.UUID) Then
                                        strUUID = tmpComprobante.UUID
                                    End If
                                    If Not String.IsNullOrEmpty(tmpComprobante.FechaTimbrado) Then
                                        strFechaTimbrado = tmpComprobante.FechaTimbrado.ToString("yyyy/MM/dd")
                                    End If
                                    If Not String.IsNullOrEmpty(tmpComprobante.FolioSeries) Then
                                        strSerie = tmpComprobante.FolioSeries
                                    End If
                                    If Not String.IsNullOrEmpty(tmpComprobante.FolioNumber) Then
                                        strNoControl = tmpComprobante.FolioNumber
                                    End If
                                End If

                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                lstFeedBack.Add(strUUID)
                                lstFeedBack.Add(strSerie)
                                lstFeedBack.Add(strNoControl)
                                lstFeedBack.Add("002")
                                ' The label becomes "Error al contabilizar" only when the cleaned
                                ' message contains ContabilizaFactura. Every other failure is
                                ' labelled "Error de timbrado".
                                lstFeedBack.Add(String.Format("{0} ({1})", If(ErrorMessage.Contains("ContabilizaFactura"), "Error al contabilizar", "Error de timbrado"), ErrorMessage))
                                lstFeedBack.Add(strFechaTimbrado)
                                ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                            End If


                            ' Identifies the interface row in the error mail, using the record as
                            ' it stood when the failure happened.
                            Dim msgAdicional As String = String.Format("FacturaEncabezado_ID:{0}  Serie:{1}  NoControl:{2}",
                                                                        oInterfaseFile.Id,
                                                                        oInterfaseFile.FolioSerie,
                                                                        oInterfaseFile.NumeroControl)

                            ' The exception is wrapped into a CoreException with the row details
                            ' only while the record is not yet flagged as an error; otherwise the
                            ' original exception is kept.
                            If Not oInterfaseFile.IsError Then
                                ex = New CoreException(ex.Message, msgAdicional)
                            End If

                            ' The record is flagged both processed and in error, so the write-back
                            ' after this handler stores the failure with its message.
                            oInterfaseFile.IsError = True
                            SetNewMensaje(dr, 999, True, ex.Message)
                            oInterfaseFile.FacturakProcesado = True
                            oInterfaseFile.IsError = True
                            oInterfaseFile.FacturakErrorMessage = ex.Message

                            ' The record goes to the CoreException error helpers for its files,
                            ' and the message with the row details goes out as the error mail.
                            CoreException.CoreException_MoverArchivosProcesados_AError(oInterfaseFile)
                            CoreException.CoreException_EnviarCorreoError(msgAdicional, ex.Message)
                        End Try

                        Try
                            ' Every invoice row that did not leave through Continue For is written
                            ' back here, whether it succeeded or failed. SimpleUpdate on the Id is
                            ' the fallback when this write fails.
                            m_InterfaseDAO.UpdateFeedBackInfo(oInterfaseFile)
                        Catch ex As Exception
                            m_InterfaseDAO.SimpleUpdate(oInterfaseFile.Id)
                            SetNewMensaje(dr, 999, True, ex.Message)
                        End Try


                    Next

                    'REALIZA PROCESO DE PAGOS
                    Dim DbBal As New CLS_ConfiguracionBAL
                    Dim gSystemConfigInfoTemp As New CLS_ConfiguracionInfo
                    ' The interface's own configuration is loaded fresh for the payment loop. Its
                    ' SavePrepago flag decides, in the payment handler, whether a failed stamping
                    ' leaves a prepayment behind.
                    gSystemConfigInfoTemp = DbBal.LoadConfiguracionInterfase()

                    ' These are declared once per pass; savePagCube, Timbrado and pagoUUID are reset
                    ' for every payment row.
                    Dim savePagCube As Boolean = False
                    Dim Timbrado As Boolean = False
                    Dim pagoUUID As String = String.Empty
                    ' ReceptorEmail and LinkFactura are declared once per pass and set only on the
                    ' insertion path of a payment.
                    Dim ReceptorEmail As String = Nothing
                    Dim LinkFactura As String = ""

                    ' A separate DAO for payments on the same interface connection; its
                    ' FacturakConnectionString is switched per row, like the invoice DAO's.
                    Dim m_InterfasePAGODAO = New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                    ' Pending payment rows; a Nothing or empty table leads straight to the pause
                    ' at the end of the pass.
                    Dim dt2 As DataTable = m_InterfasePAGODAO.GetInvoicesToProcessPago()

                    If Not dt2 Is Nothing Then
                        If dt2.Rows.Count > 0 Then

                            For Each row As DataRow In dt2.Rows
                                ' These per-row objects are declared before the Try so the handler
                                ' can pass them to SavePrePago.
                                Dim lstArgs As New List(Of EntityObjects.Complementos.CLS_Pago)
                                Dim RecepcionPagosBAL As New Complementos.CLS_RecepcionPagosBAL
                                Dim Operaciones As New CLS_OperacionInfo
                                Dim OperacionBal As New CLS_OperacionBAL
                                Dim Id As Integer = 0
                                ' Reset for each payment so the handler's prepayment test reflects
                                ' only this row's stamping.
                                savePagCube = False
                                Timbrado = False
                                pagoUUID = String.Empty
                                Try
                                    ' A first record holding only NUM_DOC, so even an early
                                    ' failure has an Id for the write-back.
                                    oInterfaseFile = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                    If Not IsDBNull(row("NUM_DOC")) Then
                                        oInterfaseFile.Id = CInt(row("NUM_DOC"))
                                    End If
                                    'Obteniendo la Configuracion Regional de Facturak.
                                    gSystemConfig = GetCompanyFacturakDatabasePago(row, configs)

                                    If (Not gSystemConfig Is Nothing) Then
                                        PROCNASA.[GLOBAL].CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                        SystemConnectionStrin = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                                        m_InterfasePAGODAO.FacturakConnectionString = SystemConnectionStrin
                                    Else
                                        Throw New Exception("No fue posible cargar la configuracion general de Facturak.")
                                    End If

                                    ' The receipt and operation helpers, and the general-config
                                    ' loader below, are all given the company connection string
                                    ' explicitly.
                                    RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL With {
                                        .ConnectionString = SystemConnectionStrin
                                    }
                                    OperacionBal = New CLS_OperacionBAL With {
                                        .ConnectionString = SystemConnectionStrin
                                    }

                                    'Validando Vesion de CDFI en Configuracion General.
                                    Dim ConfigBal As New CLS_GeneralConfigBAL With {
                                        .ConnectionString = SystemConnectionStrin
                                    }
                                    ' Reloaded from the company database for every payment. The
                                    ' later checks of CFDVersion, SINF, automatic booking,
                                    ' Zalrevik and acuse settings read this copy.
                                    gGeneralConfig = ConfigBal.LoadGeneralConfiguracion

                                    ' Payments are stamped only under CFDI 3.3 or 4.0; any other
                                    ' version fails the row.
                                    If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                        Throw New Exception(String.Format("El proyecto de Facturak para la empresa {0} no tiene CFDI versión 3.3", row("EmisorRFC")))
                                    End If

                                    If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                        Continue For
                                    End If

                                    'Insertando Pago
                                    If IsDBNull(row("Estatus")) OrElse row("Estatus") <> "C" Then

                                        ' The payment serie is always the configured default,
                                        ' never a value from the row.
                                        Dim PagoSerie As String = gGeneralConfig.SeriePAGDefault
                                        ' A second, fuller record replaces the first one, and its
                                        ' Id is set again from ObjPagoInfo below.
                                        oInterfaseFile = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                        '' Guardando el Pago
                                        Dim ObjPagoInfo As New EntityObjects.Complementos.CLS_Pago
                                        Dim ObjClienteInfo As New CLS_ClienteInfo
                                        Dim ObjProductoInfo As New CLS_ProductoInfo
                                        Dim ObjSurcursalInfo As New CLS_SurcursalInfo
                                        Dim objSucursalDAO As New CLS_SucursalDAO
                                        Dim oOperacionDAO As New CLS_OperacionDAO
                                        Dim ComprobanteInfo As New CLS_ComprobanteInfo
                                        Dim SerieDocumento As New CLS_SerieInfo
                                        Dim serieBal As New CLS_SerieBAL
                                        Dim lstDatos As List(Of String)
                                        Dim ClienteId As Integer = 0
                                        Dim contador As Integer
                                        Dim SaldoTotal As Double
                                        Dim OperacionId As Integer
                                        Dim lstOperaciones As List(Of CLS_OperacionInfo)
                                        Dim CfdPago As CLS_ComprobanteInfo
                                        Dim importMsg As String

                                        ' The row fails when it has no CuentaPago and no default
                                        ' account is found for C001. Because And does not
                                        ' short-circuit, the lookup is made even when CuentaPago
                                        ' is present.
                                        If IsDBNull(row("CuentaPago")) And String.IsNullOrEmpty(New CLS_RecepcionPagosDAO().VerificaCtaContable("C001")) Then
                                            Throw New Exception("No se declaró CuentaPago en el archivo y CtaContable default no encontrada en la configuración general")
                                        End If

                                        ObjPagoInfo.Id = IIf(Not IsDBNull(row("NUM_DOC")), row("NUM_DOC"), "")
                                        ' A missing CuentaPago falls back to the account found for
                                        ' C001, which is looked up a second time here.
                                        ObjPagoInfo.CuentaPago = IIf(Not IsDBNull(row("CuentaPago")), row("CuentaPago"), New CLS_RecepcionPagosDAO().VerificaCtaContable("C001"))
                                        ObjPagoInfo.RFC = IIf(Not IsDBNull(row("RFC")), row("RFC"), "")
                                        ' FechaPago is stored as text in yyyy-MM-ddTHH:mm:ss;
                                        ' without a value, the current time is used.
                                        ObjPagoInfo.FechaPago = If(Not IsDBNull(row("FechaPago")), Convert.ToDateTime(row("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), Convert.ToDateTime(Now).ToString("yyyy-MM-ddTHH:mm:ss"))
                                        ObjPagoInfo.NoDeControl = IIf(Not IsDBNull(row("NoDeControl")), row("NoDeControl").ToString(), "")
                                        Operaciones.Receptor.Email = IIf(Not IsDBNull(row("ReceptorEmail")), row("ReceptorEmail"), "")
                                        ReceptorEmail = Operaciones.Receptor.Email
                                        LinkFactura = IIf(Not IsDBNull(row("FacturakFileNameTXT")), row("FacturakFileNameTXT"), "")

                                        oInterfaseFile.Id = ObjPagoInfo.Id
                                        oInterfaseFile.RfcEmisor = IIf(Not IsDBNull(row("EmisorRFC")), row("EmisorRFC"), ObjPagoInfo.RFC)
                                        oInterfaseFile.Serie.Serie = PagoSerie
                                        oInterfaseFile.FechaFactura = ObjPagoInfo.FechaPago
                                        oInterfaseFile.NumeroControl = IIf(Not IsDBNull(row("NoDeControl")), row("NoDeControl").ToString().Trim(), "")
                                        oInterfaseFile.FolioSerie = PagoSerie
                                        ' Null or False means the payment is not editable and will
                                        ' be stamped; True makes it a prepayment.
                                        oInterfaseFile.esEditable = If(IsDBNull(row("EsEditable")) OrElse row("EsEditable") = False, False, True)

                                        dr = SetNewMensaje(oInterfaseFile, 0, False, "Procesando archivo (0).")

                                        If Not gGeneralConfig Is Nothing Then
                                            ' Payments need a SINF project. An IdSINFProject of 0
                                            ' or below gives a 014 entry under DraroTro and fails
                                            ' the row, and a missing general configuration fails
                                            ' it as well.
                                            If gGeneralConfig.IdSINFProject <= 0 Then
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim lstFeedBack As New List(Of String)
                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add("014")
                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en SINF", "No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos."))
                                                    lstFeedBack.Add("")
                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                End If
                                                Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos.")
                                            End If
                                        Else
                                            Throw New Exception("No fue posible cargar la configuración general de facturak.")
                                        End If

                                        If gGeneralConfig.IdSINFProject > 0 Then
                                            gSinfConnectionString = GetSinfConnectionString()
                                        End If

                                        ' The invoice behind the payment must already have been
                                        ' processed. Otherwise the row gets status 999, a 015
                                        ' entry under DraroTro, and fails.
                                        If Not m_InterfasePAGODAO.GetInvoiceProcessedFAC2PAG(CStr(ObjPagoInfo.Id), SystemConnectionStrin) Then
                                            SetNewMensaje(dr, 999, True, "El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim lstFeedBack As New List(Of String)
                                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add("015")
                                                lstFeedBack.Add(String.Format("{0} ({1})", "Error en el Folio y/o Serie", "El Folio y/o Serie de la factura relacionada a este pago podría no existir."))
                                                lstFeedBack.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                            End If
                                            Throw New Exception("El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                        End If

                                        SetNewMensaje(dr, 888, True, "Obteniendo información de archivo (1).")
                                        ' Header and related documents are read through
                                        ' m_InterfaseDAO, the DAO of this pass's invoice loop; the
                                        ' other payment calls use m_InterfasePAGODAO.
                                        ObjPagoInfo = m_InterfaseDAO.GetGenericSQLOperationPago(ObjPagoInfo)
                                        ObjPagoInfo.Documentos = m_InterfaseDAO.GetGenericSQLOperationPagoDetail(CStr(ObjPagoInfo.Id))

                                        ' The payment's free-text and numeric extras, relation
                                        ' data and client id are copied onto the record, so
                                        ' SetValuesToOperation carries them into the operation.
                                        oInterfaseFile.Observaciones1 = ObjPagoInfo.Observaciones
                                        oInterfaseFile.Observaciones2 = ObjPagoInfo.Observaciones2
                                        oInterfaseFile.Observaciones3 = ObjPagoInfo.Observaciones3
                                        oInterfaseFile.Observaciones4 = ObjPagoInfo.Observaciones4
                                        oInterfaseFile.Observaciones5 = ObjPagoInfo.Observaciones5
                                        oInterfaseFile.Observaciones6 = ObjPagoInfo.Observaciones6
                                        oInterfaseFile.Observaciones7 = ObjPagoInfo.Observaciones7
                                        oInterfaseFile.Observaciones8 = ObjPagoInfo.Observaciones8
                                        oInterfaseFile.Observaciones9 = ObjPagoInfo.Observaciones9
                                        oInterfaseFile.Observaciones10 = ObjPagoInfo.Observaciones10
                                        oInterfaseFile.ExtraNumerico1 = ObjPagoInfo.Extranumerico
                                        oInterfaseFile.ExtraNumerico2 = ObjPagoInfo.Extranumerico2
                                        oInterfaseFile.ExtraNumerico3 = ObjPagoInfo.Extranumerico3
                                        oInterfaseFile.ExtraNumerico4 = ObjPagoInfo.Extranumerico4
                                        oInterfaseFile.ExtraNumerico5 = ObjPagoInfo.Extranumerico5
                                        oInterfaseFile.ExtraNumerico6 = ObjPagoInfo.Extranumerico6
                                        oInterfaseFile.ExtraNumerico7 = ObjPagoInfo.Extranumerico7
                                        oInterfaseFile.ExtraNumerico8 = ObjPagoInfo.Extranumerico8
                                        oInterfaseFile.ExtraNumerico9 = ObjPagoInfo.Extranumerico9
                                        oInterfaseFile.ExtraNumerico10 = ObjPagoInfo.Extranumerico10
                                        oInterfaseFile.TipoRelacionCFDIRelacionado = ObjPagoInfo.TipoRelacionCFDIRelacionado
                                        oInterfaseFile.UUIDCFDIRelacionado = ObjPagoInfo.UUIDCFDIRelacionado
                                        oInterfaseFile.IDCliente = ObjPagoInfo.IDCliente

                                        Operaciones.NumeroControl = row("NoDeControl").ToString().Trim()
                                        Operaciones.Receptor.Rfc = ObjPagoInfo.RFC
                                        ' Editable payments are saved as not generated; all others
                                        ' as generated.
                                        If oInterfaseFile.esEditable Then
                                            Operaciones.IsGenerated = False
                                        Else
                                            Operaciones.IsGenerated = True
                                        End If

                                        ' Same client lookup as for invoices. ClienteId keeps the
                                        ' match so it can be put back after SetValuesToOperation
                                        ' and again after CreateOperacionPago rebuilds the
                                        ' operation.
                                        If oInterfaseFile.IDCliente = 0 Then
                                            ObjClienteInfo = ClienteBAL.GetClienteByRfc(Operaciones.Receptor.Rfc)
                                            If (Not ObjClienteInfo Is Nothing) Then
                                                Operaciones.IDCliente = ObjClienteInfo.Id
                                                oInterfaseFile.IDCliente = ObjClienteInfo.Id
                                                ClienteId = ObjClienteInfo.Id
                                            End If
                                        Else
                                            ObjClienteInfo = ClienteBAL.GetClienteByRfcClave(Operaciones.Receptor.Rfc, oInterfaseFile.IDCliente)
                                            If (Not ObjClienteInfo Is Nothing) Then
                                                Operaciones.IDCliente = ObjClienteInfo.Id
                                                oInterfaseFile.IDCliente = ObjClienteInfo.Id
                                                ClienteId = ObjClienteInfo.Id
                                            End If
                                        End If

                                        ' No client matched: status 999, a 009 entry under
                                        ' DraroTro, and the row fails.
                                        If ObjClienteInfo Is Nothing Then
                                            SetNewMensaje(dr, 999, True, "No se encontró el cliente en el catálogo de clientes.")
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim lstFeedBack As New List(Of String)
                                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add("009")
                                                lstFeedBack.Add(String.Format("{0} ({1})", "Error en el cliente, capturado en encabezado", "No se encontró al cliente en el catálogo de clientes o no se pudo dar de alta."))
                                                lstFeedBack.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                            End If
                                            Throw New Exception("No se encontró el cliente en el catálogo de clientes.")
                                        End If

                                        ' A client without an accounting account gets one before
                                        ' the payment is built.
                                        If String.IsNullOrEmpty(ObjClienteInfo.CveCtaContable) Then
                                            CreateCuentaContable("C", ObjClienteInfo.Id)
                                        End If

                                        ' For every related document, each detail product listed
                                        ' as lacking an account gets one, with the detail row's
                                        ' NUM_DOC passed as the id. The no-account table is read
                                        ' once per payment, and the filter doubles single quotes
                                        ' as above.
                                        If ObjPagoInfo.Documentos.Count > 0 Then
                                            Dim rowProductos As DataRow() = Nothing
                                            Dim tableProductos As DataTable = Nothing
                                            tableProductos = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                            For indiceDocumento As Integer = 0 To ObjPagoInfo.Documentos.Count - 1
                                                Dim tableDetalle As DataTable = m_InterfasePAGODAO.GetCveProdPagoDET(CStr(ObjPagoInfo.Id), ObjPagoInfo.Documentos(indiceDocumento).Serie, SystemConnectionStrin)
                                                If tableDetalle IsNot Nothing AndAlso tableDetalle.Rows.Count > 0 Then
                                                    For Each rowDetalle As DataRow In tableDetalle.Rows
                                                        rowProductos = tableProductos.Select("Clave='" & CStr(rowDetalle("ClaveProducto")).Replace("'", "''") & "'")
                                                        If Not IsNothing(rowProductos) AndAlso rowProductos.Length > 0 Then
                                                            CreateCuentaContable("P", CInt(rowDetalle("NUM_DOC")))
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If

                                        SetNewMensaje(dr, 888, True, "Obteniendo informacion de folios (1.2)")
                                        If gGeneralConfig.IdSINFProject > 0 Then
                                            gSinfConnectionString = GetSinfConnectionString()
                                        ElseIf Not String.IsNullOrEmpty(GetSatelliteAlert("CxC")) Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim lstFeedBack As New List(Of String)
                                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add("016")
                                                lstFeedBack.Add(String.Format("{0} ({1})", "Error conexión con el proyecto CxC", "No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago."))
                                                lstFeedBack.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                            End If
                                            Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                                        End If

                                        ' infoSerie becomes the catalog entry of the default
                                        ' payment serie; the first operation save uses it.
                                        infoSerie = oInterfaseFile.Serie
                                        infoSerie = serieBal.GetSeriesBySerie(infoSerie.Serie)
                                        contador = 0
                                        SaldoTotal = 0

                                        ' contador advances in step with the For Each, so the
                                        ' indexed writes go to the document currently being
                                        ' enumerated.
                                        For Each documento As EntityObjects.Complementos.CLS_DoctoRelacionado In ObjPagoInfo.Documentos
                                            SerieDocumento = serieBal.GetSeriesBySerie(documento.Serie)
                                            Dim saldo As Double
                                            If SerieDocumento Is Nothing Then
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim lstFeedBack As New List(Of String)
                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add("017")
                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error en serie documentos relacionados", "La serie del documento relacionado no existe."))
                                                    lstFeedBack.Add("")
                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                End If
                                                Throw New Exception(String.Format("La serie {0} no existe", documento.Serie))
                                            End If

                                            ' With an IdDocumento, the operation data is looked up
                                            ' by it. Otherwise it is looked up by NoControl and
                                            ' IdDocumento is filled from position 2 of the result,
                                            ' with an empty value giving code 018. Positions 5, 6
                                            ' and 8 feed ResidenciaFiscal, NumRegIdTrib and the
                                            ' order number.
                                            If Not String.IsNullOrWhiteSpace(documento.IdDocumento) Then
                                                lstDatos = GetOperations(documento.IdDocumento, CStr(SerieDocumento.BookId), SerieDocumento.Serie, SystemConnectionStrin)
                                                ObjPagoInfo.Documentos(contador).ResidenciaFiscal = lstDatos(5)
                                                ObjPagoInfo.Documentos(contador).NumRegIdTrib = lstDatos(6)
                                                If Not String.IsNullOrEmpty(lstDatos(8)) Then
                                                    ' Order numbers of the related documents are joined
                                                    ' with "|". Example: A and then B give A|B, and an
                                                    ' empty value adds nothing.
                                                    oInterfaseFile.NumeroOrden += IIf(String.IsNullOrEmpty(oInterfaseFile.NumeroOrden), lstDatos(8), "|" & lstDatos(8))
                                                End If
                                            Else
                                                lstDatos = GetOperationsByNoControl(documento.NoControl, CStr(SerieDocumento.BookId), SerieDocumento.Serie, SystemConnectionStrin)
                                                ObjPagoInfo.Documentos(contador).IdDocumento = lstDatos(2)
                                                ObjPagoInfo.Documentos(contador).ResidenciaFiscal = lstDatos(5)
                                                ObjPagoInfo.Documentos(contador).NumRegIdTrib = lstDatos(6)
                                                If Not String.IsNullOrEmpty(lstDatos(8)) Then
                                                    oInterfaseFile.NumeroOrden += IIf(String.IsNullOrEmpty(oInterfaseFile.NumeroOrden), lstDatos(8), "|" & lstDatos(8))
                                                End If
                                                If ObjPagoInfo.Documentos(contador).IdDocumento = "" Then
                                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                        Dim lstFeedBack As New List(Of String)
                                                        lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                        lstFeedBack.Add("")
                                                        lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                        lstFeedBack.Add("")
                                                        lstFeedBack.Add("018")
                                                        lstFeedBack.Add(String.Format("{0} ({1})", "Error UUID Factura relacionada", "La factura relacionada no tiene UUID."))
                                                        lstFeedBack.Add("")
                                                        ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                    End If
                                                    Throw New Exception(String.Format("La factura relacionada [{0}] no tiene UUID", documento.NoControl))
                                                End If
                                            End If
                                            contador += 1

                                            ' The balance comes from GetSaldoFacturak with
                                            ' positions 2, 4 and 7 of the lookup. Position 7 is
                                            ' parsed as a Decimal under es-MX.
                                            saldo = Convert.ToDouble(GetSaldoFacturak(lstDatos(2), lstDatos(4), CDec(lstDatos(7))))
                                            SaldoTotal += saldo

                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                ' DraroTro also checks the paid amount, previous
                                                ' balance, remaining balance and installment number
                                                ' of the document against position 7. Any message
                                                ' returned gives code 030 and fails the row.
                                                Dim mensajeValidacion As String = GetValidaCantidadesPagadas(lstDatos(2), CDec(lstDatos(7)), CDec(documento.ImpPagado), CDec(documento.ImpSaldoAnt), CDec(documento.ImpSaldoInsoluto), CInt(documento.NumParcialidad))
                                                If Not String.IsNullOrEmpty(mensajeValidacion) Then
                                                    Dim lstFeedBack As New List(Of String)
                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add("030")
                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error al validar cantidades a pagar en el detalle del pago", mensajeValidacion))
                                                    lstFeedBack.Add("")
                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                    Throw New Exception(mensajeValidacion)
                                                End If
                                            End If

                                            ' A balance of 0 or less means the invoice is fully
                                            ' paid: code 019 under DraroTro, and the row fails.
                                            ' The message shows the client account, the folio from
                                            ' position 3 and the balance formatted as currency.
                                            If saldo <= 0 Then
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim lstFeedBack As New List(Of String)
                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add("019")
                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error Factura pagada", "Se selecciono al menos una factura pagada en su totalidad."))
                                                    lstFeedBack.Add("")
                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                End If
                                                Throw New Exception(String.Format("Se selecciono al menos una factura pagada en su totalidad. Cliente: {0}, Folio: {1}, Saldo: {2:c2}", ObjClienteInfo.CveCtaContable, lstDatos(3), saldo))
                                            End If
                                        Next

                                        ' The header's residency and tax id come from the first
                                        ' related document. A payment with no documents fails here
                                        ' with an index error, which the handler reports.
                                        oInterfaseFile.ResidenciaFiscal = ObjPagoInfo.Documentos(0).ResidenciaFiscal
                                        oInterfaseFile.NumRegIdTrib = ObjPagoInfo.Documentos(0).NumRegIdTrib

                                        SetNewMensaje(dr, 1, False, "Guardando información de documento (1.3)")
                                        SetValuesToOperation(oInterfaseFile, Operaciones)
                                        Dim DataBasePago As String = PROCNASA.[GLOBAL].CONFIG.DbSystem
                                        If ClienteId > 0 Then
                                            Operaciones.IDCliente = ClienteId
                                        End If
                                        ' First save: the payment operation under the default
                                        ' payment serie, with its Id kept in OperacionId.
                                        OperacionId = OperacionBal.Save(infoSerie, Operaciones)
                                        Operaciones.Id = OperacionId
                                        Operaciones.Serie = infoSerie
                                        SetNewMensaje(dr, 1, True, "Información almacenada correctamente(1.3)")

                                        SetNewMensaje(dr, 888, False, "Llenando Operación (2)")
                                        lstOperaciones = New List(Of CLS_OperacionInfo)
                                        ' Only one operation, read from the interface payment over
                                        ' the interface connection string, is placed in
                                        ' lstOperaciones, and everything below reads index 0.
                                        lstOperaciones.Add(OperacionBal.GetOperacionByComprobantePago(CStr(ObjPagoInfo.Id), GenericSQLConnectionString))
                                        lstArgs.Add(ObjPagoInfo)

                                        ' The operation's branch must exist to supply the
                                        ' ExpedidoEn postal code; otherwise the row gets code 020
                                        ' and fails.
                                        ObjSurcursalInfo = objSucursalDAO.GetSucursal(lstOperaciones(0).Sucursal.Id)
                                        If ObjSurcursalInfo Is Nothing Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim lstFeedBack As New List(Of String)
                                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                lstFeedBack.Add("")
                                                lstFeedBack.Add("020")
                                                lstFeedBack.Add(String.Format("{0} ({1})", "Error en sucursal", "No se puede encontrar la sucursal."))
                                                lstFeedBack.Add("")
                                                ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                            End If
                                            Throw New Exception(String.Format("No se puede encontrar la sucursal [{0}]", lstOperaciones(0).Sucursal.Id))
                                        End If

                                        ' The branch postal code is trimmed, and usage, residency
                                        ' and tax id fall back to empty strings rather than
                                        ' Nothing.
                                        lstOperaciones(0).ExpedidoEn.CodigoPostal = ObjSurcursalInfo.CodigoPostal.ToString().Trim()
                                        lstOperaciones(0).UsoCFDI = IIf(String.IsNullOrEmpty(ObjClienteInfo.UsoCFDI), "", ObjClienteInfo.UsoCFDI)
                                        lstOperaciones(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(oInterfaseFile.ResidenciaFiscal), "", oInterfaseFile.ResidenciaFiscal)
                                        lstOperaciones(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(oInterfaseFile.NumRegIdTrib), "", oInterfaseFile.NumRegIdTrib)

                                        ' CreateOperacionPago builds a new payment operation from
                                        ' the postal code, receptor, residency, relation UUID and
                                        ' control number. The Id, regimen, fiscal domicile and
                                        ' client id are therefore put back on it right after.
                                        Operaciones = RecepcionPagosBAL.CreateOperacionPago(lstOperaciones(0).ExpedidoEn.CodigoPostal.ToString().Trim(), lstOperaciones(0).Receptor.Rfc.ToString().Trim(), lstOperaciones(0).Receptor.RazonSocial.ToString().Trim(), lstOperaciones(0).ResidenciaFiscal, lstOperaciones(0).NumRegIdTrib, lstOperaciones(0).UUIDCFDIRelacionado.ToString().Trim(), lstOperaciones(0).NumeroControl, lstOperaciones(0), "", "", "")
                                        Operaciones.Id = OperacionId
                                        Operaciones.Receptor.RegimenFiscalReceptor = lstOperaciones(0).Receptor.RegimenFiscalReceptor
                                        If ObjClienteInfo.DomicilioFical IsNot Nothing Then
                                            Operaciones.Receptor.DomicilioFical = ObjClienteInfo.DomicilioFical
                                        End If
                                        If ClienteId > 0 Then
                                            Operaciones.IDCliente = ClienteId
                                        End If
                                        ' Second save, with the rebuilt operation carrying
                                        ' OperacionId. Its returned Id is what the handler passes
                                        ' to SavePrePago.
                                        Id = OperacionBal.Save(Operaciones)

                                        Dim cfdBal As New CLS_ComprobanteBAL
                                        CfdPago = New CLS_ComprobanteInfo
                                        ' lstArgs(0) is the same object as ObjPagoInfo, so from
                                        ' here its Id is 0 until RecepcionPagosBAL.Save assigns a
                                        ' new one.
                                        lstArgs(0).Id = 0

                                        ' savePagCube is True only from here until stamping
                                        ' succeeds. That is the window in which the handler may
                                        ' save a prepayment for a failure.
                                        If Not oInterfaseFile.esEditable Then
                                            savePagCube = True
                                            SetNewMensaje(dr, 2, False, "Generando sello digital CFD (3)")
                                            oAddenda = GetAddendaToOperacion(Operaciones)
                                            Dim SerieComprobante As CLS_SerieInfo
                                            Try
                                                ' Exactly one of the CFDI 3.3 and 4.0 converters
                                                ' runs, since the version was restricted to those
                                                ' two earlier.
                                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                                    CfdPago = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(Operaciones, RecepcionPagosBAL.ConvertPagotoCFDPago(lstArgs), Nothing, Nothing)
                                                End If
                                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                    CfdPago = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(Operaciones, RecepcionPagosBAL.ConvertPagotoCFDPago40(lstArgs), Nothing, Nothing)
                                                End If
                                            Catch ex As Exception
                                                ' Same message cleanup and 002 entry as for
                                                ' invoices. The rethrow then reaches the payment
                                                ' handler, which sends its own 002 entry and may
                                                ' save a prepayment.
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim ErrorMessage As String = ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "") _
                                                        .Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "") _
                                                        .Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "") _
                                                        .Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")

                                                    Dim lstFeedBack As New List(Of String)
                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add(oInterfaseFile.Serie.Serie)
                                                    lstFeedBack.Add("")
                                                    lstFeedBack.Add("002")
                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error de timbrado", ErrorMessage))
                                                    lstFeedBack.Add("")
                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                End If
                                                Throw New Exception(ex.Message)
                                            End Try

                                            ' Stamping succeeded, so no later failure of this
                                            ' payment leads to a prepayment.
                                            Timbrado = True
                                            savePagCube = False
                                            pagoUUID = CfdPago.UUID
                                            ' The stamped CFD's BookId is stored on the operation
                                            ' before its status is updated to generated.
                                            Operaciones.BookId = CfdPago.OperationBookId
                                            SetNewMensaje(dr, 2, True, "Sello digital CFD Generado(3)")

                                            Dim operacionDAOPago As New CLS_OperacionDAO With {
                                                .ConnectionString = SystemConnectionStrin
                                            }
                                            operacionDAOPago.UpdateStatusGenerado(Operaciones, "")

                                            Dim comprobantePagoBAL As New CLS_ComprobanteBAL
                                            comprobantePagoBAL.ConnectionString = SystemConnectionStrin
                                            SerieComprobante = New CLS_SerieInfo
                                            Dim serieComprobanteBAL As New CLS_SerieBAL
                                            ' The stamped CFD gets the OperationType of its own
                                            ' series from the catalog before the comprobante is
                                            ' saved.
                                            SerieComprobante = serieComprobanteBAL.GetSeriesBySerie(CfdPago.FolioSeries)
                                            CfdPago.OperationType = CInt(SerieComprobante.OperationType)

                                            SetNewMensaje(dr, 888, False, "Guardando Comprobante (4)")
                                            comprobantePagoBAL.Save(CfdPago, Date.MinValue)

                                            ' infoSerie is reused for the first related document's
                                            ' serie, to fill that document's folio from its
                                            ' NoControl when it has none.
                                            infoSerie = serieBal.GetSeriesBySerie(ObjPagoInfo.Documentos(0).Serie)
                                            If String.IsNullOrWhiteSpace(ObjPagoInfo.Documentos(0).Folio) Then
                                                ObjPagoInfo.Documentos(0).Folio = m_InterfasePAGODAO.GetFoliobyNoControl(CStr(infoSerie.BookId), ObjPagoInfo.Documentos(0).NoControl, SystemConnectionStrin)
                                            End If

                                            ' Automatic booking needs CxCContabilizaAutomatica and
                                            ' a non-blank CuentaPagoDefault. The default then
                                            ' replaces the row's CuentaPago, and the returned
                                            ' policy folio is stored on the operation.
                                            If gGeneralConfig.CxCContabilizaAutomatica AndAlso gGeneralConfig.CuentaPagoDefault IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(gGeneralConfig.CuentaPagoDefault) Then
                                                SetNewMensaje(dr, 888, False, "Contabilizando pago (5)")
                                                ObjPagoInfo.CuentaPago = gGeneralConfig.CuentaPagoDefault
                                                Operaciones.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPago(ObjPagoInfo, False, ClienteId, Nothing, Date.MinValue)
                                                OperacionBal.UpdateFolioPolizaCXC(Operaciones, Operaciones.IsCancelled)
                                            End If

                                            ' Saving the payment assigns lstArgs(0).Id, which is
                                            ' linked to the CFD, its book and the operation, and
                                            ' is later used to mail the payment.
                                            lstArgs(0).Id = RecepcionPagosBAL.Save(lstArgs)
                                            If CfdPago IsNot Nothing Then
                                                RecepcionPagosBAL.UpdatePagoGen(lstArgs(0), CfdPago.Id, CfdPago.ComprobanteBookId, Operaciones.Id)
                                            End If
                                        Else
                                            ' Editable payments are saved as prepayments with Id 0
                                            ' and printed. Continue For then skips the payment
                                            ' write-back after the Try.
                                            SavePrePago(oInterfaseFile, m_InterfaseDAO, OperacionBal, lstArgs, RecepcionPagosBAL, Operaciones, dr, 0)
                                            OperacionBal.PrintPrefactura(Operaciones)
                                            Continue For
                                        End If

                                        ' Same recording as for stamped invoices, with
                                        ' FechaTimbrado as the CFD date.
                                        oInterfaseFile.IsError = False
                                        oInterfaseFile.FacturakProcesado = True
                                        oInterfaseFile.IsError = False
                                        oInterfaseFile.FacturakErrorMessage = ""

                                        oInterfaseFile.FacturakFolio = CfdPago.FolioNumber
                                        oInterfaseFile.FacturakSerie = CfdPago.FolioSeries
                                        oInterfaseFile.FacturakSerieFolio = CfdPago.FolioSeries & CfdPago.FolioNumber
                                        oInterfaseFile.FacturakXml = CfdPago.CFDXML
                                        oInterfaseFile.FacturakUUID = CfdPago.UUID
                                        oInterfaseFile.FacturakFhaHoraCFD = CfdPago.FechaTimbrado

                                        ' Impresion y envio de CFD
                                        SetNewMensaje(dr, 3, False, "Imprimiendo comprobante (6)")

                                        importMsg = ""
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            importMsg = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString()
                                        End If
                                        Dim envioPagoCorrecto As Boolean = True
                                        If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                            ' A mail or print failure is shown as the row's error;
                                            ' the payment is still reported as processed.
                                            Try
                                                Dim rcpBAL As New Complementos.CLS_RecepcionPagosBAL
                                                Dim msgEmail As String = String.Empty
                                                msgEmail += (If(Not String.IsNullOrEmpty(ReceptorEmail), ReceptorEmail, String.Empty))

                                                Dim emailDef As String = gSystemConfig.DefaultMail
                                                ' Appends the default mail unless the list already
                                                ' contains it. Example: receptor a@x and default b@y
                                                ' give a@x;b@y. No receptor gives b@y, and a default
                                                ' already in the list adds nothing.
                                                msgEmail += (If(msgEmail.Contains(emailDef), "", If(Not String.IsNullOrEmpty(emailDef), If(Not String.IsNullOrEmpty(msgEmail), String.Format(";{0}", emailDef), emailDef), String.Empty)))

                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    ' DraroTro passes its process name and the source
                                                    ' file name; other processes pass empty strings.
                                                    rcpBAL.EnvioCorreoPago(lstArgs(0).Id, msgEmail, True, False, False, importMsg, row("FacturakFileNameTXT").ToString())
                                                Else
                                                    rcpBAL.EnvioCorreoPago(lstArgs(0).Id, msgEmail, True, False, False, "", "")
                                                End If

                                            Catch ex As Exception
                                                envioPagoCorrecto = False
                                                SetNewMensaje(dr, 999, True, ex.Message)
                                            End Try

                                        End If

                                        ' The success status appears only when sending worked; the
                                        ' feedback below is sent either way.
                                        If envioPagoCorrecto Then
                                            SetNewMensaje(dr, 3, True, "Impresión/Envio de forma correcta(6)")
                                        End If

                                        'validaciones para DraroTro (incidencia 5483)
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim lstFeedBack As New List(Of String)
                                            lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                            lstFeedBack.Add(CfdPago.UUID)
                                            lstFeedBack.Add(CfdPago.FolioSeries)
                                            lstFeedBack.Add(CfdPago.FolioNumber)
                                            lstFeedBack.Add("001")
                                            lstFeedBack.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                            lstFeedBack.Add(CfdPago.FechaTimbrado.ToString("yyyy/MM/dd"))
                                            ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                        Else
                                            ExecuteFeedBackProcess(oInterfaseFile, CfdPago, Nothing)
                                        End If

                                        'Enviando Pago a Zalrevik
                                        Try

                                            ' Requires a loaded configuration with both Id and
                                            ' IdZalrevikProject above zero. Failures go to
                                            ' PushBitacora and do not fail the payment.
                                            If Not IsNothing(gGeneralConfig) AndAlso gGeneralConfig.Id > 0 AndAlso gGeneralConfig.IdZalrevikProject > 0 Then
                                                ' The Zalrevik connection string is taken from
                                                ' GetSinfConnectionString, and an empty result skips
                                                ' the push.
                                                gZalrevikConnectionString = GetSinfConnectionString()
                                                If Not String.IsNullOrEmpty(gZalrevikConnectionString) Then
                                                    ' Only with automatic sending enabled; the payment
                                                    ' id and the CFD UUID are sent under Clientes.
                                                    If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                        Dim IRC2EBook As New CLS_Interface2ZalrevikCore

                                                        IRC2EBook.Save_Pago("Clientes", gZalrevikConnectionString, CStr(lstArgs(0).Id), CfdPago.UUID)
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                            Dim Bitacora As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                            Bitacora.PushBitacora(PROCNASA.[GLOBAL].gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ERROR_GENERAL, ex.Message)
                                        End Try

                                        SetNewMensaje(dr, 888, False, "Procesado ...OK.")
                                    Else

                                        ' Payment cancellation: a new record carrying NUM_DOC, the
                                        ' default payment serie, NoDeControl, the file name, the
                                        ' reason and the substitute folio.
                                        oInterfaseFile = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                        Dim ControlIsCancel As Integer = 0

                                        Dim PagoSerie As String = gGeneralConfig.SeriePAGDefault
                                        Dim ComprobanteInfo As New CLS_ComprobanteInfo
                                        Dim SeriePago As New CLS_SerieInfo
                                        Dim serieBal As New CLS_SerieBAL
                                        Dim ClienteId As Integer = 0
                                        Dim ObjPagoInfo As New EntityObjects.Complementos.CLS_Pago
                                        Dim ObjClienteInfo As New CLS_ClienteInfo

                                        ' The default payment serie's BookId is the book searched
                                        ' for an existing payment with this NoDeControl.
                                        SeriePago = serieBal.GetSeriesBySerie(PagoSerie)
                                        oInterfaseFile.Id = IIf(Not IsDBNull(row("NUM_DOC")), row("NUM_DOC"), "")
                                        oInterfaseFile.Serie.Serie = SeriePago.Serie
                                        oInterfaseFile.NumeroControl = row("NoDeControl").ToString.Trim
                                        ' A missing file name, reason or substitute folio becomes
                                        ' an empty string before reaching the cancel call.
                                        oInterfaseFile.FacturakFileNameTXT = IIf(Not IsDBNull(row("FacturakFileNameTXT")), row("FacturakFileNameTXT"), "")
                                        oInterfaseFile.MotivoCancelacion = IIf(Not IsDBNull(row("MotivoCancelacion")), row("MotivoCancelacion"), "")
                                        oInterfaseFile.FolioSustitucion = IIf(Not IsDBNull(row("FolioSustitucion")), row("FolioSustitucion"), "")

                                        dr = SetNewMensaje(oInterfaseFile, 0, False, "Procesando archivo (0).")

                                        ''Consultando DAO
                                        Dim rpDAO As New Complementos.CLS_RecepcionPagosBAL

                                        'validando si el pago con ese no_control ya existe
                                        Dim numdoc As String = CStr(rpDAO.GetNumDocByNoControl(CStr(row("NoDeControl")), SeriePago.BookId))

                                        Try
                                            ' Assigning Nothing to an Integer gives 0, so the
                                            ' result stays 0 unless a cancel call below runs and
                                            ' returns a value.
                                            Dim CancelacionResultado As Integer = Nothing
                                            ' A numdoc of "0" means no payment with that control
                                            ' number exists in that book.
                                            If numdoc = "0" Then
                                                'validaciones para DraroTro (incidencia 5483)
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    Dim lstFeedBack As New List(Of String)
                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                    ' UUID, folio and date come from the still-empty
                                                    ' ComprobanteInfo created above.
                                                    lstFeedBack.Add(ComprobanteInfo.UUID)
                                                    lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                    lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                    lstFeedBack.Add("021")
                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", "Este pago a cancelar podría no existir."))
                                                    lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                End If

                                                Throw New Exception("Este pago podría no existir.")

                                            Else
                                                SetNewMensaje(dr, 1, True, "Obteniendo Comprobante.")
                                                Dim ObjComplementoInfo As EntityObjects.Complementos.CLS_Pago = rpDAO.GetComplementoByNumDoc(numdoc)

                                                ' The complement must exist with an Id above 0;
                                                ' otherwise the cancellation fails with "No se
                                                ' encontró el objeto Comprobante".
                                                If (Not ObjComplementoInfo Is Nothing) AndAlso ObjComplementoInfo.Id > 0 Then
                                                    'Desarrollo para Cancelar pago
                                                    Dim comprobanteBal As New CLS_ComprobanteBAL()

                                                    ' The comprobante is fetched by the complement's
                                                    ' ComprobanteId and ComprobanteBookId.
                                                    ComprobanteInfo.Id = ObjComplementoInfo.ComprobanteId
                                                    ComprobanteInfo.ComprobanteBookId = ObjComplementoInfo.ComprobanteBookId
                                                    ComprobanteInfo = comprobanteBal.GetComprobante(ComprobanteInfo)
                                                    If Not ComprobanteInfo Is Nothing Then
                                                        SetNewMensaje(dr, 888, False, "Cancelando pago.")

                                                        'Verificando si el CFDI ya está CANCELADO en el Sistema
                                                        'y si el Sistema ya tiene Confirmado la CANCELACION en el SAT
                                                        If ComprobanteInfo.IsCancelled Then
                                                            'Comprobante previamente CANCELADO
                                                            If ComprobanteInfo.Version = "3.2" OrElse ComprobanteInfo.Version = "3.0" OrElse ComprobanteInfo.Version = "3.3" OrElse ComprobanteInfo.Version = "4.0" Then
                                                                ' Already cancelled in the system: with SAT
                                                                ' cancellation confirmed, nothing is sent; otherwise
                                                                ' CancelaCFDIRetry sends it again. Only a result
                                                                ' above 0 marks ControlIsCancel. Versions other than
                                                                ' 3.0, 3.2, 3.3 and 4.0 fail with code 022.
                                                                If ComprobanteInfo.isCancelledSAT Then

                                                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)

                                                                    SetNewMensaje(dr, 888, False, "El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT.")

                                                                    ControlIsCancel = 1

                                                                Else
                                                                    'Retry Cancel
                                                                    SetNewMensaje(dr, 888, False, "El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.")

                                                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)

                                                                    CancelacionResultado = comprobanteBal.CancelaCFDIRetry(ComprobanteInfo, True, "", False)

                                                                    If (CancelacionResultado > 0) Then
                                                                        SetNewMensaje(dr, 2, True, "Comprobante CFDI Cancelado correctamente en el SAT")
                                                                        ControlIsCancel = 1
                                                                    End If

                                                                End If
                                                            Else

                                                                'validaciones para DraroTro (incidencia 5483)
                                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                    Dim lstFeedBack As New List(Of String)
                                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                                    lstFeedBack.Add(ComprobanteInfo.UUID)
                                                                    lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                                    lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                                    lstFeedBack.Add("022")
                                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error el Comprobante CFD, ya está Cancelado", "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC."))
                                                                    lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                                End If

                                                                SetNewMensaje(dr, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                                Throw New Exception("El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                            End If
                                                        Else
                                                            ' Not yet cancelled, so it is cancelled now with the
                                                            ' row's reason and substitute folio. A result of 0
                                                            ' or below leaves ControlIsCancel at 0, and the row
                                                            ' still continues to booking below.
                                                            CancelacionResultado = comprobanteBal.CancelaComprobante(ComprobanteInfo, oInterfaseFile.MotivoCancelacion, oInterfaseFile.FolioSustitucion, True)
                                                            If (CancelacionResultado > 0) Then
                                                                SetNewMensaje(dr, 2, True, "Factura(PAGO), cancelada correctamente")
                                                                ControlIsCancel = 1
                                                            End If
                                                        End If

                                                        ' The payment is rebuilt from the row and reread
                                                        ' only to find the client. Unlike the insertion
                                                        ' path, a missing FechaPago stays empty here.
                                                        ObjPagoInfo.Id = IIf(Not IsDBNull(row("NUM_DOC")), row("NUM_DOC"), "")
                                                        ObjPagoInfo.CuentaPago = IIf(Not IsDBNull(row("CuentaPago")), row("CuentaPago"), "")
                                                        ObjPagoInfo.RFC = IIf(Not IsDBNull(row("RFC")), row("RFC"), "")
                                                        ObjPagoInfo.FechaPago = If(Not IsDBNull(row("FechaPago")), Convert.ToDateTime(row("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                                        ObjPagoInfo.NoDeControl = IIf(Not IsDBNull(row("NoDeControl")), row("NoDeControl").ToString(), "")

                                                        ObjPagoInfo = m_InterfaseDAO.GetGenericSQLOperationPago(ObjPagoInfo)

                                                        ' ClienteId stays 0 when no client matches, and that
                                                        ' 0 is passed when booking the cancellation.
                                                        If ObjPagoInfo.IDCliente = 0 Then
                                                            ObjClienteInfo = ClienteBAL.GetClienteByRfc(ObjPagoInfo.RFC)
                                                            If (Not ObjClienteInfo Is Nothing) Then
                                                                ClienteId = ObjClienteInfo.Id
                                                            End If
                                                        Else
                                                            ObjClienteInfo = ClienteBAL.GetClienteByRfcClave(ObjPagoInfo.RFC, ObjPagoInfo.IDCliente)
                                                            If (Not ObjClienteInfo Is Nothing) Then
                                                                ClienteId = ObjClienteInfo.Id
                                                            End If
                                                        End If

                                                        Dim Pagosdal As New CLS_InterphasePagosDAL
                                                        ' Booking of the cancellation and the Zalrevik
                                                        ' cancellation run only when GetSeCancelo returns
                                                        ' True.
                                                        Dim SeCancelo As Boolean = Pagosdal.GetSeCancelo()

                                                        If SeCancelo Then
                                                            ' A comprobante of series PAG uses the PAG catalog
                                                            ' entry, instead of the default payment serie, to
                                                            ' find its operation.
                                                            If ComprobanteInfo.FolioSeries = "PAG" Then
                                                                SeriePago = serieBal.GetSeriesBySerie("PAG")
                                                            End If

                                                            SetNewMensaje(dr, 888, False, "Contabilizando pago cancelado.")
                                                            ConfigBal = New CLS_GeneralConfigBAL With {
                                                              .ConnectionString = SystemConnectionStrin
                                                            }
                                                            If IsNothing(gGeneralConfig) Then
                                                                gGeneralConfig = ConfigBal.LoadGeneralConfiguracion
                                                            End If

                                                            Dim operBAL1 As New CLS_OperacionBAL
                                                            ' The operation carrying the CxC policy is found by
                                                            ' the serie and the cancelled comprobante's UUID.
                                                            Dim operFacturacobrarInfo As CLS_OperacionInfo = operBAL1.GetOperacionPolizaCXCByUUID(SeriePago, ComprobanteInfo.UUID)

                                                            If Not IsNothing(operFacturacobrarInfo) Then
                                                                ' A cancellation policy is generated only when none
                                                                ' is stored or the stored value is "0". An existing
                                                                ' folio fails the row with code 021, and so does a
                                                                ' missing operation.
                                                                If String.IsNullOrEmpty(operFacturacobrarInfo.cxcFolioPolizaCanc) OrElse operFacturacobrarInfo.cxcFolioPolizaCanc = "0" Then
                                                                    ' GenerarPolizaPago is called with True and the
                                                                    ' stored complement, whereas the payment booking
                                                                    ' passes False and the interface payment.
                                                                    Dim resultado As String = rpDAO.GenerarPolizaPago(ObjComplementoInfo, True, ClienteId, Nothing, Date.MinValue)
                                                                    operFacturacobrarInfo.cxcFolioPolizaCanc = resultado
                                                                    ' The new policy folio is stored as the operation's
                                                                    ' cancellation folio, with True passed as the
                                                                    ' cancelled flag.
                                                                    operBAL1.UpdateFolioPolizaCXC(operFacturacobrarInfo, True)

                                                                    SetNewMensaje(dr, 888, False, "Pago cancelado Contabilizado.")
                                                                Else
                                                                    'validaciones para DraroTro (incidencia 5483)
                                                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                        Dim lstFeedBack As New List(Of String)
                                                                        lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                                        lstFeedBack.Add(ComprobanteInfo.UUID)
                                                                        lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                                        lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                                        lstFeedBack.Add("021")
                                                                        lstFeedBack.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", String.Format("La Cancelación del PAGO ya está Contabilizado: {0}", operFacturacobrarInfo.cxcFolioPolizaCanc)))
                                                                        lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                        ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                                    End If

                                                                    SetNewMensaje(dr, 888, False, String.Format("La Cancelación del PAGO ya está Contabilizado: {0}", operFacturacobrarInfo.cxcFolioPolizaCanc))
                                                                    Throw New Exception(String.Format("La Cancelación del PAGO ya está Contabilizado: {0}", operFacturacobrarInfo.cxcFolioPolizaCanc))
                                                                End If
                                                            Else
                                                                'validaciones para DraroTro (incidencia 5483)
                                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                    Dim lstFeedBack As New List(Of String)
                                                                    lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                                    lstFeedBack.Add(ComprobanteInfo.UUID)
                                                                    lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                                    lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                                    lstFeedBack.Add("021")
                                                                    lstFeedBack.Add(String.Format("{0} ({1})", "Error pago cancelacion de pago", "No se encontró la Operación, No se Contabilizó."))
                                                                    lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                    ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                                End If

                                                                SetNewMensaje(dr, 999, True, "No se encontró la Operación, No se Contabilizó.")
                                                                Throw New Exception("No se encontró la Operación, No se Contabilizó.")
                                                            End If
                                                        End If

                                                        '----------------------
                                                        '' ENVIANDO CXP AL ZALREVIK DEL CLIENTE
                                                        If SeCancelo Then
                                                            If Not IsNothing(gGeneralConfig) Then

                                                                ' Requires a Zalrevik project and automatic sending
                                                                ' to Zalrevik.
                                                                If gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                                    SetNewMensaje(dr, 888, False, "Enviando a Zalrevik.")
                                                                    Dim LisencesService As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                                                    ' The license service is activated first. The
                                                                    ' Zalrevik project comes from the local system or,
                                                                    ' when absent there, from the license service, and
                                                                    ' its Ebook fields build the connection string.
                                                                    LisencesService.LicenseServiceActive()
                                                                    Dim ProjectBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                                                                    Dim ZalrevikProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectBal.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)

                                                                    If ZalrevikProject Is Nothing Then
                                                                        ZalrevikProject = LisencesService.GetProject(gGeneralConfig.IdZalrevikProject)
                                                                    End If

                                                                    Dim tmpZalrevikConnectionString As String = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ZalrevikProject.EbookServer, ZalrevikProject.EbookUser, ZalrevikProject.EbookPassword, ZalrevikProject.EbookDatabase)
                                                                    Dim IRC2EBook As New CLS_Interface2ZalrevikCore
                                                                    Dim ultRidSINF As Integer = 0

                                                                    ' A Zalrevik cancellation error is reported with
                                                                    ' code 029 and shown, but it does not fail the
                                                                    ' payment.
                                                                    Try
                                                                        Dim vSpl As New DevExpress.XtraSplashScreen.SplashScreenManager
                                                                        IRC2EBook.StartCancelacion(ComprobanteInfo.UUID, tmpZalrevikConnectionString, vSpl, "Clientes", ultRidSINF)
                                                                    Catch ex As Exception
                                                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                            Dim lstFeedBack As New List(Of String)
                                                                            lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                                            lstFeedBack.Add(ComprobanteInfo.UUID)
                                                                            lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                                            lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                                            lstFeedBack.Add("029")
                                                                            lstFeedBack.Add(String.Format("{0} ({1})", "Error al cancelar en Zalrevik", ex.Message.Replace(vbLf, "").Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")))
                                                                            lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                                            ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                                        End If

                                                                        SetNewMensaje(dr, 999, True, ex.Message)
                                                                    End Try

                                                                End If
                                                            End If
                                                        End If

                                                        ' The acuse is mailed only when a cancel call in
                                                        ' this row returned above 0 and IsAutoSendAcuse is
                                                        ' on. The comprobante is reread first, and a null or
                                                        ' empty AcuseCancelado sends nothing.
                                                        If CancelacionResultado > 0 AndAlso gGeneralConfig.IsAutoSendAcuse Then
                                                            SetNewMensaje(dr, 888, False, "Enviando Acuse.")

                                                            If Not ComprobanteInfo Is Nothing AndAlso ComprobanteInfo.Id > 0 Then
                                                                ComprobanteInfo = comprobanteBal.GetComprobante(ComprobanteInfo)
                                                                If (If(IsDBNull(ComprobanteInfo.AcuseCancelado), "", ComprobanteInfo.AcuseCancelado)) <> "" Then

                                                                    Dim acuseRpBAL As New Complementos.CLS_RecepcionPagosBAL
                                                                    acuseRpBAL.EnvioCorreoPago(CInt(numdoc), "", False, False, False, "", "")
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        ' The comprobante lookup returned Nothing, so a
                                                        ' fresh empty object supplies the blank fields of
                                                        ' the 024 entry.
                                                        ComprobanteInfo = New CLS_ComprobanteInfo
                                                        'validaciones para DraroTro (incidencia 5483)
                                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                            Dim lstFeedBack As New List(Of String)
                                                            lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                            lstFeedBack.Add(ComprobanteInfo.UUID)
                                                            lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                            lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                            lstFeedBack.Add("024")
                                                            lstFeedBack.Add(String.Format("{0} ({1})", "Error de Cancelacion", "No se encontró el Pago, este pago podría no existir."))
                                                            lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                            ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                                        End If

                                                        SetNewMensaje(dr, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                                        Throw New Exception("No se encontró el Pago, este pago podría no existir.")
                                                    End If

                                                Else
                                                    Throw New Exception("No se encontró el objeto Comprobante")
                                                End If

                                            End If

                                            ' Reaching here means the cancellation path did not
                                            ' throw. The record takes folio, series, XML, UUID and
                                            ' date from the comprobante.
                                            oInterfaseFile.IsError = False
                                            oInterfaseFile.FacturakProcesado = True
                                            oInterfaseFile.IsError = False
                                            oInterfaseFile.FacturakErrorMessage = ""

                                            oInterfaseFile.FacturakFolio = ComprobanteInfo.FolioNumber
                                            oInterfaseFile.FacturakSerie = ComprobanteInfo.FolioSeries
                                            oInterfaseFile.FacturakSerieFolio = ComprobanteInfo.FolioSeries & ComprobanteInfo.FolioNumber
                                            oInterfaseFile.FacturakXml = ComprobanteInfo.CFDXML
                                            oInterfaseFile.FacturakUUID = ComprobanteInfo.UUID
                                            oInterfaseFile.FacturakFhaHoraCFD = ComprobanteInfo.FechaTimbrado

                                            'validaciones para DraroTro (incidencia 5483)
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                Dim lstFeedBack As New List(Of String)
                                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                lstFeedBack.Add(ComprobanteInfo.UUID)
                                                lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                lstFeedBack.Add("001")
                                                lstFeedBack.Add(String.Format("{0} ({1})", "OK", "Finalizado correctamente."))
                                                lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                ' This success call passes the record and the
                                                ' comprobante together with the list, unlike the
                                                ' other DraroTro feedback calls.
                                                ExecuteFeedBackProcess(oInterfaseFile, ComprobanteInfo, lstFeedBack)
                                            End If

                                            ' The final OK status appears only when the SAT
                                            ' cancellation was already confirmed or a cancel call
                                            ' in this row returned above 0.
                                            If ControlIsCancel > 0 Then
                                                SetNewMensaje(dr, 3, True, "Procesado ...OK.")
                                            End If
                                        Catch ex As Exception

                                            'validaciones para DraroTro (incidencia 5483)
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                ' A 024 entry carries the raw message. The exception
                                                ' is then rethrown with the prefix "Error Al
                                                ' Cancelar pago:", and under DraroTro the payment
                                                ' handler sends a 002 entry as well.
                                                Dim lstFeedBack As New List(Of String)
                                                lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                                lstFeedBack.Add(ComprobanteInfo.UUID)
                                                lstFeedBack.Add(ComprobanteInfo.FolioSeries)
                                                lstFeedBack.Add(ComprobanteInfo.FolioNumber)
                                                lstFeedBack.Add("024")
                                                lstFeedBack.Add(String.Format("{0} ({1})", "Error de Cancelacion", ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")))
                                                lstFeedBack.Add(ComprobanteInfo.FechaTimbrado.ToString("yyyy/MM/dd"))
                                                ExecuteFeedBackProcess(oInterfaseFile, ComprobanteInfo, lstFeedBack)
                                            End If

                                            Throw New Exception($"Error Al Cancelar pago: {ex.Message}")
                                        End Try
                                    End If
                                Catch ex As Exception

                                    'validaciones para DraroTro (incidencia 5483)
                                    If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then

                                        ' Built from the record rather than from a comprobante;
                                        ' each field stays empty unless the record holds it.
                                        Dim strUUID As String = ""
                                        Dim strSerie As String = ""
                                        Dim strNoControl As String = ""
                                        Dim strFechaTimbrado As String = ""
                                        If Not oInterfaseFile Is Nothing Then
                                            If Not String.IsNullOrEmpty(oInterfaseFile.UUID) Then
                                                strUUID = oInterfaseFile.UUID
                                            End If
                                            If Not String.IsNullOrEmpty(oInterfaseFile.FechaTimbrado) Then
                                                strFechaTimbrado = oInterfaseFile.FechaTimbrado.ToString("yyyy/MM/dd")
                                            End If
                                            If Not String.IsNullOrEmpty(oInterfaseFile.FolioSerie) Then
                                                strSerie = oInterfaseFile.FolioSerie
                                            End If
                                            If Not String.IsNullOrEmpty(oInterfaseFile.FolioNumber) Then
                                                strNoControl = oInterfaseFile.FolioNumber
                                            End If
                                        End If

                                        Dim lstFeedBack As New List(Of String)
                                        lstFeedBack.Add(row("FacturakFileNameTXT").ToString())
                                        lstFeedBack.Add(strUUID)
                                        lstFeedBack.Add(strSerie)
                                        lstFeedBack.Add(strNoControl)
                                        lstFeedBack.Add("002")
                                        lstFeedBack.Add(String.Format("{0} ({1})", "Error de timbrado", ex.Message.ToString().Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace("CLS_OperacionBAL.EsPrefacturaValida:", "").Replace("CreateCfdWithLORVAVEXLibrary2:", "") _
                                                                      .Replace("CLS_ComprobanteDAO.GetComprobante:", "").Replace("CLS_CertificadoDAO.GetCertificadoActivo:", "").Replace("CLS_CertificadoDAO.GetCertificado:", "").Replace("CLS_CertificadoBAL.RestoreCertificadoFileFromDb:", "") _
                                                                      .Replace("CLS_SerieDAO.GetSerieBySerie:", "").Replace("CLS_InvoiceControlDAO.Insert:", "").Replace("CLS_OperacionBAL.Convert2Comprobante33:", "").Replace("CLS_OperacionBAL.Convert2Comprobante:", "").Replace("CLS_ConfiguracionBAL.Save:", "") _
                                                                      .Replace("CreateCfdWithLORVAVEXLibrary2.CreateCfdSinTimbrar:", "")))
                                        lstFeedBack.Add(strFechaTimbrado)
                                        ExecuteFeedBackProcess(Nothing, Nothing, lstFeedBack)
                                    End If
                                    ' A prepayment is saved only when the interface configuration
                                    ' enables SavePrepago and the failure happened after stamping
                                    ' began but before a UUID existed.
                                    If Not gSystemConfigInfoTemp Is Nothing AndAlso gSystemConfigInfoTemp.SavePrepago Then
                                        If savePagCube And Not Timbrado And String.IsNullOrEmpty(pagoUUID) Then
                                            SavePrePago(oInterfaseFile, m_InterfaseDAO, OperacionBal, lstArgs, RecepcionPagosBAL, Operaciones, dr, Id)
                                        End If
                                    End If

                                    ' Para el envio del correo.
                                    Dim msgAdicional As String = String.Format("PagoEncabezado_ID:{0}  Serie:{1}  NoControl:{2}",
                                                               oInterfaseFile.Id,
                                                               oInterfaseFile.Serie.Serie,
                                                               oInterfaseFile.NumeroControl)
                                    If Not oInterfaseFile.IsError Then
                                        ex = New CoreException(ex.Message, msgAdicional)
                                    End If
                                    oInterfaseFile.IsError = True
                                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message,
                                                                      "WelvoNia",
                                                                      EventLogEntryType.Error,
                                                                      "Application")

                                    SetNewMensaje(dr, 999, True, ex.Message)
                                    oInterfaseFile.FacturakProcesado = True
                                    oInterfaseFile.IsError = True
                                    oInterfaseFile.FacturakErrorMessage = ex.Message
                                    ' The file name comes from LinkFactura, which only the
                                    ' insertion path of a payment sets.
                                    oInterfaseFile.FacturakFileNameTXT = LinkFactura

                                    ' The record goes to the payment variant of the CoreException
                                    ' file helper, and the message with the payment details goes
                                    ' out as the error mail.
                                    CoreException.CoreException_MoverArchivosProcesados_AErrorPago(oInterfaseFile)
                                    CoreException.CoreException_EnviarCorreoError(msgAdicional, ex.Message)
                                End Try

                                Try
                                    ' Every payment row that did not leave through Continue For is
                                    ' written back here, whether it succeeded or failed.
                                    m_InterfaseDAO.UpdateFeedBackPagoInfo(oInterfaseFile)
                                Catch ex As Exception
                                    ' Este HACK solo es para Lorrato, se debe revisar cual es la razon
                                    ' por la que al actualizar el registro en SINF, se genera un error
                                    ' que impide actualizar el registro en SINF antes de llamar la siguiente
                                    ' tarea.
                                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message,
                                                                    "WelvoNia",
                                                                    EventLogEntryType.Error,
                                                                    "Application")
                                    ' Marcamos el pago como procesado, para que no lo vuelva a tomar el
                                    ' proceso de importacion.

                                    m_InterfaseDAO.SimpleUpdatePago(oInterfaseFile.Id)

                                    ' Reportamos en la consola el error, para que el operador lo detecte
                                    SetNewMensaje(dr, 999, True, ex.Message)

                                End Try

                            Next
                        Else
                            If Not dt2 Is Nothing Then
                                If (dt2.Rows.Count > 0) Then
                                    SetNewMensaje(dr, 999, True, "Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                                    Throw New Exception("Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                                End If
                            End If

                        End If
                    End If

                    ' Five seconds between passes, also when no rows were pending.
                    System.Threading.Thread.Sleep(5000)
                Loop
            Catch ex As Exception
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message,
                                                "WelvoNia",
                                                EventLogEntryType.Error,
                                                "Application")
                ' Besides the event log, the failure is shown as a general message with the prefix
                ' "Error en proceso".
                SetNewMensaje(String.Format("Error en proceso: {0}", ex.Message))
            End Try
        End Sub

#End Region

    End Class

End Namespace
