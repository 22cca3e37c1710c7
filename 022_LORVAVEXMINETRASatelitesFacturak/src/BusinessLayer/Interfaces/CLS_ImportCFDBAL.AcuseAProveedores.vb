' Emails each invoice issuer the outcome of validating the received CFDIs held in
' ImportCFDXMLTable, and records that outcome on the rows. EnviaAcuseAProveedores groups the rows
' that share the current row's issuer RFC and fills the ResultSupplierEmail template with
' CreateHTMLResultBody's HTML tables and the issuer's portal login. It may attach one PDF
' acknowledgement per invoice, rendered from the GetResultFileValidation report, then sends the
' email with the SMTP settings from the client configuration and marks every grouped row through
' SetVerificationStatus. Rows without an issuer RFC get a short invalid-structure message instead.
' It returns how many emails were sent, 0 when ImportCFDXMLTable is Nothing.
Imports System.Data
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports MinetraLogic
Imports LORVAVEX.MINETRA.Core.CoreLogic
Imports MinetraOrm.DatabaseFramework.EntityFramework.Metadata
Imports LORVAVEX.MINETRA.Core.CoreLogic.BusinessLayer
Imports LORVAVEX.MINETRA.Core.CoreLogic.EntityObjects
Imports LORVAVEX.MINETRA.Core.CoreLogic.EntityObjects.Complemento
Imports Cadena
Imports System.IO
Imports System.Text.RegularExpressions
Imports HELPER = LORVAVEX.PROCNASA.BusinessLayer.Helper

Imports CFDLib.v4
Imports CFDLib.v4.xmlCFDv4.Node
Imports CFDLib.v4.CFDv4
Imports LORVAVEX.PROCNASA.GLOBAL
Imports CFDLib.v4.SAT

Namespace BusinessLayer.Interfaces
	Partial Public Class CLS_ImportCFDBAL

		Public Function EnviaAcuseAProveedores() As Integer
			Try
				Dim Senteados As Integer = 0
				Dim CertificadosBAL = New CLS_CertificadoBAL()
				Dim CertificadosTable As DataTable = CertificadosBAL.GetCertificadosTable()
				If Not ImportCFDXMLTable Is Nothing Then
					Dim myCompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
					For Each ImportCFDRow As DataRow In ImportCFDXMLTable.Rows
						' Every row is first reset to not sent, so the loop below considers each
						' one while its IsResultSent is still DBNull.
						ImportCFDRow("IsResultSent") = DBNull.Value
					Next
					Dim ConfigChangeController As CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
					Dim Configuration As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = ConfigChangeController.GetConfig()
					Dim SupplierController As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL

					For Each ImportCFDRow As DataRow In ImportCFDXMLTable.Rows
						If IsDBNull(ImportCFDRow("IsResultSent")) Then
							Dim EmisorRFC As String = ImportCFDRow("EmisorRFC").ToString().Trim()
							Dim EmisorRazonSocial As String = ImportCFDRow("EmisorRazonSocial").ToString().Trim()
							Dim SerieString As String = ImportCFDRow("Serie").ToString().Trim()
							Dim FolioString As String = ImportCFDRow("Folio").ToString().Trim()
							Dim CFDString As String = ImportCFDRow("CFDXMLString").ToString().Trim()


							' Takes the single word character after TipoDeComprobante=" in the raw
							' XML, so TipoDeComprobante="I" gives "I". With no match the value is
							' an empty string.
							Dim TypeVoucher As String = Regex.Match(CFDString, "TipoDeComprobante=""(\w)""").Groups(1).Value
							Dim EmailTemplateBAL As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
							' The template is fetched again for each row, so the placeholder
							' replacements below always start from the stored text.
							Dim ResultSupplierEmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = EmailTemplateBAL.GetEmailTemplate("ResultSupplierEmail")
							If Not String.IsNullOrEmpty(EmisorRFC) Then
								' Gathers every row of the same issuer; all of them go into one
								' email and receive the same status. Single quotes are doubled so
								' the RFC fits the filter literal, for example A'B becomes 'A''B'.
								Dim SupplierRows As DataRow() = ImportCFDXMLTable.Select(String.Format("EmisorRFC = '{0}'", EmisorRFC.Replace("'", "''")), "", DataViewRowState.CurrentRows)
								' The recipients come from the first matching row only.
								Dim EmisorEmail As String = SupplierRows(0)("EmisorEmail").ToString().Trim()
								' If the template is missing or its Id is not above 0, nothing is
								' sent and the rows are marked as failed further down.
								If Not ResultSupplierEmailTemplate Is Nothing AndAlso ResultSupplierEmailTemplate.Id > 0 Then
									If Not String.IsNullOrEmpty(EmisorEmail) Then
										' Addresses are separated by ";", so two addresses give
										' two recipients. A trailing ";" adds an empty entry as
										' well.
										Dim TmpEmisorEmailList() As String = Split(EmisorEmail, ";")
										Dim EmisorEmailList As List(Of String) = New List(Of String)
										If Not TmpEmisorEmailList Is Nothing AndAlso TmpEmisorEmailList.Length > 0 Then
											For Each TmpEmisorEmail As String In TmpEmisorEmailList
												EmisorEmailList.Add(TmpEmisorEmail)
											Next
											Dim SupplierBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier
											Dim ProveedorUser As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo()
											' A DBNull or empty EmisorClave means there is no
											' portal contact. Otherwise the value must parse as an
											' integer, or CInt throws and the outer catch ends the
											' whole run.
											If Not String.IsNullOrEmpty(CStr(If(IsDBNull(ImportCFDRow("EmisorClave")), "", ImportCFDRow("EmisorClave")))) Then
												ProveedorUser = SupplierBAL.GetContactInfoByClaveSupplier(CInt(ImportCFDRow("EmisorClave").ToString().Trim()))
											Else
												ProveedorUser = Nothing
											End If

											' {@ResultTable} receives one HTML table for each row
											' of this issuer.
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@ResultTable}", CreateHTMLResultBody(SupplierRows)).Replace("{@CompanyName}", myCompaniaInfo.RazonSocial)
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@EmisorRFC}", EmisorRFC)
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@EmisorRazonSocial}", EmisorRazonSocial)
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@FolioNumber}", FolioString)
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@FolioSerie}", SerieString)
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@TypeVoucher}", TypeVoucher)

											ResultSupplierEmailTemplate.Subject = ResultSupplierEmailTemplate.Subject.Replace("{@FolioNumber}", FolioString)
											ResultSupplierEmailTemplate.Subject = ResultSupplierEmailTemplate.Subject.Replace("{@FolioSerie}", SerieString)

											' Without a contact, the login placeholders are
											' blanked rather than left in the text.
											If Not IsNothing(ProveedorUser) Then
												ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@UserName}", ProveedorUser.UserName)
												ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@Password}", ProveedorUser.Password)
											Else
												ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@UserName}", "")
												ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@Password}", "")
											End If
											Dim NewFileList As List(Of String) = New List(Of String)

											' Scans the whole table again for this issuer's rows,
											' comparing trimmed RFCs, to build one attachment per
											' invoice.
											For Each TmpImportCFDRow As DataRow In ImportCFDXMLTable.Rows
												If EmisorRFC = TmpImportCFDRow("EmisorRFC").ToString().Trim() Then
													' The interface configuration is shared state,
													' loaded on first use and reused afterwards.
													If gInterfaseBetaConfig Is Nothing Then
														gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()
													End If

													If gInterfaseBetaConfig.AttachResultFile Then
														' Any failure while rendering one PDF is swallowed;
														' that invoice simply goes without an attachment and
														' the email is still sent.
														Try
															' GetXmlData parses this row's XML, and its first
															' row supplies the certificate, subtotal and IVA
															' report parameters.
															Dim ImportCFDXMLTableRow As DataTable = GetXmlData(TmpImportCFDRow("CFDXMLString").ToString())

															Dim ReportBAL As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
															Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport("GetResultFileValidation")
															Dim paramList As New Hashtable
															paramList.Add("@RFCEMISOR", EmisorRFC)
															paramList.Add("@UUID", TmpImportCFDRow("UUID").ToString())
															paramList.Add("@CERTIFICADO", ImportCFDXMLTableRow.Rows(0)("Certificado").ToString())
															paramList.Add("@SUBTOTAL", ImportCFDXMLTableRow.Rows(0)("Subtotal"))
															paramList.Add("@IVA", ImportCFDXMLTableRow.Rows(0)("IVA"))
															' PDFs are written to an Rpt folder under the
															' process's current directory, which is created on
															' demand.
															Dim RptDirectory As String = String.Format("{0}\Rpt", Environment.CurrentDirectory)
															If Not Directory.Exists(RptDirectory) Then Directory.CreateDirectory(RptDirectory)

															'Obtiene el reporte de acuse
															Dim FilePath As Object = ReportBAL.GetRPTFilePath(RptDirectory, ReportInfo.Id)

															' Each UUID gets one file,
															' AcuseValidacion_<UUID>.PDF, exported from the
															' report loaded with the system connection string.
															Dim TempFileName As String = String.Format("AcuseValidacion_{0}.PDF", TmpImportCFDRow("UUID").ToString())
															Dim TempFilePath As String = String.Format("{0}\{1}", RptDirectory, TempFileName)
															Using ReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(CStr(FilePath), paramList, SystemConnectionString)
																ReportDocument.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, TempFilePath)
															End Using
															NewFileList.Add(TempFilePath)
														Catch ex As Exception
														End Try
													End If
												End If
											Next

											' Falls back to the legal name when there is no trade
											' name. The change is made on the company object
											' shared by the whole run, so later emails see it too.
											If String.IsNullOrWhiteSpace(myCompaniaInfo.NombreComercial) Then
												myCompaniaInfo.NombreComercial = myCompaniaInfo.RazonSocial
											End If
											With Configuration
												' The attachment list is passed only when at least
												' one PDF was produced; otherwise Nothing is passed.
												If NewFileList.Count > 0 Then
													LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepcion de Facturas.", myCompaniaInfo.NombreComercial), EmisorEmailList, ResultSupplierEmailTemplate.Subject, ResultSupplierEmailTemplate.Body, False, True, NewFileList, .SmtpSSL)
												Else
													LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepcion de Facturas.", myCompaniaInfo.NombreComercial), EmisorEmailList, ResultSupplierEmailTemplate.Subject, ResultSupplierEmailTemplate.Body, False, True, Nothing, .SmtpSSL)
												End If
											End With
											' Temporary PDFs are removed after sending. A failed
											' delete silently ends the cleanup and leaves the
											' remaining files in Rpt.
											Try
												For Each FileName As String In NewFileList
													File.Delete(FileName)
												Next
											Catch ex As Exception

											End Try

											'Actualiza el estatus de la validacion
											For Each SupplierRow As DataRow In SupplierRows
												' Status 8 records the send step. It is True here
												' and False in each of the two failure cases below,
												' each with its own message.
												SetVerificationStatus(SupplierRow, 8, True, "Envio de resultados: Enviado correctamente a proveedor.")
											Next
											' Counts one email per issuer group, not one per
											' invoice.
											Senteados += 1
										End If
									Else
										'Actualiza el estatus de la validacion
										For Each SupplierRow As DataRow In SupplierRows
											SetVerificationStatus(SupplierRow, 8, False, "Envio de resultados: El proveedor no tiene configurado un correo electrónico.")
										Next
									End If
								Else
									'Actualiza el estatus de la validacion
									For Each SupplierRow As DataRow In SupplierRows
										SetVerificationStatus(SupplierRow, 8, False, "Envio de resultados: No se encontró la plantilla de correo para envio de respuesta.")
									Next
								End If
							Else
								' With no issuer RFC, only this row is handled, using its own
								' EmisorEmail. The template only has to exist (its Id is not
								' checked), and no status is recorded in this branch.
								Dim TmpEmisorEmailList As String = ImportCFDRow("EmisorEmail").ToString().Trim()
								If Not String.IsNullOrEmpty(TmpEmisorEmailList) AndAlso Not ResultSupplierEmailTemplate Is Nothing Then
									Dim TmpEmisorEmailListItems() As String = Split(TmpEmisorEmailList, ";")
									Dim EmisorEmailList As List(Of String) = New List(Of String)
									If Not TmpEmisorEmailListItems Is Nothing AndAlso TmpEmisorEmailListItems.Length > 0 Then
										For Each TmpEmisorEmailItem As String In TmpEmisorEmailListItems
											EmisorEmailList.Add(TmpEmisorEmailItem)
										Next
										Dim SupplierBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier
										Dim ProveedorUser As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo()
										If Not IsDBNull(ImportCFDRow("EmisorClave")) AndAlso Not String.IsNullOrEmpty(ImportCFDRow("EmisorClave").ToString().Trim()) Then
											ProveedorUser = SupplierBAL.GetContactInfoByClaveSupplier(CInt(ImportCFDRow("EmisorClave").ToString().Trim()))
										Else
											ProveedorUser = Nothing
										End If

										' The result table becomes the row's file name followed by
										' "Estructura Invalida del XML". The RFC, name and
										' voucher-type placeholders are not replaced in this
										' branch.
										ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@ResultTable}", String.Format("{0} Estructura Invalida del XML", ImportCFDRow("FileName"))).Replace("{@CompanyName}", myCompaniaInfo.RazonSocial)

										If Not IsNothing(ProveedorUser) Then
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@UserName}", ProveedorUser.UserName)
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@Password}", ProveedorUser.Password)
										Else
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@UserName}", "")
											ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@Password}", "")
										End If
										ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@FolioNumber}", FolioString)
										ResultSupplierEmailTemplate.Body = ResultSupplierEmailTemplate.Body.Replace("{@FolioSerie}", SerieString)

										ResultSupplierEmailTemplate.Subject = ResultSupplierEmailTemplate.Subject.Replace("{@FolioNumber}", FolioString)
										ResultSupplierEmailTemplate.Subject = ResultSupplierEmailTemplate.Subject.Replace("{@FolioSerie}", SerieString)

										With Configuration
											LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("{0} - Recepcion de Facturas.", myCompaniaInfo.NombreComercial), EmisorEmailList, ResultSupplierEmailTemplate.Subject, ResultSupplierEmailTemplate.Body, False, True, Nothing, .SmtpSSL)
										End With

										Senteados += 1
									End If
								End If
							End If
						End If
					Next
				End If
				Return Senteados
			Catch ex As Exception
				' Any failure is written to the console and rethrown as a new Exception tagged
				' SendResponseToProviders.
				Dim ErrorMessage As String = String.Format("CLS_ImportCFDBAL.SendResponseToProviders: {0}", ex.Message)
				Console.WriteLine(ErrorMessage)
				Throw New Exception(ErrorMessage)
			End Try
		End Function

		''' <summary>
		''' Builds the HTML block for a set of result rows: one filled copy of a resource table per
		''' row, each preceded by &lt;br&gt;. An empty array yields an empty string.
		''' </summary>
		Public Function CreateHTMLResultBody(Rows As DataRow()) As String
			Dim ResultString As String = Nothing
			Try

				Dim ResultContain As String = ""
				Dim SerieController As CLS_SerieBAL = New CLS_SerieBAL With {
					.ConnectionString = Me.ConnectionString
				}
				Dim SerieInfo As CLS_SerieInfo = New CLS_SerieInfo
				Dim OperacionController As CLS_OperacionBAL = New CLS_OperacionBAL With {
					.ConnectionString = Me.ConnectionString
				}
				' Payment method and form come from the operation registered for each UUID under
				' the "Recibidas" series.
				SerieInfo = SerieController.GetSeriesBySerie("Recibidas")
				Dim OperacionInfo As CLS_OperacionInfo = Nothing
				Dim ResultTables As String = ""

				' One license serial switches NordavelLicencia on, and nothing in this method
				' switches it back off.
				If LicenseSerial = "GRUP-OCYD-SA00-0000" Then NordavelLicencia = True 'Validación para licencia NORDAVEL

				For Each RowTable As DataRow In Rows
					Dim UUID As String = RowTable("UUID").ToString().Trim()
					OperacionInfo = Nothing
					If Not String.IsNullOrEmpty(UUID) Then
						OperacionInfo = New CLS_OperacionInfo()
						OperacionInfo = OperacionController.GetOperacionPolizaCXCByUUID(SerieInfo, UUID)
					End If
					Dim TablaResultado As String
					' Uses the smaller tabla_valida_ under that license and tabla_valida
					' otherwise. tabla_valida_NH replaces either one whenever
					' IsEnabledAdjustSupplierResponse returns True.
					If NordavelLicencia Then TablaResultado = My.Resources.tabla_valida_ 'Si se trata de un proveedor de la licencia NORDAVEL, se asigna la tabla mas pequeña
					If Not NordavelLicencia Then TablaResultado = My.Resources.tabla_valida

					'Cuando la notificación al proveedor es de manera automática se envía la tabla ajustada
					If IsEnabledAdjustSupplierResponse() Then TablaResultado = My.Resources.tabla_valida_NH

					' Serie and Folio are joined by "-" only when both are present: A and 123 give
					' A-123, while an empty Serie gives just 123.
					ResultContain = RowTable("Serie").ToString().Trim() + IIf(Not String.IsNullOrEmpty(RowTable("Serie").ToString().Trim()) AndAlso Not String.IsNullOrEmpty(RowTable("Folio").ToString().Trim()), "-", "") + RowTable("Folio").ToString().Trim()
					' Replace is case-sensitive, so replacing @rfc here leaves the @RfcReceptor
					' placeholder intact for later.
					TablaResultado = TablaResultado.Replace("@rfc", RowTable("EmisorRFC").ToString().Trim)
					TablaResultado = TablaResultado.Replace("@razon", RowTable("EmisorRazonSocial").ToString().Trim)
					TablaResultado = TablaResultado.Replace("@folioserie", ResultContain)

					' A TotalAmount that is non-null and converts to True (that is, non-zero) is
					' shown as currency with two decimals in the current culture. Null or zero
					' shows 0.
					TablaResultado = TablaResultado.Replace("@total", If(Not IsDBNull(RowTable("TotalAmount")) AndAlso RowTable("TotalAmount"), Double.Parse(RowTable("TotalAmount").ToString()).ToString("c2"), "0"))
					TablaResultado = TablaResultado.Replace("@fecha", RowTable("InvoiceDate").ToString().Trim)
					TablaResultado = TablaResultado.Replace("@uuid", RowTable("UUID").ToString().Trim)

					Dim CFDString As String = RowTable("CFDXMLString").ToString().Trim()
					Dim TypeVoucher As String = Regex.Match(CFDString, "TipoDeComprobante=""(\w)""").Groups(1).Value

					TablaResultado = TablaResultado.Replace("@RfcReceptor", RowTable("ReceptorRFC").ToString().Trim)
					TablaResultado = TablaResultado.Replace("@TypeVoucher", TypeVoucher)
					' A missing Complemento shows N/A.
					TablaResultado = TablaResultado.Replace("@ComplementoCP", If(IsDBNull(RowTable("Complemento")), "N/A", RowTable("Complemento")))

					' Without an operation for the UUID, the payment placeholders are blanked.
					If Not IsNothing(OperacionInfo) Then
						TablaResultado = TablaResultado.Replace("@mpago", OperacionInfo.MetodoPago.ToString().Trim)
						TablaResultado = TablaResultado.Replace("@fpago", OperacionInfo.FormaPago.ToString().Trim)
					Else
						TablaResultado = TablaResultado.Replace("@mpago", "")
						TablaResultado = TablaResultado.Replace("@fpago", "")
					End If

					TablaResultado = TablaResultado.Replace("@uuid", RowTable("InvoiceDate").ToString().Trim)
					TablaResultado = TablaResultado.Replace("@mpago", RowTable("InvoiceDate").ToString().Trim)
					TablaResultado = TablaResultado.Replace("@fpago", RowTable("InvoiceDate").ToString().Trim)

					TablaResultado = TablaResultado.Replace("@msg", RowTable("ResultMessage").ToString().Trim)

					' Each check column becomes Si when it holds True, and No when it is False or
					' null.
					TablaResultado = TablaResultado.Replace("@row1", IIf(Not IsDBNull(RowTable("CFDStruct")) AndAlso RowTable("CFDStruct"), "Si", "No"))
					TablaResultado = TablaResultado.Replace("@row2", IIf(Not IsDBNull(RowTable("OriginalString")) AndAlso RowTable("OriginalString"), "Si", "No"))
					TablaResultado = TablaResultado.Replace("@row3", IIf(Not IsDBNull(RowTable("Certificate")) AndAlso RowTable("Certificate"), "Si", "No"))
					TablaResultado = TablaResultado.Replace("@row4", IIf(Not IsDBNull(RowTable("Folios")) AndAlso RowTable("Folios"), "Si", "No"))
					TablaResultado = TablaResultado.Replace("@row5", IIf(Not IsDBNull(RowTable("DigitalSeal")) AndAlso RowTable("DigitalSeal"), "Si", "No"))
					TablaResultado = TablaResultado.Replace("@row6", IIf(Not IsDBNull(RowTable("BasicContent")) AndAlso RowTable("BasicContent"), "Si", "No"))
					TablaResultado = TablaResultado.Replace("@row7", IIf(Not IsDBNull(RowTable("IsValid")) AndAlso RowTable("IsValid"), "Si", "No"))
					'Si el modo de importación es distinto a PDF se quita el renglón de importación, esto se hizo para la licencia de NORDAVEL
					If Not NordavelLicencia Then TablaResultado = TablaResultado.Replace("@row8", IIf(Not IsDBNull(RowTable("Imported")) AndAlso RowTable("Imported"), "Si", "No"))

					' Colours follow the same test: #00B050 for True, red for False or null. Under
					' the license, the eighth row and colour placeholders are left as they are.
					TablaResultado = TablaResultado.Replace("@color1", IIf(Not IsDBNull(RowTable("CFDStruct")) AndAlso RowTable("CFDStruct"), "#00B050", "red"))
					TablaResultado = TablaResultado.Replace("@color2", IIf(Not IsDBNull(RowTable("OriginalString")) AndAlso RowTable("OriginalString"), "#00B050", "red"))
					TablaResultado = TablaResultado.Replace("@color3", IIf(Not IsDBNull(RowTable("Certificate")) AndAlso RowTable("Certificate"), "#00B050", "red"))
					TablaResultado = TablaResultado.Replace("@color4", IIf(Not IsDBNull(RowTable("Folios")) AndAlso RowTable("Folios"), "#00B050", "red"))
					TablaResultado = TablaResultado.Replace("@color5", IIf(Not IsDBNull(RowTable("DigitalSeal")) AndAlso RowTable("DigitalSeal"), "#00B050", "red"))
					TablaResultado = TablaResultado.Replace("@color6", IIf(Not IsDBNull(RowTable("BasicContent")) AndAlso RowTable("BasicContent"), "#00B050", "red"))
					TablaResultado = TablaResultado.Replace("@color7", IIf(Not IsDBNull(RowTable("IsValid")) AndAlso RowTable("IsValid"), "#00B050", "red"))
					'Si el modo de importación es distinto a PDF se quita el renglón de importación, esto se hizo para la licencia de NORDAVEL
					If Not NordavelLicencia Then TablaResultado = TablaResultado.Replace("@color8", IIf(Not IsDBNull(RowTable("Imported")) AndAlso RowTable("Imported"), "#00B050", "red"))

					ResultTables = ResultTables + "<br>" + TablaResultado
				Next

				ResultString = ResultTables
			Catch ex As Exception
				' Errors are written to the console and rethrown with this method's name as the
				' prefix.
				Dim ErrorMessage As String = String.Format("CLS_ImportCFDBAL.CreateHTMLResultBody: {0}", ex.Message)
				Console.WriteLine(ErrorMessage)
				Throw New Exception(ErrorMessage)
			End Try
			Return ResultString
		End Function

	End Class
End Namespace
