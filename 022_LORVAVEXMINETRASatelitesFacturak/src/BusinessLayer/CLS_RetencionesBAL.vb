' Builds, signs and certifies a withholdings (retenciones) CFDI for one operation, then records
' the outcome. The single method checks whether the document was already generated, then loads the
' company, the active certificate, the series and the folio pool. It opens the transactional
' connections, has the version-specific handler produce the XML and a PAC certify it, and copies
' the stamp data back onto the operation. The transaction set is started before folios are used
' and is committed or rolled back on every path that gets that far. The general configuration
' (gGeneralConfig) is shared state that decides version, PAC and credentials throughout.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL

        ''' <summary>
        ''' Returns Nothing when the document is already generated or when no stamp came back, and a
        ''' new CLS_ComprobanteInfo after a successful stamp. SaveComprobante decides whether the
        ''' database status, the QR code and the folio notifications are written after commit.
        ''' UserInvoiceControl decides whether an invoice-control row is inserted first. The
        ''' incoming VerifyExistingComprobante value is replaced at the start, so callers cannot
        ''' force it. Any failure is rethrown wrapped with the method name, after a rollback
        ''' attempt.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CFDLib.Entities.Retenciones.RetencionesEntity, ByVal AddendaInfo As CLS_AddendaInfo, ByVal SaveComprobante As Boolean, ByVal VerifyExistingComprobante As Boolean, ByVal UserInvoiceControl As Boolean, ByVal RegresarComprobanteExistente As Boolean) As CLS_ComprobanteInfo
            ' Declared outside the Try so both catch blocks can reach it to roll back.
            Dim drConn As CLS_CHKConnections = Nothing
            Dim result As CLS_ComprobanteInfo = Nothing

            Try

                Dim bal_comprobante As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                Dim comprobanteInfoTmp As CLS_ComprobanteInfo = Nothing

                ' Recomputed from the operation: false only when it is not cancelled and has no
                ' UUID. For example, IsCancelled False with UUID "" gives False, while UUID "abc"
                ' or IsCancelled True gives True.
                VerifyExistingComprobante = IIf(OperacionInfo.Retenciones.IsCancelled = False AndAlso String.IsNullOrEmpty(OperacionInfo.Retenciones.UUID), False, True)

                'Si el comprobante ya ha sido generado y no se esta re-intentando centonces no se generara el documento.
                If VerifyExistingComprobante AndAlso OperacionInfo.Retenciones.IsGenerated Then
                    ' Exit Try jumps to the final Return, so the caller gets Nothing and nothing
                    ' is touched in the database.
                    result = Nothing
                    Exit Try
                End If

                'Valida la existencia de CFD.
                If VerifyExistingComprobante AndAlso comprobanteInfoTmp IsNot Nothing Then
                    If Not comprobanteInfoTmp.IsCancelled Then
                        ' The control number is wrapped in asterisks before the existing document
                        ' is either rejected or handed back.
                        comprobanteInfoTmp.NumeroControl = String.Format("***{0}***", comprobanteInfoTmp.NumeroControl)
                        If Not RegresarComprobanteExistente Then
                            Throw New Exception(String.Format("Documento [{0}{1}] ya ha sido generado y esta activo.", comprobanteInfoTmp.FolioSeries, comprobanteInfoTmp.FolioNumber))
                        Else
                            If VerifyExistingComprobante AndAlso comprobanteInfoTmp IsNot Nothing Then
                                result = comprobanteInfoTmp
                                Exit Try
                            End If
                        End If
                    End If
                End If

                'Se obtiene la configuración del Cliente.
                Dim clientConfig As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration

                'Se obtiene la configuración del Cliente.
                Dim clientConfigInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = clientConfig.GetConfig

                ' Loaded only while still Nothing, so later calls reuse the same configuration
                ' object.
                If gGeneralConfig Is Nothing Then
                    Dim genConfigBal As New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                    gGeneralConfig = genConfigBal.LoadGeneralConfiguracion
                End If

                'Validando que los registros existan
                'Recupera los datos de la Compañia
                Dim objCompaniaBal As New CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
                ' Company data supplies the RFC and business name for the consumed-folio record
                ' and is passed to ComplementRetencion.
                Dim CompaniaInfo As CLS_CompaniaInfo = objCompaniaBal.GetCompaniaInfo

                If CompaniaInfo Is Nothing Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")

                'Verificando la existencia del certificado a usar para la generación del CFD en la base de datos.
                'Recupera el certificado de la Base de Datos
                Dim certificadoBal As New CLS_CertificadoBAL With {.ConnectionString = Me.ConnectionString, .TempPath = Me.TempPath}
                ' The active certificate is chosen by the operation's issue date (FechaExp).
                Dim certificadoInfo As CLS_CertificadoInfo = certificadoBal.GetCertificadoActivo(OperacionInfo.Retenciones.FechaExp)

                If certificadoInfo Is Nothing Then Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                'Recupera el archivo del certificado activo
                certificadoInfo.ResultKeyFile = certificadoBal.RestoreCertificadoFileFromDb(certificadoInfo)

                'Valida la fecha limite de permitida para generar CFD con el certificado activo.
                certificadoBal.NotifyCertificateExpiration(certificadoInfo, clientConfigInfo)

                drConn = New CLS_CHKConnections
                ' From here on, failures reach catch blocks that check drConn and roll back.
                drConn.StartConnectionsAndTransactions()

                ' Uses reflection over every public property of drConn: if all of them are still
                ' Nothing, no connection was established and the method stops.
                Dim oCnt As Boolean = drConn.GetType().GetProperties().All(Function(f) f.GetValue(drConn, Nothing) Is Nothing)
                If oCnt = True Then
                    Throw New Exception("Fallo al intentar conectar a la base de datos.")
                End If
                ' Publishes this call's connection set through the shared SqlHelper.CHKConnections
                ' slot, so code that reads it works on these transactions.
                SqlHelper.CHKConnections = drConn

                'Obteniendo el siguiente número de Folio para el documento.
                Dim serieBal As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
                ' The operation's FolioInt is passed along with the series, so the lookup can take
                ' an explicit folio into account.
                Dim serieInfo As CLS_SerieInfo = serieBal.GetSerieFolio(OperacionInfo.Retenciones.Serie, OperacionInfo.Retenciones.FolioInt, False)
                If serieInfo Is Nothing Then Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.Retenciones.Serie))

                Dim oFtl As New CLS_FoliosConsumidos_BAL()
                Dim oFolioConsumido As CLS_FoliosConsumidos_Info = Nothing

                Dim FoliosBal As New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
                Dim FoliosInfo As New CLS_FoliosControlInfo
                ' For CFDI 3.3 and 4.0, folios come from a global purchased pool instead of the
                ' series range.
                If (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then

                    FoliosInfo = FoliosBal.GetFoliosControl
                    ' The pool is rejected only when consumed exceeds purchased. For example, 100
                    ' bought and 100 consumed passes, while 101 consumed throws.
                    If FoliosInfo Is Nothing OrElse FoliosInfo.FolioConsumidos > FoliosInfo.FoliosComprados Then Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.Retenciones.Serie))

                    ' A "TIMBRADO" consumption record is created before stamping. It is completed
                    ' further down with the PAC and the UUID.
                    oFolioConsumido = oFtl.CreateNewObject(CompaniaInfo.Rfc, CompaniaInfo.RazonSocial, "TIMBRADO", String.Empty)
                End If

                Dim siguienteFolio As Integer
                ' An explicit folio on the operation wins. For example, FolioInt 0 with a series
                ' NextFolio of 57 gives 57, while FolioInt 12 gives 12.
                If OperacionInfo.Retenciones.FolioInt > 0 Then
                    siguienteFolio = OperacionInfo.Retenciones.FolioInt
                Else
                    siguienteFolio = CInt(serieInfo.NextFolio)
                End If

                'Se crea el registro inicial en la tabla de control de facturas, para que tenga un indicador si por alguna razón se queda trunco el proceso de generación de CFD.
                Dim invoiceControlBal As New CLS_InvoiceControlBAL With {.ConnectionString = Me.ConnectionString}
                ' The row marks a generation in progress, so an interrupted run leaves a trace.
                ' Cancelled operations never get one.
                If UserInvoiceControl And Not OperacionInfo.Retenciones.IsCancelled Then
                    invoiceControlBal.Insert(serieInfo.Serie, siguienteFolio, serieInfo.Rfc)
                End If

                'Llamando al PAC para generar el CFD y la Cadena Origianl para el Certificado.
                Dim ConfigurationEntity As New CFDLib.Entities.ConfiguracionEntity With {.CantidadDecimalesEnCFD = CShort(gGeneralConfig.NoDecimalesCFD), .HideExchangeRate = gGeneralConfig.HideExchangeRateXML, .SellarComprobante = True, .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion = True, Decodifica_(gGeneralConfig.IdIntegrador), Decodifica_(gGeneralConfig.IdIntegrador)), .Konesh_token = If(gGeneralConfig.CFDIEnProduccion = True, Decodifica_(gGeneralConfig.Konesh_token), CLS_Encryption.AES256_Decrypt("<ENCRYPTED_TEST_TOKEN_PLACEHOLDER>")), .Konesh_cuenta = If(gGeneralConfig.CFDIEnProduccion = True, Decodifica_(gGeneralConfig.Konesh_cuenta), CLS_Encryption.AES256_Decrypt("")), .Konesh_usuario = If(gGeneralConfig.CFDIEnProduccion = True, Decodifica_(gGeneralConfig.Konesh_usuario), CLS_Encryption.AES256_Decrypt("")), .Konesh_password = If(gGeneralConfig.CFDIEnProduccion = True, Decodifica_(gGeneralConfig.Konesh_password), CLS_Encryption.AES256_Decrypt("")), .IsProxy = clientConfigInfo.IsProxy, .ProxyServer = clientConfigInfo.ProxyServer, .ProxyPort = clientConfigInfo.ProxyPort, .ProxyUser = clientConfigInfo.ProxyLogin, .ProxyPassword = clientConfigInfo.ProxyPass}

                ' AndAlso binds tighter than Or, so the production requirement applies to the
                ' first PSECFDI value only. The other two always load PAC credentials, and a
                ' missing credential set aborts before any XML is built.
                If (gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible) Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Diverse4Test Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FactureHoy Then
                    Dim pacCredentialsInfo As CFDLib.PacService.CLS_Credentials_Info = CLS_PAC_BAL.GetPacCredentials(gGeneralConfig.PSECFDI)
                    If pacCredentialsInfo IsNot Nothing Then
                        ConfigurationEntity.UsuarioPAC = pacCredentialsInfo.Username
                        ConfigurationEntity.PasswordPAC = pacCredentialsInfo.Password
                    Else
                        Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    End If
                End If

                ' Copies the database certificate into the library's entity, and the chosen folio
                ' into FolioInfo.NextFolio.
                Dim cfdCertificado As New CFDLib.Entities.CertificadoEntity With {.Active = certificadoInfo.Active, .Data = certificadoInfo.Data, .SerialNumber = certificadoInfo.SerialNumber, .ValidFrom = certificadoInfo.ValidFrom, .ValidTo = certificadoInfo.ValidTo, .PrivateKeyLength = certificadoInfo.PrivateKeyLength}
                Dim FolioInfo As New CFDLib.Entities.FoliosEntity With {.ApprovalNumber = serieInfo.ApprovalNumber, .ApprovalYear = serieInfo.ApprovalYear, .FirstFolio = serieInfo.FirstFolio, .LastFolio = serieInfo.LastFolio, .NextFolio = siguienteFolio, .Rfc = serieInfo.Rfc, .SerialKey = serieInfo.SerialKey, .Serie = serieInfo.Serie}
                ' The series range is checked only for versions older than 3.3. For example,
                ' LastFolio 500 with NextFolio 501 throws.
                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    If FolioInfo.NextFolio > FolioInfo.LastFolio Then Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", serieInfo.Serie))
                End If

                ' The returned object replaces OperacionInfo, so every later step, including the
                ' stamp fields set below, works on the complemented operation.
                OperacionInfo = ComplementRetencion(OperacionInfo, CompaniaInfo)

                ' The inner Try lets a failure during generation or certification roll back before
                ' being rethrown.
                Try
                    Dim keyFilePath As String = certificadoInfo.ResultKeyFile
                    ' The XML is written under TempPath with a fixed file name.
                    Dim xmlFile As String = String.Format("{0}\retencion.xml", Me.TempPath)
                    Dim cfdXMLResult As CFDLib.Entities.CfdEntity = Nothing
                    Dim fachand As New CFDLib.Bussines.RetencionHandler()

                    ' Only 3.3 and 4.0 produce XML here. For any other version cfdXMLResult stays
                    ' Nothing and the run ends in rollback unless a PAC branch fills it.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        cfdXMLResult = fachand.GeneraFacturaEx(cfdCertificado, FolioInfo, OperacionInfo, keyFilePath, xmlFile, ConfigurationEntity)
                    ElseIf gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        cfdXMLResult = fachand.GeneraFacturaEx20(cfdCertificado, FolioInfo, OperacionInfo, keyFilePath, xmlFile, ConfigurationEntity)
                    End If

                    ' Typed as Object, so the Certify… calls below are bound late and resolved at
                    ' run time against whichever handler was created.
                    Dim newFacHand As Object
                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            newFacHand = New CFDLib.CFD33()
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            newFacHand = New CFDLib.CFD40()
                        Case Else
                            newFacHand = New CFDLib.CFD3()
                    End Select

                    ' Each filled branch fetches that PAC's credentials and replaces cfdXMLResult
                    ' with the certified result. Branches with no body keep the generator output
                    ' unchanged.
                    Select Case gGeneralConfig.PSECFDI
                        Case CLS_GeneralConfigInfo.ePSECFDI.CFDIBuilder
                            Dim pacCred As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.CFDIBuilder)
                            cfdXMLResult = newFacHand.CertifyRetencionWithEdicom(OperacionInfo, cfdXMLResult, ConfigurationEntity, pacCred.UserName, pacCred.Password, gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.FinkokTest

                        Case CLS_GeneralConfigInfo.ePSECFDI.Xcertia

                        Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            Dim pacCred As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible)
                            cfdXMLResult = newFacHand.CertifyRetencionWithSolucionFactible(OperacionInfo, cfdXMLResult, ConfigurationEntity, pacCred.UserName, pacCred.Password, gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.DiverseMexico
                            Dim pacCred As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.DiverseMexico)
                            cfdXMLResult = newFacHand.CertifyRetencionWithComercioDigital(OperacionInfo, cfdXMLResult, ConfigurationEntity, pacCred.UserName, pacCred.Password, gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)

                        Case CLS_GeneralConfigInfo.ePSECFDI.Diverse4Test

                        Case CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                            Dim pacCred As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.FactureHoy)
                            cfdXMLResult = newFacHand.CertifyRetencionWithFactureHoy(OperacionInfo, cfdXMLResult, ConfigurationEntity, pacCred.UserName, pacCred.Password, gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
                        Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                            Dim pacCred As Object = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne)
                            cfdXMLResult = newFacHand.CertifyRetencionWithInvoiceOne(OperacionInfo, cfdXMLResult, ConfigurationEntity, pacCred.UserName, pacCred.Password, gGeneralConfig.CFDIEnProduccion, LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
                    End Select

                    ' Only a record that received a positive Id is completed. It stores the PAC
                    ' number and the UUID, or an empty string when nothing was stamped.
                    If oFolioConsumido IsNot Nothing AndAlso oFolioConsumido.Id > 0 Then
                        oFtl.UpdateObject(oFolioConsumido.Id, CInt(gGeneralConfig.PSECFDI), If(cfdXMLResult Is Nothing, String.Empty, cfdXMLResult.TimbreFiscalDigital.UUID))
                    End If

                    'Si se generó el CFD sin problema.
                    If cfdXMLResult IsNot Nothing Then
                        ' Copies the XML, stamp date, UUID, series, folio and both certificates
                        ' onto the operation. These are the values UpdateStatusGenerado and the QR
                        ' code use next.
                        OperacionInfo.Retenciones.XML = cfdXMLResult.CFDXML
                        OperacionInfo.Retenciones.IsCancelled = False
                        OperacionInfo.Retenciones.FechaTimbrado = cfdXMLResult.TimbreFiscalDigital.FechaTimbrado
                        OperacionInfo.Retenciones.UUID = cfdXMLResult.TimbreFiscalDigital.UUID
                        OperacionInfo.Retenciones.IsGenerated = True
                        OperacionInfo.Retenciones.Serie = cfdXMLResult.Serie
                        OperacionInfo.Retenciones.FolioInt = CStr(cfdXMLResult.Folio)
                        OperacionInfo.Retenciones.Cert = cfdCertificado.Data
                        OperacionInfo.Retenciones.NumCert = cfdCertificado.SerialNumber
                        OperacionInfo.Retenciones.CertificadoSAT = cfdXMLResult.TimbreFiscalDigital.noCertificadoSAT
                        OperacionInfo.Retenciones.SelloSAT = cfdXMLResult.TimbreFiscalDigital.selloSAT

                        If SaveComprobante Then
                            'Guardando los cambios en la Base de Datos.
                            drConn.CloseWithCommit()

                            Dim objRetDal As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_Retencion_DAL With {.ConnectionString = Me.ConnectionString}
                            objRetDal.UpdateStatusGenerado(OperacionInfo.Retenciones)

                            Dim qrCodeBal As New CLS_QRCodeBAL With {.ConnectionString = Me.ConnectionString}
                            qrCodeBal.BuildAndInsertQRCode(OperacionInfo)

                            ' Versions before 3.3 notify on the series' remaining folios, while
                            ' 3.3 and 4.0 notify on the purchased pool.
                            If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso Not gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                serieBal.NotifyCantidadFolios(siguienteFolio, serieInfo, clientConfigInfo)
                            Else
                                FoliosBal.NotifyCantidadFolios(FoliosInfo, clientConfigInfo)
                            End If
                        Else
                            ' Even when nothing is saved, the folio and control work done in the
                            ' transaction is committed.
                            drConn.CloseWithCommit()
                        End If
                        ' Exit Try skips the rollback branch and goes straight to Return.
                        result = New CLS_ComprobanteInfo()
                        Exit Try

                    Else
                        ' No stamp means the transaction is undone and result stays Nothing.
                        drConn.CloseWithRollBack()
                    End If
                Catch ex As Exception
                    ' Errors from the rollback itself are swallowed, so the exception that caused
                    ' it is the one rethrown to the outer handler.
                    If drConn IsNot Nothing AndAlso drConn.TransactionEbook.Connection IsNot Nothing Then
                        Try
                            drConn.CloseWithRollBack()
                        Catch ex1 As Exception
                        End Try
                    End If
                    Throw ex
                End Try

            Catch ex As Exception
                ' The outer handler also covers failures before the inner Try. It rolls back when
                ' a transaction connection remains and wraps the message and stack trace under the
                ' method name.
                If drConn IsNot Nothing AndAlso drConn.TransactionEbook.Connection IsNot Nothing Then
                    drConn.CloseWithRollBack()
                End If
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
            End Try

            ' Reached through every Exit Try and normal completion, returning Nothing, an existing
            ' document or the new CLS_ComprobanteInfo.
            Return result
        End Function

    End Class
End Namespace
