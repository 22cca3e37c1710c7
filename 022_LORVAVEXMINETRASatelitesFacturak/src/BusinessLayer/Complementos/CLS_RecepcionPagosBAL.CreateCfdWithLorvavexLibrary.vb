' Builds, seals, stamps and saves a CFDI payment receipt that carries the payment-reception
' complement, or returns the existing receipt when the operation already has a live one. The
' single method reads configuration, company, client, certificate and series data, and then opens
' the shared transactional connections. It fills a late-bound 3.3 or 4.0 comprobante with the
' payments, seals it through CFDLib and sends it to the configured PAC for the stamp. It then
' attaches any addenda, saves the comprobante and the operation, and commits. Failures after the
' connections open are rolled back, logged to the bitácora, and rethrown with the method name as a
' prefix.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Web.Services.Protocols

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Clases

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business


Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

    ''' <summary>
    ''' Returns the saved comprobante, or for an operation that is already stamped and not
    ''' cancelled, the stored one. Passing p_ComprobanteInfo turns on reactivation, which reuses
    ''' that record's folio, Id, series, book, date and operation id. OperacionInfo is also changed
    ''' in place (dates, folio, UUID, Id). Every failure reaches the caller as a new Exception whose
    ''' message starts with the method name.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary2(OperacionInfo As CLS_OperacionInfo,
                                      Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago),
                                      Optional AddendaInfo As CLS_AddendaInfo = Nothing,
                                      Optional p_ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                                      ) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        ' Left as Nothing until the transactions start, so both catch blocks can tell whether
        ' there is anything to roll back.
        Dim CHKs As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing

        Dim Operacion As CLS_OperacionInfo = OperacionInfo
        ' Holds the addenda failure text; it is written to the bitácora but is never returned or
        ' thrown.
        Dim ErrorAddenda As String = String.Empty
        Dim OperacionBAL As New CLS_OperacionBAL

        Try
            ' Test means reactivation. It changes the GetSerieFolio lookup, replaces NextFolio,
            ' skips the invoice-control insert and copies the original record's keys onto the new
            ' comprobante.
            Dim Test As Boolean = False
            'Si se recibe un comprobanteInfo = Reactivar
            If p_ComprobanteInfo IsNot Nothing Then
                Test = True
            End If


            Dim ComprobanteBal As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
            Dim Comprobante As CLS_ComprobanteInfo = Nothing
            ' The startup folder is the certificate temp path and also the folder of the
            ' factura.xml file handed to the sealer.
            Dim OperationPath As String = Windows.Forms.Application.StartupPath
            ' Both flags are True in every path of this method, so the control-table calls and the
            ' save block always run.
            Dim Control As Boolean = True
            Dim Test_Control As Boolean = True
            Dim OperacionBalAux As New CLS_OperacionBAL
            ' Seeds InvoiceDate from FechaFactura; an existing live comprobante overwrites it
            ' below.
            Operacion.InvoiceDate = Operacion.FechaFactura

            ' Guards against stamping the same operation twice. A live (not cancelled) comprobante
            ' is returned at once, with no connections opened and with NumeroControl wrapped in
            ' asterisks (for example "A17" becomes "***A17***"). A cancelled one only copies
            ' IsCancelled, and a new receipt is generated.
            If Operacion.Id > 0 Then
                Comprobante = ComprobanteBal.GetComprobante(Operacion.FolioSerie, Operacion.Id, 12)
                If Comprobante IsNot Nothing Then
                    If Comprobante.IsCancelled = False Then
                        Comprobante.NumeroControl = String.Format("***{0}***", Comprobante.NumeroControl)

                        If Comprobante IsNot Nothing Then
                            Operacion.FolioSerie = Comprobante.FolioSeries
                            Operacion.FolioNumber = Comprobante.FolioNumber
                            Operacion.InvoiceDate = Comprobante.InvoiceDate

                            ComprobanteInfo = Comprobante
                            Return ComprobanteInfo
                        End If
                    Else
                        Operacion.IsCancelled = Comprobante.IsCancelled
                    End If
                End If
            End If

            '[Para obtener parametros de conexion al PAC].
            Dim EstuderConfigBAL As CLS_ClientConfiguration
            Dim EstuderConfigInfo As CLS_EstuderConfigurationInfo

            EstuderConfigBAL = New CLS_ClientConfiguration
            ' Supplies the proxy settings for Configuration and the recipient settings for the
            ' certificate-expiry and folio notifications.
            EstuderConfigInfo = EstuderConfigBAL.GetConfig()

            ' gGeneralConfig is loaded once and then shared. CFDVersion, PSECFDI and
            ' CFDIEnProduccion drive every later branch.
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBal As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                gGeneralConfig = GeneralConfigBal.LoadGeneralConfiguracion
            End If

            Dim CompaniaBal As New CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
            ' Company data is required; its Rfc and RazonSocial feed the folio-consumption record
            ' and the conversion to the comprobante.
            Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo

            If CompaniaInfo Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If

            Dim ClientBal As New Client With {.ConnectionString = ConnectionString}
            ' The client must exist; its RegimenFiscalReceptor is copied onto the receptor before
            ' the comprobante is built.
            Dim ClientInfo As CLS_ClientInfo = ClientBal.GetClient(Operacion.IDCliente)

            If ClientInfo Is Nothing Then
                Throw New Exception(String.Format("No existen datos del cliente con ID {0}. Favor de revisar su configuración.", Operacion.IDCliente))
            End If

            'Se agrega el Regimen Fiscal Recepto
            Operacion.Receptor.RegimenFiscalReceptor = ClientInfo.RegimenFiscalReceptor

            Dim CertificadoBal As New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = OperationPath}
            ' Picks the certificate active on the invoice date, not on the current date.
            Dim CertificadoInfo As CLS_CertificadoInfo = CertificadoBal.GetCertificadoActivo(Operacion.FechaFactura)

            If CertificadoInfo Is Nothing Then
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            End If

            ' Writes the key file under OperationPath and keeps its path, which becomes
            ' CertificateFilePath for GeneraFacturaEx.
            CertificadoInfo.ResultKeyFile = CertificadoBal.RestoreCertificadoFileFromDb(CertificadoInfo)
            CertificadoBal.NotifyCertificateExpiration(CertificadoInfo, EstuderConfigInfo)

            'INICIALIZAR LAS CONEXIONES PARA TRANSACIONES  
            CHKs = New Clases.CLS_CHKConnections
            ' From here on, failures roll back. The reflection check reads every public property
            ' of CHKs and fails only when all of them are Nothing, so a partly opened set passes.
            CHKs.StartConnectionsAndTransactions()
            Dim Estado As Boolean
            Estado = CHKs.GetType.GetProperties.All(
                                                Function(PROP) PROP.GetValue(CHKs, Nothing) Is Nothing
                                               )
            If Estado Then
                Throw New Exception("Fallo al intentar conectar a la base de datos.")
            End If
            'ASIGNACION DE LAS CONEXIONES A LA Clase DE ENCAPSULADORA DE CONECCIONES  
            SqlHelper.CHKConnections = CHKs

            Dim serie As CLS_SerieInfo
            Dim seriesBal As New CLS_SerieBAL With {.ConnectionString = ConnectionString}

            ' The Test flag goes to the lookup. serie is stored on Operacion before the null
            ' check, so a failed lookup leaves Operacion.Serie as Nothing.
            serie = seriesBal.GetSerieFolio(Operacion.FolioSerie, Operacion.FolioNumber, Test)
            Operacion.Serie = serie

            If serie Is Nothing Then
                Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", Operacion.FolioSerie))
            End If

            Dim FolioConsumidos_BAL As New CLS_FoliosConsumidos_BAL
            Dim FolioConsumidos_Info As CLS_FoliosConsumidos_Info = Nothing
            Dim FolioControl_BAL As New CLS_FoliosControlBAL
            Dim FolioControl_Info As New CLS_FoliosControlInfo

            ' Under 3.3 and 4.0 the limit is the global purchased-folio count rather than the
            ' series range. A consumption record marked TIMBRADO is created here and later updated
            ' with the PAC code and UUID.
            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                FolioControl_Info = FolioControl_BAL.GetFoliosControl

                ' For example, 101 consumed against 100 bought throws; 100 against 100 goes on.
                If FolioControl_Info.FolioConsumidos > FolioControl_Info.FoliosComprados Then
                    Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", Operacion.FolioSerie))
                End If

                FolioConsumidos_Info = FolioConsumidos_BAL.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "TIMBRADO", String.Empty)
            End If

            Dim NextFolio As Integer
            ' An explicit folio greater than zero wins over the series' next folio. For example,
            ' FolioNumber 0 takes serie.NextFolio and FolioNumber 245 uses 245. Reactivation then
            ' replaces either value with the original folio.
            If CDbl(Operacion.FolioNumber) > 0 Then
                NextFolio = Operacion.FolioNumber
            Else
                NextFolio = serie.NextFolio
            End If

            If Test Then
                NextFolio = p_ComprobanteInfo.FolioNumber
            End If

            Dim InvoiceControlBal As Interfaces.CLS_InvoiceControlBAL
            InvoiceControlBal = New Interfaces.CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}

            ' Registers serie, folio and RFC in the invoice-control table before stamping.
            ' SetAsProcessed marks the same key only after both saves succeed, and a reactivation
            ' never inserts.
            If Control Then
                If Not Test Then InvoiceControlBal.Insert(serie.Serie, NextFolio, serie.Rfc)
            End If

            Dim CFDIMonedaBal As New CLS_CFDIMonedaBAL

            ' Amounts in the CFD are fixed at two decimals.
            Dim MoneyDecimals As Integer = 2

            ' The same Configuration object goes to both the sealing call and the PAC
            ' certification call.
            Dim Configuration As New CFDLib.Entities.ConfiguracionEntity
            With Configuration
                .CantidadDecimalesEnCFD = MoneyDecimals
                .HideExchangeRate = gGeneralConfig.HideExchangeRateXML
                .SellarComprobante = True
                .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador), PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador))
                .SendToMinetra = gGeneralConfig.SendCFDIToMinetra

                ' In production the four credentials come from gGeneralConfig through Decodifica_;
                ' otherwise fixed test literals are used.
                .Konesh_token = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), "TKN_LORVAVEX_TEST")
                .Konesh_cuenta = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), "CTA_LORVAVEX_TEST")
                .Konesh_usuario = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), "USR_LORVAVEX_TEST")
                .Konesh_password = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), "PSW_LORVAVEX_TEST")


                ' Proxy settings come from the Estuder client configuration, not from
                ' gGeneralConfig.
                .IsProxy = EstuderConfigInfo.IsProxy
                .ProxyServer = EstuderConfigInfo.ProxyServer
                .ProxyPort = EstuderConfigInfo.ProxyPort
                .ProxyUser = EstuderConfigInfo.ProxyLogin
                .ProxyPassword = EstuderConfigInfo.ProxyPass

            End With

            'Nuevo codigo para tomar los datos del PAC a usar
            If gGeneralConfig.CFDIEnProduccion Then
                If gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible Then
                    Dim PACInfo As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                    If PACInfo IsNot Nothing Then
                        With Configuration
                            .UsuarioPAC = PACInfo.Username
                            .PasswordPAC = PACInfo.Password
                        End With
                    Else
                        Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    End If
                End If
            End If

            ' Copies the active certificate's fields into the library entity used for sealing.
            Dim Certificado As New CFDLib.Entities.CertificadoEntity
            With Certificado
                .Active = CertificadoInfo.Active
                .Data = CertificadoInfo.Data
                .SerialNumber = CertificadoInfo.SerialNumber
                .ValidFrom = CertificadoInfo.ValidFrom
                .ValidTo = CertificadoInfo.ValidTo
                .PrivateKeyLength = CertificadoInfo.PrivateKeyLength
            End With

            ' The series range check applies only to versions other than 3.3 and 4.0. For example,
            ' with LastFolio 500 and NextFolio 501, a CFDI32 setup throws while 4.0 goes on.
            Dim Folio As New CFDLib.Entities.FoliosEntity
            With Folio
                .ApprovalNumber = serie.ApprovalNumber
                .ApprovalYear = serie.ApprovalYear
                .FirstFolio = serie.FirstFolio
                .LastFolio = serie.LastFolio
                .NextFolio = NextFolio
                .Rfc = serie.Rfc
                .SerialKey = serie.SerialKey
                .Serie = serie.Serie
                If (.NextFolio > .LastFolio And (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40)) Then
                    Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", serie.Serie))
                End If
            End With

            ' Declared as Object, so Complemento, Folio, Fecha, Receptor and Emisor are resolved
            ' at run time. Version 4.0 gets complement version "2.0" with totals from
            ' CalcularTotalesImpuestos(Pagos); every other version goes through the 3.3 conversion
            ' with version "1.0" and no totals.
            Dim ComprobanteXML As Object
            If (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                ComprobanteXML = Convert2Comprobante40(Operacion, CompaniaInfo)

                If ComprobanteXML.Complemento Is Nothing Then
                    ComprobanteXML.Complemento = New CFDLib.Entities.Cfd40.Complemento
                End If

                With ComprobanteXML.Complemento
                    .RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos With {
                        .Version = "2.0",
                        .Totales = CalcularTotalesImpuestos(Pagos)
                    }
                End With
            Else
                ComprobanteXML = Convert2Comprobante33(Operacion, CompaniaInfo)

                If ComprobanteXML.Complemento Is Nothing Then
                    ComprobanteXML.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If

                With ComprobanteXML.Complemento
                    .RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos With {
                                                                                            .Version = "1.0"
                                                                                        }

                End With

            End If

            ' The caller's Pagos list instance is attached to the complement, not a copy.
            ComprobanteXML.Folio = NextFolio
            With ComprobanteXML.Complemento.RecepcionPagos
                .Pagos = Pagos
            End With

            Try
                Dim CertificateFilePath As String = CertificadoInfo.ResultKeyFile
                ' Every run writes to the same factura.xml path in the startup folder.
                Dim OriginalFilePath As String = String.Format("{0}\factura.xml", OperationPath)

                Dim CFD As CFDLib.Entities.CfdEntity
                Dim SucBal As New CLS_SucursalBAL
                ' The first branch matching Operacion.IdSucursal with a non-blank ZonaHoraria
                ' converts Fecha to that system time zone. If no branch matches or the zone is
                ' blank, Fecha is left unchanged. An unknown zone id throws, and the receipt is
                ' rolled back.
                Dim dt = SucBal.GetSucursales.Where(Function(X) X.IdLocalidad = Operacion.IdSucursal).ToList

                If Not dt Is Nothing AndAlso dt.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(dt(0).ZonaHoraria) Then
                    ComprobanteXML.Fecha = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(ComprobanteXML.Fecha, dt(0).ZonaHoraria)
                    ComprobanteXML.Fecha = ComprobanteXML.Fecha
                Else
                    ComprobanteXML.Fecha = ComprobanteXML.Fecha
                End If

                ' Only 3.3 and 4.0 are sealed. For any other version CFD stays Nothing, the PAC
                ' step below is skipped, and the method ends with the "No se pudo generar [CFD]"
                ' error.
                Select Case gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        Dim CFD33 As New CFDLib.CFD33
                        CFD = CFD33.GeneraFacturaEx(
                                                    Certificado,
                                                    Folio,
                                                    ComprobanteXML,
                                                    CertificateFilePath,
                                                    OriginalFilePath,
                                                    Configuration,
                                                    gGeneralConfig.CFDIEnProduccion)

                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                        Dim CFD40 As New CFDLib.CFD40
                        CFD = CFD40.GeneraFacturaEx(
                                                    Certificado,
                                                    Folio,
                                                    ComprobanteXML,
                                                    CertificateFilePath,
                                                    OriginalFilePath,
                                                    Configuration,
                                                    gGeneralConfig.CFDIEnProduccion)
                End Select

                ' Carries the possibly time-zone-converted date onto the sealed CFD; the saved
                ' InvoiceDate is read from it later.
                If CFD IsNot Nothing Then CFD.Fecha = CDate(ComprobanteXML.Fecha)

                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    Dim ComprobanteXMLObject As Object

                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            ComprobanteXMLObject = New CFDLib.CFD40
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            ComprobanteXMLObject = New CFDLib.CFD33
                        Case Else
                            ComprobanteXMLObject = New CFDLib.CFD3
                    End Select

                    Dim PACInfo As CFDLib.PacService.CLS_Credentials_Info

                    ' Each handled PSECFDI value loads its own credentials and calls its own
                    ' certification method with the sealed CFD, and the result replaces CFD.
                    ' PSECFDI values without a case here throw, even if the mapping further down
                    ' lists them.
                    Select Case gGeneralConfig.PSECFDI
                        Case CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                            PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                            CFD = ComprobanteXMLObject.CertifyInvoiceWithEdicom(
                                                            ComprobanteXML,
                                                            CFD,
                                                            Configuration,
                                                            PACInfo.Username,
                                                            PACInfo.Password,
                                                            gGeneralConfig.CFDIEnProduccion,
                                                            [Global].CONFIG.LicenseCode,
                                                            [Global].CONFIG.ProjectCode
                                                        )
                        Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                            PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                            CFD = ComprobanteXMLObject.CertifyInvoiceWithEcodexEx(
                                                            ComprobanteXML,
                                                            CFD,
                                                            Configuration,
                                                            PACInfo.Username,
                                                            PACInfo.Password,
                                                            gGeneralConfig.CFDIEnProduccion,
                                                            [Global].CONFIG.LicenseCode,
                                                            [Global].CONFIG.ProjectCode
                                                        )
                        Case CLS_GeneralConfigInfo.ePSECFDI.KONESH
                            PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                            CFD = ComprobanteXMLObject.CertifyInvoiceWithKonesh(
                                                            ComprobanteXML,
                                                            CFD,
                                                            Configuration,
                                                            PACInfo.Username,
                                                            PACInfo.Password,
                                                            gGeneralConfig.CFDIEnProduccion,
                                                            [Global].CONFIG.LicenseCode,
                                                            [Global].CONFIG.ProjectCode
                                                        )

                        Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                            CFD = ComprobanteXMLObject.CertifyInvoiceWithSolucionFactible(
                                                            ComprobanteXML,
                                                            CFD,
                                                            Configuration,
                                                            PACInfo.Username,
                                                            PACInfo.Password,
                                                            gGeneralConfig.CFDIEnProduccion,
                                                            [Global].CONFIG.LicenseCode,
                                                            [Global].CONFIG.ProjectCode
                                                        )
                        Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                            PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                            CFD = ComprobanteXMLObject.CertifyInvoiceWithComercioDigitalHTML(
                                                            ComprobanteXML,
                                                            CFD,
                                                            Configuration,
                                                            PACInfo.Username,
                                                            PACInfo.Password,
                                                            gGeneralConfig.CFDIEnProduccion,
                                                            [Global].CONFIG.LicenseCode,
                                                            [Global].CONFIG.ProjectCode
                                                        )
                        Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                            PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                            CFD = ComprobanteXMLObject.CertifyInvoiceWithInvoiceOne(
                                                            ComprobanteXML,
                                                            CFD,
                                                            Configuration,
                                                            PACInfo.Username,
                                                            PACInfo.Password,
                                                            gGeneralConfig.CFDIEnProduccion,
                                                            [Global].CONFIG.LicenseCode,
                                                            [Global].CONFIG.ProjectCode
                                                        )

                        Case Else
                            Throw New Exception("No se han configurado el PAC para " & gGeneralConfig.PSECFDI)
                    End Select

                    ' Records which PAC stamped the folio and the UUID, or an empty UUID when
                    ' certification returned Nothing.
                    If Not FolioConsumidos_Info Is Nothing Then
                        If FolioConsumidos_Info.Id > 0 Then
                            FolioConsumidos_BAL.UpdateObject(FolioConsumidos_Info.Id, PACInfo.PacCode, If(CFD Is Nothing, String.Empty, CFD.TimbreFiscalDigital.UUID))
                        End If
                    End If
                End If

                'Se generan Addedas para Facturas
                Try
                    ' Addenda failures are caught, kept in ErrorAddenda and logged. They never stop
                    ' the receipt from being saved. A TipoComprobante of 0 matches every operation
                    ' type, and AddendaComplemento = 1 skips the addenda.
                    If Not AddendaInfo Is Nothing Then

                        If AddendaInfo.AddendaComplemento <> 1 Then
                            If AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = Operacion.TipoComprobante.Id Then
                                ' The series' book id is set on the operation before the addenda
                                ' is built from it.
                                Operacion.BookId = serie.BookId
                                OperacionBal.GetAddendaToCfd(CFD, Operacion, AddendaInfo)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Logging is itself wrapped, so a bitácora failure cannot hide the addenda
                    ' error or stop the save.
                    ErrorAddenda = ex.Message
                    Try
                        Dim BitacoraAddenda As New CLS_Bitacora
                        BitacoraAddenda.PushBitacora(1, CLS_BitacoraInfo.eType.CFD_CBB, ErrorAddenda)
                    Catch
                    End Try
                End Try

                ' Maps the stamped CFD onto a new record. Totals, email, control numbers and
                ' currency come from Operacion; the UUID and stamp date come from the fiscal
                ' stamp.
                If CFD IsNot Nothing Then
                    Comprobante = New CLS_ComprobanteInfo
                    Comprobante.CertificateSerialNumber = CFD.NoCertificado
                    Comprobante.CFDXML = CFD.CFDXML.Trim
                    Comprobante.DigitalSeal = CFD.Sello
                    Comprobante.FolioApprovalNumber = CFD.ApprovalNumber
                    Comprobante.FolioApprovalYear = CFD.ApprovalYear
                    Comprobante.FolioSeries = CFD.Serie
                    Comprobante.FolioNumber = CFD.Folio
                    Comprobante.OriginalString = CFD.CadenaOriginal
                    Comprobante.Version = CFD.Version
                    Comprobante.CertificadoSAT = CFD.TimbreFiscalDigital.noCertificadoSAT
                    Comprobante.InvoiceDate = CFD.Fecha
                    Comprobante.ReceptorRfc = ComprobanteXML.Receptor.Rfc
                    Comprobante.ReceptorName = ComprobanteXML.Receptor.Nombre
                    Comprobante.EmisorRFC = ComprobanteXML.Emisor.Rfc
                    Comprobante.EmisorName = ComprobanteXML.Emisor.Nombre
                    Comprobante.Email = Operacion.Receptor.Email
                    Comprobante.SubTotal = Operacion.Subtotal
                    Comprobante.Iva = Operacion.TotalIva
                    Comprobante.Total = Operacion.TotalImporte
                    Comprobante.IsCancelled = False
                    Comprobante.IsSent = False
                    ' OperationType is set again further down from serie.OperationType, and that
                    ' later value is the one saved.
                    Comprobante.OperationType = Operacion.TipoComprobante.Id
                    Comprobante.OperationBookId = serie.BookId
                    Comprobante.OperationId = Operacion.Id
                    Comprobante.SerieId = serie.Id
                    Comprobante.Impresiones = CInt(Operacion.Impresiones)
                    Comprobante.IsEspecial = Operacion.IsEspecial
                    ' IsPaid is True only when CondicionesPago equals "CONTADO" ignoring case; for
                    ' example "contado" gives True and "CREDITO" gives False.
                    Comprobante.IsPaid = (String.Compare(Operacion.CondicionesPago, "CONTADO", True) = 0)
                    Comprobante.NumeroControl = Operacion.NumeroControl
                    Comprobante.NumeroOrden = Operacion.NumeroOrden
                    Comprobante.NumeroRemision = Operacion.NumeroRemision
                    Comprobante.Moneda = Operacion.Moneda
                    Comprobante.Paridad = Operacion.Paridad
                    Comprobante.UUID = CFD.TimbreFiscalDigital.UUID
                    Comprobante.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado
                    Comprobante.OperationType = serie.OperationType

                    ' Stores the provider as the text of its enum value through CStr; a provider
                    ' missing from this list leaves PSECFDI unset.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Select Case gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.EDICOM
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.EDICOM)
                            Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.ECODEX)
                            Case CLS_GeneralConfigInfo.ePSECFDI.KONESH
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.KONESH)
                            Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                            Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                            Case CLS_GeneralConfigInfo.ePSECFDI.SOFTCODEX
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.SOFTCODEX)
                            Case CLS_GeneralConfigInfo.ePSECFDI.FORMAS_DIGITALES
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.FORMAS_DIGITALES)
                            Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                                Comprobante.PSECFDI = CStr(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                        End Select

                    End If


                    If Test_Control Then

                        ' Reactivation keeps the original comprobante's Id, folio, series and
                        ' book, so the save targets that record.
                        If Test Then
                            Comprobante.Id = p_ComprobanteInfo.Id
                            Comprobante.FolioNumber = p_ComprobanteInfo.FolioNumber
                            Comprobante.FolioSeries = p_ComprobanteInfo.FolioSeries
                            Comprobante.OperationBookId = p_ComprobanteInfo.OperationBookId

                        End If

                        Dim ComprobanteNextId As Integer
                        Dim _CfdDate As Date

                        ComprobanteBal = New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                        ' _CfdDate stays at the default Date value unless reactivating, in which
                        ' case it is the original invoice date.
                        If Test Then _CfdDate = p_ComprobanteInfo.InvoiceDate

                        If Operacion.IDCliente > 0 Then Comprobante.IDCliente = Operacion.IDCliente

                        ' The first save must return a positive id; otherwise the throw rolls back
                        ' everything, the stamp already obtained included.
                        ComprobanteNextId = ComprobanteBal.Save(Comprobante, _CfdDate)

                        If ComprobanteNextId <= 0 Then
                            Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}" & vbCrLf & "Favor de hacer la importación del recibo.", NextFolio))
                        Else
                            Operacion.IsGenerated = True

                        End If

                        ' Copies the stamp results back onto the caller's Operacion, with
                        ' NextFolio as its folio number.
                        If Not Comprobante Is Nothing Then
                            Operacion.Version = Comprobante.Version
                            Operacion.UUID = Comprobante.UUID
                            Operacion.FechaTimbrado = Comprobante.FechaTimbrado
                            Operacion.CfdBookId = Comprobante.ComprobanteBookId
                            Operacion.CfdId = Comprobante.Id
                            Operacion.FolioSerie = Comprobante.FolioSeries
                            Operacion.FolioNumber = NextFolio
                            Operacion.IsCancelled = False
                        End If

                        ' A new operation is inserted; reactivation first restores the original
                        ' operation id. An existing operation only has its UUID data updated.
                        ' Either way, the class field IdOperacionNueva holds the result.
                        If Operacion.Id = 0 Then
                            If Test Then Operacion.Id = p_ComprobanteInfo.OperationId
                            IdOperacionNueva = OperacionBal.Save(Operacion)
                        Else
                            IdOperacionNueva = OperacionBal.ActualizarUUID(serie, Operacion)
                        End If
                        Operacion.Id = IdOperacionNueva
                        Comprobante.OperationId = IdOperacionNueva

                        ' Saves the comprobante again so the stored record carries the operation
                        ' id that exists only after the operation is saved; this second result is
                        ' not checked.
                        ComprobanteNextId = ComprobanteBal.Save(Comprobante, _CfdDate)

                        If Control Then
                            InvoiceControlBal.SetAsProcessed(serie.Serie, NextFolio, serie.Rfc)
                        End If

                        ' Commits comprobante, operation and control changes together; the folio
                        ' notifications run afterwards.
                        CHKs.CloseWithCommit()

                        'GESTOR DE FOLIOS
                        If Operacion.Version = "3.3" Or Operacion.Version = "4.0" Then
                            'Actualiza Configuracion de Folios
                            FolioControl_BAL.NotifyCantidadFolios(FolioControl_Info, EstuderConfigInfo)
                        Else
                            seriesBal.NotifyCantidadFolios(NextFolio, serie, EstuderConfigInfo)
                        End If

                    End If

                    ComprobanteInfo = Comprobante
                    Return ComprobanteInfo
                Else
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If
            Catch ex As Exception
                ' Rolls back while the ebook transaction still has a connection and ignores
                ' rollback errors. Throw ex rethrows the same exception, but its stack trace
                ' restarts here.
                If Not CHKs Is Nothing AndAlso Not CHKs.TransactionEbook Is Nothing AndAlso Not CHKs.TransactionEbook.Connection Is Nothing Then
                    Try
                        CHKs.CloseWithRollBack()
                    Catch
                    End Try
                End If
                Throw ex
            End Try
        Catch ex As Exception
            ' Also reached by errors raised before the inner Try. The outer handler rolls back
            ' only if the transaction is still connected.
            If Not CHKs Is Nothing AndAlso Not CHKs.TransactionEbook Is Nothing AndAlso Not CHKs.TransactionEbook.Connection Is Nothing Then
                CHKs.CloseWithRollBack()
            End If

            Dim Bitacora As New CLS_Bitacora
            Try
                Bitacora.PushBitacora(1, CLS_BitacoraInfo.eType.CFD_ERROR, ex.Message)
            Catch
            End Try

            ' Every error reaches the caller with this prefix; for example "No hay folios
            ' disponibles. Favor de verificar" becomes "CreateCfdWithLORVAVEXLibrary2: No hay
            ' folios disponibles. Favor de verificar".
            Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0}", ex.Message))
        End Try
    End Function


End Class

End Namespace
