Namespace BusinessLayer.Interfase

Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase

    Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
            Dim InterfaseGenericOperation As EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
            Dim rnOperacion As New CLS_OperacionBAL
            Dim rnComprobante As New CLS_ComprobanteBAL
            Dim rnAddenda As New CLS_AddendaBAL
            Dim Serie As CLS_SerieInfo
            Dim MessageDisplay As String = ""
            Dim rSQLC As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
            Dim sFacturakSQLCLn As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim sFacturakSQLCDb As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem
            Dim rnCliente As New CLS_ClienteBAL
            Dim rnProductos As New CLS_ProductoBAL

            If IsNothing(gGeneralConfig) Then
                gGeneralConfig = New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If

            Do
                Dim rODBCIA As DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO
                Dim dt As DataTable
                Dim MensajeTrapingDeErrorConTrancision As DataRow

                VerifyInterfaseConnection()

                Try : ExecuteImportProcess(Nothing) : Catch ex As Exception : SetNewMensaje(String.Format("Error en importación: {0}", ex.Message)) : End Try
                rODBCIA = New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                rODBCIA.FacturakConnectionString = sFacturakSQLCLn
                dt = rODBCIA.GetInvoicesToProcess
                MensajeTrapingDeErrorConTrancision = Nothing

                For Each dr As DataRow In dt.Rows

                    'Ontenemos las variables del informacion original    
                    Try
                        'Seteamos los registros de FACTURAK
                        InterfaseGenericOperation = New EntityObjects.CLS_InterfaseGenericOperationInfo
                        Dim Operacion As New CLS_OperacionInfo : Dim Comprobante As New CLS_ComprobanteInfo : Dim Addenda As CLS_AddendaInfo : Dim recep As New CLS_ClienteInfo
                        InterfaseGenericOperation.Id = IIf(Not IsDBNull(dr("Id")), dr("Id"), "")
                        InterfaseGenericOperation.NumeroControl = IIf(Not IsDBNull(dr("NoDeControl")), dr("NoDeControl"), "")
                        InterfaseGenericOperation.NumeroOrden = IIf(Not IsDBNull(dr("NoDeOrden")), dr("NoDeOrden"), "")
                        InterfaseGenericOperation.NumeroRemision = IIf(Not IsDBNull(dr("NoDeRemision")), dr("NoDeRemision"), "")
                        InterfaseGenericOperation.Serie.Serie = IIf(Not IsDBNull(dr("Serie")), dr("Serie"), "")
                        InterfaseGenericOperation.FechaFactura = IIf(Not IsDBNull(dr("Fecha")), dr("Fecha"), "")

                        MensajeTrapingDeErrorConTrancision = SetNewMensaje(InterfaseGenericOperation, 0, False, "Procesando archivo (" & 0 & ").")
                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, True, "Obteniendo información de archivo (" & 1 & ").")

                        'Get Info from SQL Customized Tables Macro
                        InterfaseGenericOperation = rODBCIA.GetGenericSQLOperation(InterfaseGenericOperation)
                        Operacion.Receptor.ClaveCliente = Operacion.IDCliente

                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, True, "Obteniendo informacion de folios (" & 2 & ")")
                        SetFolioNumber(InterfaseGenericOperation)
                        Serie = InterfaseGenericOperation.Serie

                        'Get ProcessStep1
                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 1, False, "Guardando información de documento (" & 3 & ")")

                        SetValuesToOperation(InterfaseGenericOperation, Operacion)

                        If Operacion.Version = "3.3" OrElse Operacion.Version = "4.0" Then
                            Operacion.IDCliente = rnCliente.SaveToFillCatalog(Operacion.Receptor)
                            rnProductos.SaveToFillCatalog(Operacion.Detalle)
                        Else
                            If gSystemConfig.AutoSaveClients Then rnCliente.SaveToFillCatalog(Operacion.Receptor)
                            If gSystemConfig.AutoSaveProducts Then rnProductos.SaveToFillCatalog(Operacion.Detalle)
                        End If
                        If Operacion.IDCliente = 0 Then
                            recep = rnCliente.GetClienteByRfc(Operacion.Receptor.Rfc)
                            If Not recep Is Nothing Then
                                Operacion.IDCliente = recep.Id
                                If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                    Operacion.Receptor = recep
                                    Operacion.UsoCFDI = recep.UsoCFDI
                                End If
                            End If
                        Else
                            recep = rnCliente.GetClienteByRfcClave(Operacion.Receptor.Rfc, Operacion.IDCliente)

                            If Not recep Is Nothing Then
                                Operacion.IDCliente = recep.Id
                                If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                    Operacion.Receptor = recep
                                    Operacion.UsoCFDI = recep.UsoCFDI
                                End If

                                If Operacion.Receptor.Rfc = "XAXX010101000" Then
                                    Operacion.Receptor.RazonSocial = recep.RazonSocial.ToUpper
                                    Operacion.Receptor.UsoCFDI = recep.UsoCFDI
                                End If
                            End If
                        End If

                        Dim IdOperacion = rnOperacion.Save(Serie, Operacion)
                        Operacion.Id = IdOperacion
                        Operacion.Serie = InterfaseGenericOperation.Serie

                        If Operacion.TipoRelacionCFDIRelacionado = "01" Then
                            AddDocumentosRelacion(Operacion, InterfaseGenericOperation.MontoCFDisRelacionados)
                        End If

                        'Save Custom Additional Fields
                        AddAditionalFieldsToOperacion(InterfaseGenericOperation, Operacion)

                        'Complemento de pagos
                        If Not Operacion.Complemento Is Nothing Then SetRelationOperationWithComplemento(InterfaseGenericOperation, Operacion)

                        If Not Operacion.CCE Is Nothing AndAlso Operacion.CCE.Count > 0 Then
                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 1, False, "Guardando información de complemento comercio exterior (" & 3 & ")")
                            rnOperacion.SaveTo(BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, Operacion)
                        End If

                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 1, True, "Información almacenada correctamente(" & 3 & ")")

                        If Not recep Is Nothing Then
                            If (String.IsNullOrEmpty(recep.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = 4) Or gGeneralConfig.CFDVersion = 5 Then
                                Dim IdCliente As Integer = recep.Id
                                Dim TipoTXTAlpha As String = "C"

                                Try
                                    CuentaContableClieProdAutomatico(TipoTXTAlpha, IdCliente)
                                    Dim bit As New BusinessLayer.Interfaces.CLS_BitacoraWelvoNiaBAL
                                    bit.Save(FillBitacoraObject(Operacion, "Genera CtaContable a Cliente", 0))
                                Catch ex As Exception
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                End Try

                            End If
                        Else
                            Throw New Exception(String.Format("No encontré al cliente {0} en el catálogo de clientes", Operacion.Receptor.Rfc))
                        End If

                        If Not InterfaseGenericOperation Is Nothing AndAlso InterfaseGenericOperation.RfcEmisor = "ADR531130N5A" Then
                            recep = rnCliente.GetClienteByClave(Operacion.Receptor.ClaveCliente)
                            If Not recep Is Nothing Then
                                Operacion.Receptor.Email = recep.Email
                                Operacion.Receptor.CopiasFactura = recep.CopiasFactura
                                Operacion.Impresiones = IIf(recep.CopiasFactura > 1, recep.CopiasFactura, Operacion.Impresiones)
                            End If
                        End If

                        'Crear Objeto Producto Sin Cuenta Automatico Macro
                        If InterfaseModule <> CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                            Dim dtproductos As DataTable = Nothing
                            If Operacion.Detalle.Count > 0 Then
                                If gGeneralConfig.CFDVersion = 4 Or gGeneralConfig.CFDVersion = 5 Then
                                    dtproductos = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()

                                    For nProd As Integer = 0 To Operacion.Detalle.Count - 1
                                        Dim rowsPdt As DataRow() = dtproductos.Select("Clave='" & Operacion.Detalle(nProd).Identificacion.ToString() & "'")

                                        If Not IsNothing(rowsPdt) AndAlso rowsPdt.Length > 0 Then
                                            Dim IdProd As Integer = rowsPdt(0)("Num_Doc")
                                            Dim TipoTXTAlpha As String = "P"

                                            Try
                                                CuentaContableClieProdAutomatico(TipoTXTAlpha, IdProd)
                                                Dim bit As New BusinessLayer.Interfaces.CLS_BitacoraWelvoNiaBAL
                                                bit.Save(FillBitacoraObject(Operacion, "Genera CtaContable a Producto", nProd))
                                            Catch ex As Exception
                                                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                                            End Try

                                        End If
                                    Next

                                End If
                            End If
                        End If

                        If InterfaseGenericOperation.esEditable Then
                            InterfaseGenericOperation.IsError = False
                            InterfaseGenericOperation.FacturakProcesado = True

                            rODBCIA.UpdateFeedBackInfo(InterfaseGenericOperation)
                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 1, True, "Imprimiendo una prefactura...(" & 4 & ")")
                            If gSystemConfig.AutoPrintPreInvoice Then rnOperacion.PrintPrefactura(Operacion)
                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Procesado ...OK.")
                            Continue For

                        Else

                            If Not conv Is Nothing AndAlso conv.Rows.Count > 0 Then
                                If Not Operacion.CCE Is Nothing AndAlso Operacion.CCE.Count > 0 Then
                                    For Each drr As EntityObjects.Complementos.CLS_Mercancia In Operacion.CCE(0).Mercancias
                                        Dim Producto As DataRow = conv.Select("Id = '" & drr.NoIdentificacion & "'").First
                                        drr.CantidadAduana = Convert.ToDouble(drr.CantidadAduana) * CDbl(Producto("Fact"))
                                        If Producto("UnitNew").ToString.ToLower = "kg" Then drr.UnidadAduana = 1
                                        drr.ValorUnitarioAduana = (Math.Round(Convert.ToDouble(drr.ValorUnitarioAduana) / CDbl(Producto("Fact")), 2))
                                    Next

                                    For Each drr As CLS_OperacionDetalleInfo In Operacion.Detalle
                                        Dim Producto As DataRow = conv.Select("Id = '" & drr.Codigo & "'").First
                                        drr.Cantidad = Convert.ToDouble(drr.Cantidad) * CDbl(Producto("Fact"))
                                        drr.Unidades = Producto("UnitNew").ToString
                                        drr.ValorUnitario = (Math.Round(Convert.ToDouble(drr.ValorUnitario) / CDbl(Producto("Fact")), 2))
                                    Next
                                End If
                            End If


                            If Operacion.TipoComprobante.TipoCfd = CoreFoundation.eBOOK.EntityObjects.Facturak.Enum_CFDI_33.TypeCFD.Ingreso Then
                                If Operacion.MetodoPago = "PUE" Then
                                    Operacion.GenPago = True
                                End If
                            End If

                            If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                Operacion.GenPago = False
                                Dim rntTipoComprobante As New CLS_TipoComprobanteBAL
                                Operacion.TipoComprobante = rntTipoComprobante.GetTipoComprobante(Serie.OperationType)
                                InterfaseCartaPorteBal.SaveCartaPorte(Operacion, InterfaseGenericOperation.Id)
                            End If

                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 2, False, "Generando sello digital CFD (" & 4 & ")")

                            Dim Attemps As Integer = gSystemConfig.Attemps
                            Dim Count As Integer = 1
                            Dim IsOK As Object = False
                            While Not IsOK
                                Try
                                    If InterfaseGenericOperation.Estatus <> "C" Then
                                        Addenda = GetAddendaToOperacion(Operacion)

                                        Try
                                            Comprobante = InterfaseCartaPorteBal.CreateCfdWithLorvavexLibrary(rnOperacion, Operacion, Addenda)
                                        Catch ex As Exception
                                            If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                                rnOperacion.m_ErrorLimites = True
                                                Comprobante = InterfaseCartaPorteBal.CreateCfdWithLorvavexLibrary(rnOperacion, Operacion, Addenda)
                                            Else
                                                Throw New Exception(ex.Message)
                                            End If
                                        End Try

                                        IsOK = Operacion.IsGenerated

                                        If gGeneralConfig.CxCContabilizaAutomatica Then
                                            Dim idPoliza As String = ""
                                            Dim rnContabiliza As New BusinessLayer.Procesos.CLS_ContabilizaBAL
                                            Dim IdBook As Integer = Serie.BookId
                                            Dim Folio As String = Operacion.FolioNumber
                                            If (New CLS_TipoComprobanteBAL).GetTipoComprobante(Serie.OperationType).TipoCfd = CoreFoundation.eBOOK.EntityObjects.Facturak.Enum_CFDI_33.TypeCFD.Ingreso Then
                                                Dim DocInfo As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
                                                DocInfo = rnContabiliza.ObtenInfoFACTURA(Serie.Serie, Folio)
                                                idPoliza = rnContabiliza.ContabilizaFactura("F", DocInfo)
                                            End If

                                            If (New CLS_TipoComprobanteBAL).GetTipoComprobante(Serie.OperationType).TipoCfd = CoreFoundation.eBOOK.EntityObjects.Facturak.Enum_CFDI_33.TypeCFD.Egreso Then
                                                Dim DocInfo As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
                                                DocInfo = rnContabiliza.ObtenInfoFACTURA(Serie.Serie, Folio)
                                                idPoliza = rnContabiliza.ContabilizaNotaDeCredito("F", DocInfo)
                                            End If
                                        End If

                                        '==================================================================================================
                                        '========================== CANCELACIÓN FACTURAS ==================================================
                                        '==================================================================================================
                                    Else
                                        Dim Comprobante_ As New CLS_ComprobanteInfo
                                        Dim ListDoctosCancRel As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                                        Dim rnRecepPago As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL()

                                        Comprobante = rnComprobante.GetComprobante(Serie.Serie, IdOperacion)

                                        If Not IsNothing(Comprobante) Then
                                            Dim idCancelacion = rnComprobante.CancelaComprobante(Comprobante, InterfaseGenericOperation.MotivoCancelacion, Comprobante.UUID, False)

                                            If Comprobante.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Cancelación en proceso, requiere aceptación.")
                                            End If

                                            Operacion.FolioNumber = Comprobante.FolioNumber
                                            ContabilizaFactCancelada(idCancelacion, Operacion)

                                            ListDoctosCancRel = rnRecepPago.GetDocuByUUID(Comprobante.UUID)
                                            If ListDoctosCancRel.Count > 0 Then

                                                For r As Integer = 0 To ListDoctosCancRel.Count - 1

                                                    Dim rnRecepPagos As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                                    Dim RowOP As DataRow = rnRecepPagos.GetNum_DocBookIdByOperationID(ListDoctosCancRel(r).OperacionId)
                                                    Comprobante_ = rnComprobante.GetComprobanteByBookIdNum_Doc(RowOP("ComprobanteId"), RowOP("ComprobanteBookId"))
                                                    Dim idCancelacion_ = rnComprobante.CancelaComprobante(Comprobante_, True, Nothing, False)

                                                    ContabilizaPagoCancelado(Comprobante_, ListDoctosCancRel(r).OperacionId)

                                                Next

                                            End If

                                        Else
                                            If Not Operacion.IsGenerated Then
                                                rnOperacion.Delete(Operacion.BookId, Operacion.Id)
                                            End If

                                            Dim dtCancels As DataTable = rnComprobante.GetComprobantesCanceladosTable()
                                            Dim rows As DataRow() = dtCancels.Select(String.Format("noControl = '{0}'", Operacion.NumeroControl.ToString))

                                            If rows.Length > 0 Then Comprobante = rnComprobante.GetComprobante(rows(0)("UUID").ToString)

                                            If Not IsNothing(Comprobante) Then
                                                Dim idCancelacion = rnComprobante.CancelaComprobante(Comprobante, Nothing, Nothing, False)

                                                ContabilizaFactCancelada(idCancelacion, Operacion)
                                            Else
                                                InterfaseGenericOperation.IsError = False
                                                InterfaseGenericOperation.FacturakProcesado = True
                                                rODBCIA.UpdateFeedBackInfo(InterfaseGenericOperation)
                                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Procesado ...OK.")
                                                GoTo Salta

                                            End If
                                        End If

                                    End If 'If InterfaseGenericOperation.Estatus <> "C" Then
                                    IsOK = True

                                Catch ex As Exception
                                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")

                                    Count += 1
                                    If Count <= Attemps Then
                                        System.Threading.Thread.Sleep(5000)
                                    Else
                                        Dim NoError As String = String.Format("FacturaEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", InterfaseGenericOperation.Id, InterfaseGenericOperation.FolioSerie, InterfaseGenericOperation.NumeroControl)

                                        If Not InterfaseGenericOperation.IsError Then
                                            ex = CType(New CoreException(ex.Message, NoError), Exception)
                                        End If

                                        InterfaseGenericOperation.IsError = True

                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, ex.Message)
                                        InterfaseGenericOperation.FacturakProcesado = True
                                        InterfaseGenericOperation.IsError = True
                                        InterfaseGenericOperation.FacturakErrorMessage = ex.Message
                                        CoreException.CoreException_MoverArchivosProcesados_AError(InterfaseGenericOperation)
                                        CoreException.CoreException_EnviarCorreoError(NoError, ex.Message)
                                        Exit While
                                    End If

                                End Try

                            End While 'Dim IsOK = False

                            If IsOK Then
                                InterfaseGenericOperation.IsGenerated = True
                                InterfaseGenericOperation.FacturakFolio = Comprobante.FolioNumber
                                InterfaseGenericOperation.FacturakSerie = Comprobante.FolioSeries
                                InterfaseGenericOperation.FacturakSerieFolio = String.Format("{0}{1}", Comprobante.FolioSeries, Comprobante.FolioNumber)
                                InterfaseGenericOperation.FacturakXml = Comprobante.CFDXML
                                InterfaseGenericOperation.FacturakUUID = Comprobante.UUID
                                InterfaseGenericOperation.FacturakFhaHoraCFD = Comprobante.InvoiceDate

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 2, True, "Sello generado correctamente(" & 4 & ")")
                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 3, False, "Imprimiendo comprobante (" & 5 & ")")
                                Select Case (New CLS_TipoComprobanteBAL).GetTipoComprobante(Comprobante.OperationType).TipoCfd
                                    Case CoreFoundation.eBOOK.EntityObjects.Facturak.Enum_CFDI_33.TypeCFD.Ingreso
                                        If Operacion.Impresiones > 1 Then
                                            Comprobante.Impresiones = Operacion.Impresiones
                                        Else
                                            Comprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                        End If

                                        If InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                                            InterfaseCartaPorteBal.SendByMail(Comprobante, gSystemConfig.AutomaticSendToMailFactura)
                                        Else
                                            rnComprobante.SendByMail3(Comprobante, Operacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, "", "")
                                        End If

                                    Case CoreFoundation.eBOOK.EntityObjects.Facturak.Enum_CFDI_33.TypeCFD.Egreso
                                        If Operacion.Impresiones > 1 Then
                                            Comprobante.Impresiones = Operacion.Impresiones
                                        Else
                                            Comprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                        End If

                                        rnComprobante.SendByMail3(Comprobante, Operacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, "", "", "")

                                    Case CoreFoundation.eBOOK.EntityObjects.Facturak.Enum_CFDI_33.TypeCFD.Traslado
                                        InterfaseCartaPorteBal.SendByMail(Comprobante, gSystemConfig.AutomaticSendToMailFactura)

                                    Case Else
                                        rnComprobante.SendByMail3(Comprobante, Operacion, True, True, gSystemConfig.PrinterNameFacturas, "", "", "")
                                End Select

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 3, True, "Impresión/Envio de forma correcta(" & 5 & ")")
                                ExecuteFeedBackProcess(InterfaseGenericOperation, Comprobante, Nothing)
                                InterfaseGenericOperation.IsError = False
                                InterfaseGenericOperation.FacturakProcesado = True
                                InterfaseGenericOperation.FacturakErrorMessage = ""
                                MessageDisplay = ""
                                If Not Comprobante.PrintRule Is Nothing Then
                                    MessageDisplay = String.Format(" ({0}/{1})", Comprobante.PrintRule.Nombre.Trim, Comprobante.PrintRule.PrinterName.Trim)
                                End If
                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, String.Format("Procesado ...OK{0}.{1}", MessageDisplay, IIf(InStr(Comprobante.NumeroControl, "***") <> 0, "*", "")))
                            End If

                        End If

                    Catch e As Exception
                        Dim NoError As String = String.Format("FacturaEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", InterfaseGenericOperation.Id, InterfaseGenericOperation.FolioSerie, InterfaseGenericOperation.NumeroControl)

                        If Not InterfaseGenericOperation.IsError Then
                            e = CType(New CoreException(e.Message, NoError), Exception)
                        End If

                        InterfaseGenericOperation.IsError = True

                        LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(e.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, e.Message)
                        InterfaseGenericOperation.FacturakProcesado = True
                        InterfaseGenericOperation.IsError = True
                        InterfaseGenericOperation.FacturakErrorMessage = e.Message
                        CoreException.CoreException_MoverArchivosProcesados_AError(InterfaseGenericOperation)
                        CoreException.CoreException_EnviarCorreoError(NoError, e.Message)

                    End Try

                    Try
                        rODBCIA.UpdateFeedBackInfo(InterfaseGenericOperation)
                    Catch e As Exception
                        LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(e.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                        rODBCIA.SimpleUpdate(InterfaseGenericOperation.Id)
                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, e.Message)
                    End Try
Salta:
                Next

                ' ============================ PAGOS MACRO ================================

                Dim rnConfiguracion = New CLS_ConfiguracionBAL()
                Dim GeneralConfig As New CLS_ConfiguracionInfo
                GeneralConfig = rnConfiguracion.LoadConfiguracionInterfase()

                Dim tmpRfcReceptor As String = Nothing
                Dim pFileNameTxt As String = ""

                If gGeneralConfig Is Nothing Then
                    Dim ConfigAlpha As New CLS_GeneralConfigBAL With {.ConnectionString = GenericSQLConnectionString}
                    gGeneralConfig = ConfigAlpha.LoadGeneralConfiguracion()
                End If

                Dim FlagPREPAGO As Boolean = False
                Dim SeCancelo As Boolean = False
                Dim CancelNoControl As String = String.Empty

                Dim rODBCIAPago As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                dt = rODBCIAPago.GetInvoicesToProcessPago()
                If ((Not dt Is Nothing) AndAlso dt.Rows.Count > 0) And (gGeneralConfig.CFDVersion = 4 Or gGeneralConfig.CFDVersion = 5) Then
                    Dim SinfConnectionString As String = ""

                    If Not gGeneralConfig Is Nothing Then
                        If gGeneralConfig.IdSINFProject <= 0 Then
                            Throw New Exception("No tiene configurado el proyecto de SINF en la configuración general de Facturak, usted no podra timbrar los pagos.")
                        End If
                    Else
                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                    End If

                    For Each drpagos As DataRow In dt.Rows
                        Dim ListaPagos As New List(Of EntityObjects.Complementos.CLS_Pago)
                        Dim rnRecepPagos As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                        Dim InfoOperacionPago As New CLS_OperacionInfo
                        Dim num_doc As Integer = 0
                        FlagPREPAGO = False
                        SeCancelo = False
                        CancelNoControl = String.Empty

                        Try
                            If IsDBNull(drpagos("Estatus")) OrElse drpagos("Estatus") <> "C" Then
                                SeCancelo = True
                                Dim ValueDoc As String = gGeneralConfig.SeriePAGDefault
                                InterfaseGenericOperation = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                Dim Pago As New EntityObjects.Complementos.CLS_Pago
                                Dim ClientePago As New CLS_ClienteInfo
                                Dim Prod As New CLS_ProductoInfo
                                Dim oSucursal As New CLS_SurcursalInfo
                                Dim SucursalDAO As New CLS_SucursalDAO
                                Dim OperacionDAO As New CLS_OperacionDAO
                                Dim Comprobante As New CLS_ComprobanteInfo
                                Dim rnSeries As New CLS_SerieBAL
                                Dim listaConceptos As List(Of String)
                                Dim Addenda As CLS_AddendaInfo
                                Dim idCliente As Integer = 0
                                Pago.Id = IIf(Not IsDBNull(drpagos("NUM_DOC")), drpagos("NUM_DOC"), "")
                                Pago.CuentaPago = IIf(Not IsDBNull(drpagos("CuentaPago")), drpagos("CuentaPago"), "")
                                Pago.RFC = IIf(Not IsDBNull(drpagos("RFC")), drpagos("RFC"), "")
                                Pago.FechaPago = IIf(Not IsDBNull(drpagos("FechaPago")), Convert.ToDateTime(drpagos("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                Pago.NoDeControl = IIf(Not IsDBNull(drpagos("NoDeControl")), drpagos("NoDeControl").ToString, "")
                                InfoOperacionPago.Receptor.Email = IIf(Not IsDBNull(drpagos("ReceptorEmail")), drpagos("ReceptorEmail"), "")
                                tmpRfcReceptor = InfoOperacionPago.Receptor.Email
                                pFileNameTxt = IIf(Not IsDBNull(drpagos("FacturakFileNameTXT")), drpagos("FacturakFileNameTXT"), "")
                                InterfaseGenericOperation.Id = Pago.Id
                                InterfaseGenericOperation.RfcEmisor = IIf(Not IsDBNull(drpagos("EmisorRFC")), drpagos("EmisorRFC"), Pago.RFC)
                                InterfaseGenericOperation.Serie.Serie = ValueDoc
                                InterfaseGenericOperation.FechaFactura = Pago.FechaPago
                                InterfaseGenericOperation.NumeroControl = IIf(Not IsDBNull(drpagos("NoDeControl")), drpagos("NoDeControl").ToString.Trim, "")
                                InterfaseGenericOperation.FolioSerie = ValueDoc

                                InterfaseGenericOperation.esEditable = If(IsDBNull(drpagos("EsEditable")) OrElse drpagos("EsEditable") = False, 0, 1)
                                MensajeTrapingDeErrorConTrancision = SetNewMensaje(InterfaseGenericOperation, 0, False, "Procesando archivo (" & 0 & ").")

                                rODBCIAPago.FacturakConnectionString = sFacturakSQLCLn

                                If Not rODBCIAPago.GetInvoiceProcessedFAC2PAG(Pago.Id, "") Then
                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, "El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                    Throw New Exception("El Folio y/o Serie de la factura relacionada a este pago podría no existir.")
                                End If

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, True, "Obteniendo información de archivo (" & 1 & ").")
                                Pago = rODBCIA.GetGenericSQLOperationPago(Pago) 'Get Info from SQL Customized Tables Macro
                                Pago.Documentos = rODBCIA.GetGenericSQLOperationPagoDetail(Pago.Id)
                                'SE GUARDAN LAS OBSERVACIONES
                                InterfaseGenericOperation.Observaciones1 = Pago.Observaciones
                                InterfaseGenericOperation.Observaciones2 = Pago.Observaciones2
                                InterfaseGenericOperation.Observaciones3 = Pago.Observaciones3
                                InterfaseGenericOperation.Observaciones4 = Pago.Observaciones4
                                InterfaseGenericOperation.Observaciones5 = Pago.Observaciones5
                                InterfaseGenericOperation.Observaciones6 = Pago.Observaciones6
                                InterfaseGenericOperation.Observaciones7 = Pago.Observaciones7
                                InterfaseGenericOperation.Observaciones8 = Pago.Observaciones8
                                InterfaseGenericOperation.Observaciones9 = Pago.Observaciones9
                                InterfaseGenericOperation.Observaciones10 = Pago.Observaciones10

                                '!!!Guarda datos extra a nivel Encabezado
                                InterfaseGenericOperation.ExtraNumerico1 = Pago.Extranumerico
                                InterfaseGenericOperation.ExtraNumerico2 = Pago.Extranumerico2
                                InterfaseGenericOperation.ExtraNumerico3 = Pago.Extranumerico3
                                InterfaseGenericOperation.ExtraNumerico4 = Pago.Extranumerico4
                                InterfaseGenericOperation.ExtraNumerico5 = Pago.Extranumerico5
                                InterfaseGenericOperation.ExtraNumerico6 = Pago.Extranumerico6
                                InterfaseGenericOperation.ExtraNumerico7 = Pago.Extranumerico7
                                InterfaseGenericOperation.ExtraNumerico8 = Pago.Extranumerico8
                                InterfaseGenericOperation.ExtraNumerico9 = Pago.Extranumerico9
                                InterfaseGenericOperation.ExtraNumerico10 = Pago.Extranumerico10

                                InterfaseGenericOperation.TipoRelacionCFDIRelacionado = Pago.TipoRelacionCFDIRelacionado
                                InterfaseGenericOperation.UUIDCFDIRelacionado = Pago.UUIDCFDIRelacionado

                                InterfaseGenericOperation.IDCliente = Pago.IDCliente
                                InterfaseGenericOperation.Receptor.Email = InfoOperacionPago.Receptor.Email

                                InfoOperacionPago.NumeroControl = drpagos("NoDeControl").ToString.Trim
                                InfoOperacionPago.Receptor.Rfc = Pago.RFC

                                If InterfaseGenericOperation.esEditable Then
                                    InfoOperacionPago.IsGenerated = False
                                Else
                                    InfoOperacionPago.IsGenerated = True
                                End If

                                rnCliente.SaveToFillCatalog(InfoOperacionPago.Receptor)

                                If InterfaseGenericOperation.IDCliente = 0 Then
                                    ClientePago = rnCliente.GetClienteByRfc(InfoOperacionPago.Receptor.Rfc)
                                    If Not ClientePago Is Nothing Then
                                        InfoOperacionPago.IDCliente = ClientePago.Id
                                        InterfaseGenericOperation.IDCliente = ClientePago.Id
                                        idCliente = ClientePago.Id
                                    End If
                                Else
                                    ClientePago = rnCliente.GetClienteByRfcClave(InfoOperacionPago.Receptor.Rfc, InterfaseGenericOperation.IDCliente)

                                    If Not ClientePago Is Nothing Then
                                        InfoOperacionPago.IDCliente = ClientePago.Id
                                        InterfaseGenericOperation.IDCliente = ClientePago.Id
                                        idCliente = ClientePago.Id
                                    End If
                                End If

                                If Not ClientePago Is Nothing Then
                                    If String.IsNullOrEmpty(ClientePago.CveCtaContable) Then
                                        CreateCuentaContable("C", ClientePago.Id)
                                    End If
                                Else
                                    Throw New Exception(String.Format("No encontré al cliente {0} en el catálogo de clientes", Pago.RFC))
                                End If

                                If Not InterfaseGenericOperation Is Nothing AndAlso InterfaseGenericOperation.RfcEmisor = "ADR531130N5A" Then
                                    rSQLC = New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                                    Dim conClientePago = rSQLC.GetObservacionesFromPagoDetalle(Pago.Id)

                                    If Not String.IsNullOrEmpty(conClientePago) Then
                                        conClientePago = conClientePago.Substring(7, 6)
                                        ClientePago = rnCliente.GetClienteByClave(conClientePago)
                                        If Not ClientePago Is Nothing Then
                                            InterfaseGenericOperation.Receptor.Email = ClientePago.Email
                                            tmpRfcReceptor = InterfaseGenericOperation.Receptor.Email
                                        Else
                                            Throw New Exception(String.Format("No encontré al cliente {0} por clave", Pago.RFC))
                                        End If
                                    Else
                                        Throw New Exception(String.Format("No encontré al cliente {0} por clave", Pago.RFC))
                                    End If

                                End If

                                '==============================================================================================================
                                'Alta de Producto desde el pago cuando cuando no existe el producto
                                '==============================================================================================================
                                If Pago.Documentos.Count > 0 Then
                                    Dim rowsPdt() As DataRow = Nothing
                                    Dim dtpdt As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()

                                    For nDoc As Integer = 0 To Pago.Documentos.Count - 1
                                        Dim dtProdPagoDet As DataTable = rODBCIAPago.GetCveProdPagoDET(Pago.Id, Pago.Documentos(nDoc).Serie, "")

                                        If Not dtProdPagoDet Is Nothing AndAlso dtProdPagoDet.Rows.Count > 0 Then
                                            For Each drPdtPaDet As DataRow In dtProdPagoDet.Rows
                                                rowsPdt = dtpdt.Select(String.Format("Clave = '{0}'", drPdtPaDet("ClaveProducto").ToString.Trim))

                                                If Not IsNothing(rowsPdt) AndAlso rowsPdt.Length > 0 Then
                                                    CreateCuentaContable("P", drPdtPaDet("NUM_DOC"))
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                                '==============================================================================================================
                                '==============================================================================================================


                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, True, "Obteniendo informacion de folios (1.2)")

                                'Seteamos los registros de FACTURAK
                                Dim NoOperacion As Integer = 0

                                If gGeneralConfig.IdSINFProject > 0 Then
                                    gSinfConnectionString = GetSinfConnectionString()
                                Else
                                    If Not String.IsNullOrEmpty(GetSatelliteAlert("CxC")) Then
                                        Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                                    End If
                                End If

                                Serie = InterfaseGenericOperation.Serie
                                Serie = rnSeries.GetSeriesBySerie(Serie.Serie)
                                Dim NoDocumento As Integer = 0
                                Dim dblTotalSaldoFacturasSeleccionadas As Double = 0

                                For Each objpago As EntityObjects.Complementos.CLS_DoctoRelacionado In Pago.Documentos
                                    Dim tmpSerie As CLS_SerieInfo = rnSeries.GetSeriesBySerie(objpago.Serie)
                                    If tmpSerie Is Nothing Then Throw New Exception(String.Format("La Serie {0} no existe", objpago.Serie))

                                    If Not String.IsNullOrEmpty(objpago.IdDocumento) Then
                                        listaConceptos = GetOperations(objpago.IdDocumento, tmpSerie.BookId, tmpSerie.Serie, GenericSQLConnectionString)
                                        Pago.Documentos(NoDocumento).ResidenciaFiscal = listaConceptos(5)  'Agregado para registros facturas en USD
                                        Pago.Documentos(NoDocumento).NumRegIdTrib = listaConceptos(6)
                                        If Not String.IsNullOrEmpty(listaConceptos(8)) Then InterfaseGenericOperation.NumeroOrden += IIf(String.IsNullOrEmpty(InterfaseGenericOperation.NumeroOrden), listaConceptos(8), "|" & listaConceptos(8))
                                        NoDocumento += 1
                                    Else
                                        listaConceptos = GetOperationsByNoControl(objpago.NoControl, tmpSerie.BookId, tmpSerie.Serie, "")
                                        Pago.Documentos(NoDocumento).IdDocumento = listaConceptos(2)
                                        Pago.Documentos(NoDocumento).ResidenciaFiscal = listaConceptos(5)  'Agregado para registros facturas en USD
                                        Pago.Documentos(NoDocumento).NumRegIdTrib = listaConceptos(6)
                                        If Not String.IsNullOrEmpty(listaConceptos(8)) Then InterfaseGenericOperation.NumeroOrden += IIf(String.IsNullOrEmpty(InterfaseGenericOperation.NumeroOrden), listaConceptos(8), "|" & listaConceptos(8))
                                        If Pago.Documentos(NoDocumento).IdDocumento = "" Then Throw New Exception(String.Format("La factura relacionada [{0}] no tiene UUID", objpago.NoControl))
                                        NoDocumento += 1
                                    End If

                                    Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(DefaultBookPoliza)
                                    pol.ConnectionString = gSinfConnectionString
                                    Dim dblSaldoFacturaSeleccion As Double = Convert.ToDouble(GetSaldoFacturak(listaConceptos(2), listaConceptos(4), listaConceptos(7)))
                                    dblTotalSaldoFacturasSeleccionadas += dblSaldoFacturaSeleccion
                                    If dblSaldoFacturaSeleccion <= 0 Then Throw New Exception("Se selecciono al menos una factura pagada en su totalidad")
                                Next

                                InterfaseGenericOperation.ResidenciaFiscal = Pago.Documentos(0).ResidenciaFiscal
                                InterfaseGenericOperation.NumRegIdTrib = Pago.Documentos(0).NumRegIdTrib

                                If CType(gGeneralConfig.TipoPagoClientes, CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoPagoClientes) <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoPagoClientes.SinUso Then
                                    InterfaseGenericOperation.Propina = If(String.IsNullOrWhiteSpace(Pago.TotalPropina), 0D, Convert.ToDecimal(Pago.TotalPropina))
                                End If

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 1, False, "Guardando información de documento (1.3)")

                                SetValuesToOperation(InterfaseGenericOperation, InfoOperacionPago)

                                Dim IdPago = rnOperacion.Save(Serie, InfoOperacionPago)
                                InfoOperacionPago.Id = IdPago
                                InfoOperacionPago.Serie = Serie

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 1, True, "Información almacenada correctamente(1.3)")

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Llenando Operación (2)")

                                rnOperacion.ConnectionString = GenericSQLConnectionString
                                Dim ListaOper As New List(Of CLS_OperacionInfo)
                                ListaOper.Add(rnOperacion.GetOperacionByComprobantePago(Pago.Id, ""))

                                ListaPagos.Add(Pago)

                                oSucursal = SucursalDAO.GetSucursal(ListaOper(0).Sucursal.Id)
                                If oSucursal Is Nothing Then Throw New Exception(String.Format("No se puede encontrar la sucursal [{0}]", ListaOper(0).Sucursal.Id))

                                ListaOper(0).ExpedidoEn.CodigoPostal = oSucursal.CodigoPostal.ToString.Trim

                                ListaOper(0).UsoCFDI = IIf(String.IsNullOrEmpty(ClientePago.UsoCFDI), "", ClientePago.UsoCFDI)
                                ListaOper(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(InterfaseGenericOperation.ResidenciaFiscal), "", InterfaseGenericOperation.ResidenciaFiscal)
                                ListaOper(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(InterfaseGenericOperation.NumRegIdTrib), "", InterfaseGenericOperation.NumRegIdTrib)
                                InfoOperacionPago = rnRecepPagos.CreateOperacionPago(ListaOper(0), "", "")
                                InfoOperacionPago.Id = IdPago
                                InfoOperacionPago.Receptor.RegimenFiscalReceptor = ClientePago.RegimenFiscalReceptor

                                If Not ClientePago.DomicilioFical Is Nothing Then InfoOperacionPago.Receptor.DomicilioFical = ClientePago.DomicilioFical
                                If InterfaseGenericOperation.esEditable Then
                                    InfoOperacionPago.FolioNumber = 0
                                End If

                                If idCliente > 0 Then
                                    InfoOperacionPago.IDCliente = ClientePago.Id
                                End If

                                If Not String.IsNullOrEmpty(tmpRfcReceptor) Then InfoOperacionPago.Receptor.Email = tmpRfcReceptor

                                num_doc = rnOperacion.Save(InfoOperacionPago)
                                ListaPagos(0).Id = 0

                                If Not InterfaseGenericOperation.esEditable Then
                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 2, False, "Generando sello digital CFD (3)")

                                    Addenda = GetAddendaToOperacion(InfoOperacionPago)
                                    Dim Serie_ As CLS_SerieInfo
                                    Try
                                        Comprobante = rnRecepPagos.CreateCfdWithLorvavexLibrary2(InfoOperacionPago, rnRecepPagos.ConvertPagotoCFDPago(ListaPagos), Addenda, Nothing)
                                    Catch ex As Exception
                                        Throw New Exception(ex.Message)
                                    End Try

                                    FlagPREPAGO = True
                                    SeCancelo = False
                                    CancelNoControl = Comprobante.UUID

                                    InfoOperacionPago.BookId = Comprobante.OperationBookId

                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 2, True, "Sello digital CFD Generado(3)")
                                    OperacionDAO = New CLS_OperacionDAO
                                    OperacionDAO.ConnectionString = sFacturakSQLCLn
                                    OperacionDAO.UpdateStatusGenerado(InfoOperacionPago, "")
                                    Serie_ = rnSeries.GetSeriesBySerie(Comprobante.FolioSeries)
                                    Comprobante.OperationType = Serie_.OperationType

                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Guardando Comprobante (4)")
                                    rnComprobante.Save(Comprobante, DateTime.MinValue)

                                    Serie = rnSeries.GetSeriesBySerie(Pago.Documentos(0).Serie)

                                    If String.IsNullOrWhiteSpace(Pago.Documentos(0).Folio) Then
                                        Pago.Documentos(0).Folio = rODBCIAPago.GetFoliobyNoControl(Serie.BookId, Pago.Documentos(0).NoControl, sFacturakSQLCLn)
                                    End If

                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Contabilizando pago (5)")

                                    'CONTABILIZAR PAGO MACRO
                                    InfoOperacionPago.cxcFolioPoliza = rnRecepPagos.GenerarPolizaPago(Pago, False, InfoOperacionPago.IDCliente, Nothing, Comprobante.FechaTimbrado)

                                    ListaPagos(0).Id = rnRecepPagos.Save(ListaPagos)

                                    rnOperacion.UpdateFolioPolizaCXC(InfoOperacionPago, InfoOperacionPago.IsCancelled)

                                    If Not Comprobante Is Nothing Then
                                        rnRecepPagos.UpdatePagoGen(ListaPagos(0), Comprobante.Id, Comprobante.ComprobanteBookId, InfoOperacionPago.Id)
                                    End If

                                Else
                                    SavePrePago(InterfaseGenericOperation,
                                    rODBCIA, rnOperacion, ListaPagos, rnRecepPagos, InfoOperacionPago, MensajeTrapingDeErrorConTrancision, 0)
                                    Continue For
                                End If

                                InterfaseGenericOperation.IsError = False
                                InterfaseGenericOperation.FacturakProcesado = True
                                InterfaseGenericOperation.IsError = False
                                InterfaseGenericOperation.FacturakErrorMessage = ""
                                InterfaseGenericOperation.FacturakFolio = Comprobante.FolioNumber
                                InterfaseGenericOperation.FacturakSerie = Comprobante.FolioSeries
                                InterfaseGenericOperation.FacturakSerieFolio = String.Concat(Comprobante.FolioSeries, Comprobante.FolioNumber)
                                InterfaseGenericOperation.FacturakXml = Comprobante.CFDXML
                                InterfaseGenericOperation.FacturakUUID = Comprobante.UUID
                                InterfaseGenericOperation.FacturakFhaHoraCFD = Comprobante.FechaTimbrado

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 3, False, "Imprimiendo comprobante (6)")

                                Dim EnvioPagoOK As Boolean = True
                                If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                    Try
                                        Dim rnRecepPagos_ As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                        Dim mailTO As String = String.Empty

                                        mailTO &= If(Not String.IsNullOrEmpty(tmpRfcReceptor), tmpRfcReceptor, String.Empty)

                                        mailTO = If(String.Compare(mailTO, gSystemConfig.DefaultMail) <> 0, String.Format("{0}{1}", mailTO, If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(mailTO), String.Format(";{0}", gSystemConfig.DefaultMail), gSystemConfig.DefaultMail), String.Empty)), String.Empty)
                                        rnRecepPagos_.EnvioCorreoPago(ListaPagos(0).Id, mailTO, True, False, False, "", "")
                                    Catch ex_ As Exception
                                        EnvioPagoOK = False
                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, ex_.Message)
                                    End Try
                                End If

                                If EnvioPagoOK Then SetNewMensaje(MensajeTrapingDeErrorConTrancision, 3, True, "Impresión/Envio de forma correcta(6)")
                                ExecuteFeedBackProcess(InterfaseGenericOperation, Comprobante, Nothing)

                                Try
                                    'Envio automatico a Zalrevik (Catálogos).
                                    If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.Id > 0 Then
                                        If gGeneralConfig.IdZalrevikProject > 0 Then
                                            gZalrevikConnectionString = GetSinfConnectionString()

                                            If Not String.IsNullOrEmpty(gZalrevikConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                Dim objIO2Zalrevik As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                Dim tmpResulIO2Zalrevik As Integer = objIO2Zalrevik.Save_Pago("Clientes", gZalrevikConnectionString, ListaPagos(0).Id, Comprobante.UUID)
                                            End If
                                        End If
                                    End If
                                Catch exG As Exception
                                    Dim tmpBitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                    tmpBitacora.PushBitacora(LORVAVEX.PROCNASA.GLOBAL.gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.OTHERS, exG.Message)
                                End Try

                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Procesado ...OK.")
                            Else
                                'PARA LA CANCELACION MACRO

                                InterfaseGenericOperation = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                Dim IdComplemento As Integer = 0
                                Dim Comprobante As New CLS_ComprobanteInfo
                                Dim ValueDoc As String = gGeneralConfig.SeriePAGDefault
                                Dim SerieX As New CLS_SerieInfo
                                Dim rnSerieX As New CLS_SerieBAL
                                SerieX = rnSerieX.GetSeriesBySerie(ValueDoc)
                                Dim idCliente_ As Integer = 0
                                Dim Pago As New EntityObjects.Complementos.CLS_Pago
                                Dim ClientePago_ As New CLS_ClienteInfo

                                'CANCELACIÓN

                                'Con respecto al campo FolioFactura, la variable ya contiene el NoControl para identificar al documento a cancelar
                                InterfaseGenericOperation.Id = IIf(Not IsDBNull(drpagos("NUM_DOC")), drpagos("NUM_DOC"), "")
                                InterfaseGenericOperation.Serie.Serie = SerieX.Serie
                                InterfaseGenericOperation.NumeroControl = drpagos("NoDeControl").ToString.Trim
                                InterfaseGenericOperation.FacturakFileNameTXT = IIf(Not IsDBNull(drpagos("FacturakFileNameTXT")), drpagos("FacturakFileNameTXT"), "")

                                MensajeTrapingDeErrorConTrancision = SetNewMensaje(InterfaseGenericOperation, 0, False, "Procesando archivo (" & 0 & ").")

                                Dim rnPagos As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                Dim RowNumDocBook As String = rnPagos.GetNumDocByNoControl(drpagos("NoDeControl"), SerieX.BookId)

                                Try

                                    If RowNumDocBook = "0" Then Throw New Exception("Este pago podría no existir.")

                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Obteniendo Comprobante.")
                                    Dim infoComp As EntityObjects.Complementos.CLS_Pago = rnPagos.GetComplementoByNumDoc(RowNumDocBook)

                                    If Not infoComp Is Nothing AndAlso infoComp.Id > 0 Then
                                        Comprobante.Id = infoComp.ComprobanteId
                                        Comprobante.ComprobanteBookId = infoComp.ComprobanteBookId
                                        Comprobante = rnComprobante.GetComprobante(Comprobante)

                                        If Not Comprobante Is Nothing Then

                                            Dim idCancelacion = 0
                                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Cancelando pago.")
                                            If Comprobante.IsCancelled Then
                                                If Not (Comprobante.Version <> "3.2" AndAlso Comprobante.Version <> "3.0") OrElse Comprobante.Version = "3.3" OrElse Comprobante.Version = "4.0" Then
                                                    If Comprobante.isCancelledSAT Then
                                                        CLS_ComprobanteBAL.SetCanceloDocumento(True)

                                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "El Comprobante CFDI, ya está Cancelado correctamente en el sistema y también en el SAT.")
                                                        IdComplemento = 1
                                                    Else
                                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "El Comprobante CFDI, está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.")
                                                        CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                        idCancelacion = rnComprobante.CancelaCFDIRetry(Comprobante, True, "", False)

                                                        If idCancelacion > 0 Then
                                                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Comprobante CFDI Cancelado correctamente en el SAT")
                                                            IdComplemento = 1
                                                        End If
                                                    End If
                                                Else
                                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                    Throw New Exception("El Comprobante CFD, ya está Cancelado, no será necesario enviarse al PAC.")
                                                End If

                                            Else
                                                idCancelacion = rnComprobante.CancelaComprobante(Comprobante, drpagos("MotivoCancelacion"), Comprobante.UUID, False)

                                                If idCancelacion > 0 Then
                                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Factura(PAGO), cancelada correctamente")
                                                    IdComplemento = 1
                                                End If
                                            End If

                                            'GET INFO OF PAGO FROM SQL TABLE
                                            Pago.Id = IIf(Not IsDBNull(drpagos("NUM_DOC")), drpagos("NUM_DOC"), "")
                                            Pago.CuentaPago = IIf(Not IsDBNull(drpagos("CuentaPago")), drpagos("CuentaPago"), "")
                                            Pago.RFC = IIf(Not IsDBNull(drpagos("RFC")), drpagos("RFC"), "")
                                            Pago.FechaPago = IIf(Not IsDBNull(drpagos("FechaPago")), Convert.ToDateTime(drpagos("FechaPago")).ToString("yyyy-MM-ddTHH:mm:ss"), "")
                                            Pago.NoDeControl = IIf(Not IsDBNull(drpagos("NoDeControl")), drpagos("NoDeControl").ToString, "")

                                            Pago = rODBCIA.GetGenericSQLOperationPago(Pago)

                                            If Pago.IDCliente = 0 Then
                                                ClientePago_ = rnCliente.GetClienteByRfc(Pago.RFC)
                                                If Not ClientePago_ Is Nothing Then idCliente_ = ClientePago_.Id
                                            Else
                                                ClientePago_ = rnCliente.GetClienteByRfcClave(Pago.RFC, Pago.IDCliente)
                                                If Not ClientePago_ Is Nothing Then idCliente_ = ClientePago_.Id
                                            End If

                                            Dim DAOPagos = New DataLayer.Complementos.CLS_InterphasePagosDAL
                                            Dim SeCanceloPago As Boolean = DAOPagos.GetSeCancelo()

                                            Dim rnConfig_ As New CLS_GeneralConfigBAL
                                            Dim oConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = rnConfig_.LoadGeneralConfiguracion()

                                            If SeCanceloPago Then

                                                If Comprobante.FolioSeries = "PAG" Then
                                                    SerieX = rnSerieX.GetSeriesBySerie("PAG")
                                                End If

                                                SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Contabilizando pago cancelado.")

                                                If oConfig Is Nothing Then oConfig = rnConfig_.LoadGeneralConfiguracion()

                                                Dim infoOperacion1 As CLS_OperacionInfo = rnOperacion.GetOperacionPolizaCXCByUUID(SerieX, Comprobante.UUID)

                                                If Not infoOperacion1 Is Nothing Then

                                                    If String.IsNullOrEmpty(infoOperacion1.cxcFolioPolizaCanc) OrElse infoOperacion1.cxcFolioPolizaCanc = "0" Then
                                                        Dim Folio As String = rnPagos.GenerarPolizaPago(infoComp, True, idCliente_, Nothing, DateTime.MinValue)
                                                        infoOperacion1.cxcFolioPolizaCanc = Folio
                                                        rnOperacion.UpdateFolioPolizaCXC(infoOperacion1, True)
                                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Pago cancelado Contabilizado.")
                                                    Else
                                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "La Cancelación del PAGO ya está Contabilizado: " & infoOperacion1.cxcFolioPolizaCanc)
                                                        Throw New Exception("La Cancelación del PAGO ya está Contabilizado: " & infoOperacion1.cxcFolioPolizaCanc)
                                                    End If
                                                Else
                                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, "No se encontró la Operación, No se Contabilizó.")
                                                    Throw New Exception("No se encontró la Operación, No se Contabilizó.")
                                                End If
                                            End If

                                            If SeCanceloPago Then
                                                If Not oConfig Is Nothing AndAlso oConfig.IdZalrevikProject > 0 AndAlso oConfig.IsAutomaticSending2Zalrevik Then
                                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Enviando a Zalrevik.")

                                                    Dim rnZalrevikLicences = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                                    rnZalrevikLicences.LicenseServiceActive()
                                                    Dim rnZalrevikProject_ = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                                                    Dim zalrevikProjectObj_ = rnZalrevikProject_.GetProjectFromSys(oConfig.IdZalrevikProject)
                                                    If zalrevikProjectObj_ Is Nothing Then zalrevikProjectObj_ = rnZalrevikLicences.GetProject(oConfig.IdZalrevikProject)

                                                    Dim ZalrevikConnectionString_ As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(zalrevikProjectObj_.EbookServer, zalrevikProjectObj_.EbookUser, zalrevikProjectObj_.EbookPassword, zalrevikProjectObj_.EbookDatabase)

                                                    Dim objIO2Zalrevik As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                    Dim tmpResulIO2Zalrevik As Integer = 0

                                                    Try
                                                        Dim tmpSplashCte As New DevExpress.XtraSplashScreen.SplashScreenManager
                                                        Dim tmpIndexCte As System.Collections.Hashtable = objIO2Zalrevik.StartCancelacion(Comprobante.UUID, ZalrevikConnectionString_, tmpSplashCte, "Clientes", tmpResulIO2Zalrevik)
                                                    Catch Auto2SendEx_ As Exception
                                                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, Auto2SendEx_.Message)
                                                    End Try

                                                End If
                                            End If

                                            If idCancelacion > 0 Then
                                                If oConfig.IsAutoSendAcuse Then
                                                    SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Enviando Acuse.")
                                                    If Not Comprobante Is Nothing AndAlso Comprobante.Id > 0 Then
                                                        Comprobante = rnComprobante.GetComprobante(Comprobante)
                                                        If If(IsDBNull(Comprobante.AcuseCancelado), "", Comprobante.AcuseCancelado) <> "" Then
                                                            Dim rnRecepPagos_ As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                                                            rnRecepPagos_.EnvioCorreoPago(RowNumDocBook, "", False, False, False, "", "")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, "No se encontró el Pago, este pago podría no existir.")
                                            Throw New Exception("No se encontró el Pago, este pago podría no existir.")
                                        End If

                                        InterfaseGenericOperation.IsError = False
                                        InterfaseGenericOperation.FacturakProcesado = True
                                        InterfaseGenericOperation.IsError = False
                                        InterfaseGenericOperation.FacturakErrorMessage = ""

                                        InterfaseGenericOperation.FacturakFolio = Comprobante.FolioNumber
                                        InterfaseGenericOperation.FacturakSerie = Comprobante.FolioSeries
                                        InterfaseGenericOperation.FacturakSerieFolio = String.Concat(Comprobante.FolioSeries, Comprobante.FolioNumber)
                                        InterfaseGenericOperation.FacturakXml = Comprobante.CFDXML
                                        InterfaseGenericOperation.FacturakUUID = Comprobante.UUID
                                        InterfaseGenericOperation.FacturakFhaHoraCFD = Comprobante.FechaTimbrado

                                        If IdComplemento > 0 Then
                                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 888, False, "Procesado ...OK.")
                                        End If

                                    Else
                                        Throw New Exception("No encontré el objeto Comprobante del pago")
                                    End If

                                Catch exc As Exception
                                    Throw New Exception("Error Al Cancelar pago: " & exc.Message)
                                End Try
                            End If

                        Catch ex As Exception
                            If Not GeneralConfig Is Nothing Then
                                If GeneralConfig.SavePrepago Then
                                    If SeCancelo And Not FlagPREPAGO And String.IsNullOrEmpty(CancelNoControl) Then
                                        SavePrePago(InterfaseGenericOperation, rODBCIA, rnOperacion, ListaPagos, rnRecepPagos, InfoOperacionPago, MensajeTrapingDeErrorConTrancision, num_doc)
                                    End If
                                End If
                            End If

                            Dim NoError As String = String.Format("PagoEncabezado_ID:{0}  Serie:{1}  NoControl:{2}", InterfaseGenericOperation.Id, InterfaseGenericOperation.Serie.Serie, InterfaseGenericOperation.NumeroControl)

                            If Not InterfaseGenericOperation.IsError Then
                                ex = CType(New CoreException(ex.Message, NoError), Exception)
                            End If

                            InterfaseGenericOperation.IsError = True

                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, ex.Message)
                            InterfaseGenericOperation.FacturakProcesado = True
                            InterfaseGenericOperation.IsError = True
                            InterfaseGenericOperation.FacturakErrorMessage = ex.Message
                            InterfaseGenericOperation.FacturakFileNameTXT = pFileNameTxt
                            CoreException.CoreException_MoverArchivosProcesados_AErrorPago(InterfaseGenericOperation)
                            CoreException.CoreException_EnviarCorreoError(NoError, ex.Message)
                        End Try

                        Try
                            rODBCIA.UpdateFeedBackPagoInfo(InterfaseGenericOperation)
                        Catch ex As Exception
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(ex.Message, "WelvoNia", EventLogEntryType.Error, "Application")
                            rODBCIA.SimpleUpdatePago(InterfaseGenericOperation.Id)
                            SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, ex.Message)
                        End Try
                    Next

                Else
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        SetNewMensaje(MensajeTrapingDeErrorConTrancision, 999, True, "Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                        Throw New Exception("Solo se pueden timbrar pagos cuando se tenga configurado la versión CFDI 3.3.")
                    End If
                End If
                ' =============================== PAGOS MACRO FIN ================================

                System.Threading.Thread.Sleep(5000)
            Loop
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show(e.Message)
        End Try
    End Sub

End Class

End Namespace
