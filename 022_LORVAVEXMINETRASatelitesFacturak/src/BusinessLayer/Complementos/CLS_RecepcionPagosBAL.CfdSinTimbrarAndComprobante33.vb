' Builds a payment receipt (voucher type "P") from an operation and a list of payments, seals it,
' and stores the result. CreateCfdSinTimbrar gathers the shared configuration, company, active
' certificate and serie folio. It then converts the operation with Convert2Comprobante33 or
' Convert2Comprobante40, depending on the configured version, and attaches the payments
' complement. The result goes to the matching library generator. On success it saves the voucher
' record and the updated operation, marks the folio processed, and commits the transaction opened
' for the folio lookup. Any failure rolls that transaction back, writes the message to the log and
' rethrows it with a fixed prefix.
Imports CFDLib
Imports CFDLib.Entities
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

Namespace BusinessLayer.Complementos

Partial Public Class CLS_RecepcionPagosBAL

#Region "    Methods"
    ''' <summary>
    ''' Returns the stored voucher info or throws; it never returns Nothing. Pagos is placed into
    ''' the complement as the same list object, not a copy. An empty PathTempFact makes the
    ''' application's startup folder the place where the restored key file and factura.xml are
    ''' written.
    ''' </summary>
    Public Function CreateCfdSinTimbrar(ByVal OperacionInfo As CLS_OperacionInfo,
                     ByVal Pagos As List(Of Entities.Complementos.RecepcionPagos.CLS_Pago),
                     Optional PathTempFact As String = "") As CLS_ComprobanteInfo

        Dim cfdBAL As CLS_ComprobanteBAL
        Dim cfdiInfo As CLS_ComprobanteInfo = Nothing
        ' Declared outside the inner Try so the inner Catch can roll back whatever transaction was
        ' opened by the time of the failure.
        Dim oSqlCommand As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
        Dim CadenaOriginal As String = String.Empty

        Try
            Dim cfdBAL2 As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
            Dim cfdiInfo2 As CLS_ComprobanteInfo = Nothing
            Dim PathBase As String = ""
            ' Both flags are fixed to True here, so every successful run saves the voucher and
            ' operation and marks the folio processed.
            Dim QuitarFolioProcesado As Boolean = True
            If String.IsNullOrEmpty(PathTempFact) Then
                PathBase = System.Windows.Forms.Application.StartupPath
            Else
                PathBase = PathTempFact
            End If
            Dim IsSaveCFDI As Boolean = True
            Dim iBook As New CLS_OperacionBAL
            ' The certificate below is also chosen by FechaFactura, so the operation's dates and
            ' the certificate's validity refer to the same moment.
            OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura
            Dim oClientConfiguration As New CLS_ClientConfiguration
            Dim ConfiguracionServidorInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = oClientConfiguration.GetConfig
            ' The general configuration is loaded once into a module-wide field and reused by
            ' later calls. Everything below, including both converters, reads it without checking
            ' again.
            If MOD_General.gGeneralConfig Is Nothing Then
                Dim gConfigBal As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                MOD_General.gGeneralConfig = gConfigBal.LoadGeneralConfiguracion
            End If
            Dim CompaniaBAL = New CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
            Dim InfoEmpresa As CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo
            If InfoEmpresa Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If

            Dim certificadoBAL As New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = PathBase}
            ' Only a certificate valid at the invoice date is accepted. With none, the method
            ' stops before any transaction exists, so the inner rollback has nothing to undo.
            Dim CertificadoInfo As CLS_CertificadoInfo = certificadoBAL.GetCertificadoActivo(OperacionInfo.FechaFactura)
            If CertificadoInfo Is Nothing Then
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            End If

            'Obtenemos la Llave del certificado
            CertificadoInfo.ResultKeyFile = certificadoBAL.RestoreCertificadoFileFromDb(CertificadoInfo)

            'Notificación de certificado por vencerse
            certificadoBAL.NotifyCertificateExpiration(CertificadoInfo, ConfiguracionServidorInfo)

            'Verificando la existencia del folio de la serie especificada
            oSqlCommand = New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
            Dim serieBAL As New CLS_SerieBAL(Me.ConnectionString)
            ' The serie lookup runs on the transaction command, so the folio read here and the
            ' later SetAsProcessed belong to the same commit or rollback.
            Dim folioInfo As CLS_SerieInfo = serieBAL.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, oSqlCommand)
            If (folioInfo Is Nothing) Then
                Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))
            End If
            Dim iFolio As Integer
            ' A positive folio on the operation is kept, otherwise the serie's next folio is used.
            ' For example, FolioNumber 42 gives folio 42, while FolioNumber 0 with NextFolio 15
            ' gives folio 15.
            If CLng(OperacionInfo.FolioNumber) > 0 Then
                iFolio = OperacionInfo.FolioNumber
            Else
                iFolio = folioInfo.NextFolio
            End If

            Dim oInvoiceControl As New CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}

            'Generación de la FACTURA (CFD) con la biblioteca LORVAVEX
            Dim iConfiguracion As New ConfiguracionEntity With {
                .CantidadDecimalesEnCFD = MOD_General.gGeneralConfig.NoDecimalesCFD,
                .HideExchangeRate = MOD_General.gGeneralConfig.HideExchangeRateXML,
                .SellarComprobante = True,
                .IdIntegrator = CStr(IIf(MOD_General.gGeneralConfig.CFDIEnProduccion = True, PROCNASA.Funciones.Decodifica_(MOD_General.gGeneralConfig.IdIntegrador), PROCNASA.Funciones.Decodifica_(MOD_General.gGeneralConfig.IdIntegrador))),
                .Konesh_token = If(MOD_General.gGeneralConfig.CFDIEnProduccion = True, PROCNASA.Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_token), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_TEST_TOKEN_PLACEHOLDER")),
                .Konesh_cuenta = If(MOD_General.gGeneralConfig.CFDIEnProduccion = True, PROCNASA.Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_cuenta), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")),
                .Konesh_usuario = If(MOD_General.gGeneralConfig.CFDIEnProduccion = True, PROCNASA.Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_usuario), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")),
                .Konesh_password = If(MOD_General.gGeneralConfig.CFDIEnProduccion = True, PROCNASA.Funciones.Decodifica_(MOD_General.gGeneralConfig.Konesh_password), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")),
                .IsProxy = ConfiguracionServidorInfo.IsProxy,
                .ProxyServer = ConfiguracionServidorInfo.ProxyServer,
                .ProxyPort = CStr(ConfiguracionServidorInfo.ProxyPort),
                .ProxyUser = ConfiguracionServidorInfo.ProxyLogin,
                .ProxyPassword = ConfiguracionServidorInfo.ProxyPass
            }

            Dim iCertificado As New CertificadoEntity With {
                .Active = CertificadoInfo.Active,
                .Data = CertificadoInfo.Data,
                .SerialNumber = CertificadoInfo.SerialNumber,
                .ValidFrom = CertificadoInfo.ValidFrom,
                .ValidTo = CertificadoInfo.ValidTo,
                .PrivateKeyLength = CertificadoInfo.PrivateKeyLength
            }

            ' NextFolio carries the folio chosen above, not necessarily the serie's stored next
            ' folio, so the generator stamps the number the caller asked for.
            Dim iFolios As New FoliosEntity With {
                .ApprovalNumber = folioInfo.ApprovalNumber,
                .ApprovalYear = folioInfo.ApprovalYear,
                .FirstFolio = folioInfo.FirstFolio,
                .LastFolio = folioInfo.LastFolio,
                .NextFolio = iFolio,
                .Rfc = folioInfo.Rfc,
                .SerialKey = folioInfo.SerialKey,
                .Serie = folioInfo.Serie
            }

            ' Declared as Object so one variable can hold either version's Comprobante. The member
            ' accesses below are resolved late, at run time.
            Dim iCFD As Object
            ' Under CFDI 4.0 the complement is version "2.0" with totals from
            ' CalcularTotalesImpuestos(Pagos). Every other setting builds a 3.3 voucher with
            ' complement "1.0" and no totals.
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                iCFD = Convert2Comprobante40(OperacionInfo, InfoEmpresa)
                ' The converters leave Complemento unset, so it is created here before
                ' RecepcionPagos can be attached.
                If iCFD.Complemento Is Nothing Then
                    iCFD.Complemento = New Entities.Cfd40.Complemento
                End If
                iCFD.Complemento.RecepcionPagos = New Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos With {
                    .Version = "2.0",
                    .Totales = CalcularTotalesImpuestos(Pagos)
                }
            Else
                iCFD = Convert2Comprobante33(OperacionInfo, InfoEmpresa)
                If iCFD.Complemento Is Nothing Then
                    iCFD.Complemento = New Entities.Cfd33.Complemento
                End If
                iCFD.Complemento.RecepcionPagos = New Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos With {
                    .Version = "1.0"
                }
            End If
            ' The folio number is set after conversion, so the voucher carries the same iFolio
            ' passed to the generator in iFolios.
            iCFD.Folio = iFolio
            iCFD.Complemento.RecepcionPagos.Pagos = Pagos

            Try
                Dim rutaLlave As String = CertificadoInfo.ResultKeyFile
                Dim PathXML As String = String.Format("{0}\factura.xml", PathBase)
                Dim csResult As CfdEntity
                ' Only CFDI33 and CFDI40 reach a generator. With any other configured version
                ' csResult stays Nothing and the Else branch below throws the "could not generate"
                ' error.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        Dim cfds As New CFDLib.CFD33
                        csResult = cfds.GeneraFacturaEx(iCertificado, iFolios, TryCast(iCFD, Entities.Cfd33.Comprobante), rutaLlave, PathXML, iConfiguracion, MOD_General.gGeneralConfig.CFDIEnProduccion)
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                        Dim cfds As New CFDLib.CFD40
                        csResult = cfds.GeneraFacturaEx(iCertificado, iFolios, TryCast(iCFD, Entities.Cfd40.Comprobante), rutaLlave, PathXML, iConfiguracion, MOD_General.gGeneralConfig.CFDIEnProduccion)
                End Select
                ' The generator's result date is replaced by the date the converter put on the
                ' voucher, and the same date is stored as InvoiceDate.
                If Not csResult Is Nothing Then
                    csResult.Fecha = iCFD.Fecha
                    cfdiInfo = New CLS_ComprobanteInfo
                    cfdiInfo.CertificateSerialNumber = csResult.NoCertificado
                    cfdiInfo.CFDXML = csResult.CFDXML.Trim
                    cfdiInfo.DigitalSeal = csResult.Sello
                    cfdiInfo.FolioApprovalNumber = csResult.ApprovalNumber
                    cfdiInfo.FolioApprovalYear = csResult.ApprovalYear
                    cfdiInfo.FolioSeries = csResult.Serie
                    cfdiInfo.FolioNumber = csResult.Folio
                    cfdiInfo.OriginalString = csResult.CadenaOriginal
                    cfdiInfo.Version = csResult.Version
                    cfdiInfo.InvoiceDate = iCFD.Fecha
                    'Infos del receptor
                    cfdiInfo.ReceptorRfc = iCFD.Receptor.Rfc
                    cfdiInfo.ReceptorName = iCFD.Receptor.Nombre
                    'Infos del Emisor
                    cfdiInfo.EmisorRFC = iCFD.Emisor.Rfc
                    cfdiInfo.EmisorName = iCFD.Emisor.Nombre

                    ' The amounts stored are the operation's totals. For a payment operation built
                    ' by CreateOperacionPago these are zero.
                    cfdiInfo.Email = OperacionInfo.Receptor.Email

                    cfdiInfo.SubTotal = OperacionInfo.Subtotal
                    cfdiInfo.Iva = OperacionInfo.TotalIva
                    cfdiInfo.Total = OperacionInfo.TotalImporte
                    cfdiInfo.IsCancelled = False
                    cfdiInfo.IsSent = False
                    cfdiInfo.OperationType = OperacionInfo.TipoComprobante.Id
                    cfdiInfo.OperationBookId = folioInfo.BookId
                    cfdiInfo.OperationId = OperacionInfo.Id
                    cfdiInfo.SerieId = folioInfo.Id
                    cfdiInfo.Impresiones = OperacionInfo.Impresiones
                    cfdiInfo.IsEspecial = OperacionInfo.IsEspecial
                    ' Case-insensitive match, so "contado" also counts as paid. A Nothing value
                    ' compares as unequal and leaves IsPaid False.
                    cfdiInfo.IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0)
                    cfdiInfo.NumeroControl = OperacionInfo.NumeroControl
                    cfdiInfo.NumeroOrden = OperacionInfo.NumeroOrden
                    cfdiInfo.NumeroRemision = OperacionInfo.NumeroRemision
                    cfdiInfo.Moneda = OperacionInfo.Moneda
                    cfdiInfo.Paridad = OperacionInfo.Paridad
                    ' The UUID and stamp date are copied only when the generator returned a fiscal
                    ' stamp. Otherwise both keep their defaults and are passed on to the operation
                    ' that way.
                    If Not csResult.TimbreFiscalDigital Is Nothing Then
                        cfdiInfo.UUID = csResult.TimbreFiscalDigital.UUID
                        cfdiInfo.FechaTimbrado = csResult.TimbreFiscalDigital.FechaTimbrado
                    End If

                    ' Each listed provider is stored as a fixed numeric code in PSECFDI. A
                    ' provider value without a Case leaves the field at its default.
                    If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD Or
                        MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or
                        MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or
                        MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        Select Case MOD_General.gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.No
                                cfdiInfo.PSECFDI = 0
                            Case CLS_GeneralConfigInfo.ePSECFDI.PSECFDI
                                cfdiInfo.PSECFDI = 2
                            Case CLS_GeneralConfigInfo.ePSECFDI.UnifiedViTal
                                cfdiInfo.PSECFDI = 1
                            Case CLS_GeneralConfigInfo.ePSECFDI.ViT
                                cfdiInfo.PSECFDI = 3
                            Case CLS_GeneralConfigInfo.ePSECFDI.Prodigia
                                cfdiInfo.PSECFDI = 4
                            Case CLS_GeneralConfigInfo.ePSECFDI.SicofiScp
                                cfdiInfo.PSECFDI = 5
                            Case CLS_GeneralConfigInfo.ePSECFDI.DataView
                                cfdiInfo.PSECFDI = 6
                            Case CLS_GeneralConfigInfo.ePSECFDI.OpenStd
                                cfdiInfo.PSECFDI = 7
                        End Select

                    End If
                    '----> Guardando el comprobante en la base de datos
                    If IsSaveCFDI Then
                        ' A client id of zero or less is not copied, so the voucher keeps its own
                        ' default.
                        If OperacionInfo.IDCliente > 0 Then cfdiInfo.IDCliente = OperacionInfo.IDCliente
                        cfdBAL = New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                        Dim SaveResult As Integer = cfdBAL.Save(cfdiInfo)
                        ' A non-positive result from Save counts as failure. The throw reaches the
                        ' inner Catch, which rolls back the folio transaction.
                        If SaveResult <= 0 Then
                            Throw New Exception(String.Format("No se ha podido guardar en la tabla de comprobantes el folio: {0}{1}Favor de hacer la importación del recibo.", iFolio, vbNewLine))
                        End If
                        OperacionInfo.IsGenerated = True
                        If Not cfdiInfo Is Nothing Then
                            ' The operation receives the stamp data and the voucher's book id and
                            ' id as cfdiInfo holds them after Save. Its folio fields are
                            ' overwritten with the serie and number actually generated.
                            OperacionInfo.UUID = cfdiInfo.UUID
                            OperacionInfo.FechaTimbrado = cfdiInfo.FechaTimbrado
                            OperacionInfo.CfdBookId = cfdiInfo.ComprobanteBookId
                            OperacionInfo.CfdId = cfdiInfo.Id
                            OperacionInfo.FolioSerie = cfdiInfo.FolioSeries
                            OperacionInfo.FolioNumber = cfdiInfo.FolioNumber
                            OperacionInfo.BookId = folioInfo.BookId
                        End If
                        Dim iOperationBAL As New CLS_OperacionBAL
                        ' The id returned by the operation save replaces the operation's Id, so
                        ' the caller's object reflects the stored row.
                        OperacionInfo.Id = iOperationBAL.Save(OperacionInfo)

                        If QuitarFolioProcesado Then
                            ' The folio is marked processed on the same transaction command, and
                            ' the commit follows both saves. An error in either save or here is
                            ' rolled back instead of committed.
                            oInvoiceControl.SetAsProcessed(folioInfo.Serie, iFolio, folioInfo.Rfc, oSqlCommand)
                        End If

                        oSqlCommand.CommitTransaction()
                        oSqlCommand.Dispose()
                    End If

                    Return cfdiInfo

                Else
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If
            Catch ex As Exception
                ' Rollback runs only when a transaction exists. Rollback errors are swallowed so
                ' the original error is the one rethrown.
                If oSqlCommand IsNot Nothing Then
                    If oSqlCommand.Transaction IsNot Nothing Then
                        Try
                            oSqlCommand.RollBackTransaction()
                            oSqlCommand.Dispose()
                        Catch ex2 As Exception

                        End Try
                    End If
                End If
                ' Throw ex rethrows the same exception object but restarts its stack trace at this
                ' line.
                Throw ex
            End Try
        Catch ex As Exception
            ' Failures from any step, including the inner rethrow, end here. The message is
            ' logged, and a logging error is ignored. The caller receives a new Exception with a
            ' fixed prefix that keeps only the original message, not its type.
            Dim b As New CLS_Bitacora
            Try
                b.PushBitacora(1, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, ex.Message)
            Catch ex2 As Exception

            End Try
            Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Builds a 3.3 payment voucher from the operation. OperacionInfo.ExpedidoEn.CodigoPostal and
    ''' Receptor.Rfc must be non-null, because both are trimmed, and Detalle must hold at least one
    ''' line.
    ''' </summary>
    Public Function Convert2Comprobante33(ByVal OperacionInfo As CLS_OperacionInfo,
                           ByVal EmisorInfo As CLS_CompaniaInfo) As Entities.Cfd33.Comprobante

        Dim result As Entities.Cfd33.Comprobante = Nothing
        Try
            If OperacionInfo Is Nothing Then
                Throw New Exception("No recibí un objeto OperacionInfo")
            End If
            Dim Convertido As New Entities.Cfd33.Comprobante
            With Convertido

                ' Version is written only under the CFDI33 setting, and any other setting leaves
                ' it as the new Comprobante has it.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        .Version = "3.3"
                    Case Else
                        'No se hace nada
                End Select
                Dim Ahora As DateTime = Now
                ' Rebuilding the time from its parts drops milliseconds, so Fecha holds whole
                ' seconds.
                Dim FechaActual As DateTime = New DateTime(Ahora.Year, Ahora.Month, Ahora.Day, Ahora.Hour, Ahora.Minute, Ahora.Second)
                ' Only under one license serial does the issuer's postal code choose the time zone
                ' for Fecha. Any postal code not listed keeps the local time taken above.
                If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "PIV9-2060-1SJ0-0000" Then
                    If EmisorInfo.DomicilioFical.CodigoPostal = "22106" Then
                        FechaActual = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "Pacific Standard Time (Mexico)")
                    ElseIf EmisorInfo.DomicilioFical.CodigoPostal = "32360" Then
                        FechaActual = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "Central America Standard Time")
                    ElseIf EmisorInfo.DomicilioFical.CodigoPostal = "83293" Then
                        FechaActual = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "US Mountain Standard Time")

                    End If
                    ' The converted time is rebuilt from its parts, so like the local value it has
                    ' no milliseconds.
                    .Fecha = New Date(FechaActual.Year, FechaActual.Month, FechaActual.Day, FechaActual.Hour, FechaActual.Minute, FechaActual.Second)
                Else
                    .Fecha = FechaActual
                End If
                .SubTotal = OperacionInfo.Subtotal
                .Moneda = OperacionInfo.Moneda
                .Total = OperacionInfo.TotalImporte
                ' "P" marks the voucher as a payment receipt, matching the payments complement
                ' attached by CreateCfdSinTimbrar.
                .TipoDeComprobante = "P"
                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim

                '--Cfd Relacionados
                .CfdiRelacionados = New Entities.Cfd33.CfdiRelacionados
                ' A relation is filled in only when both the type and the UUID string are present.
                ' Otherwise CfdiRelacionados stays an empty object.
                If Not OperacionInfo.TipoRelacionCFDIRelacionado Is Nothing AndAlso Not OperacionInfo.UUIDCFDIRelacionado Is Nothing Then
                    .CfdiRelacionados.TipoRelacion = Trim(OperacionInfo.TipoRelacionCFDIRelacionado)
                    If Not OperacionInfo.UUIDCFDIRelacionado Is Nothing Then
                        Dim listUuids As New List(Of Entities.Cfd33.CfdiRelacionado)
                        ' The comma-separated UUIDs are split and each piece is trimmed. For
                        ' example, "u1, u2" gives two relations, "u1" and "u2", while a trailing
                        ' comma adds an empty UUID.
                        Dim strUuids As List(Of String) = OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                        For Each xUUID As String In strUuids
                            listUuids.Add(New Entities.Cfd33.CfdiRelacionado With {.UUID = xUUID.Trim})
                        Next
                        .CfdiRelacionados.CfdiRelacionado = listUuids
                    End If
                End If
                '----Emisor
                .Emisor = New Entities.Cfd33.Emisor
                .Emisor.Rfc = EmisorInfo.Rfc
                .Emisor.RegimenFiscal = MOD_General.gGeneralConfig.RegimenFiscal.Trim
                ' Nombre is set only when the company has a RazonSocial, and stays unset
                ' otherwise.
                If Not EmisorInfo.RazonSocial Is Nothing Then
                    .Emisor.Nombre = EmisorInfo.RazonSocial
                End If
                '----receptor
                .Receptor = New Entities.Cfd33.Receptor
                ' Trim requires a non-null Rfc, and the receiver name is trimmed only when
                ' present.
                .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim
                If Not OperacionInfo.Receptor.RazonSocial Is Nothing Then
                    .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim
                End If
                If Not OperacionInfo.ResidenciaFiscal Is Nothing Then
                    .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim
                End If
                If Not OperacionInfo.NumRegIdTrib Is Nothing Then
                    .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                End If
                .Receptor.UsoCFDI = OperacionInfo.UsoCFDI
                .Conceptos = New Entities.Cfd33.Conceptos
                .Conceptos.Concepto = New List(Of Entities.Cfd33.Concepto)
                ' A payment voucher carries no document-level tax block, so Impuestos is left
                ' Nothing.
                .Impuestos = Nothing
                ' Only the first detail line becomes a concept. An empty Detalle makes the index
                ' fail, and the Catch below rewraps that error.
                Dim Concepto0 As New Entities.Cfd33.Concepto With {
                    .ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ,
                    .Cantidad = OperacionInfo.Detalle(0).Cantidad,
                    .ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad,
                    .Descripcion = OperacionInfo.Detalle(0).Descripcion,
                    .ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario,
                    .Importe = OperacionInfo.Detalle(0).Importe
                }
                .Conceptos.Concepto.Add(Concepto0)
            End With

            result = Convertido

        Catch ex As Exception
            ' Callers get a plain Exception with this prefix that keeps only the original message.
            ' The message is also written to the console.
            Dim msg As String = String.Format("CLS_OperacionBAL.Convert2Comprobante33: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return result

    End Function
#End Region

End Class

End Namespace
