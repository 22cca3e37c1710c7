' Issues and stamps an electronic payment receipt (recepción de pagos) for an operation, and saves
' it both as a comprobante record and as an operation record. The method first returns any
' non-cancelled comprobante already linked to the operation. Otherwise it loads the company data,
' the active certificate and the series, then opens the shared connections and transactions and
' reserves a folio. It builds a CFDI 3.3 or 4.0 comprobante carrying the payments complement,
' signs it with the library and certifies it through the configured PAC. It applies any addenda,
' saves the comprobante and the operation, marks the folio as processed and commits. Any failure
' before the commit rolls back, is logged to the bitácora and is rethrown with the method name as
' a prefix.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Funciones

Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' CreateCfdWithLorvavexLibrary2 genera un recibo electronico con el asistente de facturación, el folio es asignado por el sistema
        ''' </summary>
        ''' <param name="OperacionInfo"></param>
        ''' <param name="AddendaInfo"></param>
        ''' <param name="p_ComprobanteInfo">Este parametro es utilizado en la importación de comprobantes para setear el FechaTimbrado</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago), Optional ByVal AddendaInfo As CLS_AddendaInfo = Nothing, Optional p_ComprobanteInfo As CLS_ComprobanteInfo = Nothing) As CLS_ComprobanteInfo
            ' The code reads and overwrites fields of nuevo_cfdiOperacion throughout the method
            ' (InvoiceDate, Serie, FolioNumber, UUID, Id and others), and later steps depend on
            ' those values.
            Dim nuevo_cfdiOperacion As CLS_OperacionInfo = OperacionInfo
            Dim nuevo_cfdiComprobante As CLS_ComprobanteInfo = Nothing
            Dim cLS_CHKConnections As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing
            Dim msgAgregarDocumentos As String = String.Empty
            Dim nuevo_AddendaBAL As New CLS_OperacionBAL
            Try
                ' True when the caller passes p_ComprobanteInfo, which is the import path. That
                ' path changes the series lookup, forces the folio number, skips the folio
                ' reservation insert and carries the imported identity onto the saved record.
                Dim pComprobanteInfo As Boolean = False
                If Not p_ComprobanteInfo Is Nothing Then pComprobanteInfo = True
                Dim nuevo_cfdiBAL As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                Dim nuevo_XCfdiComprobante As CLS_ComprobanteInfo = Nothing
                ' The application start-up folder is used as the temporary folder for both the
                ' restored certificate key and the generated XML.
                Dim rutaTemporales As String = System.Windows.Forms.Application.StartupPath
                Dim conFolios As Boolean = True
                Dim guardarComprobante As Boolean = True
                '----------------------------------Proceso de timbrado------------------------------------------
                Const es_Cfd As Boolean = True
                Dim nuevo_OperacionBAL As New CLS_OperacionBAL
                Dim nuevo_fecha As DateTime
                ' Seeds InvoiceDate from FechaFactura. The early-return branch below may overwrite
                ' it with the stored comprobante's date.
                nuevo_cfdiOperacion.InvoiceDate = nuevo_cfdiOperacion.FechaFactura
                ' es_Cfd is a True constant, so this test reduces to Id > 0: it runs only for an
                ' operation that has already been saved.
                If nuevo_cfdiOperacion.Id > 0 AndAlso es_Cfd Then
                    ' Looks up a comprobante that already exists for this operation's series and
                    ' Id. No connection or transaction has been opened yet, so the early return
                    ' below has nothing to roll back.
                    nuevo_XCfdiComprobante = nuevo_cfdiBAL.GetComprobante(nuevo_cfdiOperacion.FolioSerie, nuevo_cfdiOperacion.Id, 12)
                    If Not nuevo_XCfdiComprobante Is Nothing Then
                        If Not nuevo_XCfdiComprobante.IsCancelled Then
                            ' When a live comprobante exists, its NumeroControl is wrapped in
                            ' three asterisks on each side of the returned object, and no new
                            ' stamp is requested.
                            nuevo_XCfdiComprobante.NumeroControl = String.Format("***{0}***", nuevo_XCfdiComprobante.NumeroControl)
                            '------------------------------------------------------------------
                            If Not nuevo_XCfdiComprobante Is Nothing Then
                                ' Copies the stored series, folio and date back onto the operation
                                ' so the caller sees the values already issued.
                                nuevo_cfdiOperacion.FolioSerie = nuevo_XCfdiComprobante.FolioSeries
                                nuevo_cfdiOperacion.FolioNumber = nuevo_XCfdiComprobante.FolioNumber
                                nuevo_cfdiOperacion.InvoiceDate = nuevo_XCfdiComprobante.InvoiceDate
                                nuevo_cfdiComprobante = nuevo_XCfdiComprobante
                                Return nuevo_cfdiComprobante
                            End If
                            '-----------------------------------------------------------

                        End If
                        ' Reached only when the existing comprobante is cancelled. The operation
                        ' is flagged as cancelled and a new receipt is generated for it.
                        nuevo_cfdiOperacion.IsCancelled = nuevo_XCfdiComprobante.IsCancelled
                    End If
                End If

                ' The client configuration supplies the proxy settings for the library and the
                ' recipients for the certificate and folio notifications.
                Dim clientconfig As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()

                ' The general configuration is loaded once into gGeneralConfig and reused by later
                ' calls. Its CFDVersion and PSECFDI values choose every version and PAC branch
                ' below.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = (New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}).LoadGeneralConfiguracion()
                End If

                '-----------------DATOS DEL EMISOR----------------------------------
                Dim nuevo_companiaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
                ' Company data is required. Its Rfc and RazonSocial feed the folio consumption
                ' record, and the whole object is passed to the comprobante conversion.
                Dim pCompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = nuevo_companiaBAL.GetCompaniaInfo
                If pCompaniaInfo Is Nothing Then
                    Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                End If

                ' When the receptor RFC matches either of the two fixed RFC values, the receptor's
                ' postal code is replaced by the issuing place's postal code and its fiscal regime
                ' is forced to "616".
                If nuevo_cfdiOperacion.Receptor.Rfc.ToUpper.Equals("XAXX010101000") OrElse nuevo_cfdiOperacion.Receptor.Rfc.ToUpper.Equals("XEXX010101000") Then
                    nuevo_cfdiOperacion.Receptor.DomicilioFical.CodigoPostal = nuevo_cfdiOperacion.ExpedidoEn.CodigoPostal
                    'RECEPCION DE PAGOS SOLO CLIENTES CON REGIMEN FISCAL "616"
                    nuevo_cfdiOperacion.Receptor.RegimenFiscalReceptor = "616"
                End If

                ''-----------CERTIFICADO------------
                Dim nuevo_certificadoBAL As New CLS_CertificadoBAL With {.ConnectionString = Me.ConnectionString, .TempPath = rutaTemporales}
                ' The certificate must be active on the invoice date (FechaFactura), not on the
                ' current date. If none is found, generation stops here, before any transaction is
                ' opened.
                Dim cfdiCertificateInfo As CLS_CertificadoInfo = nuevo_certificadoBAL.GetCertificadoActivo(nuevo_cfdiOperacion.FechaFactura)
                If cfdiCertificateInfo Is Nothing Then
                    Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                End If
                ' Restores the key file from the database. The path it returns is later handed to
                ' the library for signing.
                cfdiCertificateInfo.ResultKeyFile = nuevo_certificadoBAL.RestoreCertificadoFileFromDb(cfdiCertificateInfo)
                nuevo_certificadoBAL.NotifyCertificateExpiration(cfdiCertificateInfo, clientconfig)
                'nuevo cfd
                '------------------------------------------------------------
                '----------------------Inicio de conexiones y transacciones----------------------
                cLS_CHKConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
                ' Opens the connections and transactions that every later database write shares.
                ' From this point a failure must roll back.
                cLS_CHKConnections.StartConnectionsAndTransactions()
                Dim pro = cLS_CHKConnections.GetType.GetProperties
                ' Uses reflection to read every public property of the connection set. Only when
                ' all of them are Nothing is the connection treated as failed; one non-null
                ' property is enough to continue.
                If pro.All(Function(p As System.Reflection.PropertyInfo) p.GetValue(cLS_CHKConnections) Is Nothing) Then Throw New Exception("Fallo al intentar conectar a la base de datos.")
                ' Stores the open connection set in the shared SqlHelper.CHKConnections property
                ' before the series, folio and comprobante calls below run.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = cLS_CHKConnections
                Dim nuevo_serieBAL As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
                ' Serie is assigned to the operation before the null check. If nothing is found,
                ' the exception names the requested FolioSerie and the outer handler rolls back.
                Dim nuevo_serieInfo As CLS_SerieInfo = nuevo_serieBAL.GetSerieFolio(nuevo_cfdiOperacion.FolioSerie, nuevo_cfdiOperacion.FolioNumber, pComprobanteInfo)
                nuevo_cfdiOperacion.Serie = nuevo_serieInfo
                If nuevo_serieInfo Is Nothing Then Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", nuevo_cfdiOperacion.FolioSerie))
                Dim nuevo_FoliosConsumidos_BAL As New CLS_FoliosConsumidos_BAL
                Dim nuevo_FoliosConsumidos_Info As CLS_FoliosConsumidos_Info = Nothing
                Dim nuevo_FoliosControlBAL As New CLS_FoliosControlBAL
                Dim nuevo_FoliosControlInfo As New CLS_FoliosControlInfo
                ' Applies to CFDI 3.3 and 4.0 only. A stamp is refused only when consumed folios
                ' exceed purchased ones, so 100 consumed out of 100 purchased still passes. A
                ' consumption record is created here; for other versions it stays Nothing, and the
                ' update after certification is skipped.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    nuevo_FoliosControlInfo = nuevo_FoliosControlBAL.GetFoliosControl
                    If nuevo_FoliosControlInfo.FolioConsumidos > nuevo_FoliosControlInfo.FoliosComprados Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", nuevo_cfdiOperacion.FolioSerie))
                    End If
                    nuevo_FoliosConsumidos_Info = nuevo_FoliosConsumidos_BAL.CreateNewObject(pCompaniaInfo.Rfc, pCompaniaInfo.RazonSocial, "TIMBRADO", String.Empty)
                End If
                '----------------reserva de folio de la serie activa----------------
                Dim cfdiFolio As Integer
                ' Picks the folio: an explicit FolioNumber above zero wins, otherwise the series'
                ' NextFolio is used. For example, FolioNumber 57 gives folio 57, and FolioNumber 0
                ' with NextFolio 120 gives folio 120. On import, the imported comprobante's
                ' FolioNumber overrides both.
                If CDbl(nuevo_cfdiOperacion.FolioNumber) > 0 Then cfdiFolio = CInt(nuevo_cfdiOperacion.FolioNumber) Else cfdiFolio = CInt(nuevo_serieInfo.NextFolio)
                If pComprobanteInfo Then cfdiFolio = CInt(p_ComprobanteInfo.FolioNumber)
                '------------------------------------------------------------------------

                Dim nuevo_InvoiceControlBAL As New CLS_InvoiceControlBAL With {.ConnectionString = Me.ConnectionString}
                '---------------Insertar registro en control de folios-------
                If conFolios AndAlso Not pComprobanteInfo Then nuevo_InvoiceControlBAL.Insert(nuevo_serieInfo.Serie, cfdiFolio, nuevo_serieInfo.Rfc)
                '---------------------------------------------------------------
                Dim nuevo_Currency As New CLS_CFDIMonedaBAL
                Dim Dec As Integer = 2
                ' The library works with two decimals. HideExchangeRate and SendToMinetra come
                ' straight from the general configuration.
                Dim cfdConfig As New CFDLib.Entities.ConfiguracionEntity With {.CantidadDecimalesEnCFD = Dec, .HideExchangeRate = gGeneralConfig.HideExchangeRateXML, .SellarComprobante = True, .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.IdIntegrador), Decodifica_(gGeneralConfig.IdIntegrador)), .SendToMinetra = gGeneralConfig.SendCFDIToMinetra}

                ' In production the Konesh credentials are decoded from the general configuration
                ' with Decodifica_. Otherwise fixed test literals are used.
                cfdConfig.Konesh_token = IIf(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_token), "TKN_LORVAVEX_TEST")
                cfdConfig.Konesh_cuenta = IIf(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_cuenta), "CTA_LORVAVEX_TEST")
                cfdConfig.Konesh_usuario = IIf(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_usuario), "USR_LORVAVEX_TEST")
                cfdConfig.Konesh_password = IIf(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_password), "PSW_LORVAVEX_TEST")
                cfdConfig.IsProxy = clientconfig.IsProxy
                cfdConfig.ProxyServer = clientconfig.ProxyServer
                cfdConfig.ProxyPort = clientconfig.ProxyPort
                cfdConfig.ProxyUser = clientconfig.ProxyLogin
                cfdConfig.ProxyPassword = clientconfig.ProxyPass
                'Se agregó para obtener las credenciales para la certificación cuando se utilice PAC Servicio
                If gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible Then
                    Dim cred As CFDLib.PacService.CLS_Credentials_Info = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                    If Not cred Is Nothing Then
                        cfdConfig.UsuarioPAC = cred.Username
                        cfdConfig.PasswordPAC = cred.Password
                    Else
                        Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    End If
                End If
                ' Copies the certificate and series data into the library's entity types, which
                ' GeneraFacturaEx takes as inputs.
                Dim certificate As New CFDLib.Entities.CertificadoEntity
                Dim folio As New CFDLib.Entities.FoliosEntity

                With cfdiCertificateInfo
                    certificate.Active = .Active
                    certificate.Data = .Data
                    certificate.SerialNumber = .SerialNumber
                    certificate.ValidFrom = .ValidFrom
                    certificate.ValidTo = .ValidTo
                    certificate.PrivateKeyLength = .PrivateKeyLength
                End With
                With nuevo_serieInfo
                    folio.ApprovalNumber = .ApprovalNumber
                    folio.ApprovalYear = .ApprovalYear
                    folio.FirstFolio = .FirstFolio
                    folio.LastFolio = .LastFolio
                    ' NextFolio carries the folio chosen above rather than the series' own next
                    ' value, so the library stamps that exact number.
                    folio.NextFolio = cfdiFolio
                    folio.Rfc = .Rfc
                    folio.SerialKey = .SerialKey
                    folio.Serie = .Serie
                End With
                ''----------------------CFD-------------------------------------
                If folio.NextFolio > folio.LastFolio And Not gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", nuevo_serieInfo.Serie))
                End If

                ' Declared As Object, so Complemento, Folio, Fecha, Receptor and Emisor on it are
                ' resolved by late binding at run time against either the 3.3 or the 4.0
                ' comprobante type.
                Dim objComprobante As Object
                ' CFDI 4.0 gets payments complement version "2.0", with Totales computed from
                ' Pagos. Any other version is built as 3.3 with complement version "1.0" and no
                ' totals.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    objComprobante = Convert2Comprobante40(nuevo_cfdiOperacion, pCompaniaInfo)
                    If objComprobante.Complemento Is Nothing Then objComprobante.Complemento = New CFDLib.Entities.Cfd40.Complemento
                    objComprobante.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos() With {
                        .Version = "2.0",
                        .Totales = CalcularTotalesImpuestos(Pagos)
                    }
                Else
                    objComprobante = Convert2Comprobante33(nuevo_cfdiOperacion, pCompaniaInfo)
                    If objComprobante.Complemento Is Nothing Then objComprobante.Complemento = New CFDLib.Entities.Cfd33.Complemento
                    objComprobante.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos() With {
                        .Version = "1.0"
                    }
                End If
                ' The folio is set after conversion, so the chosen folio overrides whatever the
                ' conversion produced.
                objComprobante.Folio = cfdiFolio

                ' The same Pagos list is attached to either complement version after it has been
                ' created.
                objComprobante.Complemento.RecepcionPagos.Pagos = Pagos

                Try
                    Dim nuevo_pathKeyFile As String = cfdiCertificateInfo.ResultKeyFile
                    ' Every call writes to the same factura.xml file in the start-up folder.
                    Dim pathXmlFile As String = String.Format("{0}\factura.xml", rutaTemporales)
                    '------------------
                    Dim nuevo_SucursalBAL As New CLS_SucursalBAL
                    ' Branch names are matched with String.Equals, so the comparison is
                    ' case-sensitive, and only the first match is used.
                    Dim oSucursales As List(Of CLS_SurcursalInfo) = nuevo_SucursalBAL.GetSucursales.Where(Function(sucursal) sucursal.Nombre.Equals(nuevo_cfdiOperacion.Sucursal)).ToList
                    If Not oSucursales Is Nothing AndAlso oSucursales.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(oSucursales(0).ZonaHoraria) Then

                        ' Converts the comprobante date into the time zone whose system id is
                        ' stored on the matching branch. An unknown id throws and the transaction
                        ' is rolled back.
                        objComprobante.Fecha = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(objComprobante.Fecha, oSucursales(0).ZonaHoraria)

                        objComprobante.Fecha = objComprobante.Fecha
                    Else
                        objComprobante.Fecha = objComprobante.Fecha
                    End If
                    '--------------------
                    Dim nuevo_CFD As CFDLib.Entities.CfdEntity = Nothing
                    '------------------Certificar Cfd-----------------------------------------------------------------
                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            nuevo_CFD = New CFDLib.CFD33().GeneraFacturaEx(certificate, folio, DirectCast(objComprobante, CFDLib.Entities.Cfd33.Comprobante), nuevo_pathKeyFile, pathXmlFile, cfdConfig, gGeneralConfig.CFDIEnProduccion)
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            nuevo_CFD = New CFDLib.CFD40().GeneraFacturaEx(certificate, folio, DirectCast(objComprobante, CFDLib.Entities.Cfd40.Comprobante), nuevo_pathKeyFile, pathXmlFile, cfdConfig, gGeneralConfig.CFDIEnProduccion)
                    End Select

                    ' Puts the zone-adjusted date onto the result, because InvoiceDate on the
                    ' saved record is read from nuevo_CFD.Fecha.
                    If Not nuevo_CFD Is Nothing Then nuevo_CFD.Fecha = objComprobante.Fecha
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Dim nuevo_pacCred As CFDLib.PacService.CLS_Credentials_Info
                        Dim nuevo_CFD_BAL As Object
                        Select Case gGeneralConfig.CFDVersion
                            Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                                nuevo_CFD_BAL = New CFDLib.CFD33
                            Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                                nuevo_CFD_BAL = New CFDLib.CFD40
                            Case Else
                                nuevo_CFD_BAL = New CFDLib.CFD3
                        End Select

                        '------------------------------------------Certificar Cfd3--------------------------------------------------------------
                        Select Case gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Edicom)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithEdicom(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithEcodexEx(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.Konesh
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Konesh)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithKonesh(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithSolucionFactible(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.Comercio_Digital_HTML
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Comercio_Digital_HTML)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithComercioDigitalHTML(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithInvoiceOne(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                                nuevo_pacCred = PAC.CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter)
                                nuevo_CFD = nuevo_CFD_BAL.CertifyInvoiceWithSwSmarter(objComprobante, nuevo_CFD, cfdConfig, nuevo_pacCred.Username, nuevo_pacCred.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                            Case Else
                                Throw New Exception("No se han configurado el PAC para " & gGeneralConfig.PSECFDI)
                        End Select
                        ' Records the PAC code and the stamp UUID on the folio consumption record,
                        ' but only when one was created and received a positive Id.
                        If Not nuevo_FoliosConsumidos_Info Is Nothing Then
                            If nuevo_FoliosConsumidos_Info.Id > 0 Then
                                nuevo_FoliosConsumidos_BAL.UpdateObject(nuevo_FoliosConsumidos_Info.Id, nuevo_pacCred.PacCode, If(nuevo_CFD Is Nothing, String.Empty, nuevo_CFD.TimbreFiscalDigital.UUID))
                            End If
                        End If
                        '----------------------------------------------------------------------------------------------------------------------

                    End If

                    'Actualizar addenda en XML
                    Try
                        If Not AddendaInfo Is Nothing Then
                            ' An addenda flagged with AddendaComplemento = 1 is skipped. A
                            ' TipoComprobante of 0 applies the addenda to every comprobante type;
                            ' any other value must equal the operation's type.
                            If Not AddendaInfo.AddendaComplemento = 1 Then
                                If AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = nuevo_cfdiOperacion.TipoComprobante.Id Then
                                    ' BookId is set from the series before the addenda is merged
                                    ' into the CFD.
                                    nuevo_cfdiOperacion.BookId = nuevo_serieInfo.BookId
                                    nuevo_AddendaBAL.GetAddendaToCfd(nuevo_CFD, nuevo_cfdiOperacion, AddendaInfo)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        Dim pErrorMessage As String = ex.Message
                        Try
                            Dim nuevo_BitacoraAddenda As New CLS_Bitacora
                            nuevo_BitacoraAddenda.PushBitacora(1, CLS_BitacoraInfo.eType.CFD_CBB, pErrorMessage)
                        Catch ex_addenda As Exception

                        End Try
                    End Try

                    '-------------------------------

                    If Not nuevo_CFD Is Nothing Then
                        ' Builds the comprobante record to persist. It mixes values from the
                        ' certified CFD (XML, seal, UUID, stamp date, certificate numbers) with
                        ' totals and references taken from the operation.
                        nuevo_XCfdiComprobante = New CLS_ComprobanteInfo
                        With nuevo_XCfdiComprobante
                            .CertificateSerialNumber = nuevo_CFD.NoCertificado
                            .CFDXML = nuevo_CFD.CFDXML.Trim
                            .DigitalSeal = nuevo_CFD.Sello
                            .FolioApprovalNumber = nuevo_CFD.ApprovalNumber
                            .FolioApprovalYear = nuevo_CFD.ApprovalYear
                            .FolioSeries = nuevo_CFD.Serie
                            .FolioNumber = nuevo_CFD.Folio
                            .OriginalString = nuevo_CFD.CadenaOriginal
                            .Version = nuevo_CFD.Version
                            .CertificadoSAT = nuevo_CFD.TimbreFiscalDigital.noCertificadoSAT
                            .InvoiceDate = nuevo_CFD.Fecha
                            .ReceptorRfc = objComprobante.Receptor.Rfc
                            .ReceptorName = objComprobante.Receptor.Nombre
                            .EmisorRFC = objComprobante.Emisor.Rfc
                            .EmisorName = objComprobante.Emisor.Nombre
                            .Email = nuevo_cfdiOperacion.Receptor.Email
                            .SubTotal = nuevo_cfdiOperacion.Subtotal
                            .Iva = nuevo_cfdiOperacion.TotalIva
                            .Total = nuevo_cfdiOperacion.TotalImporte
                            .IsCancelled = False
                            .IsSent = False
                            .OperationType = nuevo_cfdiOperacion.TipoComprobante.Id
                            .OperationBookId = nuevo_serieInfo.BookId
                            .OperationId = nuevo_cfdiOperacion.Id
                            .SerieId = nuevo_serieInfo.Id
                            .Impresiones = nuevo_cfdiOperacion.Impresiones
                            .IsEspecial = nuevo_cfdiOperacion.IsEspecial
                            ' The receipt counts as paid when CondicionesPago equals "CONTADO",
                            ' ignoring case.
                            .IsPaid = String.Compare(nuevo_cfdiOperacion.CondicionesPago, "CONTADO", True) = 0
                            .NumeroControl = nuevo_cfdiOperacion.NumeroControl
                            .NumeroOrden = nuevo_cfdiOperacion.NumeroOrden
                            .NumeroRemision = nuevo_cfdiOperacion.NumeroRemision
                            .Moneda = nuevo_cfdiOperacion.Moneda
                            .Paridad = nuevo_cfdiOperacion.Paridad
                            .UUID = nuevo_CFD.TimbreFiscalDigital.UUID
                            .FechaTimbrado = nuevo_CFD.TimbreFiscalDigital.FechaTimbrado
                            .OperationType = nuevo_serieInfo.OperationType

                            ' Converts the configured PAC to the integer code stored on the
                            ' record. A PAC with no case leaves PSECFDI at its current value.
                            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                Select Case gGeneralConfig.PSECFDI
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                                        .PSECFDI = 0
                                    Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                        .PSECFDI = 2
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Konesh
                                        .PSECFDI = 1
                                    Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                                        .PSECFDI = 3
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Comercio_Digital_HTML
                                        .PSECFDI = 4
                                    Case CLS_GeneralConfigInfo.ePSECFDI.PDC_WEB_SERVICE
                                        .PSECFDI = 5
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Tralix
                                        .PSECFDI = 6
                                    Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                                        .PSECFDI = 7
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                                        .PSECFDI = 8
                                    Case Else
                                End Select
                            End If
                        End With

                        If guardarComprobante Then
                            If pComprobanteInfo Then
                                ' On import, the record keeps the imported comprobante's Id,
                                ' folio, series and book instead of the values from the new stamp.
                                nuevo_XCfdiComprobante.Id = p_ComprobanteInfo.Id
                                nuevo_XCfdiComprobante.FolioNumber = p_ComprobanteInfo.FolioNumber
                                nuevo_XCfdiComprobante.FolioSeries = p_ComprobanteInfo.FolioSeries
                                nuevo_XCfdiComprobante.OperationBookId = p_ComprobanteInfo.OperationBookId
                            End If
                            nuevo_cfdiBAL = New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                            If pComprobanteInfo Then
                                ' Without an import, nuevo_fecha is never assigned and is passed
                                ' to Save as the default DateTime value.
                                nuevo_fecha = p_ComprobanteInfo.InvoiceDate
                            End If
                            If nuevo_cfdiOperacion.IDCliente > 0 Then
                                nuevo_XCfdiComprobante.IDCliente = nuevo_cfdiOperacion.IDCliente
                            End If
                            ' Save must return a value above zero. Otherwise the exception asks
                            ' for the receipt to be imported, and the reserved folio and all
                            ' writes are rolled back.
                            If nuevo_cfdiBAL.Save(nuevo_XCfdiComprobante, nuevo_fecha) > 0 Then
                                nuevo_cfdiOperacion.IsGenerated = True
                                If Not nuevo_XCfdiComprobante Is Nothing Then
                                    nuevo_cfdiOperacion.Version = nuevo_XCfdiComprobante.Version
                                    nuevo_cfdiOperacion.UUID = nuevo_XCfdiComprobante.UUID
                                    nuevo_cfdiOperacion.FechaTimbrado = nuevo_XCfdiComprobante.FechaTimbrado
                                    nuevo_cfdiOperacion.CfdBookId = nuevo_XCfdiComprobante.ComprobanteBookId
                                    nuevo_cfdiOperacion.CfdId = nuevo_XCfdiComprobante.Id
                                    nuevo_cfdiOperacion.FolioSerie = nuevo_XCfdiComprobante.FolioSeries
                                    nuevo_cfdiOperacion.FolioNumber = cfdiFolio
                                    nuevo_cfdiOperacion.IsCancelled = False
                                End If
                                Dim IdOperacionNueva As Integer

                                ' An operation with Id 0 is inserted; on import it first takes the
                                ' imported OperationId. An existing operation only has its UUID
                                ' data updated through ActualizarUUID.
                                If nuevo_cfdiOperacion.Id = 0 Then
                                    If pComprobanteInfo Then nuevo_cfdiOperacion.Id = p_ComprobanteInfo.OperationId
                                    IdOperacionNueva = nuevo_AddendaBAL.Save(nuevo_cfdiOperacion)
                                Else
                                    IdOperacionNueva = nuevo_AddendaBAL.ActualizarUUID(nuevo_serieInfo, nuevo_cfdiOperacion)
                                End If

                                nuevo_cfdiOperacion.Id = IdOperacionNueva
                                nuevo_XCfdiComprobante.OperationId = IdOperacionNueva
                                ' The comprobante is saved a second time because its OperationId
                                ' is known only after the operation has been saved.
                                nuevo_cfdiBAL.Save(nuevo_XCfdiComprobante, nuevo_fecha)
                                ''-----------------------------------------------------------------
                                If conFolios Then
                                    '-----------------Marcar folio de la serie actual------------------
                                    nuevo_InvoiceControlBAL.SetAsProcessed(nuevo_serieInfo.Serie, cfdiFolio, nuevo_serieInfo.Rfc)
                                    '------------------------------------------------------------------
                                End If
                                ''-----------------------------------------------------------------
                                cLS_CHKConnections.CloseWithCommit()
                                Dim sendToZalrevik As New SendXMLtoZalrevik With {.ConnectionString = Me.ConnectionString, .gGeneralConfig = gGeneralConfig}
                                ' IsInZalrevik is set on the returned object only after the last
                                ' Save.
                                If sendToZalrevik.SendXML(nuevo_XCfdiComprobante.CFDXML) Then nuevo_XCfdiComprobante.IsInZalrevik = True

                                ' The version copied from the saved record decides which counter
                                ' is reported. Versions 3.3 and 4.0 report the purchased-folio
                                ' control; other versions report the series' folios using the
                                ' folio just issued.
                                If nuevo_cfdiOperacion.Version = "3.3" Or nuevo_cfdiOperacion.Version = "4.0" Then
                                    nuevo_FoliosControlBAL.NotifyCantidadFolios(nuevo_FoliosControlInfo, clientconfig)
                                Else
                                    nuevo_serieBAL.NotifyCantidadFolios(cfdiFolio, nuevo_serieInfo, clientconfig)
                                End If
                            Else
                                Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}{1}Favor de hacer la importación del recibo.", cfdiFolio, vbCrLf))
                            End If
                        End If
                        ' Returns the saved record, which includes IsInZalrevik when the XML was
                        ' sent.
                        nuevo_cfdiComprobante = nuevo_XCfdiComprobante
                        Return nuevo_cfdiComprobante

                    Else
                        ' Raised when no CFD was produced. The inner handler rolls back, and the
                        ' outer handler logs the error and wraps it.
                        Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                    End If
                Catch ex As Exception
                    ' The rollback runs only when the ebook transaction and its connection are
                    ' still present. Any error it raises is swallowed so the original exception is
                    ' rethrown.
                    If Not cLS_CHKConnections Is Nothing Then
                        If Not cLS_CHKConnections.TransactionEbook Is Nothing AndAlso Not cLS_CHKConnections.TransactionEbook.Connection Is Nothing Then
                            Try
                                cLS_CHKConnections.CloseWithRollBack()
                            Catch ex_aux As Exception

                            End Try
                        End If
                    End If

                    Throw ex
                End Try

            Catch ex As Exception
                ' A second rollback check covers failures raised after the connections were opened
                ' but outside the inner Try, such as a missing series or no available folios. This
                ' rollback is not wrapped in its own Try.
                If Not cLS_CHKConnections Is Nothing Then
                    If Not cLS_CHKConnections.TransactionEbook Is Nothing AndAlso Not cLS_CHKConnections.TransactionEbook.Connection Is Nothing Then cLS_CHKConnections.CloseWithRollBack()
                End If


                Dim nuevo_BitacoraBAL As New CLS_Bitacora
                Try
                    ' The error is logged to the bitácora on a best-effort basis; a logging
                    ' failure is ignored.
                    nuevo_BitacoraBAL.PushBitacora(1, CLS_BitacoraInfo.eType.CFD_CBB, ex.Message)
                Catch ex2 As Exception

                End Try
                ' Every failure reaches the caller as a new exception prefixed with the method
                ' name, for example "CreateCfdWithLORVAVEXLibrary2: No existen CERTIFICADOS
                ' disponibles…". The original exception is not attached.
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0}", ex.Message))
            End Try
            Return nuevo_cfdiComprobante
        End Function
    End Class
End Namespace
