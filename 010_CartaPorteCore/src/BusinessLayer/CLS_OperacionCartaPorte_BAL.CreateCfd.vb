' Issues one CFDI invoice for a carta porte operation. It first checks for an earlier CFD, then
' loads the company, the active certificate, the serie and folio, and the generation settings. It
' converts the operation into a CFDI 3.3 or 4.0 comprobante with its carta porte complement, seals
' it through CFDLib, and sends it for stamping when the serie requires it. It then builds a
' CLS_ComprobanteInfo record from the result and, when asked, saves it, commits, and writes the
' outcome back to the operation. All database work that takes the shared
' CLS_SqlCommandWithTransaction runs in one transaction. Any failure rolls that transaction back
' and rethrows the error with a method-name prefix.
Imports System.Data.SqlClient
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace BusinessLayer
    Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "Miembros de CLS_OperacionCartaPorte_BAL"

        ''' <summary>
        ''' Crea CFD utilizando LIBRERIA LORVAVEX SAT 2.0
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary(ByVal operacion_info As CLS_OperacionInfo,
            ByVal addenda_info As CLS_AddendaInfo,
            ByVal save_comprobante As Boolean,
            ByVal verify_existing_comprobante As Boolean,
            ByVal user_invoice_control As Boolean,
            ByVal regresa_comprobante_existente As Boolean _
        ) As CLS_ComprobanteInfo

            ' Holds the value the method returns: either the earlier comprobante found during
            ' verification, or the new record built after generation.
            Dim comprobante_info As CLS_ComprobanteInfo = Nothing
            ' One transaction is shared by concept generation, the detail reload, the serie
            ' lookup, folio control, the invoice reservation and the save. It is committed only in
            ' the save path and rolled back in either Catch. The Finally disposes it on every
            ' exit, including the early return.
            Dim sql_command_with_transaction As CLS_SqlCommandWithTransaction = Nothing
            ' Collects the message from a failed addenda step without stopping generation. The
            ' second addenda block overwrites any message from the first. It is thrown only after
            ' the commit, and only when save_comprobante is True.
            Dim mensajeError As String = String.Empty

            Try
                ' Opened before any other work so that the concept rows created below and the
                ' later folio reservation and save all share the same transaction.
                sql_command_with_transaction = New CLS_SqlCommandWithTransaction(ConnectionString)

                ' Only operations whose TipoCfd is Pago get concepts built from their mercancías
                ' before the prefactura check and the conversion.
                If operacion_info.TipoComprobante.TipoCfd = TypeCFD.Pago Then

                    'generar conceptos del match de mercancia para poder generar CFDI's de carta porte
                    Me.m_ComprobanteCartaPorte_DAL.CartaPorteMercanciasAConceptos(operacion_info.BookId, operacion_info.Id, sql_command_with_transaction)

                    ' Details the caller already supplied are kept. A reload happens only when the
                    ' list is missing or has no items.
                    If operacion_info.Detalle Is Nothing OrElse operacion_info.Detalle.Count <= 0 Then
                        ' Passing the same transaction lets the reload read the concept rows just
                        ' written above, before anything is committed.
                        operacion_info.Detalle = GetOperacionDetalles(operacion_info.BookId, operacion_info.Id, sql_command_with_transaction)
                    End If
                End If

                '05/02/2019 - Se verifica que la prefactura se encuentre validada correctamente
                '---------------------------------------------------------------------------------------------------
                If Not EsPrefacturaValida(operacion_info) Then
                    ' The outer Catch wraps this message with the method-name prefix and rolls
                    ' back the transaction, which undoes the concept generation above.
                    Throw New Exception("No es posible generar el CFD debido a que su prefactura no es válida.")
                End If
                '---------------------------------------------------------------------------------------------------
                Me.m_ComprobanteCartaPorte_DAL.SetOperacionCartaPorteId(operacion_info.BookId, operacion_info.Id)

                ' May be Nothing. In that case no carta porte complement is attached to the
                ' comprobante, and the IdCCP update after saving is skipped.
                Dim info_carta_porte As CLS_ComplementoCartaPorte_Info = GetOperacionCartaPorte(operacion_info.BookId, operacion_info.Id)

                ' Used here only for the existence lookup. A fresh instance is created just before
                ' the save.
                Dim UI_ComprobanteCartaPorteBAL As New CLS_ComprobanteCartaPorte_BAL
                UI_ComprobanteCartaPorteBAL.ConnectionString = ConnectionString

                If verify_existing_comprobante Then
                    ' The lookup runs only when verification is requested, so with the flag off,
                    ' comprobante_info stays Nothing and a new CFD is always generated.
                    comprobante_info = UI_ComprobanteCartaPorteBAL.GetComprobante(operacion_info.FolioSerie, operacion_info.Id, 12)
                End If

                ' A comprobante that is still active is returned at once with a marked control
                ' number. A cancelled one only passes its cancelled flag to the operation, and a
                ' new CFD is generated with the same settings.
                If verify_existing_comprobante AndAlso comprobante_info IsNot Nothing Then
                    ' Si ya existe se aprovecha la infraestructura de verificación ya que regresa el comprobante generado anteriormente.

                    If Not comprobante_info.IsCancelled Then

                        '09/08/2018: Se Cambia para evitar impresión de facturas existentes 
                        comprobante_info.NumeroControl = String.Format("***{0}***", comprobante_info.NumeroControl)

                        If verify_existing_comprobante AndAlso comprobante_info IsNot Nothing Then
                            ' Si ya existe se actualizan los datos y se regresa el que ya existe.

                            operacion_info.FolioSerie = comprobante_info.FolioSeries
                            ' The operation's folio fields are synced to the stored comprobante,
                            ' so the caller sees the folio that was actually issued earlier.
                            operacion_info.FolioNumber = comprobante_info.FolioNumber
                            operacion_info.InvoiceDate = comprobante_info.InvoiceDate

                            ' This early return skips sealing, saving and the commit. The Finally
                            ' still disposes the transaction.
                            Return comprobante_info

                        End If

                    Else
                        ' A cancelled flag set here has later effects: it skips the invoice
                        ' reservation and is copied onto the comprobante object after sealing.
                        operacion_info.IsCancelled = comprobante_info.IsCancelled
                    End If

                End If

                Dim bal As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                ' These settings supply the proxy values passed to the generation library and are
                ' also given to the certificate-expiration notice.
                Dim configInfoESTUDER As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = bal.GetConfig()

                Dim CFDI_GeneralConfigBAL As New CLS_GeneralConfig_BAL
                CFDI_GeneralConfigBAL.ConnectionString = ConnectionString
                ' The general configuration also supplies the CFDI version, the decimals, the
                ' production flag, RegimenFiscal and whether the CFDI is sent on after stamping.
                Dim config_general As CLS_GeneralConfig_Info = CFDI_GeneralConfigBAL.GetGeneralConfig()
                ' PSECFDI is forced to CFDiD in memory right after loading. It may be replaced
                ' later by the provider looked up by RFC, and is then saved back.
                config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDiD

                Dim companiabal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                companiabal.ConnectionString = ConnectionString
                ' Se obtiene la compañia
                Dim compania As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = companiabal.GetCompaniaInfo()

                ' The company is required by both the 3.3 and the 4.0 conversion below, so
                ' generation stops here without it.
                If compania Is Nothing Then
                    Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                End If

                ' si no existe la carpeta temporal que provee el llamante se crea.
                If Not IO.Directory.Exists(TempPath) Then
                    ' TempPath receives the key file restored from the database and the
                    ' factura.xml written during sealing.
                    IO.Directory.CreateDirectory(TempPath)
                End If

                'Obtener datos del certificado activo
                Dim certificado_bal As New CLS_CertificadoBAL()
                certificado_bal.ConnectionString = ConnectionString
                certificado_bal.TempPath = TempPath

                ' The certificate is chosen by the operation's InvoiceDate, not by the current
                ' date.
                Dim certificado_info As CLS_CertificadoInfo = certificado_bal.GetCertificadoActivo(operacion_info.InvoiceDate)

                If certificado_info Is Nothing Then
                    Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                End If

                ' The restored key file path is kept on the certificate and later passed to the
                ' sealing call as key_file.
                certificado_info.ResultKeyFile = certificado_bal.RestoreCertificadoFileFromDb(certificado_info)

                ' Se checa si existe cerificado próximo a expirar
                certificado_bal.NotifyCertificateExpiration(certificado_info, configInfoESTUDER)

                'Obtener siguiente folio que se va a utilizar
                Dim operacion_dao As New CLS_OperacionDAO
                operacion_dao.ConnectionString = ConnectionString

                Dim serie_info As CLS_SerieInfo =
                    (New CLS_SerieBAL With {
                        .ConnectionString = ConnectionString
                    }).GetSerieFolio(operacion_info.FolioSerie, operacion_info.FolioNumber, sql_command_with_transaction, False)

                If serie_info Is Nothing Then
                    ' Thrown when no serie matches operacion_info.FolioSerie; the message includes
                    ' the serie that was searched for.
                    Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", operacion_info.FolioSerie))
                End If

                ' Verificar Foliacion de 3.3
                Dim __FoliosControlBAL As New CLS_FoliosControlBAL
                __FoliosControlBAL.ConnectionString = ConnectionString
                Dim foliosInfo As New CLS_FoliosControlInfo
                ' For CFDI 3.3 and 4.0, availability is checked against purchased folios. For
                ' example, 100 purchased and 100 consumed still passes, while 101 consumed fails.
                ' Older versions use the serie's FirstFolio–LastFolio range check further down
                ' instead.
                If config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    foliosInfo = __FoliosControlBAL.GetFoliosControl(sql_command_with_transaction)
                    If foliosInfo Is Nothing OrElse foliosInfo.FolioConsumidos > foliosInfo.FoliosComprados Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", operacion_info.FolioSerie))
                    End If
                End If

                ' The folio comes from the operation when it is positive; this is how a number
                ' already assigned for related CFDIs is kept. Otherwise the serie's NextFolio is
                ' used; for example, a FolioNumber of 0 takes the serie's next folio.
                Dim folio As Long
                If CDbl(operacion_info.FolioNumber) > 0 Then    '31/07/2018 - Nuevo control para relaciones entre CFDI
                    folio = CLng(operacion_info.FolioNumber)
                Else
                    folio = serie_info.NextFolio
                End If
                'Inserta una Reserva en la tabla FoliosAnuladosSat

                Dim invoiceControlBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL
                invoiceControlBAL.ConnectionString = ConnectionString
                If user_invoice_control And Not operacion_info.IsCancelled Then
                    ' The reservation is written inside the transaction. It is marked as processed
                    ' only in the save path, so a rollback discards both together.
                    invoiceControlBAL.Insert(serie_info.Serie, folio, serie_info.Rfc, sql_command_with_transaction)
                End If

                'Establecer el numero de decimales por tipo de moneda que se va a mostrar en el CFD
                Dim decimales_moneda As Integer = New CLS_CFDIMonedaBAL().Decimales(operacion_info.Moneda)

                'Establecer el numero de decimales a nivel tabla de configuración que se va a mostrar en el CFD
                Dim decimales_config As Integer = config_general.NoDecimalesCFD
                ' A configured value of zero or less falls back to 2 decimals in the CFD.
                If decimales_config <= 0 Then
                    decimales_config = 2
                End If

                Dim factura_facturak_config_info As New CFDLib.Entities.ConfiguracionEntity()
                factura_facturak_config_info.CantidadDecimalesEnCFD = decimales_config
                factura_facturak_config_info.CantidadDecimalesPorMoneda = decimales_moneda
                factura_facturak_config_info.HideExchangeRate = config_general.HideExchangeRateXML
                ' Sealing is on by default. It is switched off further down when the serie's
                ' TimbraFactura is "N".
                factura_facturak_config_info.SellarComprobante = True
                factura_facturak_config_info.IdIntegrator = ""
                factura_facturak_config_info.SendToMinetra = config_general.SendCFDIToMinetra
                factura_facturak_config_info.IsProxy = configInfoESTUDER.IsProxy
                factura_facturak_config_info.ProxyServer = configInfoESTUDER.ProxyServer
                factura_facturak_config_info.ProxyPort = configInfoESTUDER.ProxyPort
                factura_facturak_config_info.ProxyUser = configInfoESTUDER.ProxyLogin
                factura_facturak_config_info.ProxyPassword = configInfoESTUDER.ProxyPass

                If operacion_info.Moneda = "JPY" Then
                    ' JPY forces 0 decimals in the CFD whatever the configuration says.
                    ' CantidadDecimalesPorMoneda keeps the value read for the currency.
                    factura_facturak_config_info.CantidadDecimalesEnCFD = 0
                End If

                Dim certificado_facturak_info As CFDLib.Entities.CertificadoEntity

                ' PAC credentials are read only in production, and only when PSECFDI is one of the
                ' three listed providers. A missing credential record then stops generation.
                If config_general.EnProduccion Then
                    Dim configuracionPacBAL As CLS_ConfiguracionPacBAL
                    Dim InfoCofiguracionPacInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_ConfiguracionPacInfo
                    Select Case config_general.PSECFDI
                        Case CLS_GeneralConfigInfo.ePSECFDI.iSed, CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne, CLS_GeneralConfigInfo.ePSECFDI.TFactura
                            configuracionPacBAL = New CLS_ConfiguracionPacBAL
                            InfoCofiguracionPacInfo = configuracionPacBAL.GetConfiguracionPAC()
                            If InfoCofiguracionPacInfo IsNot Nothing Then
                                factura_facturak_config_info.UsuarioPAC = InfoCofiguracionPacInfo.Usuario
                                factura_facturak_config_info.PasswordPAC = InfoCofiguracionPacInfo.Password
                            Else
                                Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                            End If
                    End Select
                End If

                ' The active certificate's data is copied field by field into the library's
                ' certificate entity used for sealing.
                certificado_facturak_info = New CFDLib.Entities.CertificadoEntity()
                certificado_facturak_info.Active = certificado_info.Active
                certificado_facturak_info.Data = certificado_info.Data
                certificado_facturak_info.SerialNumber = certificado_info.SerialNumber
                certificado_facturak_info.ValidFrom = certificado_info.ValidFrom
                certificado_facturak_info.ValidTo = certificado_info.ValidTo
                certificado_facturak_info.PrivateKeyLength = certificado_info.PrivateKeyLength

                Dim foliosEntity As New CFDLib.Entities.FoliosEntity()
                With foliosEntity

                    .ApprovalNumber = serie_info.ApprovalNumber
                    .ApprovalYear = serie_info.ApprovalYear
                    .FirstFolio = serie_info.FirstFolio
                    .LastFolio = serie_info.LastFolio
                    ' NextFolio gets the folio chosen above rather than the serie's stored next
                    ' value, so an explicit folio from the operation reaches the sealed CFD.
                    .NextFolio = folio
                    .Rfc = serie_info.Rfc
                    .SerialKey = serie_info.SerialKey
                    .Serie = serie_info.Serie

                    ' The range check applies only to versions other than 3.3 and 4.0. For
                    ' example, with LastFolio 500, folio 501 throws.
                    If config_general.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso config_general.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        If .NextFolio > .LastFolio Then
                            Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", serie_info.Serie))
                        End If
                    End If
                End With

                Dim operacion_bal As New CLS_OperacionBAL
                operacion_bal.ConnectionString = ConnectionString
                operacion_bal.TempPath = TempPath

                ' Confirmar paridad por si no se traía.
                If operacion_info.Paridad <= 0 Then
                    ' Amounts are multiplied by Paridad when the record is built, so a missing
                    ' value of 0 becomes 1 and leaves amounts unchanged.
                    operacion_info.Paridad = 1
                End If

                'Validar la versión del CFDI que esta definida en la configuración
                Dim comprobante As Object
                ' comprobante is declared As Object. Later member accesses such as Emisor.RFC,
                ' Fecha and PeriodicidadSAT are therefore resolved at run time by VB late binding,
                ' on whichever version's type was created here.
                Select Case config_general.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                        comprobante = operacion_bal.Convert2Comprobante33(operacion_info, compania, addenda_info)

                        ' The emitter's RegimenFiscal from the general configuration replaces
                        ' whatever the conversion set.
                        CType(comprobante, CFDLib.Entities.Cfd33.Comprobante).Emisor.RegimenFiscal = config_general.RegimenFiscal

                        If info_carta_porte IsNot Nothing Then
                            ' The Complemento is created only if the conversion left it empty, so
                            ' any complement content it already built is kept.
                            If CType(comprobante, CFDLib.Entities.Cfd33.Comprobante).Complemento Is Nothing Then
                                CType(comprobante, CFDLib.Entities.Cfd33.Comprobante).Complemento = New CFDLib.Entities.Cfd33.Complemento
                            End If
                            ' CFDI 3.3 carries the carta porte 2.0 complement.
                            CType(comprobante, CFDLib.Entities.Cfd33.Comprobante).Complemento.CartaPorte20 = ConvertToComprobanteCartaPorte20(info_carta_porte)
                        End If

                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                        comprobante = operacion_bal.Convert2Comprobante40(operacion_info, compania, addenda_info)

                        CType(comprobante, CFDLib.Entities.Cfd40.Comprobante).Emisor.RegimenFiscal = config_general.RegimenFiscal

                        If info_carta_porte IsNot Nothing Then
                            If CType(comprobante, CFDLib.Entities.Cfd40.Comprobante).Complemento Is Nothing Then
                                CType(comprobante, CFDLib.Entities.Cfd40.Comprobante).Complemento = New CFDLib.Entities.Cfd40.Complemento
                            End If
                            ' CFDI 4.0 carries the carta porte 3.1 complement. Its IdCCP is read
                            ' back after saving.
                            CType(comprobante, CFDLib.Entities.Cfd40.Comprobante).Complemento.CartaPorte31 = ConvertToComprobanteCartaPorte31(info_carta_porte)

                        End If

                    Case Else
                        ' Any configured version other than CFDI 3.3 or 4.0 stops generation here,
                        ' before any CFD is sealed.
                        Throw New Exception("Operación no soportada para la versión de CFDI configurada. Verifique su configuración. (Versión requerida: CFDI v3.3)")

                End Select

                ' Runs after the conversion and before sealing, so any change it makes to
                ' foliosEntity or operacion_info reaches the generation step.
                GetModificacionesEspecialesXCliente(comprobante.Emisor.RFC, serie_info.Serie, foliosEntity, operacion_info)

                'GENERACION DE CFD
                If serie_info.TimbraFactura = "N" Then factura_facturak_config_info.SellarComprobante = False
                ' Failures from here on are first rolled back in the inner Catch, then rethrown to
                ' the outer Catch, which adds the method-name prefix.
                Try
                    Dim key_file As String = certificado_info.ResultKeyFile
                    ' The generation library writes the sealed XML to this fixed file name inside
                    ' TempPath.
                    Dim xml_file As String = IO.Path.Combine(TempPath, "factura.xml")

                    Dim cfd_info As CFDLib.Entities.CfdEntity = Nothing

                    ' Each version's generator takes the certificate, the folios, the comprobante,
                    ' the key file path, the output path and the configuration, and returns the
                    ' sealed result.
                    Select Case config_general.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            cfd_info = New CFDLib.CFD33().GeneraFacturaEx(certificado_facturak_info, foliosEntity, CType(comprobante, CFDLib.Entities.Cfd33.Comprobante),
                                                                      key_file, xml_file, factura_facturak_config_info, config_general.EnProduccion)
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            cfd_info = New CFDLib.CFD40().GeneraFacturaEx(certificado_facturak_info, foliosEntity, CType(comprobante, CFDLib.Entities.Cfd40.Comprobante),
                                                                      key_file, xml_file, factura_facturak_config_info, config_general.EnProduccion)

                        Case Else
                            cfd_info = New CFDLib.CFD33().GeneraFacturaEx(certificado_facturak_info, foliosEntity, CType(comprobante, CFDLib.Entities.Cfd33.Comprobante),
                                                                      key_file, xml_file, factura_facturak_config_info, config_general.EnProduccion)

                    End Select

                    ' The result gets the comprobante's date so the saved record and the CFD
                    ' agree.
                    cfd_info.Fecha = comprobante.Fecha
                    comprobante.IsCancelled = operacion_info.IsCancelled

                    '09/10/2018 - Manejo de Proveedor de addenda
                    Try
                        ' Addendas with AddendaComplemento = 1 are applied before stamping; all
                        ' others are applied after it. TipoComprobante 0 matches every operation
                        ' type, and any other value must equal TipoOperacion. A failure is
                        ' recorded in mensajeError instead of being thrown.
                        If addenda_info IsNot Nothing AndAlso addenda_info.AddendaComplemento = 1 Then
                            If addenda_info.TipoComprobante = 0 OrElse addenda_info.TipoComprobante = operacion_info.TipoComprobante.TipoOperacion Then ' 25/11/2019
                                operacion_bal.GetAddendaToCfd(cfd_info, operacion_info, addenda_info)
                            End If
                        End If
                    Catch ex As Exception
                        mensajeError = ex.Message
                    End Try

                    '---GENERADCION DE COMPROBANTES PARA EL SAT 2017 -----'
                    If serie_info.TimbraFactura = "S" Then
                        Dim pacnombre As String
                        ' The provider is looked up by the emitter's RFC, trimmed and converted to
                        ' upper case.
                        pacnombre = New CLS_FacturakServiceProxy().GetPACByRFC(comprobante.Emisor.RFC.Trim.ToUpper)
                        ' When a provider is returned, it is mapped to a PSECFDI value and saved
                        ' in the general configuration. The record built later copies PSECFDI from
                        ' that same configuration.
                        If Not pacnombre = CLS_PAC_BAL.ePAC.Ninguno Then
                            Select Case pacnombre
                                Case CLS_PAC_BAL.ePAC.SW

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDiD

                                Case CLS_PAC_BAL.ePAC.InvoiceOneV1

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne

                                Case CLS_PAC_BAL.ePAC.DigiCFD

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.iSed

                                Case CLS_PAC_BAL.ePAC.GECE

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.GECE

                                Case CLS_PAC_BAL.ePAC.MasterDigital

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Fiel

                                Case CLS_PAC_BAL.ePAC.TFactura

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.TFactura

                                Case CLS_PAC_BAL.ePAC.Finkok

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Finkok

                                Case CLS_PAC_BAL.ePAC.Publiancy6

                                    config_general.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Publiancy

                            End Select
                            CFDI_GeneralConfigBAL.Save(config_general)
                        End If

                        Dim xml As String
                        ' The sealed XML is kept before stamping because the stamping call may
                        ' return only the stamp fragment, which must then be put back into this
                        ' document.
                        xml = cfd_info.CFDXML

                        If (config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                            Dim tmpObject As Object
                            Select Case config_general.CFDVersion
                                Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                                    tmpObject = New CFDLib.CFD33
                                Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                                    tmpObject = New CFDLib.CFD40
                                Case Else
                                    tmpObject = New CFDLib.CFD3()
                            End Select

                            ' Every PSECFDI value falls to Case Else, so credentials are always
                            ' read for CFDiD.
                            Dim credentials As CFDLib.PacService.CLS_Credentials_Info = Nothing
                            Select Case config_general.PSECFDI
                                Case Else
                                    credentials = CLS_PAC_BAL.GetPacCredentials(CLS_GeneralConfigInfo.ePSECFDI.CFDiD)
                            End Select

                            ' The call is late-bound on the version-specific object. Its result
                            ' replaces cfd_info, which from here on holds the stamped data.
                            cfd_info = tmpObject.CertifyInvoiceWithInvoiceOne(comprobante, cfd_info, factura_facturak_config_info,
                                                              credentials.Username,
                                                              credentials.Password,
                                                              config_general.EnProduccion,
                                                              LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode,
                                                              LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)

                        End If

                        ' When only the stamp comes back, it is inserted into the sealed XML. For
                        ' example, "…</cfdi:Comprobante>" with "<tfd:TimbreFiscalDigital …/>"
                        ' becomes "…<cfdi:Complemento><tfd:TimbreFiscalDigital
                        ' …/></cfdi:Complemento></cfdi:Comprobante>".
                        If cfd_info.CFDXML.StartsWith("<tfd:") Then
                            cfd_info.CFDXML = xml.Replace("</cfdi:Comprobante>",
                                String.Format("<cfdi:Complemento>{0}</cfdi:Complemento></cfdi:Comprobante>", cfd_info.CFDXML))
                        End If

                    End If
                    'ADDENDA----------------22/11/2018-------

                    Try
                        ' Addendas that are not complements are added after stamping, with the
                        ' same rule for matching the operation type.
                        If addenda_info IsNot Nothing AndAlso addenda_info.AddendaComplemento <> 1 Then
                            If (addenda_info.TipoComprobante = 0 OrElse addenda_info.TipoComprobante = operacion_info.TipoComprobante.TipoOperacion) Then ' 25/11/2019
                                operacion_bal.GetAddendaToCfd(cfd_info, operacion_info, addenda_info)
                            End If
                        End If
                    Catch ex As Exception
                        mensajeError = ex.Message
                    End Try

                    ' A Nothing result means no CFD was produced; the Else branch then throws, and
                    ' the transaction is rolled back.
                    If cfd_info IsNot Nothing Then

                        ' A new record is built every time, including when a cancelled earlier
                        ' comprobante was found during verification.
                        comprobante_info = New CLS_ComprobanteInfo ' Si existe se obtiene por que ya existe y si no se crea nuevo para poder actualizarle su estado

                        With comprobante_info
                            '13/05/2019 - Se respalda la información en la tabla comprobante
                            .CertificateSerialNumber = cfd_info.NoCertificado
                            ' Leading and trailing whitespace is removed from the XML before it is
                            ' stored.
                            .CFDXML = cfd_info.CFDXML.Trim
                            .DigitalSeal = cfd_info.Sello
                            .FolioApprovalNumber = cfd_info.ApprovalNumber
                            .FolioApprovalYear = cfd_info.ApprovalYear
                            .FolioSeries = cfd_info.Serie
                            .FolioNumber = cfd_info.Folio
                            .OriginalString = cfd_info.CadenaOriginal
                            .Version = cfd_info.Version
                            .PeriodicidadSAT = comprobante.PeriodicidadSAT
                            .Anio = comprobante.AnioSAT
                            .Meses = comprobante.MesesSAT
                            .Exportacion = comprobante.ExportacionSAT
                            If operacion_info.Paridad <= 0 Then
                                operacion_info.Paridad = 1
                            End If
                            .InvoiceDate = comprobante.Fecha
                            .ReceptorRfc = comprobante.Receptor.RFC
                            .ReceptorName = comprobante.Receptor.Nombre
                            .EmisorRFC = comprobante.Emisor.RFC
                            .EmisorName = comprobante.Emisor.Nombre
                            .FacAtrAdquirente = comprobante.Emisor.FacAtrAdquirente
                            .Email = operacion_info.Receptor.Email

                            'Al convertir en CFDI se esta multiplicando por el tipo de cambio, que es 1 si no traía paridad.
                            .Descuento = ((comprobante.Descuento) * operacion_info.Paridad)
                            ' Tax, subtotal and total are taken from the comprobante and
                            ' multiplied by Paridad.
                            .Iva = ((comprobante.Impuestos.TotalImpuestosTraslados) * operacion_info.Paridad)
                            ' Retentions are copied from the operation without being multiplied by
                            ' Paridad.
                            .IvaRetenido = operacion_info.IvaRetenido
                            .IsrRetenido = operacion_info.IsrRetenido
                            .SubTotal = ((comprobante.SubTotal) * operacion_info.Paridad)
                            .Descuento = operacion_info.DescuentoImporte
                            ' For example, with Paridad 20 and a comprobante Total of 100, the
                            ' stored Total is 2000.
                            .Total = ((comprobante.Total) * operacion_info.Paridad)
                            ' The new record always starts as not cancelled and not sent, even
                            ' when the operation carries a cancelled flag.
                            .IsCancelled = False
                            .IsSent = False
                            .OperationType = operacion_info.TipoComprobante.Id
                            ' The record takes its book from the serie, not from the operation.
                            ' The operation's BookId is aligned to it after saving.
                            .OperationBookId = serie_info.BookId
                            .OperationId = operacion_info.Id
                            .SerieId = serie_info.Id
                            .Impresiones = operacion_info.Impresiones


                            .IsEspecial = operacion_info.IsEspecial
                            ' Only a payment condition equal to "CONTADO", ignoring case, marks
                            ' the record as paid. For example, "contado" gives True and "Contado
                            ' 30 días" gives False.
                            .IsPaid = String.Compare(operacion_info.CondicionesPago, "CONTADO", True) = 0
                            .NumeroControl = operacion_info.NumeroControl
                            .NumeroOrden = operacion_info.NumeroOrden
                            .NumeroRemision = operacion_info.NumeroRemision
                            .Departamento = operacion_info.Departamento
                            .Moneda = operacion_info.Moneda
                            .Paridad = operacion_info.Paridad
                            .LugarExpedicion = comprobante.LugarExpedicion
                        End With

                        'info_de_aduana
                        comprobante_info = operacion_bal.InfoAduanaInBookCFDs(comprobante_info, operacion_info) ' 19/02/2019

                        With comprobante_info
                            ' Stamp fields are filled only when stamping produced a
                            ' TimbreFiscalDigital, so unstamped series keep them empty.
                            If cfd_info.TimbreFiscalDigital IsNot Nothing Then

                                If config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                                    .UUID = cfd_info.TimbreFiscalDigital.UUID
                                    .FechaTimbrado = cfd_info.TimbreFiscalDigital.FechaTimbrado
                                    .CertificadoSAT = cfd_info.TimbreFiscalDigital.noCertificadoSAT
                                    .DigitalSealSAT = cfd_info.TimbreFiscalDigital.selloSAT
                                    ' The amount in words uses the Total already multiplied by
                                    ' Paridad.
                                    .TotalEnLetras = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(comprobante_info.Total)
                                    .TimbreDigital = cfd_info.TimbreFiscalDigital.selloSAT
                                    ' Example result:
                                    ' "||1.0|<UUID>|2020-01-31T12:00:00|<selloCFD>|<noCertificadoSAT>||",
                                    ' with the stamping time in the yyyy-MM-ddTHH:mm:ss format.
                                    .OriginalStringSAT = String.Format("||{0}|{1}|{2}|{3}|{4}||", "1.0",
                                        cfd_info.TimbreFiscalDigital.UUID,
                                        cfd_info.TimbreFiscalDigital.FechaTimbrado.ToString("yyyy-MM-ddTHH:mm:ss"),
                                        cfd_info.TimbreFiscalDigital.selloCFD,
                                        cfd_info.TimbreFiscalDigital.noCertificadoSAT)

                                End If

                            End If

                            .ClaveCliente = operacion_info.Receptor.ClaveCliente

                            ' IDCliente is copied only when positive; otherwise the record keeps
                            ' its default.
                            If operacion_info.IDCliente > 0 Then
                                .IDCliente = operacion_info.IDCliente
                            End If

                            If config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or config_general.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                                ' The provider is copied onto the record. A PSECFDI value with no
                                ' case here, such as InvoiceOne, leaves the record's value
                                ' unchanged.
                                Select Case config_general.PSECFDI

                                    Case CLS_GeneralConfigInfo.ePSECFDI.NONE
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.NONE
                                    Case CLS_GeneralConfigInfo.ePSECFDI.DigiCFD
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.DigiCFD
                                    Case CLS_GeneralConfigInfo.ePSECFDI.GECE
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.GECE
                                    Case CLS_GeneralConfigInfo.ePSECFDI.iSed
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.iSed
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Fiel
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Fiel
                                    Case CLS_GeneralConfigInfo.ePSECFDI.TFactura
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.TFactura
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Finkok
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Finkok
                                    Case CLS_GeneralConfigInfo.ePSECFDI.Publiancy
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Publiancy
                                    Case CLS_GeneralConfigInfo.ePSECFDI.CFDiD
                                        .PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDiD
                                End Select

                            End If

                            ' ESTATUS DE RELACION
                            If Not String.IsNullOrWhiteSpace(operacion_info.TipoRelacionCFDIRelacionado) Then
                                ' Any non-blank relation type marks the record as having related
                                ' CFDIs.
                                .EstatusRelacion = True
                            End If

                        End With


                        ' Without save_comprobante, nothing is committed, mensajeError is not
                        ' thrown, and the unsaved record is returned after the Finally disposes
                        ' the transaction.
                        If save_comprobante Then

                            If String.IsNullOrWhiteSpace(serie_info.Serie) Then
                                ' A blank serie is stored as an empty string rather than as
                                ' whatever the library returned.
                                comprobante_info.FolioSeries = ""
                            End If

                            UI_ComprobanteCartaPorteBAL = New CLS_ComprobanteCartaPorte_BAL
                            UI_ComprobanteCartaPorteBAL.ConnectionString = ConnectionString

                            ' The save and the reservation update that follows use the same
                            ' transaction, so they commit together.
                            UI_ComprobanteCartaPorteBAL.Save(comprobante_info, sql_command_with_transaction, DateTime.MinValue)

                            If user_invoice_control Then
                                ' This marks the reservation inserted earlier for the same serie,
                                ' folio and RFC.
                                invoiceControlBAL.SetAsProcessed(serie_info.Serie, folio, serie_info.Rfc,
                                                                 sql_command_with_transaction)
                            End If

                            ' The commit comes before the operation status update and the carta
                            ' porte update, which do not take the transaction.
                            sql_command_with_transaction.CommitTransaction()
                            sql_command_with_transaction.Dispose()

                            ' The operation gets its values from the record after Save, so
                            ' anything Save set, such as ComprobanteBookId or Id, is carried back
                            ' to the caller.
                            operacion_info.FolioSerie = comprobante_info.FolioSeries
                            operacion_info.FolioNumber = comprobante_info.FolioNumber
                            operacion_info.InvoiceDate = comprobante_info.InvoiceDate
                            operacion_info.CfdBookId = comprobante_info.ComprobanteBookId
                            operacion_info.CfdId = comprobante_info.Id
                            operacion_info.UUID = comprobante_info.UUID
                            operacion_info.FechaTimbrado = comprobante_info.FechaTimbrado
                            operacion_info.IsPaid = comprobante_info.IsPaid
                            operacion_info.IsCancelled = comprobante_info.IsCancelled
                            operacion_info.CancelledOn = comprobante_info.CancelledOn
                            operacion_info.IsGenerated = True
                            ' Corrección para generar con Serie Sin Número
                            operacion_info.BookId = serie_info.BookId
                            operacion_info.Version = comprobante_info.Version

                            ' Records the operation as generated, using the folio, UUID and CFD
                            ' ids just copied onto it.
                            Call (New CLS_OperacionDAO() With {.ConnectionString = ConnectionString}).UpdateStatusGenerado(operacion_info, "")

                            If info_carta_porte IsNot Nothing Then

                                Dim __complementoCartaPorte_BAL As New CLS_ComplementoCartaPorte_BAL
                                Dim complementoCartaPorte_Info As CLS_ComplementoCartaPorte_Info
                                ' The IdCCP is read from the CFDI 4.0 complement built earlier and
                                ' stored in the operation's carta porte data.
                                complementoCartaPorte_Info = __complementoCartaPorte_BAL.GetComplementoCartaPorteGeneral(operacion_info.BookId, operacion_info.Id)

                                Dim cfd As CFDLib.Entities.Cfd40.Comprobante = DirectCast(comprobante, CFDLib.Entities.Cfd40.Comprobante)
                                complementoCartaPorte_Info.IdCCP = cfd.Complemento.CartaPorte31.IdCCP

                                __complementoCartaPorte_BAL.Save(complementoCartaPorte_Info)

                            End If

                            If Not String.IsNullOrEmpty(mensajeError) Then
                                ' The addenda error surfaces only after the commit, so the CFD
                                ' stays saved while the caller still receives the exception.
                                Throw New Exception(mensajeError)
                            End If

                        End If

                        '----------------- INTEGRACION CON FACTURAK -----------------------
                        Try
                            ' Import failures are only written to the console and do not change
                            ' the returned record.
                            Dim ADBBAL As New CLS_InterfaseFacturak_BAL
                            ADBBAL.ImportInvoiceToFacturak(comprobante_info.ComprobanteBookId, comprobante_info.Id)

                        Catch ex As Exception
                            Console.WriteLine("Importación automática a facturak: " & ex.Message)
                        End Try

                        ' Returned whether or not it was saved.
                        Return (comprobante_info)

                    Else

                        Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")

                    End If

                Catch innerEx As Exception
                    ' Setting the reference to Nothing after the rollback makes the outer Catch
                    ' and the Finally skip their own rollback and disposal.
                    If sql_command_with_transaction IsNot Nothing Then
                        If sql_command_with_transaction.Transaction IsNot Nothing Then
                            Try
                                sql_command_with_transaction.RollBackTransaction()
                                sql_command_with_transaction.Dispose()
                                sql_command_with_transaction = Nothing
                            Catch ex As Exception
                                ' Nada
                            End Try
                        End If
                    End If
                    Throw innerEx
                End Try

            Catch ex As Exception
                If sql_command_with_transaction IsNot Nothing Then
                    If sql_command_with_transaction.Transaction IsNot Nothing Then
                        Try
                            sql_command_with_transaction.RollBackTransaction()
                            sql_command_with_transaction.Dispose()
                            sql_command_with_transaction = Nothing
                        Catch ex2 As Exception
                            ' Nada
                        End Try
                    End If
                End If

                ' Every error leaving the method carries this prefix; the original exception is
                ' not kept as InnerException.
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary: {0}", ex.Message))

            Finally

                ' Runs on every exit. It disposes a transaction that is still held after the early
                ' return, after a commit, or when save_comprobante was False.
                If sql_command_with_transaction IsNot Nothing Then
                    sql_command_with_transaction.Dispose()
                    sql_command_with_transaction = Nothing
                End If

            End Try

            Return Nothing

        End Function

#End Region

    End Class

End Namespace
