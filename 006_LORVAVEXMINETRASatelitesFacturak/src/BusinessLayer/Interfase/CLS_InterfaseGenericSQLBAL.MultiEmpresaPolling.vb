' Runs an endless polling loop that imports pending data, stamps or cancels invoice rows read from
' a generic SQL interface database, then stamps or cancels payment rows, and waits five seconds
' before the next pass. Each row is sent to its issuing company by switching CONFIG.DbSystem using
' the project configuration list loaded once at start, so the globals gSystemConfig and
' gGeneralConfig follow the row being handled. SetNewMensaje returns a row that serves as the
' handle for that record's later status updates. Each record ends with feedback written back to
' the interface database. Option Strict Off lets DataRow values be assigned and compared without
' explicit casts.
Option Strict Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer.Interfase
	Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Processes invoices and payments for several issuing companies in one worker loop. The
        ''' method returns only when an exception escapes the inner handlers and reaches the
        ''' outermost Catch. Per-row failures are caught and reported, so one bad record does not
        ''' stop the loop.
        ''' </summary>
        Public Sub ProcessFacturasMultiEmpresa2()

            Try
                ' Sets the thread culture to es-MX so that date and number conversions done
                ' implicitly under Option Strict Off follow that culture in this thread.
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")
                ' Only a placeholder until the first row arrives. Each invoice row and each
                ' payment row replaces it with a fresh operation object, and the error handlers
                ' read whichever instance was assigned last.
                Dim operation As New EntityObjects.CLS_InterfaseGenericOperationInfo
                Dim serie As CLS_SerieInfo
                Dim resultado As CLS_ComprobanteInfo
                Dim CFdMessage As String
                CFdMessage = ""
                ' Starts as the system connection string. It is overwritten for each row once
                ' CONFIG.DbSystem points at that row's company database.
                Dim connectionString As String = CONFIG.SystemConnectionString
                Dim dbSystem As String = CONFIG.DbSystem
                Dim addenda As CLS_AddendaInfo
                Dim auxProjectConfigurationList As List(Of CLS_ConfiguracionInfo)

                ' Loaded once, before the loop. It is reused for every invoice and payment row to
                ' find the company database that matches the row.
                auxProjectConfigurationList = CLS_ConfiguracionBAL.GetProjectConfigurationList
                ' Loaded here only if no earlier code has set it. Each invoice row reloads it
                ' later, after the company switch.
                If IsNothing(gGeneralConfig) Then
                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If

                ' The loop has no exit condition. Work continues pass after pass until an
                ' exception escapes to the outer Catch.
                Do
                    ' Runs at the top of every pass, before any interface data is read.
                    VerifyInterfaseConnection()

                    Try
                        ' Import failures are reported and swallowed, so invoice and payment
                        ' processing still runs on the same pass.
                        Me.ExecuteImportProcess(auxProjectConfigurationList)
                    Catch ex As Exception
                        SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                    End Try

                    ' A new DAO is built on each pass with the generic interface connection. It is
                    ' stored in the shared field m_InterfaseDAO, which the payment section below
                    ' also uses for its detail reads and feedback updates.
                    m_InterfaseDAO = New Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                    Dim dt As DataTable = m_InterfaseDAO.GetInvoicesToProcessMultiEmpresa()
                    Dim newMensaje As DataRow = Nothing

                    ' Handles one interface row at a time. Every exit from the Try except Continue
                    ' For falls through to the feedback update after the Try, so each processed
                    ' row is written back.
                    For Each dr As DataRow In dt.Rows
                        ' Starts empty. Only the stamping or cancellation steps below fill it with
                        ' a real document.
                        Dim comprobante As New CLS_ComprobanteInfo
                        Try
                            ' A fresh operation for each row keeps values from the previous row,
                            ' such as IsError or folio data, from leaking into this one.
                            operation = New EntityObjects.CLS_InterfaseGenericOperationInfo()

                            Dim operacion As New CLS_OperacionInfo

                            ' The Id is copied only when present. A null Id leaves the property at
                            ' its default, and the error text built later uses that value.
                            If Not IsDBNull(dr("Id")) Then
                                operation.Id = dr("Id")
                            End If

                            operation.NumeroControl = dr("NoDeControl").ToString.Trim
                            operation.NumeroOrden = dr("NoDeOrden").ToString.Trim
                            operation.NumeroRemision = dr("NoDeRemision").ToString.Trim
                            operation.Serie.Serie = dr("Serie").ToString.Trim

                            If Not IsDBNull(dr("Fecha")) Then
                                operation.FechaFactura = dr("Fecha")
                            End If

                            operation.RfcEmisor = dr("RFC")

                            ' Creates the status row for this record. Every later SetNewMensaje
                            ' call for this record updates the returned row. Every error path in
                            ' this method passes code 999.
                            newMensaje = SetNewMensaje(operation, 0, False, "Procesando registro (0).")

                            ' Chooses the company configuration for this row from the project
                            ' list. When no company matches, an exception is thrown that names the
                            ' RFC.
                            gSystemConfig = GetCompanyFacturakDatabase(dr, auxProjectConfigurationList)

                            If Not gSystemConfig Is Nothing Then
                                ' The order of these three steps matters. DbSystem is switched
                                ' first so that SystemConnectionString returns the connection for
                                ' the chosen company, and that connection then goes to the DAO.
                                CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                connectionString = CONFIG.SystemConnectionString
                                m_InterfaseDAO.FacturakConnectionString = connectionString
                            Else
                                Throw New Exception(String.Format("No fue posible cargar la configuracion general de Facturak de este RFC Emisor [{0}]. Favor de revisar el campo RFC de FacturaEncabezado.", dr("RFC").ToString))
                            End If

                            ' Reloaded after the company switch, so this row uses the general
                            ' configuration read after the switch and not the one from the
                            ' previous row.
                            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                            SetNewMensaje(newMensaje, 888, True, "Obteniendo información de archivo (1).")
                            ' Replaces the operation with the full record from the interface
                            ' database. Fields used later, such as Estatus, esEditable, IDCliente
                            ' and MontoCFDisRelacionados, come from this call.
                            operation = m_InterfaseDAO.GetGenericSQLOperation(operation)
                            operacion.Receptor.ClaveCliente = operation.IDCliente
                            SetNewMensaje(newMensaje, 888, True, "Obteniendo informacion de folios (2)")

                            ' SetFolioNumber runs before the series is captured, so serie holds
                            ' whatever folio state SetFolioNumber left on operation.Serie.
                            Me.SetFolioNumber(operation)
                            serie = operation.Serie
                            Me.ValidClavProdAndTipFactor(operation)
                            SetNewMensaje(newMensaje, 1, False, "Guardando información de documento (3)")
                            ' Copies the interface operation into the business operation. That
                            ' object is saved next and later used to build the CFD.
                            Me.SetValuesToOperation(operation, operacion)

                            Dim operationBAL As New CLS_OperacionBAL
                            Dim OperationId As Integer

                            ' Save returns the new operation Id. The Id is stored on operacion and
                            ' is also the key that the cancellation branch uses to find an
                            ' existing comprobante.
                            OperationId = operationBAL.Save(serie, operacion)
                            operacion.Id = OperationId
                            operacion.Serie = operation.Serie

                            'Obtenemos Documentos Relacionados
                            If operacion.TipoRelacionCFDIRelacionado = "01" Then
                                ' Related documents are added only for relation type "01", using
                                ' the related CFDI amount from the interface record.
                                Me.AddDocumentosRelacion(operacion, operation.MontoCFDisRelacionados)
                            End If

                            Me.AddAditionalFieldsToOperacion(operation, operacion)

                            'Da de alta ccee(comercio exterior)
                            If Not operacion.CCE Is Nothing AndAlso operacion.CCE.Count > 0 Then
                                SetNewMensaje(newMensaje, 1, False, "Guardando información de complemento comercio exterior (3)")
                                operationBAL.SaveTo(Facturak.BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, operacion)
                            End If
                            SetNewMensaje(newMensaje, 1, True, "Información almacenada correctamente(3)")

                            ' Editable documents are saved and printed as prefacturas without
                            ' stamping. Feedback is written here because Continue For skips the
                            ' shared feedback update after the Try.
                            If operation.esEditable Then 'Si es prefactura temporal la salvamos, no la timbramos
                                operation.IsError = False
                                operation.FacturakProcesado = True
                                m_InterfaseDAO.UpdateFeedBackInfo(operation)

                                SetNewMensaje(newMensaje, 1, True, "Imprimiendo una prefactura...(4)")
                                operationBAL.PrintPrefactura(operacion)
                                SetNewMensaje(newMensaje, 888, False, "Procesado ...OK.")
                                Continue For
                            End If


                            ' PUE payment on an income document sets GenPago. Any other document
                            ' type or payment method leaves the flag unchanged.
                            If operacion.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                                If operacion.MetodoPago = "PUE" Then   'pregunta que si es pago en una exhibicion
                                    operacion.GenPago = True
                                End If
                            End If


                            SetNewMensaje(newMensaje, 2, False, "Generando sello digital CFD (4)")
                            Dim comprobanteBAL As New CLS_ComprobanteBAL
                            Dim errorMsg As String = String.Empty
                            ' Any status other than "C" is stamped. A status of "C" goes to the
                            ' cancellation branch.
                            If operation.Estatus <> "C" Then
                                addenda = Me.GetAddendaToOperacion(operacion)
                                Try
                                    ' When the first attempt fails with a message about a transfer
                                    ' outside the allowed lower and upper limits, m_ErrorLimites
                                    ' is set on the same BAL and the CFD is built once more. Any
                                    ' other failure is rethrown with only its message.
                                    comprobante = operationBAL.CreateCfdWithLorvavexLibrary2(operacion, addenda)
                                Catch ex As Exception
                                    If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                        operationBAL.m_ErrorLimites = True
                                        comprobante = operationBAL.CreateCfdWithLorvavexLibrary2(operacion, addenda)
                                    Else
                                        Throw New Exception(ex.Message)
                                    End If
                                End Try
                            Else
                                Dim ComprobanteAsociado As New CLS_ComprobanteInfo
                                Dim documentosRelacionadoList As New List(Of Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                                Dim OperacionAsociada As CLS_OperacionInfo
                                Dim pagoBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                ' Looks up an existing comprobante by series and the operation Id
                                ' saved above.
                                comprobante = comprobanteBAL.GetComprobante(serie.Serie, OperationId)

                                If Not IsNothing(comprobante) Then
                                    ' When the found comprobante's OperationType equals 6, true is
                                    ' passed as the last argument of CancelaComprobante. Any other
                                    ' type passes false.
                                    Dim GuardarPrefactura As Boolean = comprobante.OperationType = 6
                                    comprobanteBAL.CancelaComprobante(comprobante, operation.MotivoCancelacion, operation.FolioSustitucion, GuardarPrefactura)
                                    operacion.FolioNumber = comprobante.FolioNumber
                                Else
                                    ' With no comprobante for the new operation, the just-saved
                                    ' operation is deleted when it was not generated. The search
                                    ' then turns to the table of cancelled comprobantes.
                                    If operacion.IsGenerated = False Then
                                        operationBAL.Delete(operacion.BookId, operacion.Id)
                                    End If

                                    ' Builds a DataTable filter from the control number. For
                                    ' control number A100 the filter is noControl = 'A100', and
                                    ' the UUID of the first matching row loads the comprobante.
                                    Dim Cancelados As DataRow() = comprobanteBAL.GetComprobantesCanceladosTable.Select(String.Format("noControl = '{0}'", operacion.NumeroControl.ToString))
                                    If Cancelados.Length > 0 Then
                                        comprobante = comprobanteBAL.GetComprobante(Cancelados(0)("UUID").ToString)
                                    End If

                                    If Not IsNothing(comprobante) Then
                                        operacion.FolioNumber = comprobante.FolioNumber
                                        ' Cancels the comprobante found through the cancelled
                                        ' table. No reason and no substitution folio are passed,
                                        ' and the prefactura flag is false.
                                        comprobanteBAL.CancelaComprobante(comprobante, Nothing, Nothing, False)
                                    Else

                                        ' Nothing to cancel was found, so the row is marked
                                        ' processed without an error. Feedback is written here
                                        ' because Continue For skips the shared update.
                                        operation.IsError = False
                                        operation.FacturakProcesado = True
                                        m_InterfaseDAO.UpdateFeedBackInfo(operation)
                                        SetNewMensaje(newMensaje, 888, False, "Procesado ...OK.")
                                        Continue For
                                    End If

                                End If

                            End If

                            ' Copies the stamping or cancellation result into the operation for
                            ' feedback. For example, series A with folio 15 gives
                            ' FacturakSerieFolio "A15".
                            operation.IsGenerated = True
                            operation.FacturakFolio = comprobante.FolioNumber
                            operation.FacturakSerie = comprobante.FolioSeries
                            operation.FacturakSerieFolio = String.Format("{0}{1}", comprobante.FolioSeries, comprobante.FolioNumber)
                            operation.FacturakXml = comprobante.CFDXML
                            operation.FacturakFhaHoraCFD = comprobante.InvoiceDate
                            operation.FacturakUUID = comprobante.UUID
                            SetNewMensaje(newMensaje, 2, True, "Sello generado correctamente(4)")

                            Dim CorreoErrores As String = ""

                            SetNewMensaje(newMensaje, 3, False, "Imprimiendo comprobante (5)")
                            ' The print and mail settings depend on the type of the resulting
                            ' comprobante's OperationType, not on the operation that was saved.
                            Select Case New CLS_TipoComprobanteBAL().GetTipoComprobante(comprobante.OperationType).TipoCfd
                                Case TypeCFD.Ingreso
                                    ' A count of more than one copy on the operation overrides the
                                    ' configured number of copies. A value of 0 or 1 uses the
                                    ' company's factura setting.
                                    If operacion.Impresiones > 1 Then
                                        comprobante.Impresiones = operacion.Impresiones
                                    Else
                                        comprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                    End If
                                    comprobanteBAL.SendByMail3(comprobante, operacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, CorreoErrores, dr("FacturakFileNameTXT").ToString)
                                ' Egreso documents use the notas copy count, mail and printer
                                ' settings, with no auxiliary printer.
                                Case TypeCFD.Egreso
                                    If operacion.Impresiones > 1 Then
                                        comprobante.Impresiones = operacion.Impresiones
                                    Else
                                        comprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    End If
                                    comprobanteBAL.SendByMail3(comprobante, operacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", CorreoErrores, dr("FacturakFileNameTXT").ToString)
                                ' Any other type is always both mailed and printed, using the
                                ' factura printer.
                                Case Else
                                    comprobanteBAL.SendByMail3(comprobante, operacion, True, True, gSystemConfig.PrinterNameFacturas, "", CorreoErrores, dr("FacturakFileNameTXT").ToString)
                            End Select
                            SetNewMensaje(newMensaje, 3, True, "Impresión/Envio de forma correcta(5)")

                            ' Called only after stamping or cancellation and printing have
                            ' succeeded. A failure inside it is handled by the row's Catch.
                            ExecuteFeedBackProcess(operation, comprobante, Nothing)

                            operation.IsError = False
                            operation.FacturakProcesado = True
                            operation.FacturakErrorMessage = ""
                            CFdMessage = ""
                            ' Adds the print rule name and printer to the success message. For
                            ' rule R1 on printer P1 this gives " (R1/P1)".
                            If comprobante.PrintRule IsNot Nothing Then
                                CFdMessage = String.Format(" ({0}/{1})", comprobante.PrintRule.Nombre.Trim, comprobante.PrintRule.PrinterName.Trim)
                            End If

                            If Not String.IsNullOrEmpty(errorMsg) Then
                                Throw New System.Exception(errorMsg)
                            End If
                            ' A control number that contains "***" adds a trailing asterisk. For
                            ' example, "Procesado ...OK (R1/P1).*".
                            SetNewMensaje(newMensaje, 888, False, String.Format("Procesado ...OK{0}.{1}", CFdMessage, IIf(InStr(comprobante.NumeroControl, "***") <> 0, "*", "")))
                        Catch ex As Exception
                            ' Builds the identifier used in the error mail and the CoreException
                            ' from the interface Id, folio series and control number.
                            Dim objectId As String = String.Concat("FacturaEncabezado_ID:", operation.Id, "  Serie:", operation.FolioSerie, "  NoControl:", operation.NumeroControl)
                            ' The exception is wrapped in a CoreException only while the operation
                            ' is not yet flagged as an error. The wrapped message then replaces
                            ' the original in everything below.
                            If Not operation.IsError Then
                                ex = New CoreException(ex.Message, objectId)
                            End If

                            operation.IsError = True
                            SetNewMensaje(newMensaje, 999, True, ex.Message)

                            operation.FacturakProcesado = True
                            operation.IsError = True
                            operation.FacturakErrorMessage = ex.Message

                            ' After the error is recorded on the operation, the row's processed
                            ' file is moved to the error location and an error mail goes out for
                            ' the same identifier.
                            CoreException.CoreException_MoverArchivosProcesados_AError(operation)
                            CoreException.CoreException_EnviarCorreoError(objectId, ex.Message)
                        End Try
                        Try
                            ' Writes the success or error feedback for the row. If that write
                            ' fails, SimpleUpdate is called with only the Id and the failure is
                            ' reported.
                            m_InterfaseDAO.UpdateFeedBackInfo(operation)
                        Catch ex As Exception
                            m_InterfaseDAO.SimpleUpdate(operation.Id)
                            SetNewMensaje(newMensaje, 999, True, ex.Message)
                        End Try

                    Next

                    ' The interface configuration is read once per pass. Only the payment error
                    ' handler uses it, to decide whether a saved prepayment should be processed
                    ' again.
                    Dim auxConfiguracionInterfaseBAL As New CLS_ConfiguracionBAL()
                    Dim interfaseConfig As New CLS_ConfiguracionInfo()
                    interfaseConfig = auxConfiguracionInterfaseBAL.LoadConfiguracionInterfase()

                    ' These flags are declared once per pass, outside the payment loop. Only
                    ' generationId is reset at the start of each payment row.
                    Dim vPrePagoGuardado As Boolean = False
                    Dim vFacturaGenerada As Boolean = False
                    Dim vFacturaUuid As String = String.Empty
                    Dim vEmailRecepcion As String = Nothing
                    Dim nameFilePago As String = ""
                    Dim generationId As Integer
                    ' A separate DAO instance reads the pending payments. Its Facturak connection
                    ' string is set for each payment row's company.
                    Dim daoSendEmail As New Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
                    Dim dtPagos As DataTable = daoSendEmail.GetInvoicesToProcessPago()
                    Dim operationPago As New CLS_OperacionInfo
                    ' Payments are processed only when the query returns at least one row. An
                    ' empty or Nothing table skips to the pause.
                    If dtPagos IsNot Nothing AndAlso dtPagos.Rows.Count > 0 Then
                        For Each drPagos As DataRow In dtPagos.Rows
                            generationId = 0
                            Dim ListaPagos As New List(Of Facturak.EntityObjects.Complementos.CLS_Pago)
                            Dim pagoBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                            Dim operacionInfo As New CLS_OperacionInfo
                            Dim operationBAL As New CLS_OperacionBAL
                            Dim operationId As Integer = 0
                            Try
                                ' The company for a payment row is chosen from the same project
                                ' list as for invoices. When none matches, the exception carries
                                ' no RFC.
                                gSystemConfig = GetCompanyFacturakDatabasePago(drPagos, auxProjectConfigurationList)
                                If Not gSystemConfig Is Nothing Then
                                    CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                    connectionString = CONFIG.SystemConnectionString
                                    daoSendEmail.FacturakConnectionString = connectionString
                                Else
                                    Throw New Exception("No fue posible cargar la configuracion general de Facturak.")
                                End If

                                ' These BALs receive the company connection string explicitly, so
                                ' their work targets the database selected for this payment.
                                pagoBAL = New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = connectionString}
                                operationBAL = New CLS_OperacionBAL With {.ConnectionString = connectionString}
                                gGeneralConfig = New CLS_GeneralConfigBAL With {.ConnectionString = connectionString}.LoadGeneralConfiguracion()

                                ' Payments need CFDI 3.3 or 4.0 in the company's general
                                ' configuration. Any other version raises an error for this row
                                ' that names the issuer RFC.
                                If Not ((gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40)) Then
                                    Throw New Exception(String.Format("El proyecto de Facturak para la empresa {0} no tiene CFDI versión 3.3", drPagos("EmisorRFC")))
                                Else
                                    If ((gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40)) Then
                                        Dim serieDefaultStr As String
                                        Dim pago As Facturak.EntityObjects.Complementos.CLS_Pago
                                        Dim sucursalInfo As New CLS_SurcursalInfo
                                        Dim DaoSuc As New CLS_SucursalDAO

                                        ' A null or non-"C" status is treated as a new payment to
                                        ' stamp. A status of "C" goes to the cancellation branch.
                                        If IsDBNull(drPagos("Estatus")) OrElse drPagos("Estatus") <> "C" Then
                                            serieDefaultStr = gGeneralConfig.SeriePAGDefault
                                            operation = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                            pago = New Facturak.EntityObjects.Complementos.CLS_Pago
                                            sucursalInfo = New CLS_SurcursalInfo
                                            DaoSuc = New CLS_SucursalDAO
                                            Dim dao As New CLS_OperacionDAO
                                            Dim comprobantePagoInfo As New CLS_ComprobanteInfo
                                            Dim serieInfo As New CLS_SerieInfo
                                            Dim serieDAO As New CLS_SerieDAO
                                            Dim serieBAL As New CLS_SerieBAL
                                            Dim seriePagoInfo As CLS_SerieInfo
                                            Dim fecha As Date

                                            ' When the row has no CuentaPago and the lookup of
                                            ' default account C001 returns null or empty, the row
                                            ' fails before any data is saved.
                                            Dim CuentaPagoTXTEsVacio As Boolean = IsDBNull(drPagos("CuentaPago"))
                                            Dim PagoDAO As New Facturak.DataLayer.Complementos.CLS_RecepcionPagosDAO
                                            Dim ctaContPago As String = "C001"
                                            If CuentaPagoTXTEsVacio And String.IsNullOrEmpty(PagoDAO.VerificaCtaContable(ctaContPago)) Then
                                                Throw New Exception("No se declaró CuentaPago en el archivo y CtaContable default no encontrada en la configuración general")
                                            End If
                                            pago.Id = IIf(Not IsDBNull(drPagos("NUM_DOC")), drPagos("NUM_DOC"), "") 'NUM_DOC es un int numerico que agrupa distintos pagos con el mismo NoDeControl
                                            ' An explicit CuentaPago from the row wins. Otherwise
                                            ' the account returned for C001 is used.
                                            pago.CuentaPago = IIf(Not IsDBNull(drPagos("CuentaPago")), drPagos("CuentaPago"), PagoDAO.VerificaCtaContable(ctaContPago))
                                            pago.RFC = IIf(Not IsDBNull(drPagos("RFC")), drPagos("RFC"), "")
                                            ' The payment date is stored as text in
                                            ' yyyy-MM-ddTHH:mm:ss form. A null FechaPago uses the
                                            ' current local time.
                                            pago.FechaPago = If(Not IsDBNull(drPagos("FechaPago")), Convert.ToDateTime(drPagos("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), Convert.ToDateTime(System.DateTime.Now()).ToString("yyyy-MM-ddTHH:mm:ss"))
                                            pago.NoDeControl = IIf(Not IsDBNull(drPagos("NoDeControl")), drPagos("NoDeControl").ToString, "")
                                            operacionInfo.Receptor.Email = IIf(Not IsDBNull(drPagos("ReceptorEmail")), drPagos("ReceptorEmail"), "")
                                            vEmailRecepcion = operacionInfo.Receptor.Email
                                            nameFilePago = IIf(Not IsDBNull(drPagos("FacturakFileNameTXT")), drPagos("FacturakFileNameTXT"), "")
                                            operation.Id = pago.Id
                                            ' The issuer RFC falls back to the payment's RFC
                                            ' column when EmisorRFC is null.
                                            operation.RfcEmisor = IIf(Not IsDBNull(drPagos("EmisorRFC")), drPagos("EmisorRFC"), pago.RFC)
                                            operation.Serie.Serie = serieDefaultStr
                                            operation.FechaFactura = pago.FechaPago
                                            operation.NumeroControl = IIf(Not IsDBNull(drPagos("NoDeControl")), drPagos("NoDeControl").ToString.Trim, "")
                                            operation.FolioSerie = serieDefaultStr

                                            ' A null or False EsEditable gives False. Any other
                                            ' value gives True.
                                            operation.esEditable = IIf(IsDBNull(drPagos("EsEditable")) OrElse drPagos("EsEditable") = False, False, True)

                                            newMensaje = SetNewMensaje(operation, 0, False, "Procesando archivo (0).")

                                            ' The connection string is fetched only when the
                                            ' general configuration has a positive IdSINFProject.
                                            If gGeneralConfig.IdSINFProject > 0 Then ' Si se pueden enviar los NoControl a Sinf
                                                gSinfConnectionString = GetSinfConnectionString()
                                            End If
                                            SetNewMensaje(newMensaje, 888, True, "Obteniendo información de archivo (1).")
                                            ' Completes the payment header from the interface
                                            ' database using the values copied from the row.
                                            pago = m_InterfaseDAO.GetGenericSQLOperationPago(pago)

                                            ' The detail is read up to four times. The first three
                                            ' empty reads each wait 10 seconds, and the fourth
                                            ' read exits whatever it returns, so the longest wait
                                            ' is about 30 seconds.
                                            Dim intentosGetDetail As Integer = 0
                                            Do
                                                pago.Documentos = m_InterfaseDAO.GetGenericSQLOperationPagoDetail(pago.Id)
                                                If (pago.Documentos.Count = 0 And intentosGetDetail <> 3) Then
                                                    System.Threading.Thread.Sleep(10000)
                                                Else
                                                    Exit Do
                                                End If
                                                intentosGetDetail += 1
                                            Loop Until intentosGetDetail > 3

                                            ' A payment with no paid documents after the retries
                                            ' is reported and fails. Index 0 of Documentos is read
                                            ' below only because this check has passed.
                                            If (pago.Documentos.Count = 0) Then
                                                SetNewMensaje(newMensaje, 999, True, String.Format("No Existe el Detalle del Pago {0}, con NoControl: {1}", pago.Id, pago.NoDeControl))
                                                Throw New Exception(String.Format("No Existe el Detalle del Pago {0}, con NoControl: {1}", pago.Id, pago.NoDeControl))
                                            End If

                                            ' Copies the header's observation and extra numeric
                                            ' fields onto the interface operation so that
                                            ' SetValuesToOperation carries them into the saved
                                            ' operation.
                                            operation.Observaciones1 = pago.Observaciones
                                            operation.Observaciones2 = pago.Observaciones2
                                            operation.Observaciones3 = pago.Observaciones3
                                            operation.Observaciones4 = pago.Observaciones4
                                            operation.Observaciones5 = pago.Observaciones5
                                            operation.Observaciones6 = pago.Observaciones6
                                            operation.Observaciones7 = pago.Observaciones7
                                            operation.Observaciones8 = pago.Observaciones8
                                            operation.Observaciones9 = pago.Observaciones9
                                            operation.Observaciones10 = pago.Observaciones10

                                            operation.ExtraNumerico1 = pago.Extranumerico
                                            operation.ExtraNumerico2 = pago.Extranumerico2
                                            operation.ExtraNumerico3 = pago.Extranumerico3
                                            operation.ExtraNumerico4 = pago.Extranumerico4
                                            operation.ExtraNumerico5 = pago.Extranumerico5
                                            operation.ExtraNumerico6 = pago.Extranumerico6
                                            operation.ExtraNumerico7 = pago.Extranumerico7
                                            operation.ExtraNumerico8 = pago.Extranumerico8
                                            operation.ExtraNumerico9 = pago.Extranumerico9
                                            operation.ExtraNumerico10 = pago.Extranumerico10

                                            operation.TipoRelacionCFDIRelacionado = pago.TipoRelacionCFDIRelacionado
                                            operation.UUIDCFDIRelacionado = pago.UUIDCFDIRelacionado
                                            operation.IDCliente = pago.IDCliente

                                            operacionInfo.NumeroControl = drPagos("NoDeControl").ToString.Trim
                                            operacionInfo.Receptor.Rfc = pago.RFC

                                            'si se presenta al operador para su eventual impresión
                                            'es una prefactura editable
                                            If operation.esEditable Then
                                                ' An editable payment is saved as not generated. Any
                                                ' other payment is marked generated before saving.
                                                operacionInfo.IsGenerated = False
                                            Else
                                                operacionInfo.IsGenerated = True
                                            End If

                                            SetNewMensaje(newMensaje, 888, True, "Obteniendo informacion de folios (1.2)")
                                            serieInfo = operation.Serie
                                            ' Resolves the full series record for the default
                                            ' payment series from the general configuration.
                                            serieInfo = serieBAL.GetSeriesBySerie(serieInfo.Serie)

                                            ' Residency and tax registration come only from the
                                            ' first paid document.
                                            operation.ResidenciaFiscal = pago.Documentos(0).ResidenciaFiscal
                                            operation.NumRegIdTrib = pago.Documentos(0).NumRegIdTrib
                                            SetNewMensaje(newMensaje, 1, False, "Guardando información de documento (1.3)")
                                            Me.SetValuesToOperation(operation, operacionInfo)

                                            Dim targetDatabase As String = CONFIG.DbSystem
                                            ' Saves the base operation for the payment. The
                                            ' returned Id becomes operacionInfo.Id and is set
                                            ' again on the payment operation that
                                            ' CreateOperacionPago builds.
                                            operationId = operationBAL.Save(serieInfo, operacionInfo)

                                            operacionInfo.Id = operationId
                                            operacionInfo.Serie = serieInfo
                                            SetNewMensaje(newMensaje, 1, True, "Información almacenada correctamente(1.3)")

                                            Dim comJson As String = ""
                                            Dim RelatedCFDCollection As String = ""
                                            Dim columPagosCollection2 As New List(Of CLS_OperacionInfo)

                                            SetNewMensaje(newMensaje, 888, False, "Llenando Operación (2)")
                                            columPagosCollection2 = New List(Of CLS_OperacionInfo)
                                            ' Loads the operation linked to the payment Id through
                                            ' the generic interface connection. Its branch
                                            ' supplies the issuing postal code.
                                            columPagosCollection2.Add(operationBAL.GetOperacionByComprobantePago(pago.Id, Me.GenericSQLConnectionString))
                                            ListaPagos.Add(pago)
                                            sucursalInfo = DaoSuc.GetSucursal(columPagosCollection2(0).Sucursal.Id)
                                            ' When the branch cannot be loaded, the payment fails
                                            ' with the branch Id in the message.
                                            If sucursalInfo Is Nothing Then
                                                Throw New Exception(String.Format("No se puede encontrar la sucursal [{0}]", columPagosCollection2(0).Sucursal.Id))
                                            End If
                                            columPagosCollection2(0).ExpedidoEn.CodigoPostal = sucursalInfo.CodigoPostal.ToString.Trim
                                            ' Null or empty residency and registration values are
                                            ' stored as empty strings.
                                            columPagosCollection2(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(operation.ResidenciaFiscal), "", operation.ResidenciaFiscal)
                                            columPagosCollection2(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(operation.NumRegIdTrib), "", operation.NumRegIdTrib)
                                            ' Builds the payment operation from the loaded one.
                                            ' The regime of the receiver is copied across by hand
                                            ' after the build.
                                            operacionInfo = pagoBAL.CreateOperacionPago(columPagosCollection2(0), "", "")
                                            operacionInfo.Id = operationId 'el campo [Operacion_ID] para complementos apunta al ID de la factura relacionada
                                            operacionInfo.Receptor.RegimenFiscalReceptor = columPagosCollection2(0).Receptor.RegimenFiscalReceptor
                                            'Insertamos el pago
                                            generationId = operationBAL.Save(operacionInfo)

                                            SetNewMensaje(newMensaje, 2, True, "Pasando a ListaPagos (2.1)")
                                            'potencialmente existen varios pagos y varios documentos pagados con una serie y consecutivo
                                            'comprobanteBal.CreateCfdWithLorvavexLibrary2, toma los datos y los envia al PAC

                                            SetNewMensaje(newMensaje, 888, False, "Generando sello digital CFD (2.2)")
                                            Dim comprobanteBAL As New CLS_ComprobanteBAL
                                            Dim comprobante = New CLS_ComprobanteInfo

                                            'Guardando prepago
                                            SavePrePago(operation, m_InterfaseDAO, operationBAL, ListaPagos, pagoBAL, operacionInfo, newMensaje, generationId)
                                            ' Clears the payment Id that came from NUM_DOC. The Id
                                            ' the payment finally carries is the one returned by
                                            ' pagoBAL.Save further down.
                                            ListaPagos(0).Id = 0
                                            If Not operation.esEditable Then
                                                SetNewMensaje(newMensaje, 2, False, "Generando sello digital CFD (3)")
                                                addenda = Me.GetAddendaToOperacion(operacionInfo)
                                                Dim versionCFDI As CLS_GeneralConfigInfo.eCFDVersion = gGeneralConfig.CFDVersion
                                                Dim seriePago As CLS_SerieInfo
                                                Try
                                                    'Aqui toma el pago y lo crea, corta y timbra en el PAC
                                                    If versionCFDI = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                                        comprobante = pagoBAL.CreateCfdWithLorvavexLibrary2(operacionInfo, pagoBAL.ConvertPagotoCFDPago(ListaPagos), Nothing, Nothing)
                                                    End If
                                                    If versionCFDI = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                                        comprobante = pagoBAL.CreateCfdWithLorvavexLibrary2(operacionInfo, pagoBAL.ConvertPagotoCFDPago40(ListaPagos), Nothing, Nothing)
                                                    End If
                                                Catch ex As Exception
                                                    Throw New Exception(ex.Message)
                                                End Try

                                                ' Recorded right after stamping. The error handler
                                                ' uses these values, together with the UUID, to
                                                ' decide whether to act on the prepayment.
                                                vFacturaGenerada = True
                                                vPrePagoGuardado = False
                                                vFacturaUuid = comprobante.UUID
                                                operacionInfo.BookId = comprobante.OperationBookId
                                                SetNewMensaje(newMensaje, 2, True, "Sello digital CFD Generado(3)")

                                                'Actualizamos la operacion a Generado y ponemos Fecha de Timbrado.
                                                Dim operationDAO As New CLS_OperacionDAO() With {.ConnectionString = connectionString}
                                                ' Marks the payment operation as generated before
                                                ' the stamped comprobante is saved.
                                                operationDAO.UpdateStatusGenerado(operacionInfo, "")

                                                'Se guardo el comprobante y operacion pago, ahora a registrar el auxiliar. 
                                                Dim auxComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = connectionString}
                                                Dim ComprobanteTarget As New CLS_ComprobanteInfo
                                                Dim seriePagoBAL As New CLS_SerieBAL
                                                Try
                                                    seriePago = New CLS_SerieInfo
                                                    seriePagoBAL = New CLS_SerieBAL
                                                    ' Sets the comprobante's OperationType from the
                                                    ' series that was actually stamped, then saves it
                                                    ' with DateTime.MinValue as its date argument.
                                                    seriePago = seriePagoBAL.GetSeriesBySerie(comprobante.FolioSeries)
                                                    comprobante.OperationType = seriePago.OperationType
                                                    SetNewMensaje(newMensaje, 888, False, "Guardando Comprobante (4)")
                                                    auxComprobanteBAL.Save(comprobante, System.DateTime.MinValue)    'Guarda en CFDI

                                                    'Actualiza Folio de DocumentoPagado
                                                    serieInfo = serieBAL.GetSeriesBySerie(pago.Documentos(0).Serie)
                                                    ' When the first paid document has no folio, it is
                                                    ' looked up by control number in the book of that
                                                    ' document's series.
                                                    If String.IsNullOrWhiteSpace(pago.Documentos(0).Folio) Then
                                                        pago.Documentos(0).Folio = m_InterfaseDAO.GetFoliobyNoControl(serieInfo.BookId, pago.Documentos(0).NoControl, connectionString)
                                                    End If

                                                    '####################################### PAGO HIJO
                                                    ListaPagos(0).Id = pagoBAL.Save(ListaPagos)
                                                    'Guarda el Pago hijo
                                                    If Not comprobante Is Nothing Then
                                                        pagoBAL.UpdatePagoGen(ListaPagos(0), comprobante.Id, comprobante.ComprobanteBookId, operacionInfo.Id)
                                                    End If
                                                    '######################################

                                                Catch ex As Exception
                                                    Throw New System.Exception(ex.Message)
                                                End Try


                                            Else
                                                'Si es editable guardamos prepago
                                                SavePrePago(operation, m_InterfaseDAO, operationBAL, ListaPagos, pagoBAL, operacionInfo, newMensaje, generationId)
                                                operationBAL.PrintPrefactura(operacionInfo)
                                                Continue For
                                            End If

                                            ' Fills the payment feedback. Unlike invoices, the
                                            ' stamp time comes from FechaTimbrado.
                                            operation.IsError = False
                                            operation.FacturakProcesado = True
                                            operation.IsError = False
                                            operation.FacturakErrorMessage = ""
                                            operation.FacturakFolio = comprobante.FolioNumber
                                            operation.FacturakSerie = comprobante.FolioSeries
                                            operation.FacturakSerieFolio = comprobante.FolioSeries & comprobante.FolioNumber
                                            operation.FacturakXml = comprobante.CFDXML
                                            operation.FacturakUUID = comprobante.UUID
                                            operation.FacturakFhaHoraCFD = comprobante.FechaTimbrado

                                            SetNewMensaje(newMensaje, 3, False, "Imprimiendo comprobante (6)")
                                            Dim envioPagoCorrecto As Boolean = True
                                            ' Mail is sent only when automatic mail or automatic
                                            ' printing of payments is enabled for the company.
                                            If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                                Try
                                                    Dim RecepcionPagosBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                                    Dim correosDestino As String = String.Empty

                                                    ' Recipients are the receiver's email, then the
                                                    ' default mail joined with ";". With receiver R and
                                                    ' default D the result is "R;D". With no receiver it
                                                    ' is "D". When the list already contains D, it is
                                                    ' left as it is.
                                                    correosDestino = correosDestino +
                                                        If(Not String.IsNullOrEmpty(vEmailRecepcion), vEmailRecepcion, String.Empty)
                                                    correosDestino = correosDestino +
                                                        If(Not correosDestino.Contains(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail),
                                                            If(Not String.IsNullOrEmpty(correosDestino), String.Format(";{0}", gSystemConfig.DefaultMail), gSystemConfig.DefaultMail), String.Empty), String.Empty)
                                                    Dim FilesAttachments As String
                                                    'Enviar Email 
                                                    RecepcionPagosBAL.EnvioCorreoPago(ListaPagos(0).Id,
                                                                                      correosDestino,
                                                                                      True, False, False, "", "")
                                                Catch ex As Exception
                                                    ' A mail failure is reported but does not fail the
                                                    ' payment. Only the final printing message is
                                                    ' skipped.
                                                    envioPagoCorrecto = False
                                                    SetNewMensaje(newMensaje, 999, True, ex.Message)
                                                End Try
                                            End If
                                            If envioPagoCorrecto Then
                                                SetNewMensaje(newMensaje, 3, True, "Impresión/Envio de forma correcta(6)")
                                            End If
                                            ' Feedback runs whether or not the mail step
                                            ' succeeded.
                                            ExecuteFeedBackProcess(operation, comprobante, Nothing)

                                            Try
                                                ' Sending to Zalrevik is optional. A failure here is
                                                ' written to the log as a warning and does not fail
                                                ' the payment.
                                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso
                                                gGeneralConfig.IdZalrevikProject > 0 Then
                                                    gZalrevikConnectionString = GetSinfConnectionString()
                                                    If gZalrevikConnectionString IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                        Dim interfaceIoXmlToZalrevik As New Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                        interfaceIoXmlToZalrevik.Save_Pago(
                                                            "Clientes",
                                                            gZalrevikConnectionString,
                                                            ListaPagos(0).Id, comprobante.UUID)
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                ' Failures are logged as an operation warning for
                                                ' the current user, and the payment continues as
                                                ' successful.
                                                Dim auxBitacoraBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora()
                                                auxBitacoraBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Facturak_Warning_Operacion, ex.Message)
                                            End Try

                                            SetNewMensaje(newMensaje, 888, False, "Procesado ...OK.")
                                        Else
                                            'puede ser una cancelacion
                                            operation = New EntityObjects.CLS_InterfaseGenericOperationInfo()

                                            ' The cancellation branch starts with a fresh
                                            ' operation, and its series comes from the default
                                            ' payment series.
                                            Dim planetaPagoId As Integer = 0

                                            Dim comprobante2 As New CLS_ComprobanteInfo
                                            serieDefaultStr = gGeneralConfig.SeriePAGDefault

                                            Dim serieinfo2 As New CLS_SerieInfo
                                            Dim serieBAL As New CLS_SerieBAL
                                            pago = New Facturak.EntityObjects.Complementos.CLS_Pago

                                            serieinfo2 = serieBAL.GetSeriesBySerie(serieDefaultStr)


                                            operation.Id = IIf(Not IsDBNull(drPagos("NUM_DOC")), drPagos("NUM_DOC"), "") 'NUM_DOC es un int numerico que agrupa distintos pagos con el mismo NoDeControl
                                            operation.Serie.Serie = serieinfo2.Serie
                                            operation.NumeroControl = drPagos("NoDeControl").ToString.Trim
                                            operation.FacturakFileNameTXT = IIf(Not IsDBNull(drPagos("FacturakFileNameTXT")), drPagos("FacturakFileNameTXT"), "")
                                            ' The reason and the substitution folio for the
                                            ' cancellation come from the row. Null values become
                                            ' empty strings.
                                            operation.MotivoCancelacion = IIf(Not IsDBNull(drPagos("MotivoCancelacion")), drPagos("MotivoCancelacion"), "")
                                            operation.FolioSustitucion = IIf(Not IsDBNull(drPagos("FolioSustitucion")), drPagos("FolioSustitucion"), "")
                                            newMensaje = SetNewMensaje(operation, 0, False, "Procesando archivo (0).")

                                            Dim RecepcionPagosBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                            ' Finds the stamped payment's document number by
                                            ' control number within the book of the default
                                            ' series. The text "0" means no payment was found.
                                            Dim numdocumentoPagoCFD As String = RecepcionPagosBAL.GetNumDocByNoControl(drPagos("NoDeControl"), serieinfo2.BookId)
                                            Dim seCancelo As Integer = 0

                                            Try
                                                If numdocumentoPagoCFD = "0" Then 'No encuentra el pago[puede estar o no estar timbrado]
                                                    Throw New Exception("Este pago podría no existir.")
                                                End If
                                                SetNewMensaje(newMensaje, 1, True, "Obteniendo Comprobante.")
                                                Dim pagoInfo = RecepcionPagosBAL.GetComplementoByNumDoc(numdocumentoPagoCFD)
                                                ' Continues only when a complement with a positive
                                                ' Id is found. The comprobante is then loaded
                                                ' through the complement's comprobante Id and book
                                                ' Id.
                                                If Not pagoInfo Is Nothing AndAlso pagoInfo.Id > 0 Then
                                                    Dim comprobanteBAL As New CLS_ComprobanteBAL

                                                    comprobante2.Id = pagoInfo.ComprobanteId
                                                    comprobante2.ComprobanteBookId = pagoInfo.ComprobanteBookId
                                                    comprobante2 = comprobanteBAL.GetComprobante(comprobante2)

                                                    If Not comprobante2 Is Nothing Then
                                                        Dim ResultadoCancelacion As Integer = 0
                                                        SetNewMensaje(newMensaje, 888, False, "Cancelando pago.")

                                                        ' The document is already cancelled in the system.
                                                        ' Versions 3.0, 3.2, 3.3 and 4.0 are checked against the
                                                        ' SAT status and, if still pending there, sent again
                                                        ' for cancellation. Any other version ends in the
                                                        ' exception below.
                                                        If comprobante2.IsCancelled Then       'Está Cancelado en el sistema
                                                            'Pero se le había fallado la cancelación en el SAT
                                                            If comprobante2.Version = "3.2" OrElse comprobante2.Version = "3.0" OrElse comprobante2.Version = "3.3" OrElse comprobante2.Version = "4.0" Then
                                                                ' When both the system and SAT already show the
                                                                ' document as cancelled, only the counter and the
                                                                ' flag are set. No call goes to the PAC, so
                                                                ' ResultadoCancelacion stays 0.
                                                                If (comprobante2.isCancelledSAT) Then 'Ya está Cancelado en el SAT
                                                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                    SetNewMensaje(newMensaje, 888, False, "El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT.")
                                                                    seCancelo += 1
                                                                Else    'Enviar el reintento de cancelación al PAC
                                                                    SetNewMensaje(newMensaje, 888, False, "El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.")
                                                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                    ' The retry counts as a success only when it returns
                                                                    ' a value greater than zero.
                                                                    ResultadoCancelacion = comprobanteBAL.CancelaCFDIRetry(comprobante2, True, "", False)
                                                                    If ResultadoCancelacion > 0 Then
                                                                        SetNewMensaje(newMensaje, 2, True, "Comprobante CFDI Cancelado correctamente en el SAT")
                                                                        seCancelo += 1
                                                                    End If
                                                                End If
                                                            Else 'Solo es para el caso del CFD ya cancelado
                                                                SetNewMensaje(newMensaje, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                                Throw New System.Exception("El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                            End If
                                                        Else                                    'CANCELACIÓN NORMAL
                                                            ' A normal cancellation passes the row's reason and
                                                            ' substitution folio with true as the last argument,
                                                            ' and counts only a result greater than zero.
                                                            ResultadoCancelacion = comprobanteBAL.CancelaComprobante(comprobante2, operation.MotivoCancelacion, operation.FolioSustitucion, True)
                                                            If ResultadoCancelacion > 0 Then
                                                                SetNewMensaje(newMensaje, 2, True, "Factura(PAGO), cancelada correctamente")
                                                                seCancelo += 1
                                                            End If
                                                        End If
                                                        ' Rebuilds the payment header from the row and
                                                        ' reloads it from the interface database after the
                                                        ' cancellation.
                                                        pago.Id = IIf(Not IsDBNull(drPagos("NUM_DOC")), drPagos("NUM_DOC"), "") 'NUM_DOC es un int numerico que agrupa distintos pagos con el mismo NoDeControl
                                                        pago.CuentaPago = If(Not IsDBNull(drPagos("CuentaPago")), drPagos("CuentaPago"), "")
                                                        pago.RFC = If(Not IsDBNull(drPagos("RFC")), drPagos("RFC"), "")
                                                        pago.FechaPago = If(Not IsDBNull(drPagos("FechaPago")), Convert.ToDateTime(drPagos("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                                        pago.NoDeControl = IIf(Not IsDBNull(drPagos("NoDeControl")), drPagos("NoDeControl").ToString, "")

                                                        pago = m_InterfaseDAO.GetGenericSQLOperationPago(pago)

                                                        'Solo para levantar notificacón interfaz Zalrevik
                                                        ' es para avisar de interfaz no realizada

                                                        Dim CorreoIntefazBAL As New Facturak.DataLayer.Complementos.CLS_InterphasePagosDAL

                                                        ' The external cancellation runs only when
                                                        ' GetSeCancelo returns true and automatic sending to
                                                        ' the configured project is enabled.
                                                        If CorreoIntefazBAL.GetSeCancelo() Then
                                                            If gGeneralConfig IsNot Nothing AndAlso
                                                                gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                                SetNewMensaje(newMensaje, 888, False, "Enviando a Zalrevik.")
                                                                Dim auxLicenseServiceProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                                                auxLicenseServiceProxy.LicenseServiceActive()

                                                                ' The project is read from the system first. When it
                                                                ' is not found there, the license service proxy is
                                                                ' asked for it, and the connection string is built
                                                                ' from the returned server, user, password and
                                                                ' database.
                                                                Dim oProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                                                                If oProjectInfo Is Nothing Then
                                                                    oProjectInfo = auxLicenseServiceProxy.GetProject(gGeneralConfig.IdZalrevikProject)
                                                                End If
                                                                Dim zalrevikConnectionString As String = SqlHelper.BuildSQLConnectionString(oProjectInfo.EbookServer, oProjectInfo.EbookUser, oProjectInfo.EbookPassword, oProjectInfo.EbookDatabase)

                                                                Dim interfaceIoXmlToZalrevik As New Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                                Dim idPrefactura As Integer = 0
                                                                'Envia a Zalrevik
                                                                Try
                                                                    Dim sp As New DevExpress.XtraSplashScreen.SplashScreenManager

                                                                    ' Failures of the external cancellation are only
                                                                    ' reported, so the payment cancellation itself still
                                                                    ' counts.
                                                                    interfaceIoXmlToZalrevik.StartCancelacion(comprobante2.UUID, zalrevikConnectionString, sp, "Clientes", idPrefactura)

                                                                Catch ex As Exception
                                                                    SetNewMensaje(newMensaje, 999, True, ex.Message)
                                                                End Try


                                                            End If

                                                        End If


                                                        ' The acknowledgement mail goes out only after a
                                                        ' successful call to the PAC or a normal
                                                        ' cancellation. The comprobante is reloaded so that
                                                        ' an acknowledgement stored during cancellation is
                                                        ' visible.
                                                        If ResultadoCancelacion > 0 AndAlso gGeneralConfig.IsAutoSendAcuse Then
                                                            SetNewMensaje(newMensaje, 888, False, "Enviando Acuse.")
                                                            If Not comprobante2 Is Nothing AndAlso comprobante2.Id > 0 Then
                                                                comprobante2 = comprobanteBAL.GetComprobante(comprobante2)
                                                                Dim auxCancel As String = IIf(IsDBNull(comprobante2.AcuseCancelado), "", comprobante2.AcuseCancelado)
                                                                If auxCancel <> "" Then
                                                                    'Nos saltamos el tema de Envio de Acuse del PAC
                                                                    Dim pagosBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                                                    'Enviar Email 
                                                                    pagosBAL.EnvioCorreoPago(numdocumentoPagoCFD, "", False, False, False, "", "")
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        SetNewMensaje(newMensaje, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                                        Throw New Exception("No se encontró el Pago, este pago podría no existir.")
                                                    End If

                                                    ' Feedback is filled from the cancelled comprobante.
                                                    ' The final OK message appears only when at least
                                                    ' one cancellation step succeeded.
                                                    operation.IsError = False
                                                    operation.FacturakProcesado = True
                                                    operation.IsError = False
                                                    operation.FacturakErrorMessage = ""
                                                    operation.FacturakFolio = comprobante2.FolioNumber
                                                    operation.FacturakSerie = comprobante2.FolioSeries
                                                    operation.FacturakSerieFolio = comprobante2.FolioSeries & comprobante2.FolioNumber
                                                    operation.FacturakXml = comprobante2.CFDXML
                                                    operation.FacturakUUID = comprobante2.UUID
                                                    operation.FacturakFhaHoraCFD = comprobante2.FechaTimbrado
                                                    If seCancelo > 0 Then
                                                        SetNewMensaje(newMensaje, 3, True, "Procesado ...OK.")
                                                    End If
                                                Else
                                                    Throw New Exception("No se encontró el objeto Comprobante")
                                                End If
                                            Catch ex As Exception
                                                ' Every failure in the cancellation branch,
                                                ' including the not-found cases thrown above,
                                                ' reaches the row handler with the prefix "Error Al
                                                ' Cancelar pago: ".
                                                Throw New Exception("Error Al Cancelar pago: " & ex.Message)
                                            End Try
                                        End If

                                    Else
                                        Throw New Exception("No tiene configurado la versión 3.3")
                                    End If
                                    'TERMINO DE INTERFACE DE PAGOS
                                End If
                            Catch ex As Exception
                                'Si este PAGO se había guardado el prepago, entonces recuperamos el Id de MovDB, para quitar lo creado antes.
                                If Not interfaseConfig Is Nothing AndAlso interfaseConfig.SavePrepago = True Then
                                    If vPrePagoGuardado AndAlso Not vFacturaGenerada AndAlso String.IsNullOrEmpty(vFacturaUuid) Then
                                        'Borrar prefactura
                                        SavePrePago(operation, m_InterfaseDAO, operationBAL, ListaPagos, pagoBAL, operacionInfo, newMensaje, generationId)
                                    End If
                                End If

                                ' The error identifier uses the operation that was current when
                                ' the failure happened, together with its series and control
                                ' number.
                                Dim objectId As String = String.Format("PagoEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", operation.Id, operation.Serie.Serie, operation.NumeroControl)
                                If Not operation.IsError Then
                                    ex = New CoreException(ex.Message, objectId)
                                End If
                                operation.IsError = True
                                SetNewMensaje(newMensaje, 999, True, ex.Message)

                                operation.FacturakProcesado = True
                                operation.IsError = True
                                operation.FacturakErrorMessage = ex.Message
                                ' The payment's file name is put back on the operation before the
                                ' file is moved to the payment error location.
                                operation.FacturakFileNameTXT = nameFilePago
                                CoreException.CoreException_MoverArchivosProcesados_AErrorPago(operation)
                                CoreException.CoreException_EnviarCorreoError(objectId, ex.Message)
                            End Try
                            Try
                                ' Payment feedback is written after every row that reaches this
                                ' point, whether it succeeded or failed. When the write fails,
                                ' SimpleUpdatePago is called with the Id.
                                m_InterfaseDAO.UpdateFeedBackPagoInfo(operation)
                            Catch ex As Exception
                                m_InterfaseDAO.SimpleUpdatePago(operation.Id)
                                SetNewMensaje(newMensaje, 999, True, ex.Message)
                            End Try
                        Next
                    ElseIf dtPagos IsNot Nothing AndAlso dtPagos.Rows.Count > 0 Then
                        SetNewMensaje(newMensaje, 999, True, "Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                        Throw New Exception("Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                    End If
                    ' Pauses five seconds between passes.
                    Threading.Thread.Sleep(5000)
                Loop
            Catch ex As Exception
                ' Reached only when an exception escapes the loop. The error is reported and the
                ' method returns, which ends polling.
                SetNewMensaje(String.Format("Error en proceso de interfase: {0}", ex.Message))
            End Try
        End Sub
    End Class
End Namespace
