' Turns an operation (prefactura) into a CFDI, either 4.0 or 3.3, through CFDLib, with GenerarCfd
' as the single path behind every public entry point; the entry points differ only in their flags
' (stamp, save, check for an existing comprobante, reserve the folio) and in an optional builder
' for payment comprobantes. GenerarCfd validates the operation, loads the shared gGeneralConfig
' lazily, the company and the certificate, then opens the connection set shared through SqlHelper
' before touching series, folios and invoice control. It builds the comprobante, always as 4.0
' first with 3.3 mapped from it, then seals it, stamps it with the configured PAC and attaches the
' addenda. Finally it saves the comprobante and the operation and commits; any failure rolls back.
' The other regions insert addendas into saved XML, prorate a saved CFDI's taxes for a payment,
' print a prefactura through Crystal Reports, and add a status column to every series book.
Imports System.Xml
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer
    Partial Public Class CLS_OperacionBAL

#Region "CFDI"
        ''' <summary>
        ''' Crea el CFDI de la prefactura con la libreria CFDLib: lo arma desde la operación, lo sella
        ''' con el certificado activo y lo timbra con el PAC configurado. Con SaveComprobante guarda el
        ''' comprobante (XML, UUID) y marca la operación como generada; con VerifyExistingComprobante
        ''' regresa el comprobante ya generado de la operación cuando no está cancelado; con
        ''' UserInvoiceControl reserva el folio en el control de facturas. Los errores se relanzan con
        ''' el prefijo "CreateCfdWithLORVAVEXLibrary2:".
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo,
                                                      Optional ByVal AddendaInfo As CLS_AddendaInfo = Nothing,
                                                      Optional ByVal SaveComprobante As Boolean = True,
                                                      Optional ByVal VerifyExistingComprobante As Boolean = True,
                                                      Optional ByVal UserInvoiceControl As Boolean = True,
                                                      Optional ByVal RegresarComprobanteExistente As Boolean = True) As CLS_ComprobanteInfo
            ' Timbrar True is what separates this path from the preview ones: only here can the
            ' PAC be called.
            Return GenerarCfd(OperacionInfo, AddendaInfo, SaveComprobante, VerifyExistingComprobante, UserInvoiceControl, RegresarComprobanteExistente, True)
        End Function

        ''' <summary>
        ''' El comprobante de la prefactura armado y sellado con el certificado activo, sin timbrar
        ''' ni guardar ni reservar folio: el XML para la vista previa o el envío de la prefactura.
        ''' </summary>
        Public Function GetFakeComprobante(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo
            ' With no save, no check for an existing comprobante, no folio reservation and no
            ' stamping, no folio log row is written and the PAC is never called, although
            ' GenerarCfd still opens and commits its connection set.
            Return GenerarCfd(OperacionInfo, AddendaInfo, False, False, False, True, False)
        End Function

        ''' <summary>
        ''' El comprobante de pago de un prepago (complemento de pagos 2.0 en CFDI 4.0, 1.0 en 3.3)
        ''' armado y sellado, sin timbrar ni guardar, para su vista previa. Con p_ComprobanteInfo se
        ''' arma con el folio de ese comprobante.
        ''' </summary>
        Public Function GetFakeComprobantePrepago(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago),
                                                  ByVal AddendaInfo As CLS_AddendaInfo, ByVal p_ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            ' A folio number above 0 makes GenerarCfd use it instead of the series' next folio.
            If p_ComprobanteInfo IsNot Nothing Then OperacionInfo.FolioNumber = p_ComprobanteInfo.FolioNumber
            Dim PagosBal As New Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = ConnectionString}
            ' The Armar callback replaces the normal builder. GenerarCfd then overwrites Serie and
            ' Folio on whatever object it returns, so the callback needs to set neither.
            Return GenerarCfd(OperacionInfo, AddendaInfo, False, False, False, True, False,
                Function(Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As Object
                    ' The callback runs inside GenerarCfd after gGeneralConfig has been loaded and
                    ' the CFDI version checked, so reading the version here cannot meet a Nothing
                    ' configuration.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Dim C40 As CFDLib.Entities.Cfd40.Comprobante = PagosBal.Convert2Comprobante40(OperacionInfo, Compania)
                        If C40.Complemento Is Nothing Then C40.Complemento = New CFDLib.Entities.Cfd40.Complemento
                        ' Only the 2.0 complement gets totals (CalcularTotalesImpuestos); the 1.0
                        ' complement below is built without them.
                        C40.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos With {
                            .Version = "2.0", .Totales = PagosBal.CalcularTotalesImpuestos(Pagos), .Pagos = Pagos}
                        Return C40
                    End If
                    ' Any version other than 4.0 falls through to 3.3; GenerarCfd has already
                    ' rejected every version other than these two.
                    Dim C33 As CFDLib.Entities.Cfd33.Comprobante = PagosBal.Convert2Comprobante33(OperacionInfo, Compania)
                    If C33.Complemento Is Nothing Then C33.Complemento = New CFDLib.Entities.Cfd33.Complemento
                    C33.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos With {.Version = "1.0", .Pagos = Pagos}
                    Return C33
                End Function)
        End Function

        ''' <summary>
        ''' CreateCfdWithLorvavexLibrary2; Timbrar False deja el comprobante sellado sin pasar por el PAC.
        ''' Armar, cuando se da, arma el comprobante (de pago) en lugar de Convert2Comprobante40/33.
        ''' </summary>
        Private Function GenerarCfd(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo, ByVal SaveComprobante As Boolean,
                                    ByVal VerifyExistingComprobante As Boolean, ByVal UserInvoiceControl As Boolean,
                                    ByVal RegresarComprobanteExistente As Boolean, ByVal Timbrar As Boolean,
                                    Optional ByVal Armar As Func(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, Object) = Nothing) As CLS_ComprobanteInfo
            ' Stays Nothing until the transactions start, so the Catch rolls back only what was
            ' actually opened.
            Dim CHKs As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing
            ' Addenda failures are stored here instead of being thrown straight away, so they
            ' cannot stop the comprobante from being saved.
            Dim ErrorAddenda As String = String.Empty
            Try
                ' A validation failure reaches the caller with both prefixes, for example
                ' "CreateCfdWithLORVAVEXLibrary2: CLS_OperacionBAL.EsPrefacturaValida: Su
                ' prefactura no tiene conceptos [Detalle].".
                EsPrefacturaValida(OperacionInfo)

                Dim ComprobanteBal As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                Dim Comprobante As CLS_ComprobanteInfo = Nothing

                ' The invoice date chooses the active certificate below, so it must be set before
                ' that lookup.
                If OperacionInfo.InvoiceDate = Date.MinValue Then OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura

                ' Only an operation that is already saved (Id > 0) can have a comprobante to
                ' reuse.
                If VerifyExistingComprobante AndAlso OperacionInfo.Id > 0 Then
                    Comprobante = ComprobanteBal.GetComprobante(OperacionInfo.FolioSerie, OperacionInfo.Id, 12)
                    If Comprobante IsNot Nothing Then
                        If Not Comprobante.IsCancelled Then
                            ' A reused comprobante comes back with its control number wrapped in
                            ' asterisks, for example "A100" becomes "***A100***"; the comprobante
                            ' is not saved again.
                            Comprobante.NumeroControl = String.Format("***{0}***", Comprobante.NumeroControl)
                            ' The operation adopts the existing serie, folio and date even when
                            ' the next lines throw.
                            OperacionInfo.FolioSerie = Comprobante.FolioSeries
                            OperacionInfo.FolioNumber = Comprobante.FolioNumber
                            OperacionInfo.InvoiceDate = Comprobante.InvoiceDate
                            ' With RegresarComprobanteExistente False, an uncancelled comprobante
                            ' becomes an error naming serie and folio together, for example "A"
                            ' and "15" give "A15".
                            If RegresarComprobanteExistente Then Return Comprobante
                            Throw New Exception(String.Format("La prefactura ya tiene el comprobante {0}{1}.", Comprobante.FolioSeries, Comprobante.FolioNumber))
                        End If
                        ' A cancelled comprobante does not block a new one. The flag it carries
                        ' skips the folio reservation below and is copied onto the comprobante
                        ' object.
                        OperacionInfo.IsCancelled = Comprobante.IsCancelled
                    End If
                End If

                ' This configuration supplies the proxy settings for CFDLib and the mail settings
                ' used by the certificate and folio warnings.
                Dim EstuderConfigInfo As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()

                ' gGeneralConfig is a shared global loaded only once. The builders and the Armar
                ' callback rely on it being loaded at this point.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = (New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}).LoadGeneralConfiguracion()
                End If
                ' Only CFDI 4.0 and 3.3 get past this check; any other configured version throws
                ' before any transaction is opened.
                Dim Es40 As Boolean = (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40)
                If Not Es40 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    Throw New Exception("Operación no soportada para la versión de CFDI configurada. Verifique su configuración.")
                End If

                Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}).GetCompaniaInfo()
                If CompaniaInfo Is Nothing Then
                    Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                End If

                ' TempPath holds both the restored key file and factura.xml, so it has to exist
                ' before either is written.
                If Not IO.Directory.Exists(TempPath) Then IO.Directory.CreateDirectory(TempPath)

                Dim CertificadoBal As New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = TempPath}
                ' The certificate is chosen by the invoice date set above, not by today's date.
                Dim CertificadoInfo As CLS_CertificadoInfo = CertificadoBal.GetCertificadoActivo(OperacionInfo.InvoiceDate)
                If CertificadoInfo Is Nothing Then
                    Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                End If
                ' The key is restored from the database to a file under TempPath, and CFDLib reads
                ' it from that path when sealing.
                CertificadoInfo.ResultKeyFile = CertificadoBal.RestoreCertificadoFileFromDb(CertificadoInfo)
                CertificadoBal.NotifyCertificateExpiration(CertificadoInfo, EstuderConfigInfo)

                ' From here on, data access through SqlHelper uses this shared connection set.
                ' Every later exit either commits it (save and no-save paths) or rolls it back
                ' (the Catch), so a new early Return added after this line would leave it open.
                CHKs = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
                CHKs.StartConnectionsAndTransactions()
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = CHKs

                Dim SerieBal As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                Dim Serie As CLS_SerieInfo = SerieBal.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, Not UserInvoiceControl)
                If Serie Is Nothing Then
                    Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))
                End If
                ' Kept on the operation; PrintPrefactura and later steps read the series from it.
                OperacionInfo.Serie = Serie

                ' Folios comprados contra consumidos; el registro de consumo se completa con el UUID.
                Dim FoliosConsumidosBal As New CLS_FoliosConsumidos_BAL
                Dim FoliosConsumidosInfo As CLS_FoliosConsumidos_Info = Nothing
                Dim FoliosControlBal As New CLS_FoliosControlBAL
                Dim FoliosControlInfo As CLS_FoliosControlInfo = FoliosControlBal.GetFoliosControl()
                ' Only consumed folios above the bought ones stop generation: 100 bought and 100
                ' consumed still passes, 101 consumed does not. A missing tally also stops it.
                If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then
                    Throw New Exception("No hay folios disponibles. Favor de verificar")
                End If
                If SaveComprobante Then
                    FoliosConsumidosInfo = FoliosConsumidosBal.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "TIMBRADO", String.Empty)
                End If

                Dim Folio As Long
                ' An explicit folio number wins: "15" gives folio 15, while "" or "0" gives Val 0
                ' and falls back to the series' next folio.
                If Val(OperacionInfo.FolioNumber) > 0 Then
                    Folio = CLng(Val(OperacionInfo.FolioNumber))
                Else
                    Folio = Serie.NextFolio
                End If

                Dim InvoiceControlBal As New Interfaces.CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}
                ' The folio is reserved only when invoice control is on and the operation is not
                ' cancelled; SetAsProcessed later marks the same serie, folio and RFC.
                If UserInvoiceControl AndAlso Not OperacionInfo.IsCancelled Then
                    InvoiceControlBal.Insert(Serie.Serie, Folio, Serie.Rfc)
                End If

                Dim Decimales As Integer = CInt(Val(gGeneralConfig.NoDecimalesCFD))
                ' A missing or non-positive setting gives 2 decimals; yen (JPY) always uses 0,
                ' whatever this value is.
                If Decimales <= 0 Then Decimales = 2

                Dim Configuration As New CFDLib.Entities.ConfiguracionEntity
                With Configuration
                    .CantidadDecimalesEnCFD = If(OperacionInfo.Moneda = "JPY", 0, Decimales)
                    .HideExchangeRate = gGeneralConfig.HideExchangeRateXML
                    .SellarComprobante = (Serie.TimbraFactura <> "N")
                    .IdIntegrator = LORVAVEX.PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador)
                    .SendToMinetra = gGeneralConfig.SendCFDIToMinetra
                    ' Outside production the four PAC credential values are fixed test strings
                    ' instead of the configured ones; IIf evaluates both branches, so the decode
                    ' runs in either case.
                    .Konesh_token = IIf(gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), "TKN_LORVAVEX_TEST")
                    .Konesh_cuenta = IIf(gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), "CTA_LORVAVEX_TEST")
                    .Konesh_usuario = IIf(gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), "USR_LORVAVEX_TEST")
                    .Konesh_password = IIf(gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), "PSW_LORVAVEX_TEST")
                    .IsProxy = EstuderConfigInfo.IsProxy
                    .ProxyServer = EstuderConfigInfo.ProxyServer
                    .ProxyPort = EstuderConfigInfo.ProxyPort
                    .ProxyUser = EstuderConfigInfo.ProxyLogin
                    .ProxyPassword = EstuderConfigInfo.ProxyPass
                End With

                Dim Certificado As New CFDLib.Entities.CertificadoEntity
                With Certificado
                    .Active = CertificadoInfo.Active
                    .Data = CertificadoInfo.Data
                    .SerialNumber = CertificadoInfo.SerialNumber
                    .ValidFrom = CertificadoInfo.ValidFrom
                    .ValidTo = CertificadoInfo.ValidTo
                    .PrivateKeyLength = CertificadoInfo.PrivateKeyLength
                End With

                Dim Folios As New CFDLib.Entities.FoliosEntity
                With Folios
                    .ApprovalNumber = Serie.ApprovalNumber
                    .ApprovalYear = Serie.ApprovalYear
                    .FirstFolio = Serie.FirstFolio
                    .LastFolio = Serie.LastFolio
                    ' The folio given to CFDLib is the one chosen above, not the series' own
                    ' NextFolio.
                    .NextFolio = Folio
                    .Rfc = Serie.Rfc
                    .SerialKey = Serie.SerialKey
                    .Serie = Serie.Serie
                End With

                ' A missing exchange rate becomes 1, so the amount conversions below leave the
                ' values unchanged and 4.0 TipoCambio is never 0.
                If OperacionInfo.Paridad <= 0 Then OperacionInfo.Paridad = 1

                ' The comprobante is held as Object and used late-bound, so the same lines serve
                ' 4.0, 3.3 and payment comprobantes; each type must expose Serie, Folio, Fecha,
                ' Emisor, Receptor, the totals, Impuestos and IsCancelled.
                Dim ComprobanteXML As Object
                If Armar IsNot Nothing Then
                    ComprobanteXML = Armar(CompaniaInfo)
                ElseIf Es40 Then
                    ComprobanteXML = Convert2Comprobante40(OperacionInfo, CompaniaInfo, AddendaInfo)
                Else
                    ComprobanteXML = Convert2Comprobante33(OperacionInfo, CompaniaInfo, AddendaInfo)
                End If
                ' Serie and folio are set after building, overriding anything the builder or Armar
                ' set; folio 15 is written as the text "15".
                ComprobanteXML.Serie = Serie.Serie
                ComprobanteXML.Folio = CStr(Folio)

                Dim KeyFile As String = CertificadoInfo.ResultKeyFile
                ' A fixed file name, so each generation overwrites the previous factura.xml.
                Dim XmlFile As String = IO.Path.Combine(TempPath, "factura.xml")
                Dim CFD As CFDLib.Entities.CfdEntity
                Dim CfdLib As Object
                ' GeneraFacturaEx seals and writes the XML. A second library object of the same
                ' version is kept for the late-bound certification calls below.
                If Es40 Then
                    CFD = New CFDLib.CFD40().GeneraFacturaEx(Certificado, Folios, DirectCast(ComprobanteXML, CFDLib.Entities.Cfd40.Comprobante), KeyFile, XmlFile, Configuration, gGeneralConfig.CFDIEnProduccion)
                    CfdLib = New CFDLib.CFD40
                Else
                    CFD = New CFDLib.CFD33().GeneraFacturaEx(Certificado, Folios, DirectCast(ComprobanteXML, CFDLib.Entities.Cfd33.Comprobante), KeyFile, XmlFile, Configuration, gGeneralConfig.CFDIEnProduccion)
                    CfdLib = New CFDLib.CFD33
                End If
                CFD.Fecha = ComprobanteXML.Fecha
                ComprobanteXML.IsCancelled = OperacionInfo.IsCancelled

                ' Addenda que forma parte del complemento: va antes del timbrado.
                Try
                    ' An addenda with TipoComprobante 0 applies to every comprobante type;
                    ' otherwise it must match the operation's type Id.
                    If AddendaInfo IsNot Nothing AndAlso AddendaInfo.AddendaComplemento = 1 AndAlso
                       (AddendaInfo.TipoComprobante = 0 OrElse AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.Id) Then
                        GetAddendaToCfd(CFD, OperacionInfo, AddendaInfo)
                    End If
                Catch ex As Exception
                    ErrorAddenda = ex.Message
                End Try

                Dim PACInfo As CFDLib.PacService.CLS_Credentials_Info = Nothing
                ' Stamping needs both the caller's request and a series that allows it; otherwise
                ' the comprobante stays sealed only, with no UUID.
                If Timbrar AndAlso Serie.TimbraFactura <> "N" Then
                    Dim SelloXml As String = CFD.CFDXML
                    PACInfo = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)
                    If PACInfo Is Nothing Then Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    ' The configured PAC chooses the certification method, each called late-bound
                    ' on the library object with the same arguments; a PAC without a case throws.
                    Select Case gGeneralConfig.PSECFDI
                        Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                            CFD = CfdLib.CertifyInvoiceWithEdicom(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                            CFD = CfdLib.CertifyInvoiceWithEcodexEx(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.Konesh
                            CFD = CfdLib.CertifyInvoiceWithKonesh(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            ' This PAC also receives its credentials through Configuration,
                            ' besides the arguments.
                            Configuration.UsuarioPAC = PACInfo.Username
                            Configuration.PasswordPAC = PACInfo.Password
                            CFD = CfdLib.CertifyInvoiceWithSolucionFactible(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.Comercio_Digital_HTML
                            CFD = CfdLib.CertifyInvoiceWithComercioDigitalHTML(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                            CFD = CfdLib.CertifyInvoiceWithInvoiceOne(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.Sw_Smarter
                            CFD = CfdLib.CertifyInvoiceWithSwSmarter(ComprobanteXML, CFD, Configuration, PACInfo.Username, PACInfo.Password, gGeneralConfig.CFDIEnProduccion, CONFIG.LicenseCode, CONFIG.ProjectCode)
                        Case Else
                            Throw New Exception("No se han configurado el PAC para " & gGeneralConfig.PSECFDI.ToString())
                    End Select
                    If CFD Is Nothing Then Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                    ' El PAC puede regresar solo el timbre: se agrega al XML sellado.
                    If CFD.CFDXML IsNot Nothing AndAlso CFD.CFDXML.StartsWith("<tfd:") Then
                        ' For example, an answer "<tfd:TimbreFiscalDigital .../>" is wrapped in a
                        ' new cfdi:Complemento and placed just before the sealed XML's closing
                        ' Comprobante tag.
                        CFD.CFDXML = SelloXml.Replace("</cfdi:Comprobante>", String.Format("<cfdi:Complemento>{0}</cfdi:Complemento></cfdi:Comprobante>", CFD.CFDXML))
                    End If
                    ' The log row gets the answering PAC's code and the UUID, or "" when the
                    ' answer carries no stamp.
                    If FoliosConsumidosInfo IsNot Nothing AndAlso FoliosConsumidosInfo.Id > 0 Then
                        FoliosConsumidosBal.UpdateObject(FoliosConsumidosInfo.Id, PACInfo.PacCode, If(CFD.TimbreFiscalDigital Is Nothing, String.Empty, CFD.TimbreFiscalDigital.UUID))
                    End If
                End If

                Try
                    ' Any addenda that is not part of the complement is attached after stamping,
                    ' so it is not part of what the PAC received; the operation's BookId is set
                    ' from the series first.
                    If AddendaInfo IsNot Nothing AndAlso AddendaInfo.AddendaComplemento <> 1 AndAlso
                       (AddendaInfo.TipoComprobante = 0 OrElse AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.Id) Then
                        OperacionInfo.BookId = Serie.BookId
                        GetAddendaToCfd(CFD, OperacionInfo, AddendaInfo)
                    End If
                Catch ex As Exception
                    ErrorAddenda = ex.Message
                End Try

                Comprobante = New CLS_ComprobanteInfo
                With Comprobante
                    .CertificateSerialNumber = CFD.NoCertificado
                    .CFDXML = CFD.CFDXML.Trim
                    .DigitalSeal = CFD.Sello
                    .FolioApprovalNumber = CFD.ApprovalNumber
                    .FolioApprovalYear = CFD.ApprovalYear
                    ' A series with a blank name keeps FolioSeries empty, whatever CFD.Serie
                    ' holds.
                    .FolioSeries = If(String.IsNullOrWhiteSpace(Serie.Serie), "", CFD.Serie)
                    .FolioNumber = CFD.Folio
                    .OriginalString = CFD.CadenaOriginal
                    .Version = CFD.Version
                    .InvoiceDate = ComprobanteXML.Fecha
                    .ReceptorRfc = ComprobanteXML.Receptor.Rfc
                    .ReceptorName = ComprobanteXML.Receptor.Nombre
                    .EmisorRFC = ComprobanteXML.Emisor.Rfc
                    .EmisorName = ComprobanteXML.Emisor.Nombre
                    .Email = OperacionInfo.Receptor.Email
                    ' Amounts are stored in national currency: a 100.00 USD subtotal at a rate of
                    ' 17.50 is stored as 1750.00. The retained IVA and ISR are copied from the
                    ' operation without conversion.
                    .SubTotal = ComprobanteXML.SubTotal * OperacionInfo.Paridad
                    .Descuento = ComprobanteXML.Descuento * OperacionInfo.Paridad
                    ' Without a taxes node the IVA is 0.
                    .Iva = If(ComprobanteXML.Impuestos Is Nothing, 0D, ComprobanteXML.Impuestos.TotalImpuestosTraslados * OperacionInfo.Paridad)
                    .IvaRetenido = OperacionInfo.IvaRetenido
                    .IsrRetenido = OperacionInfo.IsrRetenido
                    .Total = ComprobanteXML.Total * OperacionInfo.Paridad
                    .IsCancelled = False
                    .IsSent = False
                    .OperationType = Serie.OperationType
                    .OperationBookId = Serie.BookId
                    .OperationId = OperacionInfo.Id
                    .SerieId = Serie.Id
                    .Impresiones = CInt(Val(OperacionInfo.Impresiones))
                    .IsEspecial = OperacionInfo.IsEspecial
                    ' Paid only when CondicionesPago is "CONTADO" in any letter case.
                    .IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0)
                    .NumeroControl = OperacionInfo.NumeroControl
                    .NumeroOrden = OperacionInfo.NumeroOrden
                    .NumeroRemision = OperacionInfo.NumeroRemision
                    .Departamento = OperacionInfo.Departamento
                    .Moneda = OperacionInfo.Moneda
                    .Paridad = OperacionInfo.Paridad
                    .LugarExpedicion = ComprobanteXML.LugarExpedicion
                    .ClaveCliente = OperacionInfo.Receptor.ClaveCliente
                    If OperacionInfo.IDCliente > 0 Then .IDCliente = OperacionInfo.IDCliente
                    If CFD.TimbreFiscalDigital IsNot Nothing Then
                        .UUID = CFD.TimbreFiscalDigital.UUID
                        .FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado
                        .CertificadoSAT = CFD.TimbreFiscalDigital.noCertificadoSAT
                        .DigitalSealSAT = CFD.TimbreFiscalDigital.selloSAT
                        .TimbreDigital = CFD.TimbreFiscalDigital.selloSAT
                        ' The stamp's original string has the form
                        ' ||1.0|UUID|yyyy-MM-ddTHH:mm:ss|selloCFD|noCertificadoSAT||, using the
                        ' stamping date.
                        .OriginalStringSAT = String.Format("||{0}|{1}|{2}|{3}|{4}||", "1.0", CFD.TimbreFiscalDigital.UUID,
                                                           CFD.TimbreFiscalDigital.FechaTimbrado.ToString("yyyy-MM-ddTHH:mm:ss"),
                                                           CFD.TimbreFiscalDigital.selloCFD, CFD.TimbreFiscalDigital.noCertificadoSAT)
                    End If
                    ' The PAC is stored as the integer value of its enum, in text form.
                    .PSECFDI = CStr(CInt(gGeneralConfig.PSECFDI))
                    ' Only a non-blank relation type sets EstatusRelacion; it is never cleared
                    ' here.
                    If Not String.IsNullOrWhiteSpace(OperacionInfo.TipoRelacionCFDIRelacionado) Then .EstatusRelacion = True
                End With
                ' Adds the customs data (pedimento, date, customs office) from the operation or
                ' its details.
                Comprobante = InfoAduanaInBookCFDs(Comprobante, OperacionInfo)

                If SaveComprobante Then
                    ' A save result of 0 or less throws, and the Catch rolls back the folio
                    ' reservation and everything else done on the connection set.
                    If ComprobanteBal.Save(Comprobante, Date.MinValue) <= 0 Then
                        Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}", Folio))
                    End If
                    ' The reserved folio is marked processed only after the comprobante is saved.
                    If UserInvoiceControl Then InvoiceControlBal.SetAsProcessed(Serie.Serie, Folio, Serie.Rfc)

                    ' The operation takes the saved comprobante's identifiers and is marked
                    ' generated and not cancelled.
                    OperacionInfo.FolioSerie = Comprobante.FolioSeries
                    OperacionInfo.FolioNumber = Comprobante.FolioNumber
                    OperacionInfo.InvoiceDate = Comprobante.InvoiceDate
                    OperacionInfo.CfdBookId = Comprobante.ComprobanteBookId
                    OperacionInfo.CfdId = Comprobante.Id
                    OperacionInfo.UUID = Comprobante.UUID
                    OperacionInfo.FechaTimbrado = Comprobante.FechaTimbrado
                    OperacionInfo.IsPaid = Comprobante.IsPaid
                    OperacionInfo.IsCancelled = False
                    OperacionInfo.IsGenerated = True
                    OperacionInfo.BookId = Serie.BookId
                    OperacionInfo.Version = Comprobante.Version
                    If OperacionInfo.Id = 0 Then
                        ' Una operación que no estaba guardada se guarda ahora y el comprobante se
                        ' vuelve a guardar con su Id.
                        Comprobante.OperationId = Save(Serie, OperacionInfo)
                        ComprobanteBal.Save(Comprobante, Date.MinValue)
                    Else
                        ' An operation that already exists gets only its generated status updated,
                        ' through the same connection set.
                        m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, ConnectionString)
                    End If

                    ' After the commit CHKs is set to Nothing, so a failure after this point
                    ' cannot try to roll back committed work.
                    CHKs.CloseWithCommit()
                    CHKs = Nothing
                    ' Uses the tally read before this stamp: 81 consumed of 100 bought is 81%,
                    ' above 80, so the warning mail goes out. A mail failure only makes the call
                    ' return False.
                    FoliosControlBal.NotifyCantidadFolios(FoliosControlInfo, EstuderConfigInfo)
                Else
                    ' Previews commit as well, so whatever they did on the connection set is kept.
                    CHKs.CloseWithCommit()
                    CHKs = Nothing
                End If

                ' Los errores de la addenda se avisan después de guardar el comprobante.
                If Not String.IsNullOrEmpty(ErrorAddenda) Then Throw New Exception(ErrorAddenda)

                ' Reached only without an addenda error, so a caller that gets an exception after
                ' a saved comprobante finds it already stored.
                Return Comprobante
            Catch ex As Exception
                If CHKs IsNot Nothing Then
                    Try
                        ' A failure while rolling back is ignored, so the caller sees the original
                        ' error.
                        CHKs.CloseWithRollBack()
                    Catch
                    End Try
                End If
                ' Every failure is rethrown with this prefix, for example
                ' "CreateCfdWithLORVAVEXLibrary2: No hay folios disponibles. Favor de verificar";
                ' the caller gets only the message text.
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Genera el CFDI de la prefactura como CreateCfdWithLorvavexLibrary2 y regresa el Id del
        ''' comprobante guardado (0 cuando no se generó).
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As Integer
            Dim Comprobante As CLS_ComprobanteInfo = CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo)
            ' With the default flags, an existing uncancelled comprobante is returned, so its Id
            ' comes back as well.
            Return If(Comprobante Is Nothing, 0, Comprobante.Id)
        End Function

        ''' <summary>Revisa que la prefactura tenga tipo de operación y conceptos, y que su subtotal cuadre con el detalle.</summary>
        Private Sub EsPrefacturaValida(ByVal OperacionInfo As CLS_OperacionInfo)
            Try
                If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")
                If OperacionInfo.TipoComprobante Is Nothing Then Throw New Exception("No especificó el tipo de operación de la prefactura.")
                If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then Throw New Exception("Su prefactura no tiene conceptos [Detalle].")
                ' Details excluded from the CFD do not count, the same rule the builders apply.
                ' The tolerance is 0.09: details totalling 150.05 against a header of 150.00 pass,
                ' while 150.10 fails.
                Dim Subtotal As Decimal = OperacionInfo.Detalle.Where(Function(d) Not d.ExcluirDelCFD).Sum(Function(d) d.Importe)
                If Math.Abs(Subtotal - OperacionInfo.Subtotal) > 0.09D Then
                    Throw New Exception(String.Format("El subtotal calculado por conceptos [Detalle] no cuadra con el Subtotal especificado en el encabezado de la prefactura ({0}).", Math.Abs(Subtotal - OperacionInfo.Subtotal)))
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_OperacionBAL.EsPrefacturaValida: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>"01 Efectivo" -> "01": the catalogue key in front of its description.</summary>
        Private Shared Function Clave(ByVal Valor As String) As String
            If String.IsNullOrWhiteSpace(Valor) Then Return Nothing
            ' Leading spaces are trimmed, and a value without a space comes back whole, for
            ' example "G03" stays "G03".
            Return Valor.Trim().Split(" "c)(0)
        End Function

        Private Shared Function TipoDeComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As String
            ' Any CFD type not listed here, including a plain invoice, gives "I".
            Select Case OperacionInfo.TipoComprobante.TipoCfd
                Case TypeCFD.Egreso : Return "E"
                Case TypeCFD.Traslado : Return "T"
                Case TypeCFD.Nomina : Return "N"
                Case TypeCFD.Pago : Return "P"
                Case Else : Return "I"
            End Select
        End Function

        ''' <summary>
        ''' Arma el comprobante CFDI 4.0 de la prefactura: emisor (compañia y régimen de la
        ''' configuración), receptor, un concepto por renglón del detalle (sin los excluidos del CFD)
        ''' con sus traslados (IVA, IEPS) y retenciones (ISR, IVA), y el resumen de impuestos, con
        ''' los decimales de la configuración (NoDecimalesCFD, 2 por omisión). La addenda va aparte
        ''' (GetAddendaToCfd), después de sellar.
        ''' </summary>
        Public Function Convert2Comprobante40(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, Optional ByVal AddendaInfo As CLS_AddendaInfo = Nothing) As CFDLib.Entities.Cfd40.Comprobante
            Try
                If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = (New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}).LoadGeneralConfiguracion()
                End If
                Dim Decimales As Integer = CInt(Val(gGeneralConfig.NoDecimalesCFD))
                If Decimales <= 0 Then Decimales = 2
                Dim C As New CFDLib.Entities.Cfd40.Comprobante
                With C
                    .Version = "4.0"
                    ' Uses the current time to the second, not the operation's InvoiceDate, so
                    ' milliseconds never reach the XML.
                    .Fecha = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)
                    .TipoDeComprobante = TipoDeComprobante(OperacionInfo)
                    .FormaPago = Clave(OperacionInfo.FormaPago)
                    .MetodoPago = Clave(OperacionInfo.MetodoPago)
                    .CondicionesDePago = OperacionInfo.CondicionesPago
                    .Moneda = If(String.IsNullOrWhiteSpace(OperacionInfo.Moneda), "MXN", OperacionInfo.Moneda.Trim())
                    ' The exchange rate is written only for currencies other than MXN and XXX, and
                    ' it is the rate after GenerarCfd turned 0 into 1.
                    If .Moneda <> "MXN" AndAlso .Moneda <> "XXX" Then .TipoCambio = OperacionInfo.Paridad
                    ' ExpedidoEn and its CodigoPostal must be present; Nothing here throws and is
                    ' wrapped with this method's prefix.
                    .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim()
                    ' Export defaults to "01" when blank; otherwise its catalogue key is used.
                    .ExportacionSAT = If(String.IsNullOrWhiteSpace(OperacionInfo.ExportacionSAT), "01", Clave(OperacionInfo.ExportacionSAT))
                    .PeriodicidadSAT = OperacionInfo.PeriodicidadSAT
                    .MesesSAT = OperacionInfo.MesesSAT
                    If OperacionInfo.Anio > 0 Then .AnioSAT = CStr(OperacionInfo.Anio)
                    .Confirmacion = OperacionInfo.Confirmacion

                    ' Both the relation type and the UUIDs are required. The UUIDs are
                    ' comma-separated with blanks dropped, so "a, ,b" gives two related entries.
                    If Not String.IsNullOrWhiteSpace(OperacionInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrWhiteSpace(OperacionInfo.UUIDCFDIRelacionado) Then
                        .CfdiRelacionados = New CFDLib.Entities.Cfd40.CfdiRelacionados With {.TipoRelacion = Clave(OperacionInfo.TipoRelacionCFDIRelacionado),
                            .CfdiRelacionado = OperacionInfo.UUIDCFDIRelacionado.Split(","c).Where(Function(u) u.Trim <> "").Select(Function(u) New CFDLib.Entities.Cfd40.CfdiRelacionado With {.UUID = u.Trim}).ToList()}
                    End If

                    .Emisor = New CFDLib.Entities.Cfd40.Emisor With {.Rfc = EmisorInfo.Rfc, .Nombre = EmisorInfo.RazonSocial, .RegimenFiscal = Clave(gGeneralConfig.RegimenFiscal)}
                    If Not String.IsNullOrWhiteSpace(OperacionInfo.FacAtrAdquirente) Then .Emisor.FacAtrAdquirente = OperacionInfo.FacAtrAdquirente

                    .Receptor = New CFDLib.Entities.Cfd40.Receptor
                    ' The receiver's Rfc and RazonSocial must not be Nothing, since both are
                    ' trimmed.
                    .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim()
                    .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim()
                    .Receptor.DomicilioFiscalReceptor = If(OperacionInfo.Receptor.DomicilioFical Is Nothing, "", OperacionInfo.Receptor.DomicilioFical.CodigoPostal.Trim())
                    .Receptor.RegimenFiscalReceptor = If(OperacionInfo.Receptor.RegimenFiscalReceptor Is Nothing, "", Clave(OperacionInfo.Receptor.RegimenFiscalReceptor))
                    ' For these two generic RFCs, the receiver's fiscal address becomes the place
                    ' of issue and the regime becomes 616, whatever the operation holds.
                    If .Receptor.Rfc.ToUpper() = "XAXX010101000" OrElse .Receptor.Rfc.ToUpper() = "XEXX010101000" Then
                        .Receptor.DomicilioFiscalReceptor = .LugarExpedicion
                        .Receptor.RegimenFiscalReceptor = "616"
                    End If
                    If Not String.IsNullOrWhiteSpace(OperacionInfo.ResidenciaFiscal) Then .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim()
                    If Not String.IsNullOrWhiteSpace(OperacionInfo.NumRegIdTrib) Then .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib.Trim()
                    .Receptor.UsoCFDI = Clave(OperacionInfo.UsoCFDI)

                    .Conceptos = New CFDLib.Entities.Cfd40.Conceptos With {.Concepto = New List(Of CFDLib.Entities.Cfd40.Concepto)}
                    Dim Traslados As New List(Of CFDLib.Entities.Cfd40.Traslado)
                    Dim Retenciones As New List(Of CFDLib.Entities.Cfd40.Retencion)
                    ' Excluded lines are skipped, matching the subtotal rule in
                    ' EsPrefacturaValida.
                    For Each D As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                        If D.ExcluirDelCFD Then Continue For
                        Dim Cpt As New CFDLib.Entities.Cfd40.Concepto
                        ' A detail's key falls back to the operation's only when it is Nothing; an
                        ' empty string is kept.
                        Cpt.ClaveProdServ = Clave(If(D.ClaveProdServ, OperacionInfo.ClaveProdServ))
                        Cpt.NoIdentificacion = If(String.IsNullOrWhiteSpace(D.Identificacion), D.Codigo, D.Identificacion)
                        Cpt.Cantidad = D.Cantidad
                        Cpt.ClaveUnidad = Clave(If(D.ClaveUnidad, OperacionInfo.ClaveUnidad))
                        Cpt.Unidad = D.Unidades
                        Cpt.Descripcion = If(String.IsNullOrWhiteSpace(D.DescripcionLarga), D.Descripcion, D.DescripcionLarga)
                        Cpt.ValorUnitario = D.ValorUnitario
                        ' Rounding is away from zero, so with 2 decimals 10.005 becomes 10.01
                        ' rather than the 10.00 of banker's rounding.
                        Cpt.Importe = Math.Round(D.Importe, Decimales, MidpointRounding.AwayFromZero)
                        Cpt.Descuento = Math.Round(D.DescuentoImporte, Decimales, MidpointRounding.AwayFromZero)
                        ' A blank ObjetoImp defaults to "02", and only "02" concepts get tax
                        ' nodes; every other value leaves the concept without taxes.
                        Cpt.ObjetoImpuesto = If(String.IsNullOrWhiteSpace(D.ObjetoImp), "02", Clave(D.ObjetoImp))
                        If Not String.IsNullOrWhiteSpace(D.Pedimento) Then
                            Cpt.InformacionAduanera = New List(Of CFDLib.Entities.Cfd40.InformacionAduanera) From {New CFDLib.Entities.Cfd40.InformacionAduanera With {.NumeroPedimento = D.Pedimento}}
                        End If
                        If Not String.IsNullOrWhiteSpace(D.CuentaPredial) Then Cpt.CuentaPredial = New CFDLib.Entities.Cfd40.CuentaPredial With {.Numero = D.CuentaPredial}

                        If Cpt.ObjetoImpuesto = "02" Then
                            ' The tax base is the rounded amount less the rounded discount, for
                            ' example 1000.00 - 100.00 = 900.00.
                            Dim Base As Decimal = Cpt.Importe - Cpt.Descuento
                            Dim T As New List(Of CFDLib.Entities.Cfd40.Traslado)
                            Dim R As New List(Of CFDLib.Entities.Cfd40.Retencion)
                            ' The IVA transfer is always added for a taxed concept, even at 0%.
                            ' The rate is the percentage over 100 to 6 places, so 16 gives
                            ' 0.160000.
                            T.Add(New CFDLib.Entities.Cfd40.Traslado With {.Base = Base, .Impuesto = "002", .TipoFactor = "Tasa", .TasaOCuota = Math.Round(D.IvaPorciento / 100D, 6), .Importe = Math.Round(D.IvaImporte, Decimales, MidpointRounding.AwayFromZero)})
                            ' IEPS is added when either its rate or its amount is not zero; the
                            ' withholdings below depend only on their amounts.
                            If D.IepsPorcentaje <> 0 OrElse D.IepsImporte <> 0 Then
                                T.Add(New CFDLib.Entities.Cfd40.Traslado With {.Base = Base, .Impuesto = "003", .TipoFactor = "Tasa", .TasaOCuota = Math.Round(D.IepsPorcentaje / 100D, 6), .Importe = Math.Round(D.IepsImporte, Decimales, MidpointRounding.AwayFromZero)})
                            End If
                            If D.ISRRetImporte <> 0 Then
                                R.Add(New CFDLib.Entities.Cfd40.Retencion With {.Base = Base, .Impuesto = "001", .TipoFactor = "Tasa", .TasaOCuota = Math.Round(D.ISRRetPorcentaje / 100D, 6), .Importe = Math.Round(D.ISRRetImporte, Decimales, MidpointRounding.AwayFromZero)})
                            End If
                            If D.IVARetImporte <> 0 Then
                                R.Add(New CFDLib.Entities.Cfd40.Retencion With {.Base = Base, .Impuesto = "002", .TipoFactor = "Tasa", .TasaOCuota = Math.Round(D.IVARetPorcentaje / 100D, 6), .Importe = Math.Round(D.IVARetImporte, Decimales, MidpointRounding.AwayFromZero)})
                            End If
                            Cpt.Impuestos = New CFDLib.Entities.Cfd40.Impuestos
                            Cpt.Impuestos.Traslados = New CFDLib.Entities.Cfd40.Traslados With {.Traslado = T}
                            If R.Count > 0 Then Cpt.Impuestos.Retenciones = New CFDLib.Entities.Cfd40.Retenciones With {.Retencion = R}
                            ' Kept flat for the document-level summary built after the loop.
                            Traslados.AddRange(T)
                            Retenciones.AddRange(R)
                        End If
                        .Conceptos.Concepto.Add(Cpt)
                    Next

                    ' Subtotal and discount are sums of the rounded concept values, so the header
                    ' always matches its concepts.
                    .SubTotal = .Conceptos.Concepto.Sum(Function(x) x.Importe)
                    .Descuento = .Conceptos.Concepto.Sum(Function(x) x.Descuento)
                    If Traslados.Count > 0 OrElse Retenciones.Count > 0 Then
                        .Impuestos = New CFDLib.Entities.Cfd40.Impuestos
                        If Traslados.Count > 0 Then
                            ' Transfers are grouped by tax, factor type and rate; the anonymous
                            ' type's Key fields make equal triples one group. Two IVA 0.16 lines
                            ' with bases 900 and 100 become one entry with base 1000.
                            .Impuestos.Traslados = New CFDLib.Entities.Cfd40.Traslados With {.Traslado = Traslados.GroupBy(Function(x) New With {Key x.Impuesto, Key x.TipoFactor, Key x.TasaOCuota}).Select(
                                Function(g) New CFDLib.Entities.Cfd40.Traslado With {.Impuesto = g.Key.Impuesto, .TipoFactor = g.Key.TipoFactor, .TasaOCuota = g.Key.TasaOCuota, .Base = g.Sum(Function(x) x.Base), .Importe = g.Sum(Function(x) x.Importe)}).ToList()}
                            ' The total is taken from the ungrouped list; it equals the sum of the
                            ' grouped amounts.
                            .Impuestos.TotalImpuestosTraslados = Traslados.Sum(Function(x) x.Importe)
                        End If
                        If Retenciones.Count > 0 Then
                            ' Withholdings are grouped by tax only, and the summary entries carry
                            ' no base or rate.
                            .Impuestos.Retenciones = New CFDLib.Entities.Cfd40.Retenciones With {.Retencion = Retenciones.GroupBy(Function(x) x.Impuesto).Select(
                                Function(g) New CFDLib.Entities.Cfd40.Retencion With {.Impuesto = g.Key, .Importe = g.Sum(Function(x) x.Importe)}).ToList()}
                            .Impuestos.TotalImpuestosRetenidos = Retenciones.Sum(Function(x) x.Importe)
                        End If
                    End If
                    ' For example 1000 - 100 + 144 - 0 = 1044. Without any taxes node, the total
                    ' is subtotal less discount.
                    .Total = .SubTotal - .Descuento + If(.Impuestos Is Nothing, 0D, .Impuestos.TotalImpuestosTraslados - .Impuestos.TotalImpuestosRetenidos)
                End With
                Return C
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_OperacionBAL.Convert2Comprobante40: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>El mismo comprobante en el esquema CFDI 3.3 (sin exportación, domicilio ni régimen del receptor).</summary>
        Public Function Convert2Comprobante33(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, Optional ByVal AddendaInfo As CLS_AddendaInfo = Nothing) As CFDLib.Entities.Cfd33.Comprobante
            ' Called outside the Try, so a failure here comes back with the Convert2Comprobante40
            ' prefix only.
            Dim C40 As CFDLib.Entities.Cfd40.Comprobante = Convert2Comprobante40(OperacionInfo, EmisorInfo, AddendaInfo)
            Try
                ' The 4.0-only fields (export, periodicity, months, year, receiver's fiscal
                ' address and regime, ObjetoImpuesto, FacAtrAdquirente) are dropped.
                Dim C As New CFDLib.Entities.Cfd33.Comprobante With {
                    .Version = "3.3", .Fecha = C40.Fecha, .TipoDeComprobante = C40.TipoDeComprobante, .FormaPago = C40.FormaPago,
                    .MetodoPago = C40.MetodoPago, .CondicionesDePago = C40.CondicionesDePago, .Moneda = C40.Moneda, .TipoCambio = C40.TipoCambio,
                    .LugarExpedicion = C40.LugarExpedicion, .Confirmacion = C40.Confirmacion, .SubTotal = C40.SubTotal, .Descuento = C40.Descuento, .Total = C40.Total}
                If C40.CfdiRelacionados IsNot Nothing Then
                    C.CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados With {.TipoRelacion = C40.CfdiRelacionados.TipoRelacion,
                        .CfdiRelacionado = C40.CfdiRelacionados.CfdiRelacionado.Select(Function(r) New CFDLib.Entities.Cfd33.CfdiRelacionado With {.UUID = r.UUID}).ToList()}
                End If
                C.Emisor = New CFDLib.Entities.Cfd33.Emisor With {.Rfc = C40.Emisor.Rfc, .Nombre = C40.Emisor.Nombre, .RegimenFiscal = C40.Emisor.RegimenFiscal}
                C.Receptor = New CFDLib.Entities.Cfd33.Receptor With {.Rfc = C40.Receptor.Rfc, .Nombre = C40.Receptor.Nombre, .ResidenciaFiscal = C40.Receptor.ResidenciaFiscal,
                    .NumRegIdTrib = C40.Receptor.NumRegIdTrib, .UsoCFDI = C40.Receptor.UsoCFDI}
                C.Conceptos = New CFDLib.Entities.Cfd33.Conceptos With {.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)}
                For Each K As CFDLib.Entities.Cfd40.Concepto In C40.Conceptos.Concepto
                    Dim Cpt As New CFDLib.Entities.Cfd33.Concepto With {.ClaveProdServ = K.ClaveProdServ, .NoIdentificacion = K.NoIdentificacion, .Cantidad = K.Cantidad,
                        .ClaveUnidad = K.ClaveUnidad, .Unidad = K.Unidad, .Descripcion = K.Descripcion, .ValorUnitario = K.ValorUnitario, .Importe = K.Importe, .Descuento = K.Descuento}
                    If K.InformacionAduanera IsNot Nothing Then Cpt.InformacionAduanera = K.InformacionAduanera.Select(Function(a) New CFDLib.Entities.Cfd33.InformacionAduanera With {.NumeroPedimento = a.NumeroPedimento}).ToList()
                    If K.CuentaPredial IsNot Nothing Then Cpt.CuentaPredial = New CFDLib.Entities.Cfd33.CuentaPredial With {.Numero = K.CuentaPredial.Numero}
                    Cpt.Impuestos = Impuestos33(K.Impuestos)
                    C.Conceptos.Concepto.Add(Cpt)
                Next
                C.Impuestos = Impuestos33(C40.Impuestos)
                Return C
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_OperacionBAL.Convert2Comprobante33: {0}", ex.Message))
            End Try
        End Function

        Private Shared Function Impuestos33(ByVal I As CFDLib.Entities.Cfd40.Impuestos) As CFDLib.Entities.Cfd33.Impuestos
            ' No taxes gives Nothing, so a 3.3 concept or document without taxes has no Impuestos
            ' node.
            If I Is Nothing Then Return Nothing
            Dim R As New CFDLib.Entities.Cfd33.Impuestos With {.TotalImpuestosTraslados = I.TotalImpuestosTraslados, .TotalImpuestosRetenidos = I.TotalImpuestosRetenidos}
            If I.Traslados IsNot Nothing Then
                R.Traslados = New CFDLib.Entities.Cfd33.Traslados With {.Traslado = I.Traslados.Traslado.Select(Function(t) New CFDLib.Entities.Cfd33.Traslado With {
                    .Base = t.Base, .Impuesto = t.Impuesto, .TipoFactor = t.TipoFactor, .TasaOCuota = t.TasaOCuota, .Importe = t.Importe}).ToList()}
            End If
            If I.Retenciones IsNot Nothing Then
                ' Summary withholdings from 4.0 carry only Impuesto and Importe, so their Base and
                ' TasaOCuota are copied unset.
                R.Retenciones = New CFDLib.Entities.Cfd33.Retenciones With {.Retencion = I.Retenciones.Retencion.Select(Function(t) New CFDLib.Entities.Cfd33.Retencion With {
                    .Base = t.Base, .Impuesto = t.Impuesto, .TipoFactor = t.TipoFactor, .TasaOCuota = t.TasaOCuota, .Importe = t.Importe}).ToList()}
            End If
            Return R
        End Function
#End Region

#Region "Addenda"
        ''' <summary>
        ''' Llena la plantilla de la addenda (CLS_AddendaBAL.ParseAddendaXml) con los datos del CFD y
        ''' de la operación, y la agrega al XML del CFD como nodo cfdi:Addenda (la reemplaza si ya
        ''' tenía una).
        ''' </summary>
        Public Sub GetAddendaToCfd(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)
            Dim AddendaBal As New CLS_AddendaBAL With {.ConnectionString = ConnectionString}
            ' The filled addenda must be left in AddendaInfo.Addenda, which the next line inserts
            ' into the XML.
            AddendaBal.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
            CfdInfo.CFDXML = InsertAddenda(CfdInfo.CFDXML, AddendaInfo.Addenda)
        End Sub

        ''' <summary>The same on a comprobante already saved: its XML gets the addenda and is stored again.</summary>
        Public Sub GetAddendaToCfd(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)
            ' Rebuilds the CFD entity from the saved comprobante. Val turns a non-numeric folio
            ' into 0.
            Dim CfdInfo As New CFDLib.Entities.CfdEntity With {.CFDXML = ComprobanteInfo.CFDXML, .Serie = ComprobanteInfo.FolioSeries, .Folio = CLng(Val(ComprobanteInfo.FolioNumber)),
                .Fecha = ComprobanteInfo.InvoiceDate, .Version = ComprobanteInfo.Version, .Sello = ComprobanteInfo.DigitalSeal, .NoCertificado = ComprobanteInfo.CertificateSerialNumber,
                .CadenaOriginal = ComprobanteInfo.OriginalString}
            GetAddendaToCfd(CfdInfo, OperacionInfo, AddendaInfo)
            ComprobanteInfo.CFDXML = CfdInfo.CFDXML
            Dim ComprobanteBal As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
            ' The comprobante is saved again with the addenda in its XML; the seal and original
            ' string are kept as they were.
            ComprobanteBal.Save(ComprobanteInfo)
        End Sub

        Private Shared Function InsertAddenda(ByVal CFDXML As String, ByVal Addenda As String) As String
            Dim Doc As New XmlDocument
            ' CFDXML must be well-formed XML with the comprobante as its root.
            Doc.LoadXml(CFDXML)
            Dim Ns As String = Doc.DocumentElement.NamespaceURI
            Dim Prefix As String = Doc.DocumentElement.Prefix
            ' The list is copied before removing, so the child collection is not changed while it
            ' is being enumerated.
            For Each Old As XmlNode In Doc.DocumentElement.ChildNodes.Cast(Of XmlNode).Where(Function(n) n.LocalName = "Addenda").ToList()
                Doc.DocumentElement.RemoveChild(Old)
            Next
            ' Created in the root's own namespace and prefix, so under a cfdi:Comprobante it
            ' becomes cfdi:Addenda.
            Dim Node As XmlElement = Doc.CreateElement(Prefix, "Addenda", Ns)
            Dim Content As New XmlDocument
            Content.LoadXml(Addenda)
            ' When the template's root is itself an Addenda only its children are moved across, so
            ' no Addenda ends up nested inside another; any other root goes in whole.
            If Content.DocumentElement.LocalName = "Addenda" Then
                For Each Child As XmlNode In Content.DocumentElement.ChildNodes
                    Node.AppendChild(Doc.ImportNode(Child, True))
                Next
            Else
                Node.AppendChild(Doc.ImportNode(Content.DocumentElement, True))
            End If
            ' Appended as the root's last child, after any complement.
            Doc.DocumentElement.AppendChild(Node)
            Return Doc.OuterXml
        End Function
#End Region

#Region "Pagos"
        ''' <summary>
        ''' Los impuestos del documento relacionado de un pago (ImpuestosDR): los traslados y
        ''' retenciones del CFDI guardado en CFDXML, en proporción al importe pagado contra su total.
        ''' </summary>
        Public Function GetResumenImpuestos(ByVal CFDXML As String, ByVal Version As String, ByVal ImpPagado As Decimal) As CFDLib.Entities.Cfd40.Impuestos
            Dim Result As New CFDLib.Entities.Cfd40.Impuestos With {
                .Traslados = New CFDLib.Entities.Cfd40.Traslados With {.Traslado = New List(Of CFDLib.Entities.Cfd40.Traslado)},
                .Retenciones = New CFDLib.Entities.Cfd40.Retenciones With {.Retencion = New List(Of CFDLib.Entities.Cfd40.Retencion)}}
            ' A blank XML gives empty lists and zero totals, never Nothing.
            If String.IsNullOrWhiteSpace(CFDXML) Then Return Result

            Dim Doc As New XmlDocument
            Doc.LoadXml(CFDXML)
            Dim Culture = Globalization.CultureInfo.InvariantCulture
            ' Total must be present; it is parsed with the invariant culture, so "1160.00" always
            ' reads as 1160.
            Dim Total As Decimal = Decimal.Parse(Doc.DocumentElement.GetAttribute("Total"), Culture)
            ' The share of the total paid, for example 580 paid of 1160 gives 0.5. A zero total
            ' gives 0, which makes every prorated value 0.
            Dim Factor As Decimal = If(Total = 0, 0D, ImpPagado / Total)
            ' Only a direct child of the root counts, so the per-concept Impuestos nodes are not
            ' read here.
            Dim Impuestos As XmlElement = Doc.DocumentElement.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(n) n.LocalName = "Impuestos")
            If Impuestos Is Nothing Then Return Result

            Dim Num = Function(e As XmlElement, a As String) If(e.HasAttribute(a), Decimal.Parse(e.GetAttribute(a), Culture), 0D)
            ' The summary lists withholdings without base, so they are read from the concepts.
            Dim Conceptos As IEnumerable(Of XmlElement) = Doc.GetElementsByTagName("Concepto", Doc.DocumentElement.NamespaceURI).OfType(Of XmlElement)()
            ' Each summary transfer is scaled by the factor and rounded to 6 places: base 1000 and
            ' tax 160 at factor 0.5 give 500 and 80. The rate is copied unscaled.
            For Each T As XmlElement In Impuestos.GetElementsByTagName("Traslado", Doc.DocumentElement.NamespaceURI)
                Result.Traslados.Traslado.Add(New CFDLib.Entities.Cfd40.Traslado With {
                    .Base = Math.Round(Num(T, "Base") * Factor, 6), .Impuesto = T.GetAttribute("Impuesto"), .TipoFactor = T.GetAttribute("TipoFactor"),
                    .TasaOCuota = Num(T, "TasaOCuota"), .Importe = Math.Round(Num(T, "Importe") * Factor, 6)})
            Next
            For Each R As XmlElement In Impuestos.ChildNodes.OfType(Of XmlElement).Where(Function(n) n.LocalName = "Retenciones").SelectMany(Function(n) n.ChildNodes.OfType(Of XmlElement))
                Dim Impuesto As String = R.GetAttribute("Impuesto")
                ' Every concept withholding of the same tax is gathered; the rate is read from the
                ' first one and is 0 when none is found.
                Dim DeConceptos = Conceptos.SelectMany(Function(c) c.GetElementsByTagName("Retencion", Doc.DocumentElement.NamespaceURI).OfType(Of XmlElement)).Where(Function(x) x.GetAttribute("Impuesto") = Impuesto).ToList()
                ' For example, concept ISR bases of 600 and 400 give 1000, which is then scaled by
                ' the factor.
                Dim Base As Decimal = DeConceptos.Sum(Function(x) Num(x, "Base"))
                Result.Retenciones.Retencion.Add(New CFDLib.Entities.Cfd40.Retencion With {
                    .Base = Math.Round(Base * Factor, 6), .Impuesto = Impuesto, .TipoFactor = "Tasa",
                    .TasaOCuota = If(DeConceptos.Count > 0, Num(DeConceptos(0), "TasaOCuota"), 0D), .Importe = Math.Round(Num(R, "Importe") * Factor, 6)})
            Next
            ' The totals are sums of the prorated amounts, not the XML's own totals scaled.
            Result.TotalImpuestosTraslados = Result.Traslados.Traslado.Sum(Function(x) x.Importe)
            Result.TotalImpuestosRetenidos = Result.Retenciones.Retencion.Sum(Function(x) x.Importe)
            Return Result
        End Function
#End Region

#Region "Impresión"
        ''' <summary>
        ''' Imprime la prefactura: el origen de datos del reporte de la operación (como lo arma
        ''' CLS_ComprobanteBAL.GetReportDataSource) con el formato publicado de su regla de impresión,
        ''' o el de su tipo de comprobante, en la impresora de facturas (o la de la regla).
        ''' </summary>
        Public Sub PrintPrefactura(ByVal OperacionInfo As CLS_OperacionInfo)
            Try
                Dim SerieInfo As CLS_SerieInfo = OperacionInfo.Serie
                ' A series without a book is looked up again by name, as GenerarCfd does with
                ' GetSerieFolio.
                If SerieInfo Is Nothing OrElse SerieInfo.BookId <= 0 Then
                    SerieInfo = (New CLS_SerieBAL With {.ConnectionString = ConnectionString}).GetSeriesBySerie(OperacionInfo.FolioSerie)
                End If
                If SerieInfo Is Nothing Then Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))

                OperacionInfo.Serie = SerieInfo
                ' Printing uses a comprobante built from the operation, never a saved one, so a
                ' prefactura prints without any XML.
                Dim ComprobanteInfo As CLS_ComprobanteInfo = ComprobanteDeOperacion(OperacionInfo)

                Dim ComprobanteBal As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                Dim Data As DataSet = ComprobanteBal.GetReportDataSource(ComprobanteInfo, SerieInfo)
                ' A missing or empty data set stops the print before any report file is opened.
                If Data Is Nothing OrElse Data.Tables.Count = 0 Then Throw New Exception("No fue posible obtener el origen de datos del reporte.")

                Dim PrintRuleInfo As CLS_RuleInfo = ComprobanteBal.GetComprobantePrintRuleEx(ComprobanteInfo, SerieInfo, Data)
                Dim ReportName As String
                If PrintRuleInfo IsNot Nothing AndAlso PrintRuleInfo.PrintTemplate IsNot Nothing Then
                    ' A print rule with a template wins; otherwise the report published for the
                    ' comprobante is used. Either file name is resolved under the temp directory.
                    ReportName = gSystemConfig.TempDirectory + New CLS_PrintTemplateBAL().LookForRPTPublished(PrintRuleInfo.PrintTemplate)
                Else
                    ReportName = gSystemConfig.TempDirectory + ComprobanteBal.LookForRPTPublished(ComprobanteInfo)
                End If

                Dim Rpt As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                Try
                    Rpt.Load(ReportName)
                    Rpt.SetDataSource(Data)
                    ' A special operation uses the auxiliary printer, a rule's printer overrides
                    ' both, and a blank name leaves the report's own printer.
                    Dim PrinterName As String = If(OperacionInfo.IsEspecial, gSystemConfig.PrinterNameFacturasAux, gSystemConfig.PrinterNameFacturas)
                    If PrintRuleInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(PrintRuleInfo.PrinterName) Then PrinterName = PrintRuleInfo.PrinterName
                    If Not String.IsNullOrWhiteSpace(PrinterName) Then Rpt.PrintOptions.PrinterName = PrinterName.Trim()
                    ' At least one copy: Impresiones 0 prints once and 3 prints three times.
                    Rpt.PrintToPrinter(Math.Max(1, ComprobanteInfo.Impresiones), False, 0, 0)
                Finally
                    ' The report is closed even when loading or printing fails.
                    Rpt.Close()
                End Try
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_OperacionBAL.PrintPrefactura: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' El comprobante de la prefactura sin XML, para imprimirla: serie, folio, operación y
        ''' libro, tipo, fecha, receptor, importes y datos de aduana de la operación. No se guarda.
        ''' </summary>
        Private Function ComprobanteDeOperacion(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
            Dim SerieInfo As CLS_SerieInfo = OperacionInfo.Serie
            If SerieInfo Is Nothing OrElse SerieInfo.BookId <= 0 Then
                SerieInfo = (New CLS_SerieBAL With {.ConnectionString = ConnectionString}).GetSeriesBySerie(OperacionInfo.FolioSerie)
            End If
            If SerieInfo Is Nothing Then Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))
            ' The rate is changed on the operation itself as well, so a caller sees 1 afterwards.
            If OperacionInfo.Paridad <= 0 Then OperacionInfo.Paridad = 1
            ' Amounts are converted by the rate just as GenerarCfd does, with the retained taxes
            ' left unconverted. An unset invoice date prints as now.
            Dim ComprobanteInfo As New CLS_ComprobanteInfo With {
                .FolioSeries = SerieInfo.Serie, .FolioNumber = OperacionInfo.FolioNumber, .OperationId = OperacionInfo.Id,
                .OperationBookId = SerieInfo.BookId, .OperationType = SerieInfo.OperationType, .SerieId = SerieInfo.Id,
                .InvoiceDate = If(OperacionInfo.InvoiceDate = Date.MinValue, Now, OperacionInfo.InvoiceDate),
                .Impresiones = CInt(Val(OperacionInfo.Impresiones)), .IsEspecial = OperacionInfo.IsEspecial, .IsCancelled = OperacionInfo.IsCancelled,
                .SubTotal = OperacionInfo.Subtotal * OperacionInfo.Paridad, .Descuento = OperacionInfo.DescuentoImporte * OperacionInfo.Paridad,
                .Iva = OperacionInfo.TotalIva * OperacionInfo.Paridad, .IvaRetenido = OperacionInfo.IvaRetenido, .IsrRetenido = OperacionInfo.IsrRetenido,
                .Total = OperacionInfo.TotalImporte * OperacionInfo.Paridad, .Moneda = OperacionInfo.Moneda, .Paridad = OperacionInfo.Paridad,
                .NumeroControl = OperacionInfo.NumeroControl, .NumeroOrden = OperacionInfo.NumeroOrden, .NumeroRemision = OperacionInfo.NumeroRemision,
                .Departamento = OperacionInfo.Departamento, .IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0)}
            ' The receiver is optional here, unlike in the builders, which require it.
            If OperacionInfo.Receptor IsNot Nothing Then
                ComprobanteInfo.ReceptorRfc = OperacionInfo.Receptor.Rfc
                ComprobanteInfo.ReceptorName = OperacionInfo.Receptor.RazonSocial
                ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                ComprobanteInfo.ClaveCliente = OperacionInfo.Receptor.ClaveCliente
            End If
            If OperacionInfo.IDCliente > 0 Then ComprobanteInfo.IDCliente = OperacionInfo.IDCliente
            Return InfoAduanaInBookCFDs(ComprobanteInfo, OperacionInfo)
        End Function

        ''' <summary>
        ''' Copia al comprobante el pedimento, su fecha y la aduana de la operación; sin ellos en el
        ''' encabezado toma los de los conceptos (distintos, separados por coma).
        ''' </summary>
        Public Function InfoAduanaInBookCFDs(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
            ' Joins distinct, trimmed, non-blank values: {"A", " A", "", "B"} gives "A, B".
            Dim Lista = Function(Valores As IEnumerable(Of String)) String.Join(", ", Valores.Where(Function(v) Not String.IsNullOrWhiteSpace(v)).Select(Function(v) v.Trim()).Distinct())
            ' Without details the lists come out as "".
            Dim Detalle As IEnumerable(Of CLS_OperacionDetalleInfo) = If(OperacionInfo.Detalle, New List(Of CLS_OperacionDetalleInfo))
            ' A header value wins over the details' values for each of the three fields.
            ComprobanteInfo.Pedimento = If(String.IsNullOrWhiteSpace(OperacionInfo.Pedimento), Lista(Detalle.Select(Function(d) d.Pedimento)), OperacionInfo.Pedimento.Trim())
            ComprobanteInfo.FechaPedimento = If(String.IsNullOrWhiteSpace(OperacionInfo.FechaPedimento), Lista(Detalle.Select(Function(d) d.FhaPedimento)), OperacionInfo.FechaPedimento.Trim())
            ComprobanteInfo.Aduana = If(String.IsNullOrWhiteSpace(OperacionInfo.Aduana), Lista(Detalle.Select(Function(d) d.AduanaPedimento)), OperacionInfo.Aduana.Trim())
            Return ComprobanteInfo
        End Function
#End Region

#Region "Book structure"
        ''' <summary>
        ''' Status semaforo de conciliación de pagos: puts the header field StatusSemaforo (text, 20)
        ''' in the template and the header table of every series book that lacks it.
        ''' </summary>
        Public Sub cxcCampo_StatusSemaforo()
            Const FieldName As String = "StatusSemaforo"
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim BookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            ' Each book used by a series is processed once, even when several series share it.
            For Each BookId As Integer In m_OperacionDAO.GetSeriesBookId().Distinct()
                Dim Header As String = Maestra.GetHeaderTableName(BookId)
                ' The column is looked up by the header table's name in INFORMATION_SCHEMA, so
                ' running the method again adds nothing twice.
                Dim Exists As Integer = CInt(m_OperacionDAO.ExecuteScalar("select count(*) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @Table and COLUMN_NAME = @Column",
                                                                          New String() {"@Table", "@Column"}, New Object() {Header, FieldName}))
                If Exists = 0 Then
                    ' The column is added only when missing, as nullable nvarchar(20).
                    m_OperacionDAO.ExecuteNonQuery(String.Format("alter table [{0}] add [{1}] nvarchar(20) null", Header, FieldName), New String() {}, New Object() {})
                End If
                Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookBal.GetBook(BookId)
                If Book IsNot Nothing Then
                    ' The template is checked for every book found, whether or not the column was
                    ' just added.
                    MOD_Funciones.CheckFieldinTemplate(0, FieldType.Texto, FieldName, Book.TemplateId, "Status semaforo de conciliación de pagos.", 20)
                End If
            Next
        End Sub
#End Region

    End Class
End Namespace
