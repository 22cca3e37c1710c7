' Builds, seals, optionally certifies and stores an electronic invoice (CFDI 3.3 or 4.0) for a
' transport operation, attaching a Carta Porte 2.0 complement when the operation has one. The
' single method keeps one SQL transaction in o_dac and passes it to the data calls that take it.
' It validates the pre-invoice, may return an existing uncancelled document instead of using a new
' folio, then gathers company, certificate, series and folio-control data. It converts the
' operation into a CFDLib comprobante, generates and then certifies it, and copies the outcome
' into a CLS_ComprobanteInfo. That result is saved and committed only when save_comprobante is
' set; every failure rolls back and is rethrown with the method name as a prefix.
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace BusinessLayer

	Partial Public Class CLS_OperacionCartaPorte_BAL

		''' <summary>
		''' Generación de un Comprobante Fiscal Digital 33 utilizando la libreria de [CFDLib 3.3]
		''' </summary>
		Public Function CreateCfdWithLorvavexLibrary(
			ByVal operacion_info As Facturak.CLS_OperacionInfo,
			ByVal addenda_info As Facturak.CLS_AddendaInfo,
			ByVal save_comprobante As Boolean,
			ByVal verify_existing_comprobante As Boolean,
			ByVal user_invoice_control As Boolean,
			ByVal regresa_comprobante_existente As Boolean) As Facturak.CLS_ComprobanteInfo

			' comprobante_info serves twice: as the early-return value when an existing document
			' is found, and as the final result built from the library output.
			Dim comprobante_info As Facturak.CLS_ComprobanteInfo = Nothing
			' The transaction held here is committed only in the save branch and rolled back in
			' either catch block; the Finally block disposes it on every exit.
			Dim o_dac As CLS_SqlCommandWithTransaction = Nothing
			' Addenda errors are collected here instead of being thrown at once, so a sealed
			' document can still be produced; the message is rethrown only after the save branch
			' has committed.
			Dim str_error_addenda As String = String.Empty

			Try
				o_dac = New CLS_SqlCommandWithTransaction(Me.ConnectionString)

				' For Carta Porte merchandise documents, the goods are first turned into concepts
				' inside the transaction. If the caller passed no detail lines, they are reloaded,
				' so the validation below sees the new concepts.
				If operacion_info.TipoComprobante.TipoCfd = Facturak.TypeCFD.CartaPorteMercancias Then
					CartaPorteMercanciasAConceptos(operacion_info.BookId, operacion_info.Id, o_dac)
					If operacion_info.Detalle Is Nothing OrElse Not operacion_info.Detalle.Count > 0 Then
						operacion_info.Detalle = GetOperacionDetalles(operacion_info.BookId, operacion_info.Id, o_dac)
					End If
				End If

				' Validation runs after the merchandise conversion so that reloaded details are
				' counted.
				If Not EsPrefacturaValida(operacion_info) Then
					Throw New Exception("No es posible generar el CFD debido a que su prefactura no es válida.")
				End If

				' The Carta Porte id is set before the Carta Porte data is read back. If
				' comprobante_carta_porte comes back Nothing, no complement is attached during
				' conversion.
				SetOperacionCartaPorteId(operacion_info.BookId, operacion_info.Id)
				Dim comprobante_carta_porte = GetOperacionCartaPorte(operacion_info.BookId, operacion_info.Id)
				Dim comprobante_bal = New CLS_ComprobanteCartaPorte_BAL() With {.ConnectionString = Me.ConnectionString}

				'Poder verificar que no exista el documento y evitar
				'consumir folios de la serie configurada.

				If verify_existing_comprobante Then

					' The lookup is keyed by the operation's series and id; the 12 is passed as
					' is.
					comprobante_info = comprobante_bal.GetComprobante(operacion_info.FolioSerie, operacion_info.Id, 12)

					If Not comprobante_info Is Nothing Then

						' Only an uncancelled existing document short-circuits. Its control number
						' is wrapped in asterisks ("A100" becomes "***A100***"), the operation
						' takes its series, folio and date, and it is returned with nothing
						' generated or saved.
						If comprobante_info.IsCancelled = False Then
							comprobante_info.NumeroControl = String.Format("***{0}***", comprobante_info.NumeroControl)

							If verify_existing_comprobante AndAlso comprobante_info IsNot Nothing Then

								operacion_info.FolioSerie = comprobante_info.FolioSeries
								operacion_info.FolioNumber = comprobante_info.FolioNumber
								operacion_info.InvoiceDate = comprobante_info.InvoiceDate
								Return comprobante_info

							End If
						End If

					End If


					' A cancelled existing document falls through to a new generation. Its
					' cancelled flag is copied to the operation, which skips the invoice-control
					' insert below and is later copied onto the comprobante.
					If comprobante_info IsNot Nothing Then
						operacion_info.IsCancelled = comprobante_info.IsCancelled
					End If

				End If

				Dim estuder_bal = New CLS_ClientConfiguration()
				Dim estuder_info As CLS_EstuderConfigurationInfo = estuder_bal.GetConfig()

				'General configuration.
				Dim general_config_bal = New CLS_GeneralConfig_BAL() With {.ConnectionString = Me.ConnectionString}
				Dim general_config_info = general_config_bal.GetGeneralConfig()

				' The provider is set to this value whatever the stored configuration says. It may
				' be replaced later by the provider looked up from the issuer RFC.
				general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.PaxFactura

				Dim compania_bal = New CLS_CompaniaBAL() With {.ConnectionString = Me.ConnectionString}
				Dim compania_info = compania_bal.GetCompaniaInfo()

				If compania_info Is Nothing Then
					Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
				End If

				' TempPath must exist because the certificate key file is restored there and
				' factura.xml is written there.
				If Not Directory.Exists(TempPath) Then
					Directory.CreateDirectory(TempPath)
				End If

				Dim certificados_bal = New CLS_CertificadoBAL() With {.ConnectionString = Me.ConnectionString, .TempPath = TempPath}
				' The certificate is chosen as the one active on the operation's invoice date.
				Dim certificado_info = certificados_bal.GetCertificadoActivo(operacion_info.InvoiceDate)

				If certificado_info Is Nothing Then
					Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")

				End If

				' The key file is restored from the database to disk. The returned path is later
				' passed to the generator as source_key_file.
				certificado_info.ResultKeyFile = certificados_bal.RestoreCertificadoFileFromDb(certificado_info)
				certificados_bal.NotifyCertificateExpiration(certificado_info, estuder_info)
				Dim operacion_dao = New CLS_OperacionDAO() With {.ConnectionString = Me.ConnectionString}
				Dim serie_bal = New CLS_SerieBAL() With {.ConnectionString = Me.ConnectionString}
				' The series is looked up within the transaction by the operation's series and
				' folio.
				Dim serie_info = serie_bal.GetSerieFolio(operacion_info.FolioSerie, operacion_info.FolioNumber, o_dac, False)

				If serie_info Is Nothing Then
					Throw New Exception($"La serie especificada en Operacion.FolioSerie no se encontró {operacion_info.FolioSerie}.")
				End If

				'Obtener el control interno de folios en operación. (Comprados / Consumidos)
				Dim folios_control_bal = New CLS_FoliosControlBAL() With {.ConnectionString = Me.ConnectionString}
				Dim ifolio_control_info = New CLS_FoliosControlInfo()

				' For CFDI 3.3 and 4.0, folio availability is governed by the internal
				' purchased/consumed counters instead of the series range. A missing record, or
				' consumed above purchased, stops generation: 100 purchased with 101 consumed
				' throws, while 100 with 100 passes.
				If general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

					ifolio_control_info = folios_control_bal.GetFoliosControl(o_dac)

					If ifolio_control_info Is Nothing OrElse ifolio_control_info.FolioConsumidos > ifolio_control_info.FoliosComprados Then
						Throw New Exception($"No hay folios disponibles. Favor de verificar")
					End If
				End If

				Dim next_folio As Long

				' A folio already on the operation is used as given; otherwise the series supplies
				' its next folio.
				If operacion_info.FolioNumber > 0 Then
					next_folio = CType(operacion_info.FolioNumber, Long)
				Else
					next_folio = serie_info.NextFolio
				End If

				Dim control = New CLS_InvoiceControlBAL() With {.ConnectionString = Me.ConnectionString}

				' The folio is registered in the invoice-control table inside the transaction. It
				' is marked processed only after a successful save, and a rollback discards the
				' insert along with everything else.
				If user_invoice_control And Not operacion_info.IsCancelled Then
					control.Insert(serie_info.Serie, next_folio, serie_info.Rfc, o_dac)
				End If

				Dim cfdi_moneda_bal = New Business.CLS_CFDIMonedaBAL()
				' Decimal places come from the currency catalogue first; the general configuration
				' is used only when the catalogue gives zero or less. For example, catalogue 0
				' with configuration 4 gives 4, but JPY is forced to 0 below in every case.
				Dim numero_decimales = 2
				numero_decimales = cfdi_moneda_bal.Decimales(operacion_info.Moneda)

				If numero_decimales <= 0 AndAlso general_config_info.NoDecimalesCFD > 0 Then
					numero_decimales = general_config_info.NoDecimalesCFD
				End If

				' This configuration object is passed both to generation and to certification, so
				' changes made below (sealing, PAC credentials) affect both.
				Dim configuracion_info As New CFDLib.Entities.ConfiguracionEntity With {
					.CantidadDecimalesEnCFD = numero_decimales,
					.HideExchangeRate = general_config_info.HideExchangeRateXML,
					.SellarComprobante = True,
					.IdIntegrator = "",
					.SendToMinetra = general_config_info.SendCFDIToMinetra,
					.IsProxy = estuder_info.IsProxy,
					.ProxyServer = estuder_info.ProxyServer,
					.ProxyPort = estuder_info.ProxyPort,
					.ProxyUser = estuder_info.ProxyLogin,
					.ProxyPassword = estuder_info.ProxyPass}

				If operacion_info.Moneda = "JPY" Then
					configuracion_info.CantidadDecimalesEnCFD = 0
				End If

				'Dar de alta el acceso al usuario y password del PAC.
				If general_config_info.EnProduccion Then
					' In production, these three providers take a PAC user and password from their
					' own configuration, and a missing configuration stops generation.
					If general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EdiCartaPorte OrElse
					general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SED OrElse
					general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Facte Then
						Dim configuracion_pac_bal = New CLS_ConfiguracionPacBAL()
						Dim configuracion_pac_info = configuracion_pac_bal.GetConfiguracionPAC()

						If Not configuracion_pac_info Is Nothing Then
							configuracion_info.UsuarioPAC = configuracion_pac_info.Usuario
							configuracion_info.PasswordPAC = configuracion_pac_info.Password
						Else
							Throw New Exception("No se han configurado credenciales de conexión [PAC].")
						End If
					End If
				End If

				' Certificate and series data are copied into the library's entity types;
				' NextFolio carries the folio chosen above.
				Dim certificado_entity = New CFDLib.Entities.CertificadoEntity() With {
					.Active = certificado_info.Active,
					.Data = certificado_info.Data,
					.SerialNumber = certificado_info.SerialNumber,
					.ValidFrom = certificado_info.ValidFrom,
					.ValidTo = certificado_info.ValidTo,
					.PrivateKeyLength = certificado_info.PrivateKeyLength}

				Dim folios_entity As New CFDLib.Entities.FoliosEntity() With {
					.ApprovalNumber = serie_info.ApprovalNumber,
					.ApprovalYear = serie_info.ApprovalYear,
					.FirstFolio = serie_info.FirstFolio,
					.LastFolio = serie_info.LastFolio,
					.NextFolio = next_folio,
					.Rfc = serie_info.Rfc,
					.SerialKey = serie_info.SerialKey,
					.Serie = serie_info.Serie}

				' For versions other than 3.3 and 4.0 the series range applies instead: NextFolio
				' 501 with LastFolio 500 throws.
				If general_config_info.CFDVersion <> eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso
				general_config_info.CFDVersion <> eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso
				folios_entity.NextFolio > folios_entity.LastFolio Then
					Throw New Exception($"No hay folios disponibles para la serie [{serie_info.Serie}]. Favor de verificar su serie.")
				End If

				Dim operacion_bal = New CLS_OperacionBAL() With {.ConnectionString = Me.ConnectionString}
				operacion_bal.TempPath = Me.TempPath

				' A zero or negative exchange rate becomes 1, because the stored amounts below are
				' multiplied by it.
				If operacion_info.Paridad <= 0 Then
					operacion_info.Paridad = 1
				End If

				' oCFD is typed Object so the 3.3 and 4.0 comprobantes can share the code below.
				' Members such as Emisor, Fecha and Total are resolved at run time.
				Dim oCFD As Object = Nothing

				Select Case general_config_info.CFDVersion
					Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33
						oCFD = operacion_bal.Convert2Comprobante33(operacion_info, compania_info, addenda_info)
						' The issuer regime is overwritten from general configuration. The
						' complement node is created if the conversion left it empty, then the
						' Carta Porte data is attached.
						Dim c_comp = CType(oCFD, CFDLib.Entities.Cfd33.Comprobante)
						c_comp.Emisor.RegimenFiscal = general_config_info.RegimenFiscal

						If comprobante_carta_porte IsNot Nothing Then
							If c_comp.Complemento Is Nothing Then
								c_comp.Complemento = New CFDLib.Entities.Cfd33.Complemento
							End If
							c_comp.Complemento.CartaPorte20 = ConvertToComprobanteCartaPorte20(comprobante_carta_porte)
						End If

					Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40
						oCFD = operacion_bal.Convert2Comprobante40(operacion_info, compania_info, addenda_info)
						' Same steps as the 3.3 branch, using the 4.0 entity types.
						Dim c_comp = CType(oCFD, CFDLib.Entities.Cfd40.Comprobante)
						c_comp.Emisor.RegimenFiscal = general_config_info.RegimenFiscal

						If comprobante_carta_porte IsNot Nothing Then
							If c_comp.Complemento Is Nothing Then
								c_comp.Complemento = New CFDLib.Entities.Cfd40.Complemento
							End If
							c_comp.Complemento.CartaPorte20 = ConvertToComprobanteCartaPorte20(comprobante_carta_porte)
						End If

					' Only 3.3 and 4.0 can continue past this point.
					Case Else
						Throw New Exception("Operación no soportada para la versión de CFDI configurada. Verifique su configuración. (Versión requerida: CFDI v3.3)")
				End Select

				' This runs after conversion because it reads the issuer RFC from the built
				' comprobante. It receives folios_entity and the operation before generation.
				GetModificacionesEspecialesXCliente(oCFD.Emisor.RFC, serie_info.Serie, folios_entity, operacion_info)

				' Series marked "N" turn sealing off in the configuration passed to the generator.
				If serie_info.TimbraFactura = "N" Then
					configuracion_info.SellarComprobante = False
				End If

				Try
					Dim source_key_file = certificado_info.ResultKeyFile
					' The generated XML is written to a fixed file name under TempPath.
					Dim output_xml = Path.Combine(TempPath, "factura.xml")
					Dim result As CFDLib.Entities.CfdEntity = Nothing

					Select Case general_config_info.CFDVersion
						Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33
							Dim cfd_generador As New CFDLib.CFD33()
							result = cfd_generador.GeneraFacturaEx(certificado_entity, folios_entity, CType(oCFD, CFDLib.Entities.Cfd33.Comprobante), source_key_file, output_xml, configuracion_info, general_config_info.EnProduccion)

						Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40
							Dim cfd_generador As New CFDLib.CFD40()
							result = cfd_generador.GeneraFacturaEx(certificado_entity, folios_entity, CType(oCFD, CFDLib.Entities.Cfd40.Comprobante), source_key_file, output_xml, configuracion_info, general_config_info.EnProduccion)

						Case Else
							Dim cfd_generador As New CFDLib.CFD33()
							result = cfd_generador.GeneraFacturaEx(certificado_entity, folios_entity, CType(oCFD, CFDLib.Entities.Cfd33.Comprobante), source_key_file, output_xml, configuracion_info, general_config_info.EnProduccion)
					End Select

					' The generated entity takes the date from the comprobante, and the
					' comprobante takes the operation's cancelled flag.
					result.Fecha = oCFD.Fecha
					oCFD.IsCancelled = operacion_info.IsCancelled

					'Obtiene la información de la addenda y la agrega al comprobante resultante.
					Try
						' First addenda pass: only addendas flagged AddendaComplemento = 1 are
						' added before certification. They must have TipoComprobante 0, which
						' matches any operation type, or the operation's own type. Errors are kept
						' in str_error_addenda.
						If Not addenda_info Is Nothing AndAlso addenda_info.AddendaComplemento = 1 AndAlso (addenda_info.TipoComprobante = 0 OrElse addenda_info.TipoComprobante = operacion_info.TipoComprobante.TipoOperacion) Then
							operacion_bal.GetAddendaToCfd(result, operacion_info, addenda_info)
						End If

					Catch ex As Exception
						str_error_addenda = ex.Message
					End Try

					'Sellado del comprobante resultante.
					If serie_info.TimbraFactura = "S" Then
						' The issuer RFC is trimmed and uppercased before lookup. The returned
						' code is mapped to a provider value; a code outside "0" to "7" leaves the
						' provider unchanged.
						Dim pac_rfc = New CLS_FacturakServiceProxy().GetPACByRFC(oCFD.Emisor.RFC.Trim().ToUpper())

						Select Case pac_rfc
							Case "0"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.AdaptarOpenPax
							Case "1"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.MELVONOR
							Case "2"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Finkok
							Case "3"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EdiCartaPorte
							Case "4"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.AmiposAdvance
							Case "5"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SED
							Case "6"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Facte
							Case "7"
								general_config_info.PSECFDI = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.PaxFactura
						End Select

						' Any code other than "-1" saves the general configuration, persisting
						' whichever provider is now set.
						If Not pac_rfc = "-1" Then
							Call general_config_bal.Save(general_config_info)
						End If

						' The pre-certification XML is kept so it can be merged with a
						' certification result that returns only the stamp element.
						Dim cfdi = result.CFDXML

						If general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Or
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
							' cfd_lib has no declared type, so CertifyInvoiceWithInvoiceOne is
							' resolved at run time on whichever generator class is chosen.
							Dim cfd_lib = Nothing

							Select Case general_config_info.CFDVersion
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40
									cfd_lib = New CFDLib.CFD40()
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33
									cfd_lib = New CFDLib.CFD33()
								Case Else
									cfd_lib = New CFDLib.CFD3()
							End Select

							Dim credentials_info As CFDLib.PacService.CLS_Credentials_Info = Nothing
							Dim psecfdi As eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI = general_config_info.PSECFDI
							' The credentials, the global license code and the project code go to
							' the certification call, whose return value replaces result.
							credentials_info = Facturak.BusinessLayer.CLS_PAC_BAL.GetPacCredentials(eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.PaxFactura)
							result = cfd_lib.CertifyInvoiceWithInvoiceOne(oCFD, result, configuracion_info, credentials_info.Username, credentials_info.Password, general_config_info.EnProduccion, LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseCode, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
						End If

						' When certification returns only a stamp fragment (starting with
						' "<tfd:"), it is wrapped in a Complemento element. That element is
						' inserted just before the closing Comprobante tag of the saved
						' pre-certification XML.
						If result.CFDXML.StartsWith("<tfd:") Then
							result.CFDXML = cfdi.Replace("</cfdi:Comprobante>", String.Format("<cfdi:Complemento>{0}</cfdi:Complemento></cfdi:Comprobante>", result.CFDXML))
						End If
					End If

					'Obtiene la información de la addenda y la agrega al comprobante resultante.
					Try
						' Second addenda pass: addendas not flagged as complements are added after
						' certification, using the same operation-type rule as the first pass.
						If Not addenda_info Is Nothing AndAlso addenda_info.AddendaComplemento <> 1 AndAlso (addenda_info.TipoComprobante = 0 Or addenda_info.TipoComprobante = operacion_info.TipoComprobante.TipoOperacion) Then
							operacion_bal.GetAddendaToCfd(result, operacion_info, addenda_info)
						End If

					Catch ex As Exception
						str_error_addenda = ex.Message
					End Try

					' A missing result falls to the Else branch and throws a retry message.
					If Not result Is Nothing Then
						comprobante_info = New Facturak.CLS_ComprobanteInfo()
						comprobante_info.CertificateSerialNumber = result.NoCertificado
						comprobante_info.CFDXML = result.CFDXML.Trim()
						comprobante_info.DigitalSeal = result.Sello
						comprobante_info.FolioApprovalNumber = result.ApprovalNumber
						comprobante_info.FolioApprovalYear = result.ApprovalYear
						comprobante_info.FolioSeries = result.Serie
						' The folio is stored as text.
						comprobante_info.FolioNumber = CType(result.Folio, String)
						comprobante_info.OriginalString = result.CadenaOriginal
						comprobante_info.Version = result.Version
						comprobante_info.PeriodicidadSAT = oCFD.PeriodicidadSAT
						comprobante_info.Anio = oCFD.AnioSAT
						comprobante_info.Meses = oCFD.MesesSAT
						comprobante_info.Exportacion = oCFD.ExportacionSAT

						If operacion_info.Paridad <= 0 Then
							operacion_info.Paridad = 1
						End If

						comprobante_info.InvoiceDate = oCFD.Fecha
						comprobante_info.ReceptorRfc = oCFD.Receptor.RFC
						comprobante_info.ReceptorName = oCFD.Receptor.Nombre
						comprobante_info.EmisorRFC = oCFD.Emisor.RFC
						comprobante_info.EmisorName = oCFD.Emisor.Nombre
						comprobante_info.FacAtrAdquirente = oCFD.Emisor.FacAtrAdquirente
						comprobante_info.Email = operacion_info.Receptor.Email
						' Amounts are converted to local currency by multiplying by Paridad: a
						' Total of 100 at Paridad 18.5 is stored as 1850.
						comprobante_info.Descuento = oCFD.Descuento * operacion_info.Paridad
						' Iva is the comprobante's total transferred taxes, converted the same
						' way.
						comprobante_info.Iva = CType(oCFD.Impuestos.TotalImpuestosTraslados * operacion_info.Paridad, Decimal)
						comprobante_info.IvaRetenido = operacion_info.IvaRetenido
						comprobante_info.IsrRetenido = operacion_info.IsrRetenido
						comprobante_info.SubTotal = oCFD.SubTotal * operacion_info.Paridad
						' This replaces the converted discount assigned above, so the stored
						' discount is the operation's own DescuentoImporte, not multiplied by
						' Paridad.
						comprobante_info.Descuento = operacion_info.DescuentoImporte
						comprobante_info.Total = oCFD.Total * operacion_info.Paridad
						comprobante_info.IsCancelled = False
						comprobante_info.IsSent = False
						comprobante_info.OperationType = operacion_info.TipoComprobante.Id
						comprobante_info.OperationBookId = serie_info.BookId
						comprobante_info.OperationId = operacion_info.Id
						comprobante_info.SerieId = serie_info.Id
						comprobante_info.Impresiones = CType(operacion_info.Impresiones, Integer)
						comprobante_info.IsEspecial = operacion_info.IsEspecial
						' The document counts as paid when the payment conditions equal "CONTADO",
						' ignoring case.
						comprobante_info.IsPaid = (String.Compare(operacion_info.CondicionesPago, "CONTADO", True) = 0)
						comprobante_info.NumeroControl = operacion_info.NumeroControl
						comprobante_info.NumeroOrden = operacion_info.NumeroOrden
						comprobante_info.NumeroRemision = operacion_info.NumeroRemision
						comprobante_info.Departamento = operacion_info.Departamento
						comprobante_info.Moneda = operacion_info.Moneda
						comprobante_info.Paridad = operacion_info.Paridad
						comprobante_info.LugarExpedicion = oCFD.LugarExpedicion

						' Customs data is added, and the returned object is used from here on.
						comprobante_info = operacion_bal.InfoAduanaInBookCFDs(comprobante_info, operacion_info)

						' Stamp fields are copied only when the result carries a stamp, so an
						' unsealed or uncertified document keeps these fields empty.
						If Not result.TimbreFiscalDigital Is Nothing AndAlso
				(general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse
						 general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse
						 general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse
						 general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then


							'Agrega los datos del PSECFDI.
							comprobante_info.UUID = result.TimbreFiscalDigital.UUID
							comprobante_info.FechaTimbrado = result.TimbreFiscalDigital.FechaTimbrado
							comprobante_info.CertificadoSAT = result.TimbreFiscalDigital.noCertificadoSAT
							comprobante_info.DigitalSealSAT = result.TimbreFiscalDigital.selloSAT
							' The total in words is computed from the converted local-currency
							' total.
							comprobante_info.TotalEnLetras = Functions.NumeroALetra(Convert.ToDouble(comprobante_info.Total))
							comprobante_info.TimbreDigital = result.TimbreFiscalDigital.selloSAT
							' The stamp's original string is a pipe-delimited join of UUID, stamp
							' date, CFD seal and SAT certificate number, with the date formatted
							' to the second.
							comprobante_info.OriginalStringSAT = $"||1.0|{result.TimbreFiscalDigital.UUID}|{result.TimbreFiscalDigital.FechaTimbrado.ToString("yyyy-MM-ddTHH:mm:ss")}|{result.TimbreFiscalDigital.selloCFD}|{result.TimbreFiscalDigital.noCertificadoSAT}||"
						End If

						comprobante_info.ClaveCliente = operacion_info.Receptor.ClaveCliente

						' The client id is copied only when it is positive, leaving the
						' comprobante default otherwise.
						If operacion_info.IDCliente > 0 Then
							comprobante_info.IDCliente = operacion_info.IDCliente
						End If

						' Maps the provider back to the same codes used by the lookup above, so
						' the stored code matches the provider that was in effect.
						If general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse
				general_config_info.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

							'Envio a PSECFDI.
							Select Case general_config_info.PSECFDI
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.AdaptarOpenPax
									comprobante_info.PSECFDI = "0"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Finkok
									comprobante_info.PSECFDI = "2"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.MELVONOR
									comprobante_info.PSECFDI = "1"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EdiCartaPorte
									comprobante_info.PSECFDI = "3"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.AmiposAdvance
									comprobante_info.PSECFDI = "4"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SED
									comprobante_info.PSECFDI = "5"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Facte
									comprobante_info.PSECFDI = "6"
								Case eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.PaxFactura
									comprobante_info.PSECFDI = "7"
							End Select
						End If

						' Any non-blank relation type marks the document as related.
						If Not String.IsNullOrWhiteSpace(operacion_info.TipoRelacionCFDIRelacionado) Then
							comprobante_info.EstatusRelacion = True
						End If

						If save_comprobante Then

							' A blank series is stored as an empty string.
							If String.IsNullOrWhiteSpace(serie_info.Serie) Then
								comprobante_info.FolioSeries = ""
							End If

							comprobante_bal = New CLS_ComprobanteCartaPorte_BAL() With {.ConnectionString = Me.ConnectionString}

							' The save, the invoice-control update and the commit happen in this
							' order on the same transaction, so all of them are kept together or
							' none is.
							comprobante_bal.Save(comprobante_info, o_dac, Nothing)

							If user_invoice_control Then
								control.SetAsProcessed(serie_info.Serie, next_folio, serie_info.Rfc, o_dac)
							End If

							o_dac.CommitTransaction()
							o_dac.Dispose()

							' After the commit, the operation takes the saved identifiers and
							' stamp data. UpdateStatusGenerado is called on a new DAO without the
							' committed transaction.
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
							operacion_info.BookId = serie_info.BookId
							operacion_info.Version = comprobante_info.Version
							operacion_dao = New CLS_OperacionDAO() With {.ConnectionString = Me.ConnectionString}
							operacion_dao.UpdateStatusGenerado(operacion_info, "")

							' By this point the document and status are already committed. The
							' caller still receives the addenda error, wrapped by the outer
							' handler. When save_comprobante is False, addenda errors are not
							' reported.
							If Not String.IsNullOrEmpty(str_error_addenda) Then
								Throw New Exception(str_error_addenda)
							End If

						End If

						' An automatic import is attempted for every generated document; its
						' failure is only written to the console, and the result is still
						' returned.
						Try
							Dim interfaseFacturak = New CLS_InterfaseFacturak_BAL
							interfaseFacturak.ImportInvoiceToFacturak(comprobante_info.ComprobanteBookId, comprobante_info.Id)
						Catch ex2 As Exception
							Console.WriteLine("Importación automática a facturak: " & ex2.Message)
						End Try

						Return comprobante_info

					Else
						Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
					End If

				Catch ex As Exception

					' The inner handler rolls back when a transaction remains, ignores errors
					' during rollback, and rethrows to the outer handler.
					If o_dac IsNot Nothing AndAlso o_dac.Transaction IsNot Nothing Then
						Try
							o_dac.RollBackTransaction()
							o_dac.Dispose()
							o_dac = Nothing
						Catch ex2 As Exception
						End Try
					End If

					Throw ex
				End Try

			Catch ex As Exception

				' Every failure, including one rethrown from the inner handler, ends here and is
				' rethrown with the method name as a prefix.
				If o_dac IsNot Nothing AndAlso o_dac.Transaction IsNot Nothing Then

					Try
						o_dac.RollBackTransaction()
						o_dac.Dispose()
						o_dac = Nothing
					Catch ex2 As Exception
					End Try
				End If

				Throw New Exception($"CreateCfdWithLORVAVEXLibrary: {ex.Message}")

			Finally

				' Disposal here covers every exit path, including the early return of an existing
				' document.
				If o_dac IsNot Nothing Then
					o_dac.Dispose()
					o_dac = Nothing
				End If

			End Try

		End Function

	End Class

End Namespace
