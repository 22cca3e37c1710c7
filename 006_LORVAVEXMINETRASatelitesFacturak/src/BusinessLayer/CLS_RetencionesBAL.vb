' Generates and stamps a tax-withholding document (Retenciones) through CFDLib. It gathers company
' data, the active certificate, the series and folio, and provider settings. A RetencionHandler
' then builds and seals the XML, and a version-specific handler sends it to the configured
' certification provider. Before any series or folio work, the shared SqlHelper.CHKConnections is
' set to a fresh connection/transaction set. That set is committed when stamping yields a document
' and rolled back when it yields none or an error occurs. The cached gGeneralConfig decides which
' CFDI version branch and which provider branch run.
Imports CFDLib

Imports CFDlibSerializer
Imports System.Xml
Imports System.IO
Imports System.Security.Cryptography.X509Certificates

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer


#Region " Facturas BAL methods "

    Partial Public Class CLS_RetencionesBAL

#Region " Facturas BAL LORVAVEX TimBre methods "

#Region " LORVAVEX Library "

        ''' <summary>
        ''' Returns Nothing when the document is already generated or when stamping yields no
        ''' document, and a new CLS_ComprobanteInfo on success. SaveComprobante controls the status,
        ''' QR and folio-notification writes after the commit. UserInvoiceControl controls the
        ''' invoice-control insert. The passed VerifyExistingComprobante is replaced at the start of
        ''' the body, so its value never affects the result.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CFDLib.Entities.Retenciones.RetencionesEntity, _
                                                        ByVal AddendaInfo As CLS_AddendaInfo, _
                                                        ByVal SaveComprobante As Boolean, _
                                                        ByVal VerifyExistingComprobante As Boolean, _
                                                        ByVal UserInvoiceControl As Boolean, _
                                                        ByVal RegresarComprobanteExistente As Boolean) As CLS_ComprobanteInfo

            ' Declared outside the outer Try so that both catch blocks can roll back whatever
            ' transactions were opened before the failure.
            Dim chkconns As PROCNASA.Clases.CLS_CHKConnections = Nothing

            Dim NewComprobanteInfo As CLS_ComprobanteInfo = Nothing
            Try
                Dim compBAL As New CLS_ComprobanteBAL
                compBAL.ConnectionString = Me.ConnectionString


                Dim CompInfo As CLS_ComprobanteInfo = Nothing

                ' True when the document is cancelled or already carries a UUID. False only for a
                ' non-cancelled document whose UUID is null or empty. Example: IsCancelled=False
                ' with UUID="" gives False, while IsCancelled=True gives True whatever the UUID.
                VerifyExistingComprobante = IIf(OperacionInfo.Retenciones.IsCancelled = False _
                                               AndAlso String.IsNullOrEmpty(OperacionInfo.Retenciones.UUID), False, True)

                ' An already-stamped, generated document returns Nothing here, before any
                ' configuration is loaded or connections are opened.
                If VerifyExistingComprobante AndAlso OperacionInfo.Retenciones.IsGenerated Then
                    Return NewComprobanteInfo
                End If

                '......................... Verificar Comprobante.
                If VerifyExistingComprobante AndAlso CompInfo IsNot Nothing AndAlso Not CompInfo.IsCancelled Then
                    CompInfo.NumeroControl = String.Format("***{0}***", CompInfo.NumeroControl)
                    If RegresarComprobanteExistente = False Then
                        Throw New Exception(String.Format("Documento [{0}{1}] ya ha sido generado y esta activo.", CompInfo.FolioSeries, CompInfo.FolioNumber))
                    End If
                    If VerifyExistingComprobante AndAlso CompInfo IsNot Nothing Then
                        Return CompInfo
                    End If
                End If

                '......................... Configuracion para envío de notificaciones sobre certificados.
                Dim EstuderConfigInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()

                ' The general configuration is loaded once and kept in gGeneralConfig. Later calls
                ' reuse the cached values rather than reading them again.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}.LoadGeneralConfiguracion()
                End If

                ' The company RFC and name are needed later, for the folio-consumption record and
                ' for ComplementRetencion.
                Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _
                                                        New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() With {.ConnectionString = Me.ConnectionString}.GetCompaniaInfo()
                If CompaniaInfo Is Nothing Then
                    Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                End If

                '......................... Get certificado activo.
                Dim certBAL As New CLS_CertificadoBAL() With {.ConnectionString = Me.ConnectionString, _
                                                                .TempPath = Me.TempPath}
                ' The certificate is chosen by the document's issue date, FechaExp. If no active
                ' certificate is found for that date, the result is Nothing and the exception
                ' below is thrown.
                Dim CertInfo As CLS_CertificadoInfo = certBAL.GetCertificadoActivo(OperacionInfo.Retenciones.FechaExp)
                If CertInfo Is Nothing Then
                    Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                End If
                ' The value returned by RestoreCertificadoFileFromDb is stored in ResultKeyFile
                ' and later passed to the generator as CertKeyFilePath for sealing.
                CertInfo.ResultKeyFile = certBAL.RestoreCertificadoFileFromDb(CertInfo)
                ' Uses the same Estuder configuration that later supplies the proxy settings to
                ' pacConfig.
                certBAL.NotifyCertificateExpiration(CertInfo, EstuderConfigInfo) ' 4.0.0.9 

                ' Connections are opened only after every lookup that can throw without them. An
                ' earlier failure therefore reaches the outer catch with chkconns still Nothing,
                ' and no rollback is attempted.
                chkconns = New PROCNASA.Clases.CLS_CHKConnections
                chkconns.StartConnectionsAndTransactions()

                ' Reflection over every public property of chkconns. The call fails only when all
                ' of them are Nothing. If even one connection or transaction is set, execution
                ' continues.
                If chkconns.GetType().GetProperties().All(Function(pi)
                                                              Return pi.GetValue(chkconns, Nothing) Is Nothing
                                                          End Function) Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                End If

                '4.0.0.9 se establecen conexiones y transacciones de sql.
                PROCNASA.DataAccess.SqlHelper.CHKConnections = chkconns
                '.............................................................................................

                '......................... Get serie.
                Dim serieBAL As New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
                ' The series lookup receives the requested FolioInt. A missing series stops the
                ' process before any folio is reserved.
                Dim SerieInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_SerieInfo = serieBAL.GetSerieFolio(OperacionInfo.Retenciones.Serie, OperacionInfo.Retenciones.FolioInt, False)
                If SerieInfo Is Nothing Then
                    Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.Retenciones.Serie))
                End If

                '......................... Create file to map consumption of folios.
                Dim foliosConsumidosBAL As New CLS_FoliosConsumidos_BAL
                Dim foliosConsumidosInfo As EntityObjects.CLS_FoliosConsumidos_Info = Nothing

                '......................... Get folios control vigente.
                Dim foliosControlBAL As New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
                Dim foliosControlInfo As New CLS_FoliosControlInfo

                ' CFDI33 and CFDI40 draw on a purchased-folio pool checked here. Older versions
                ' are instead checked against the series range after cfdFolios is built.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    foliosControlInfo = foliosControlBAL.GetFoliosControl()
                    ' Passes while FolioConsumidos is not greater than FoliosComprados. Example:
                    ' with 100 bought, 100 consumed still passes and 101 throws.
                    If foliosControlInfo Is Nothing OrElse foliosControlInfo.FolioConsumidos > foliosControlInfo.FoliosComprados Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.Retenciones.Serie))
                    End If
                    '......................... Create file to map consumption of folios.
                    foliosConsumidosInfo = foliosConsumidosBAL.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "TIMBRADO", "")
                End If

                Dim folio As Integer
                ' A positive FolioInt on the document is used as given. Otherwise the series'
                ' NextFolio is used. Example: FolioInt 0 with NextFolio 57 stamps folio 57.
                If OperacionInfo.Retenciones.FolioInt > 0 Then
                    folio = CInt(OperacionInfo.Retenciones.FolioInt)
                Else
                    folio = CInt(SerieInfo.NextFolio)

                End If


                Dim invoiceControlBAL As New CLS_InvoiceControlBAL With {.ConnectionString = Me.ConnectionString}

                ' The VB And operator evaluates both operands. The folio is recorded only when
                ' invoice control is requested and the document is not cancelled.
                If UserInvoiceControl And Not OperacionInfo.Retenciones.IsCancelled Then
                    invoiceControlBAL.Insert(SerieInfo.Serie, folio, SerieInfo.Rfc)
                End If

                ' Decimal places and exchange-rate visibility come from the general configuration.
                ' Sealing is always requested for this document.
                Dim pacConfig As New CFDLib.Entities.ConfiguracionEntity With {.CantidadDecimalesEnCFD = gGeneralConfig.NoDecimalesCFD, _
                                                                               .HideExchangeRate = gGeneralConfig.HideExchangeRateXML, _
                                                                               .SellarComprobante = True, _
                                                                               .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador), PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador))}

                With pacConfig
                    ' In production these values are decoded from the general configuration with
                    ' Decodifica_. Outside production they come from fixed arguments passed to
                    ' AES256_Decrypt.
                    .Konesh_token = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_TEST_TOKEN_PLACEHOLDER"))
                    .Konesh_cuenta = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                    .Konesh_usuario = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                    .Konesh_password = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""))
                    ' Proxy settings for the provider calls are taken from the Estuder client
                    ' configuration.
                    .IsProxy = EstuderConfigInfo.IsProxy
                    .ProxyServer = EstuderConfigInfo.ProxyServer
                    .ProxyPort = EstuderConfigInfo.ProxyPort
                    .ProxyUser = EstuderConfigInfo.ProxyLogin
                    .ProxyPassword = EstuderConfigInfo.ProxyPass
                End With


                '..................................................................................
                If (gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible) Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FacturacionModerna Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FactureHoy Then

                    ' Reached when production is combined with the SolucionFactible setting, or
                    ' for FacturacionModerna or FactureHoy in any mode. Operator precedence groups
                    ' only the first test with the production flag. Missing credentials stop the
                    ' process after connections are already open, so the outer catch rolls them
                    ' back.
                    Dim PacCredentials As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)

                    If PacCredentials IsNot Nothing Then
                        pacConfig.UsuarioPAC = PacCredentials.Username
                        pacConfig.PasswordPAC = PacCredentials.Password
                    Else
                        Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    End If

                End If
                '..................................................................................

                Dim pacCert As New CFDLib.Entities.CertificadoEntity With {.Active = CertInfo.Active, _
                                                    .Data = CertInfo.Data, _
                                                    .SerialNumber = CertInfo.SerialNumber, _
                                                    .ValidFrom = CertInfo.ValidFrom, _
                                                    .ValidTo = CertInfo.ValidTo, _
                                                    .PrivateKeyLength = CertInfo.PrivateKeyLength}

                ' Carries the series approval data and range together with the folio chosen above.
                ' The generator receives the folio as NextFolio.
                Dim cfdFolios As New CFDLib.Entities.FoliosEntity
                With cfdFolios
                    .ApprovalNumber = SerieInfo.ApprovalNumber
                    .ApprovalYear = SerieInfo.ApprovalYear
                    .FirstFolio = SerieInfo.FirstFolio
                    .LastFolio = SerieInfo.LastFolio
                    .NextFolio = folio
                    .Rfc = SerieInfo.Rfc
                    .SerialKey = SerieInfo.SerialKey
                    .Serie = SerieInfo.Serie
                End With

                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    ' Pre-CFDI33 versions require the folio to stay within the series range.
                    ' Example: LastFolio 500 with folio 501 throws.
                    If cfdFolios.NextFolio > cfdFolios.LastFolio Then
                        Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieInfo.Serie))
                    End If
                End If


                ' From here on, OperacionInfo refers to the object ComplementRetencion returns.
                ' The stamp fields written below go onto that object.
                OperacionInfo = ComplementRetencion(OperacionInfo, CompaniaInfo)

                Try

                    Dim CertKeyFilePath As String = CertInfo.ResultKeyFile
                    ' The XML file name is fixed, and its folder is TempPath.
                    Dim xmlFilePath As String = String.Format("{0}\retencion.xml", TempPath)
                    Dim myCFD As CFDLib.Entities.CfdEntity = Nothing
                    Dim RetencionHandler As New CFDLib.Bussines.RetencionHandler
                    ' Only CFDI33 and CFDI40 build a document at this point. Any other version
                    ' leaves myCFD as Nothing when it is handed to the provider call.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        myCFD = RetencionHandler.GeneraFacturaEx(pacCert, cfdFolios, OperacionInfo, CertKeyFilePath, xmlFilePath, pacConfig)
                    ElseIf gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        myCFD = RetencionHandler.GeneraFacturaEx20(pacCert, cfdFolios, OperacionInfo, CertKeyFilePath, xmlFilePath, pacConfig)
                    End If

                    '----------- Obtener version del Comprobante Comprobante.
                    Dim pacHandler As Object
                    ' pacHandler is typed as Object, so the Certify* calls below are late-bound.
                    ' Each method is resolved at runtime on CFD33, CFD40 or CFD3.
                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            pacHandler = New CFDLib.CFD33()
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            pacHandler = New CFDLib.CFD40()
                        Case Else
                            pacHandler = New CFDLib.CFD3()
                    End Select

                    ' Each case fetches credentials for its own provider and passes the user,
                    ' password, production flag, license and project codes. A provider value not
                    ' listed here leaves myCFD exactly as the generator returned it.
                    Select Case gGeneralConfig.PSECFDI
                        Case CLS_GeneralConfigInfo.ePSECFDI.PorDefinir
                            Dim pCredentials As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.PorDefinir)
                            myCFD = pacHandler.CertifyRetencionWithEdicom(OperacionInfo, myCFD, pacConfig, _
                                                                   pCredentials.UserName, pCredentials.Password, _
                                                                   gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, _
                                                                   PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            Dim pCredentials As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                            myCFD = pacHandler.CertifyRetencionWithSolucionFactible(OperacionInfo, myCFD, pacConfig, _
                                                                   pCredentials.UserName, pCredentials.Password, _
                                                                   gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, _
                                                                   PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                            Dim pCredentials As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital)
                            myCFD = pacHandler.CertifyRetencionWithComercioDigital(OperacionInfo, myCFD, pacConfig, _
                                                                   pCredentials.UserName, pCredentials.Password, _
                                                                   gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, _
                                                                   PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                            Dim pCredentials As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.FactureHoy)
                            myCFD = pacHandler.CertifyRetencionWithFactureHoy(OperacionInfo, myCFD, pacConfig, _
                                                                   pCredentials.UserName, pCredentials.Password, _
                                                                   gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, _
                                                                   PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                            Dim pCredentials As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                            myCFD = pacHandler.CertifyRetencionWithInvoiceOne(OperacionInfo, myCFD, pacConfig, _
                                                                   pCredentials.UserName, pCredentials.Password, _
                                                                   gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, _
                                                                   PROCNASA.GLOBAL.CONFIG.ProjectCode)
                    End Select

                    '-------- Actualizar información del consumo de folios.
                    If Not foliosConsumidosInfo Is Nothing AndAlso foliosConsumidosInfo.Id > 0 Then
                        ' Only a consumption record created on the CFDI33/40 path, with a positive
                        ' Id, is updated. It stores the provider number and either the stamp UUID
                        ' or an empty string.
                        foliosConsumidosBAL.UpdateObject(foliosConsumidosInfo.Id, CInt(gGeneralConfig.PSECFDI), If(myCFD Is Nothing, String.Empty, myCFD.TimbreFiscalDigital.UUID))
                    End If

                    '------------ Se han generado CFD's. Actualizar información.
                    If Not myCFD Is Nothing Then
                        '.............................. Actualizar el comprobante.
                        OperacionInfo.Retenciones.XML = myCFD.CFDXML
                        ' The stamp result is copied onto the entity: the XML, the stamping date
                        ' and UUID, the final series and folio, the issuer certificate, and the
                        ' SAT certificate number and seal.
                        OperacionInfo.Retenciones.IsCancelled = False
                        OperacionInfo.Retenciones.FechaTimbrado = myCFD.TimbreFiscalDigital.FechaTimbrado
                        OperacionInfo.Retenciones.UUID = myCFD.TimbreFiscalDigital.UUID
                        OperacionInfo.Retenciones.IsGenerated = True

                        OperacionInfo.Retenciones.Serie = myCFD.Serie
                        OperacionInfo.Retenciones.FolioInt = myCFD.Folio
                        OperacionInfo.Retenciones.Cert = pacCert.Data
                        OperacionInfo.Retenciones.NumCert = pacCert.SerialNumber
                        OperacionInfo.Retenciones.CertificadoSAT = myCFD.TimbreFiscalDigital.noCertificadoSAT
                        OperacionInfo.Retenciones.SelloSAT = myCFD.TimbreFiscalDigital.selloSAT

                        ' Both branches commit. SaveComprobante decides only whether the follow-up
                        ' writes run.
                        If SaveComprobante Then

                            ' The commit comes first. The status update, QR code and notifications
                            ' that follow use objects configured with ConnectionString, after the
                            ' transaction set has been closed.
                            chkconns.CloseWithCommit()

                            '.............................. Actualizar status del comprobante.
                            Dim compDAL As New CLS_Retencion_DAL() With {.ConnectionString = Me.ConnectionString}
                            compDAL.UpdateStatusGenerado(OperacionInfo.Retenciones)

                            Dim QRCodeBAL As New CLS_QRCodeBAL() With {.ConnectionString = Me.ConnectionString}
                            ' The QR code is built from the entity after the UUID and seals have
                            ' been filled in above.
                            QRCodeBAL.BuildAndInsertQRCode(OperacionInfo)

                            '........ Actualizar el control de folios.
                            If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                ' Pre-CFDI33 versions notify per series using the folio just
                                ' stamped. CFDI33/40 notify from the folio-control pool read
                                ' earlier.
                                serieBAL.NotifyCantidadFolios(folio, SerieInfo, EstuderConfigInfo)
                            Else
                                foliosControlBAL.NotifyCantidadFolios(foliosControlInfo, EstuderConfigInfo)
                            End If

                        Else
                            chkconns.CloseWithCommit()
                        End If

                        ' The returned object is newly constructed and is not filled from the
                        ' stamp. The stamp data is on OperacionInfo.
                        NewComprobanteInfo = New CLS_ComprobanteInfo


                        Return NewComprobanteInfo

                    Else
                        ' When no document comes back, the transactions are rolled back and
                        ' control falls through to the final Return, which yields Nothing.
                        chkconns.CloseWithRollBack()
                    End If

                Catch ex As Exception
                    ' A rollback is attempted only while TransactionEbook still has a connection.
                    ' Rollback errors are swallowed so that the original exception is the one
                    ' rethrown.
                    If Not chkconns Is Nothing AndAlso chkconns.TransactionEbook.Connection IsNot Nothing Then
                        Try
                            chkconns.CloseWithRollBack()
                        Catch exx As Exception
                        End Try
                    End If
                    Throw ex
                End Try

            Catch ex As Exception
                ' Exceptions rethrown by the inner catch also arrive here. This handler repeats
                ' the connection check before rolling back.
                If chkconns Is Nothing = False AndAlso chkconns.TransactionEbook.Connection IsNot Nothing Then
                    chkconns.CloseWithRollBack()
                End If
                ' The caller receives a new exception prefixed with the method name, carrying both
                ' the original message and its stack trace as text.
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
            End Try

            ' Reached only when stamping returned no document and the transactions were rolled
            ' back, so the value is Nothing.
            Return NewComprobanteInfo

        End Function

#End Region ' LORVAVEX Library

#End Region '  Facturas BAL LORVAVEX TimBre methods

    End Class

#End Region '  Facturas BAL methods

End Namespace
