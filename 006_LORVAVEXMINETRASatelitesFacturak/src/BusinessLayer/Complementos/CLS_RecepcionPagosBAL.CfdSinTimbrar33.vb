' Builds and signs a payment receipt (comprobante type "P") from an operation and a list of
' payments, then stores the receipt and updates the operation. CreateCfdSinTimbrar loads the
' shared general configuration, the issuer company and the certificate active on the invoice date.
' It picks a folio from the series and converts the operation into a 3.3 or 4.0 comprobante with a
' payment complement attached. It then calls GeneraFacturaEx for the configured version, copies
' the result into a CLS_ComprobanteInfo, saves the receipt and the operation, marks the folio
' processed and commits. Convert2Comprobante33 maps the operation and issuer into the 3.3 entity.
' Any failure rolls back, is logged and is rethrown with a prefixed message.
Imports CFDLib
Imports CFDLib.Entities.Complementos.RecepcionPagos

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.PROCNASA.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

    ''' <summary>
    ''' Returns the filled receipt only after generation and saving succeed; every other path
    ''' throws. OperacionInfo is changed in place: InvoiceDate, Id, UUID, FechaTimbrado, folio and
    ''' book fields are written back to the caller's object. PathTempFact, when given, replaces the
    ''' startup folder for the restored key file and the generated XML.
    ''' </summary>
    Public Function CreateCfdSinTimbrar(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Pagos As List(Of CLS_Pago), Optional ByVal PathTempFact As String = "") As CLS_ComprobanteInfo
        Dim DigitalSealAuthorizationData As String = String.Empty

        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
        Dim tran As CLS_SqlCommandWithTransaction = Nothing

        Try

            Dim ComprobanteBAL As New CLS_ComprobanteBAL With {
                .ConnectionString = ConnectionString
            }
            Dim EmisorObj As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = Nothing
            Dim StartupPath As String = String.Empty
            Dim SellarCfd As Boolean = True
            Dim ActualizarFoliosSql As Boolean = True

            ' A null or empty path falls back to Application.StartupPath. The certificate BAL gets
            ' this folder as TempPath, and factura.xml is written there.
            If String.IsNullOrEmpty(PathTempFact) Then
                StartupPath = Application.StartupPath
            Else
                StartupPath = PathTempFact
            End If

            Dim OperacionBAL As New CLS_OperacionBAL
            ' InvoiceDate is copied from FechaFactura here. In Convert2Comprobante33 the
            ' comprobante's own Fecha comes from the clock, not from this value.
            OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura

            'Obtiene la configuracion GLOBAL de ESTUDER
            Dim ConfigEstuder As CLS_EstuderConfigurationInfo = (New CLS_ClientConfiguration()).GetConfig()

            ' The general configuration is shared module state. It is loaded only while it is
            ' Nothing, so later calls reuse the first load.
            If MOD_General.gGeneralConfig Is Nothing Then
                MOD_General.gGeneralConfig = (New CLS_GeneralConfigBAL With {
                    .ConnectionString = ConnectionString
                }).LoadGeneralConfiguracion()
            End If

            'Obtiene la información de la compañía
            EmisorObj = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {
                .ConnectionString = ConnectionString
            }).GetCompaniaInfo()

            ' A missing company stops the process before the key file is restored or the
            ' transaction is opened, so there is nothing to roll back.
            If EmisorObj Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If

            'Cambiamos a la nueva forma de recuperación de certificados
            Dim Certificado As CLS_CertificadoInfo = Nothing

            'Aqui modificamos para obtener el objeto Certificado con la donde tenga la llave 
            Dim CertBAL As New CLS_CertificadoBAL With {
                .ConnectionString = ConnectionString,
                .TempPath = StartupPath
            }
            ' The certificate chosen is the one active on the operation's FechaFactura, not on
            ' today's date.
            Certificado = CertBAL.GetCertificadoActivo(OperacionInfo.FechaFactura)

            If Certificado Is Nothing Then
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            Else
                ' The key is restored from the database to a file under StartupPath. The path
                ' stored in ResultKeyFile is later passed to GeneraFacturaEx as KeyFileName.
                Certificado.ResultKeyFile = CertBAL.RestoreCertificadoFileFromDb(Certificado)
                CertBAL.NotifyCertificateExpiration(Certificado, ConfigEstuder)
            End If

            ' The transaction is opened after the company and certificate checks. GetSerieFolio
            ' and SetAsProcessed receive it. It is committed at the end of the save block, and the
            ' inner catch rolls it back on any error.
            tran = New CLS_SqlCommandWithTransaction(ConnectionString)

            Dim SerieInfo As CLS_SerieInfo = (New CLS_SerieBAL With {
                .ConnectionString = ConnectionString
            }).GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, tran, False)

            ' An unknown series throws here, and the inner catch does not see this error. The
            ' outer catch only logs it and rethrows.
            If SerieInfo Is Nothing Then
                Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))
            End If

            ' A positive FolioNumber is used as given; otherwise the series' next folio is taken.
            ' For example, 15 gives folio 15, and 0 gives SerieInfo.NextFolio.
            Dim folioNumber As Integer
            If OperacionInfo.FolioNumber > 0 Then
                folioNumber = OperacionInfo.FolioNumber
            Else
                folioNumber = SerieInfo.NextFolio
            End If

            Dim FolioControlBAL As New CLS_InvoiceControlBAL With {
                .ConnectionString = ConnectionString
            }

            'Crear objeto Configuracion
            Dim Config As New CFDLib.Entities.ConfiguracionEntity() With {
                .CantidadDecimalesEnCFD = MOD_General.gGeneralConfig.NoDecimalesCFD,
                .HideExchangeRate = MOD_General.gGeneralConfig.HideExchangeRateXML,
                .SellarComprobante = True,
                .IdIntegrator = IIf(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.IdIntegrador), Funciones.Decodifica_(MOD_General.gGeneralConfig.IdIntegrador))
            }

            ' Outside production, the four provider credential fields come from fixed encrypted
            ' literals instead of the configuration's encoded values. The proxy settings always
            ' come from the client configuration.
            With Config
                .Konesh_token = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_token), CLS_Encryption.AES256_Decrypt("DQZFcED5pydUTGreuMZ3sw=="))
                .Konesh_cuenta = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_cuenta), CLS_Encryption.AES256_Decrypt(""))
                .Konesh_usuario = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_usuario), CLS_Encryption.AES256_Decrypt(""))
                .Konesh_password = If(MOD_General.gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_password), CLS_Encryption.AES256_Decrypt(""))
                .IsProxy = ConfigEstuder.IsProxy
                .ProxyServer = ConfigEstuder.ProxyServer
                .ProxyPort = ConfigEstuder.ProxyPort
                .ProxyUser = ConfigEstuder.ProxyLogin
                .ProxyPassword = ConfigEstuder.ProxyPass
            End With

            ' Only these certificate fields reach the library. The private key is passed
            ' separately, as the restored file path.
            Dim CertificadoEnt As New CFDLib.Entities.CertificadoEntity()
            CertificadoEnt.Active = Certificado.Active
            CertificadoEnt.Data = Certificado.Data
            CertificadoEnt.SerialNumber = Certificado.SerialNumber
            CertificadoEnt.ValidFrom = Certificado.ValidFrom
            CertificadoEnt.ValidTo = Certificado.ValidTo
            CertificadoEnt.PrivateKeyLength = Certificado.PrivateKeyLength

            ' The approval data and folio range come from the series. NextFolio is the folio
            ' chosen above, so an explicit folio number on the operation is carried into the
            ' library.
            Dim FoliosEntity As New CFDLib.Entities.FoliosEntity()
            FoliosEntity.ApprovalNumber = SerieInfo.ApprovalNumber
            FoliosEntity.ApprovalYear = SerieInfo.ApprovalYear
            FoliosEntity.FirstFolio = SerieInfo.FirstFolio
            FoliosEntity.LastFolio = SerieInfo.LastFolio
            FoliosEntity.NextFolio = folioNumber
            FoliosEntity.Rfc = SerieInfo.Rfc
            FoliosEntity.SerialKey = SerieInfo.SerialKey
            FoliosEntity.Serie = SerieInfo.Serie

            ' Declaring this as Object lets the same lines set Complemento and Folio on either the
            ' 3.3 or the 4.0 entity. Version 4.0 gets complement 2.0 with tax totals from
            ' CalcularTotalesImpuestos(Pagos). Every other version goes through the 3.3 conversion
            ' and gets complement 1.0 without totals.
            Dim ComprobanteNt As Object
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                ComprobanteNt = Convert2Comprobante40(OperacionInfo, EmisorObj)
                If ComprobanteNt.Complemento Is Nothing Then
                    ComprobanteNt.Complemento = New CFDLib.Entities.Cfd40.Complemento
                End If
                ComprobanteNt.Complemento.RecepcionPagos = New CLS_RecepcionPagos With {.Version = "2.0", .Totales = CalcularTotalesImpuestos(Pagos)}
            Else
                ComprobanteNt = Convert2Comprobante33(OperacionInfo, EmisorObj)
                If ComprobanteNt.Complemento Is Nothing Then
                    ComprobanteNt.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                ComprobanteNt.Complemento.RecepcionPagos = New CLS_RecepcionPagos With {.Version = "1.0"}
            End If
            ' The folio is set after conversion, so it replaces whatever the conversion left
            ' there.
            ComprobanteNt.Folio = folioNumber

            ' This is the same Pagos list the 4.0 totals were computed from, so the totals and the
            ' payment list agree.
            ComprobanteNt.Complemento.RecepcionPagos.Pagos = Pagos

            'Empezamos con el cambio
            Try
                Dim KeyFileName As String = Certificado.ResultKeyFile
                ' Every call writes to the same fixed file name under StartupPath.
                Dim xmlfile As String = String.Format("{0}\factura.xml", StartupPath)

                Dim comprobanteResult As CFDLib.Entities.CfdEntity = Nothing

                ' Only 3.3 and 4.0 have a case here. For any other version comprobanteResult stays
                ' Nothing, and the else branch below throws.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        comprobanteResult = New CFDLib.CFD33().GeneraFacturaEx(CertificadoEnt, FoliosEntity, ComprobanteNt, KeyFileName, xmlfile, Config, MOD_General.gGeneralConfig.CFDIEnProduccion)
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                        comprobanteResult = New CFDLib.CFD40().GeneraFacturaEx(CertificadoEnt, FoliosEntity, ComprobanteNt, KeyFileName, xmlfile, Config, MOD_General.gGeneralConfig.CFDIEnProduccion)
                End Select

                If Not comprobanteResult Is Nothing Then
                    ' The comprobante's Fecha is copied onto the result, so the date stored as
                    ' InvoiceDate is the one set during conversion.
                    comprobanteResult.Fecha = ComprobanteNt.Fecha

                    Dim OperacionGuardarBAL As New CLS_OperacionBAL()
                    ' The operation is saved first so the receipt can record its Id as
                    ' OperationId. It is saved again after the receipt, so that it also carries
                    ' the UUID, CfdId and folio.
                    OperacionInfo.Id = OperacionGuardarBAL.Save(OperacionInfo)

                    ComprobanteInfo = New CLS_ComprobanteInfo
                    ComprobanteInfo.CertificateSerialNumber = comprobanteResult.NoCertificado
                    ComprobanteInfo.CFDXML = comprobanteResult.CFDXML.Trim()
                    ComprobanteInfo.DigitalSeal = comprobanteResult.Sello
                    ComprobanteInfo.FolioApprovalNumber = comprobanteResult.ApprovalNumber
                    ComprobanteInfo.FolioApprovalYear = comprobanteResult.ApprovalYear
                    ComprobanteInfo.FolioSeries = comprobanteResult.Serie
                    ComprobanteInfo.FolioNumber = comprobanteResult.Folio
                    ComprobanteInfo.OriginalString = comprobanteResult.CadenaOriginal
                    ComprobanteInfo.Version = comprobanteResult.Version
                    ComprobanteInfo.InvoiceDate = ComprobanteNt.Fecha
                    ComprobanteInfo.ReceptorRfc = ComprobanteNt.Receptor.Rfc
                    ComprobanteInfo.ReceptorName = ComprobanteNt.Receptor.Nombre
                    ComprobanteInfo.EmisorRFC = ComprobanteNt.Emisor.Rfc
                    ComprobanteInfo.EmisorName = ComprobanteNt.Emisor.Nombre
                    ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                    ComprobanteInfo.SubTotal = OperacionInfo.Subtotal
                    ComprobanteInfo.Iva = OperacionInfo.TotalIva
                    ComprobanteInfo.Total = OperacionInfo.TotalImporte
                    ComprobanteInfo.IsCancelled = False
                    ComprobanteInfo.IsSent = False
                    ComprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
                    ComprobanteInfo.OperationBookId = SerieInfo.BookId
                    ComprobanteInfo.OperationId = OperacionInfo.Id

                    ComprobanteInfo.SerieId = SerieInfo.Id
                    ComprobanteInfo.Impresiones = OperacionInfo.Impresiones
                    ComprobanteInfo.IsEspecial = OperacionInfo.IsEspecial
                    ' IsPaid is true only when CondicionesPago equals "CONTADO" ignoring case.
                    ' "contado" counts; "CONTADO " with a trailing space does not.
                    ComprobanteInfo.IsPaid = String.Compare(OperacionInfo.CondicionesPago, "CONTADO", ignoreCase:=True) = 0
                    ComprobanteInfo.NumeroControl = OperacionInfo.NumeroControl
                    ComprobanteInfo.NumeroOrden = OperacionInfo.NumeroOrden
                    ComprobanteInfo.NumeroRemision = OperacionInfo.NumeroRemision
                    ComprobanteInfo.Moneda = OperacionInfo.Moneda
                    ComprobanteInfo.Paridad = OperacionInfo.Paridad

                    ' The stamp data are copied only when the library returned a
                    ' TimbreFiscalDigital. Otherwise UUID and FechaTimbrado keep their defaults.
                    If Not comprobanteResult.TimbreFiscalDigital Is Nothing Then
                        ComprobanteInfo.UUID = comprobanteResult.TimbreFiscalDigital.UUID
                        ComprobanteInfo.FechaTimbrado = comprobanteResult.TimbreFiscalDigital.FechaTimbrado
                    End If

                    ' The provider is copied only for the providers listed in the cases. Any other
                    ' PSECFDI value leaves the receipt's PSECFDI at its default.
                    If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or
                            MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD Or
                            MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or
                            MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Select Case MOD_General.gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.Alfasig
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Alfasig
                            Case CLS_GeneralConfigInfo.ePSECFDI.MiFacturaEC
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.MiFacturaEC
                            Case CLS_GeneralConfigInfo.ePSECFDI.Digifact
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Digifact
                            Case CLS_GeneralConfigInfo.ePSECFDI.EdiCFDi
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.EdiCFDi
                            Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            Case CLS_GeneralConfigInfo.ePSECFDI.Minetra
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Minetra
                            Case CLS_GeneralConfigInfo.ePSECFDI.Konesh
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Konesh
                            Case CLS_GeneralConfigInfo.ePSECFDI.Finkok
                                ComprobanteInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Finkok
                        End Select
                    End If

                    If SellarCfd Then
                        ' IDCliente is copied only when it is positive. Zero or a negative value
                        ' leaves the receipt's default.
                        If OperacionInfo.IDCliente > 0 Then
                            ComprobanteInfo.IDCliente = OperacionInfo.IDCliente
                        End If

                        Dim ComprobanteBal_ As New CLS_ComprobanteBAL() With {.ConnectionString = ConnectionString}
                        ' The receipt is saved with DateTime.MinValue as the date argument. A
                        ' result of zero or less counts as not saved and throws. The inner catch
                        ' then rolls back, and the message asks for the receipt to be imported.
                        Dim savedComprobanteId As Integer = ComprobanteBal_.Save(ComprobanteInfo, DateTime.MinValue)
                        If savedComprobanteId <= 0 Then
                            Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}{1}Favor de hacer la importación del recibo.", folioNumber, vbCrLf))
                        End If

                        OperacionInfo.IsGenerated = True

                        If Not ComprobanteInfo Is Nothing Then
                            ' These values are read back from ComprobanteInfo after Save, so Id
                            ' and ComprobanteBookId reflect whatever that object holds at this
                            ' point.
                            OperacionInfo.UUID = ComprobanteInfo.UUID
                            OperacionInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                            OperacionInfo.CfdBookId = ComprobanteInfo.ComprobanteBookId
                            OperacionInfo.CfdId = ComprobanteInfo.Id
                            OperacionInfo.FolioSerie = ComprobanteInfo.FolioSeries
                            OperacionInfo.FolioNumber = ComprobanteInfo.FolioNumber
                            OperacionInfo.BookId = SerieInfo.BookId
                        End If
                        OperacionInfo.Id = OperacionGuardarBAL.Save(OperacionInfo)

                        ' The folio is marked processed in the same transaction, just before the
                        ' commit. A failure here sends control to the rollback in the inner catch.
                        If ActualizarFoliosSql Then
                            FolioControlBAL.SetAsProcessed(SerieInfo.Serie, folioNumber, SerieInfo.Rfc, tran)
                        End If

                        ' Commit and dispose happen only inside this block. The receipt is
                        ' returned after it.
                        tran.CommitTransaction()
                        tran.Dispose()
                    End If

                    CreateCfdSinTimbrar = ComprobanteInfo

                Else
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If
            Catch ex As Exception
                ' A rollback is attempted only when the transaction object and its inner
                ' transaction exist. A failed rollback is ignored, so the original error is the
                ' one rethrown.
                If Not tran Is Nothing AndAlso Not tran.Transaction Is Nothing Then
                    Try
                        tran.RollBackTransaction()
                        tran.Dispose()
                    Catch exRollb As Exception

                    End Try
                End If
                Throw ex
            End Try

        Catch exr As Exception
            ' The message is written to the log under the CFD type, and a failed log write is
            ' ignored. The error is rethrown as a new exception whose message has a fixed label in
            ' front of the original text.
            Dim Bitacora As New CLS_Bitacora()
            Try
                Bitacora.PushBitacora(1, CLS_BitacoraInfo.eType.CFD, exr.Message)
            Catch ex As Exception

            End Try
            Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0}", exr.Message))
        End Try

    End Function

    ''' <summary>
    ''' Maps the operation and the issuer into a 3.3 payment comprobante. OperacionInfo must not be
    ''' Nothing, and its Receptor, ExpedidoEn and first Detalle entry must exist. Any error is
    ''' written to the console and rethrown, prefixed with the class and method name.
    ''' </summary>
    Public Function Convert2Comprobante33(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As CFDLib.Entities.Cfd33.Comprobante
        Dim ComprobanteObj As CFDLib.Entities.Cfd33.Comprobante = Nothing
        Try
            If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")

            'aquí vamos a evaluar los parámetros que sean necesarios
            ComprobanteObj = New CFDLib.Entities.Cfd33.Comprobante()
            With ComprobanteObj
                ' Version is set to "3.3" only when the configured version is CFDI33. For any
                ' other configured version it is left unset.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        .Version = "3.3"
                End Select

                ' The current local time is cut to whole seconds, so 10:15:30.742 becomes
                ' 10:15:30.
                Dim m_Ahora As DateTime = DateAndTime.Now
                Dim m_FechaFactura As DateTime = New Date(m_Ahora.Year, m_Ahora.Month, m_Ahora.Day, m_Ahora.Hour, m_Ahora.Minute, m_Ahora.Second)
                ' For one license serial, three issuer postal codes each select a system time
                ' zone, and the current time converted to that zone is used. Any other postal code
                ' keeps the local time. A zone ID missing on the machine makes the conversion
                ' throw, and that error is wrapped below.
                If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "PIV9-2060-1SJ0-0000" Then
                    ' Verificamos si código postal es el de sur de méxico para actualizar su horario
                    If EmisorInfo.DomicilioFical.CodigoPostal = "22106" Then
                        m_FechaFactura = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(DateTime.Now.ToLocalTime(), "Pacific Standard Time (Mexico)")
                    ElseIf EmisorInfo.DomicilioFical.CodigoPostal = "32360" Then
                        m_FechaFactura = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(DateTime.Now.ToLocalTime(), "Central America Standard Time")
                    ElseIf EmisorInfo.DomicilioFical.CodigoPostal = "83293" Then
                        m_FechaFactura = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(DateTime.Now.ToLocalTime(), "US Mountain Standard Time")
                    End If
                    ' Rebuilding the date drops fractions of a second from the converted time. The
                    ' other branch uses the time already cut above.
                    .Fecha = New DateTime(m_FechaFactura.Year, m_FechaFactura.Month, m_FechaFactura.Day, m_FechaFactura.Hour, m_FechaFactura.Minute, m_FechaFactura.Second)
                Else
                    .Fecha = m_FechaFactura
                End If
                .SubTotal = OperacionInfo.Subtotal
                .Moneda = OperacionInfo.Moneda
                .Total = OperacionInfo.TotalImporte
                ' "P" is the payment comprobante type in the CFDI standard. The subtotal, currency
                ' and total come straight from the operation.
                .TipoDeComprobante = "P"
                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim

                ' CfdiRelacionados is always created, even when there are no related UUIDs. It is
                ' filled only when both the relation type and the UUID string are present.
                .CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados()
                If Not OperacionInfo.TipoRelacionCFDIRelacionado Is Nothing AndAlso Not OperacionInfo.UUIDCFDIRelacionado Is Nothing Then
                    .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim()
                    If (OperacionInfo.UUIDCFDIRelacionado IsNot Nothing) Then
                        Dim uuids As List(Of CFDLib.Entities.Cfd33.CfdiRelacionado) = New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                        ' The UUID string is split on commas and each part is trimmed, so "a, b"
                        ' gives "a" and "b". A trailing comma adds an entry with an empty UUID.
                        For Each uuid As String In OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList()
                            uuids.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado() With {.UUID = uuid.Trim()})
                        Next
                        .CfdiRelacionados.CfdiRelacionado = uuids
                    End If
                End If


                .Emisor = New CFDLib.Entities.Cfd33.Emisor()
                .Emisor.Rfc = EmisorInfo.Rfc
                ' The issuer's fiscal regime comes from the general configuration, not from the
                ' company record.
                .Emisor.RegimenFiscal = MOD_General.gGeneralConfig.RegimenFiscal.Trim

                If Not EmisorInfo.RazonSocial Is Nothing Then
                    .Emisor.Nombre = EmisorInfo.RazonSocial
                End If

                .Receptor = New CFDLib.Entities.Cfd33.Receptor()
                ' The receiver's RFC is trimmed. Receptor and its Rfc must not be Nothing, or this
                ' line throws.
                .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim

                If Not OperacionInfo.Receptor.RazonSocial Is Nothing Then
                    .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim()
                End If

                ' The foreign residence and tax ID are copied only when set. NumRegIdTrib is
                ' copied without trimming.
                If Not OperacionInfo.ResidenciaFiscal Is Nothing Then
                    .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim()
                End If

                If Not OperacionInfo.NumRegIdTrib Is Nothing Then
                    .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                End If

                .Receptor.UsoCFDI = OperacionInfo.UsoCFDI

                .Conceptos = New CFDLib.Entities.Cfd33.Conceptos()
                .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)

                ' The comprobante is given no tax block of its own.
                .Impuestos = Nothing

                Dim conceptosObject As CFDLib.Entities.Cfd33.Concepto
                conceptosObject = New CFDLib.Entities.Cfd33.Concepto()
                With conceptosObject
                    ' Only the first detail line becomes a concept, and any other lines are
                    ' ignored. An empty Detalle makes this index throw, and that error is wrapped
                    ' below.
                    .ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ
                    .Cantidad = OperacionInfo.Detalle(0).Cantidad
                    .ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                    .Descripcion = OperacionInfo.Detalle(0).Descripcion
                    .ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                    .Importe = OperacionInfo.Detalle(0).Importe
                End With
                ComprobanteObj.Conceptos.Concepto.Add(conceptosObject)

            End With
            Convert2Comprobante33 = ComprobanteObj
        Catch ex As Exception
            Dim msg = String.Format("CLS_OperacionBAL.Convert2Comprobante33: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace
