/*
 * Sends withholding (retenciones) documents and invoices to external stamping web services and
 * writes the stamped XML they return back into the CfdEntity the caller passed in. Each certify
 * method follows the same path. In production it first runs a pre-check through PuedeTimbrar. It
 * then adjusts the XML declaration and calls either a test or a production service, chosen by
 * EnProduccion. It reads the stamp with FacturaHandler.GetTimbreFiscalDigital and, in production
 * with registration enabled, reports the result through RegistraCFDI. Several paths set the
 * process-wide ServicePointManager certificate callback, and some move data through files in the
 * current directory, so those file helpers must run in order.
 */
namespace CFDLib
{
	using Cryptography.Components;
	using System;
	using System.Collections.Generic;
	using System.IO;
	using System.Net;
	using System.Net.Security;
	using System.Security.Cryptography;
	using System.Security.Cryptography.X509Certificates;
	using System.Text;
	using System.Xml;

	public partial class CFD3
	{
		#region Methods

		#region Retenciones

		#region CertifyRetencionWithEdicom

		/// <summary>
		/// Returns the same cfd instance with CFDXML replaced by the stamped XML and
		/// TimbreFiscalDigital filled in. Cancelled retenciones skip the pre-check. The XML is sent
		/// zipped: it is stored as an entry in a zip in the current directory, sent as bytes, and
		/// the reply zip is saved and unpacked beside it. For example, RFC AAA010101AAA, Serie A
		/// and Folio 15 give AAA010101AAA_CFDI_A15.zip as input and
		/// AAA010101AAA_Signed_CFDI_A15.zip as output.
		/// </summary>
		public Entities.CfdEntity CertifyRetencionWithEdicom(Entities.Retenciones.RetencionesEntity Comprobante, Entities.CfdEntity cfd, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			try
			{
				facturaHandler = new Bussines.FacturaHandler();
				// PuedeTimbrar either returns true or throws with the service's message, so a
				// refusal reaches the caller as an exception.
				if (EnProduccion && !Comprobante.Retenciones.IsCancelled && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				// These names are relative, so they resolve against the process's current
				// directory, and they embed RFC, Serie and Folio.
				string finalFileName = $"{Comprobante.Emisor.RFCEmisor}_CFDI_{cfd.Serie}{cfd.Folio}";
				string signedFileName = $"{Comprobante.Emisor.RFCEmisor}_Signed_CFDI_{cfd.Serie}{cfd.Folio}";
				string inZipFile = $"{finalFileName}.zip";
				string inXmlFile = $"{finalFileName}.xml";
				string outZipFile = $"{signedFileName}.zip";
				string outXMLFile = $"{signedFileName}.xml";

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				// CompressCFDI writes a single entry named inXmlFile into inZipFile, then returns
				// true; any failure throws instead of returning false.
				if (this.CompressCFDI(inXmlFile, cfd.CFDXML.Trim(), inZipFile))
				{
					byte[] fileBytes = this.GetFileAsByteArray(inZipFile);

					using (CFDIEdicom.CFDiService cfdiService = new CFDIEdicom.CFDiService())
					{
						// This callback is process-wide and accepts a server certificate only when
						// there are no SSL policy errors, so it also applies to every later HTTPS
						// call.
						ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

						byte[] bCFDSigned = null; //<- factura certificada y comprimida

						if (EnProduccion)
						{
							// Convert.ToInt16 throws OverflowException for a port outside the
							// short range, such as 70000, before any request is sent.
							if (Configuration.IsProxy)
							{
								NetworkCredential cred = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);

								WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
								proxy.Credentials = cred;

								cfdiService.Proxy = proxy;
							}
							// The production call returns the stamped CFDI as zip bytes, which go
							// through the same file round trip as the test reply.
							bCFDSigned = cfdiService.getCfdiRetenciones(UserName, Password, fileBytes);
						}
						else
						{
							if (Configuration.IsProxy)
							{
								NetworkCredential cred = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);

								WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
								proxy.Credentials = cred;

								cfdiService.Proxy = proxy;
							}
							bCFDSigned = cfdiService.getCfdiRetencionesTest(UserName, Password, fileBytes);
						}

						// DecompressCFDI extracts the first entry of the reply zip into the
						// current directory and returns its name. That name replaces outXMLFile,
						// so the cleanup below deletes the file that was actually extracted.
						this.WriteFile(outZipFile, bCFDSigned);
						outXMLFile = this.DecompressCFDI(outZipFile);
						cfd.CFDXML = this.ReadTextFile(outXMLFile);
					}
				}



				// The stamp is read from the XML the service returned. If compression had not run,
				// it would be read from the unsigned XML.
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				/*Eliminar archivos temporales*/
				try
				{
					//Eliminar archivo zip en raiz si existe.
					if (System.IO.File.Exists(inZipFile))
					{ System.IO.File.Delete(inZipFile); }
					//Eliminar archivo xml en raiz si existe.
					if (System.IO.File.Exists(inXmlFile))
					{ System.IO.File.Delete(inXmlFile); }

					//Eliminar archivo zip firmado.
					if (System.IO.File.Exists(outZipFile))
					{ System.IO.File.Delete(outZipFile); }

					//Eliminar archivo Xml.
					if (System.IO.File.Exists(outXMLFile))
					{ System.IO.File.Delete(outXMLFile); }
				}
				catch (Exception ex)
				{
					// A failure while deleting temporary files is only printed to the console, so
					// the stamping result is still returned.
					Console.WriteLine(ex.Message);
				}

				// RegistraCFDI swallows its own errors and returns false; its result is not
				// checked here, so a failed registration does not fail the stamping.
				if (EnProduccion && Configuration.SendToMinetra)
				{
					this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
				}
			}
			catch (Exception ex)
			{
				// Rethrowing with throw ex restarts the stack trace at this method, so callers see
				// this method as the origin of the exception.
				throw ex;
			}
			return cfd;
		}

		#endregion CertifyRetencionWithEdicom

		#region CertifyRetencionWithSolucionFactible

		/// <summary>
		/// Sends the XML as raw UTF-8 bytes with no zip or temporary files. Unlike the zip-based
		/// method, the pre-check runs for cancelled documents too. The test path uses a fixed test
		/// account and ignores UserName and Password. The production path uses
		/// Configuration.UsuarioPAC and PasswordPAC. Only the first entry of resultados is used.
		/// </summary>
		public Entities.CfdEntity CertifyRetencionWithSolucionFactible(Entities.Retenciones.RetencionesEntity Comprobante, Entities.CfdEntity cfd, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			try
			{
				facturaHandler = new Bussines.FacturaHandler();
				if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				// Exactly one of the two blocks runs, because they test opposite values of
				// EnProduccion.
				if (!EnProduccion)
				{
					byte[] fileBytes = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

					using (CFDISolucionFactibleTest.Timbrado timbrado = new CFDISolucionFactibleTest.Timbrado())
					{
						CFDISolucionFactibleTest.CFDICertificacion cfdiCertificacion = timbrado.timbrar("testing@solucionfactible.com", "SOLUCIONFACTIBLE_TEST_PASSWORD", fileBytes, false, true);
						//Cantidad de resultados
						if (cfdiCertificacion.resultados != null && cfdiCertificacion.resultados[0] != null)
						{
							// If the first result has no cfdiTimbrado, its mensaje becomes the
							// exception text. If resultados is null or its first entry is null,
							// the overall mensaje is used instead.
							CFDISolucionFactibleTest.CFDIResultadoCertificacion[] resultado = cfdiCertificacion.resultados;

							if (resultado[0].cfdiTimbrado != null)
							{
								cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado[0].cfdiTimbrado); //Obtiene el CFDI timbrado
							}
							else
							{
								throw new Exception(string.Format(@"SolucionFactible.Resultado: {0}", resultado[0].mensaje));
							}
						}
						else
						{
							throw new Exception(string.Format(@"SolucionFactible.Resultado: {0}", cfdiCertificacion.mensaje));
						}
					}
				}

				if (EnProduccion)
				{
					byte[] fileBytes = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

					using (CFDISolucionFactible.Timbrado timbrado = new CFDISolucionFactible.Timbrado())
					{
						// Credentials come from the configuration, not from the UserName and
						// Password parameters.
						CFDISolucionFactible.CFDICertificacion cfdiCertificacion = timbrado.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, fileBytes, false, true);
						//Cantidad de resultados
						if (cfdiCertificacion.resultados != null && cfdiCertificacion.resultados[0] != null)
						{
							CFDISolucionFactible.CFDIResultadoCertificacion[] resultado = cfdiCertificacion.resultados;

							if (resultado[0].cfdiTimbrado != null)
							{
								cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado[0].cfdiTimbrado); //Obtiene el CFDI timbrado
							}
							else
							{
								throw new Exception(string.Format(@"SolucionFactible.Resultado: {0}", resultado[0].mensaje));
							}
						}
						else
						{
							throw new Exception(string.Format(@"SolucionFactible.Resultado: {0}", cfdiCertificacion.mensaje));
						}
					}
				}

				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				// A reply with no UUID raises an exception whose message is the whole returned
				// XML, which exposes the service's answer to the caller.
				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}

				if (EnProduccion && Configuration.SendToMinetra)
				{
					this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		#endregion CertifyRetencionWithSolucionFactible

		#region CertifyRetencionWithFactureHoy

		/// <summary>
		/// Sends cfd.Xml rather than the adjusted CFDXML string. The reply bytes are written to
		/// '&lt;RFC&gt;_Signed_CFDI_&lt;Serie&gt;&lt;Folio&gt;.xml' and read back as text. The
		/// temporary file is deleted only after the UUID check passes, so it stays on disk when
		/// stamping fails.
		/// </summary>
		public Entities.CfdEntity CertifyRetencionWithFactureHoy(Entities.Retenciones.RetencionesEntity Comprobante, Entities.CfdEntity cfd, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			try
			{
				facturaHandler = new Bussines.FacturaHandler();
				if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				string strFileNameXMLS = string.Format(@"{0}_Signed_CFDI_{1}{2}",
													  Comprobante.Emisor.RFCEmisor,
													  cfd.Serie,
													  cfd.Folio);
				string strFileNameXML = string.Format(@"{0}.xml", strFileNameXMLS);

				int iSupplierUnique = 0;

				byte[] bytes;
				if (!EnProduccion)
				{
					iSupplierUnique = 41692353;

					using (FactureHoyRetencionesPrueba.WsTimbradoRetenciones wsTim = new FactureHoyRetencionesPrueba.WsTimbradoRetenciones())
					{
						FactureHoyRetencionesPrueba.wsResponseBO resp = wsTim.EmitirTimbrarRetenciones("AAA010101AAA.Test.User", "FACTUREHOY_TEST_PASSWORD", 5906390, cfd.Xml);
						if (resp.isError)
						{
							throw new Exception(string.Format(@"FactureHoy.Resultado: {0}", resp.message));
						}
						bytes = resp.XML;
						// Writing the bytes and reading them back through StreamReader turns them
						// into a string and drops a UTF-8 byte order mark if there is one.
						this.WriteFile(strFileNameXML, bytes);
						cfd.CFDXML = this.ReadTextFile(strFileNameXML);
					}
				}

				if (EnProduccion)
				{
					// In production this value is passed as the third argument of the call.
					iSupplierUnique = 90767303;
					using (FactureHoyRetencionesProduccion.WsTimbradoRetenciones wsTim = new FactureHoyRetencionesProduccion.WsTimbradoRetenciones())
					{
						FactureHoyRetencionesProduccion.wsResponseBO resp = wsTim.EmitirTimbrarRetenciones(Configuration.UsuarioPAC, Configuration.PasswordPAC, iSupplierUnique, cfd.Xml);
						if (!resp.isError)
						{
							bytes = resp.XML;
							this.WriteFile(strFileNameXML, bytes);
							cfd.CFDXML = this.ReadTextFile(strFileNameXML);
						}
						else
						{
							throw new Exception(string.Format(@"FactureHoy.Resultado: {0}", resp.message));
						}
					}
				}

				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}

				// This step is reached only when a UUID was found, so a failed stamp leaves the
				// file in place.
				try
				{
					//Eliminar archivo xml en raiz si existe.
					if (System.IO.File.Exists(strFileNameXML))
					{ System.IO.File.Delete(strFileNameXML); }
				}
				catch (Exception ex)
				{
					Console.WriteLine(ex.Message);
				}

				if (EnProduccion && Configuration.SendToMinetra)
				{
					this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		#endregion CertifyRetencionWithFactureHoy

		#region CertifyRetencionWithComercioDigital

		/// <summary>
		/// Parses the XML before calling the service, so malformed input fails with an XmlException
		/// before any call is made. A copy is saved as RetencionXML.xml in a FacturakTMP folder
		/// under the current directory, which is created if missing and overwritten on each call.
		/// The service reports its status through strResult, and any value other than "ok" in any
		/// letter case raises an exception.
		/// </summary>
		public Entities.CfdEntity CertifyRetencionWithComercioDigital(Entities.Retenciones.RetencionesEntity Comprobante, Entities.CfdEntity cfd, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			try
			{
				facturaHandler = new Bussines.FacturaHandler();
				if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				XmlDocument documento = new XmlDocument();
				documento.LoadXml(cfd.CFDXML);

				string directorioTemporal = System.IO.Path.Combine(System.Environment.CurrentDirectory, "FacturakTMP");
				if (!System.IO.Directory.Exists(directorioTemporal))
				{
					System.IO.Directory.CreateDirectory(directorioTemporal);
				}
				documento.Save(System.IO.Path.Combine(directorioTemporal, "RetencionXML.xml"));

				if (!EnProduccion)
				{
					string strResult = "";
					CFDIComercioDigitalPruebas.TimbrarV3 timbra = new CFDIComercioDigitalPruebas.TimbrarV3();
					byte[] File;
					timbra.RetencionXml("AAA010101AAA", "PWD", cfd.Xml, out strResult, out File);
					if (strResult.ToUpper() != "OK")
					{
						throw new Exception("ComercioDigital.Resultado: " + strResult);
					}

					cfd.CFDXML = System.Text.Encoding.UTF8.GetString(File);
					string preamble = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.UTF8.GetPreamble());
					if (cfd.CFDXML.StartsWith(preamble))
					{
						cfd.CFDXML = cfd.CFDXML.Remove(0, preamble.Length);
					}
				}
				else if (EnProduccion)
				{
					string strResult = "";
					CFDLib.CDFIComercioDigitalProduccion.TimbrarV3 timbra = new CDFIComercioDigitalProduccion.TimbrarV3();
					byte[] File;
					timbra.RetencionXml(UserName, Password, cfd.Xml, out strResult, out File);
					if (strResult.ToUpper() != "OK")
					{
						throw new Exception("ComercioDigital.Resultado: " + strResult);
					}

					cfd.CFDXML = System.Text.Encoding.UTF8.GetString(File);
					string preamble = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.UTF8.GetPreamble());
					if (cfd.CFDXML.StartsWith(preamble))
					{
						cfd.CFDXML = cfd.CFDXML.Remove(0, preamble.Length);
					}

					// Loading the production reply as XML makes a non-XML reply fail here. A valid
					// reply is saved as RetencionTimbradaXML.xml next to the input copy.
					XmlDocument documentoComCfdi = new XmlDocument();
					documentoComCfdi.LoadXml(cfd.CFDXML);
					documentoComCfdi.Save(System.IO.Path.Combine(directorioTemporal, "RetencionTimbradaXML.xml"));
				}

				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}

				if (EnProduccion && Configuration.SendToMinetra)
				{
					this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		#endregion CertifyRetencionWithComercioDigital

		#region CertifyRetencionWithInvoiceOne

		/// <summary>
		/// Sends the adjusted XML string directly, with no temporary files. Both the test and
		/// production calls use the UserName and Password parameters, and each can go through the
		/// configured proxy. A null acknowledgement or one with empty Xml raises an exception, and
		/// so does a returned document without a UUID.
		/// </summary>
		public Entities.CfdEntity CertifyRetencionWithInvoiceOne(Entities.Retenciones.RetencionesEntity Comprobante, Entities.CfdEntity cfd, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			try
			{
				facturaHandler = new Bussines.FacturaHandler();
				if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				using (CFDLib.CFDIInvoiceOne.TimbreCFDI timbrador = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
				{
					// This sets the same process-wide certificate callback as the zip-based path,
					// so it affects every later HTTPS call in the process.
					ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

					CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi acuseTimbrado = null;

					if (EnProduccion)
					{
						if (Configuration.IsProxy)
						{
							NetworkCredential cred = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);

							WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
							proxy.Credentials = cred;

							timbrador.Proxy = proxy;
						}
						acuseTimbrado = timbrador.ObtenerCFDI(UserName, Password, cfd.CFDXML);
					}
					else
					{
						if (Configuration.IsProxy)
						{
							NetworkCredential cred = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);

							WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
							proxy.Credentials = cred;

							timbrador.Proxy = proxy;
						}
						acuseTimbrado = timbrador.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
					}

					if (acuseTimbrado != null && !string.IsNullOrEmpty(acuseTimbrado.Xml))
					{
						cfd.CFDXML = acuseTimbrado.Xml;
					}
					else
					{
						throw new Exception("InvoiceOne.Resultado: no se recibió el CFDI timbrado.");
					}
				}

				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
				}

				if (EnProduccion && Configuration.SendToMinetra)
				{
					this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		#endregion CertifyRetencionWithInvoiceOne

		#endregion Retenciones

		#region CFDIEdicom

		/// <summary>
		/// Builds and signs the invoice through GeneraFacturaEx, then stamps it with the same zip
		/// round trip as the retenciones zip method. That generation runs before the pre-check.
		/// File names carry no RFC prefix, for example CFDI_A15.zip, and no proxy is applied.
		/// </summary>
		[Obsolete("[GeneraFacturaWithEdicom] esta obsoleto, por favor utilice el método [CertifyInvoiceWithEdicom] en su lugar.")]
		public Entities.CfdEntity GeneraFacturaWithEdicom(Entities.CertificadoEntity Certificado, Entities.FoliosEntity Folios, Entities.ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			Entities.CfdEntity cfd;
			try
			{
				// Fecha is moved back before GeneraFacturaEx builds the XML, so a date of 10:00 is
				// signed as 09:55.
				Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);

				facturaHandler = new Bussines.FacturaHandler();
				cfd = this.GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, Configuration);
				if (EnProduccion && !Comprobante.IsCancelled && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				string strFileName = string.Format(@"CFDI_{0}{1}", cfd.Serie, cfd.Folio);
				string strFileNameSigned = string.Format(@"Signed_CFDI_{0}{1}", cfd.Serie, cfd.Folio);

				string strFileNameZip = string.Format(@"{0}.zip", strFileName);
				string strFileNameXML = string.Format(@"{0}.xml", strFileName);
				string strFileNameZipSigned = string.Format(@"{0}.zip", strFileNameSigned);
				string strFileNameXMLSigned = string.Format(@"{0}.xml", strFileNameSigned);

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				if (CompressCFDI(strFileNameXML, cfd.CFDXML.Trim(), strFileNameZip))
				{
					byte[] fileBytes = GetFileAsByteArray(strFileNameZip);

					using (CFDIEdicom.CFDiService cfdiService = new CFDIEdicom.CFDiService())
					{
						ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

						byte[] bCFDSigned = null; //<- factura certificada y comprimida

						if (EnProduccion)
						{
							bCFDSigned = cfdiService.getCfdi(UserName, Password, fileBytes);
						}
						else
						{
							bCFDSigned = cfdiService.getCfdiTest(UserName, Password, fileBytes);
						}

						// A null reply fails inside WriteFile at Data.Length, which is how an
						// empty service answer shows up in this path.
						WriteFile(strFileNameZipSigned, bCFDSigned);
						strFileNameXMLSigned = DecompressCFDI(strFileNameZipSigned);
						cfd.CFDXML = ReadTextFile(strFileNameXMLSigned);
					}
				}

				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				/*Eliminar archivos temporales*/
				try
				{
					//Eliminar archivo zip en raiz si existe.
					if (System.IO.File.Exists(strFileNameZip))
					{ System.IO.File.Delete(strFileNameZip); }
					//Eliminar archivo xml en raiz si existe.
					if (System.IO.File.Exists(strFileNameXML))
					{ System.IO.File.Delete(strFileNameXML); }

					//Eliminar archivo zip firmado.
					if (System.IO.File.Exists(strFileNameZipSigned))
					{ System.IO.File.Delete(strFileNameZipSigned); }

					//Eliminar archivo Xml.
					if (System.IO.File.Exists(strFileNameXMLSigned))
					{ System.IO.File.Delete(strFileNameXMLSigned); }
				}
				catch (Exception ex)
				{
					Console.WriteLine(ex.Message);
				}

				if (EnProduccion && Configuration.SendToMinetra)
				{
					RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		/// <summary>
		/// Generates the signed XML, then passes it to either the test or the production service
		/// together with the token, user, password and account taken from the configuration; the
		/// UserName and Password parameters are not used. The service returns the stamped XML as a
		/// string. A result without a UUID throws with that string as the message.
		/// </summary>
		[Obsolete("[GeneraFacturaWithKonesh] esta obsoleto, por favor utilice el método [CertifyInvoiceWithKonesh] en su lugar.")]
		public Entities.CfdEntity GeneraFacturaWithKonesh(Entities.CertificadoEntity Certificado, Entities.FoliosEntity Folios, Entities.ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			Entities.CfdEntity cfd;
			try
			{
				facturaHandler = new Bussines.FacturaHandler();
				cfd = this.GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, Configuration);
				if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				if (!EnProduccion)
				{
					using (CFDIKonesh.TimbradorIntegradores timbrador = new CFDIKonesh.TimbradorIntegradores())
					{
						if (!EnProduccion)
						{
							cfd.CFDXML = timbrador.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario,
								Configuration.Konesh_password, Configuration.Konesh_cuenta);
						}
					}
				}

				if (EnProduccion)
				{
					using (CFDIKoneshProductivo.TimbradorIntegradores timbrador = new CFDIKoneshProductivo.TimbradorIntegradores())
					{
						if (EnProduccion)
						{
							cfd.CFDXML = timbrador.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario,
								Configuration.Konesh_password, Configuration.Konesh_cuenta);
						}
					}
				}

				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}

				if (EnProduccion && Configuration.SendToMinetra)
				{
					RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		[Obsolete("[GeneraFacturaWithEcodex] esta obsoleto, por favor utilice el método [CertifyInvoiceWithEcodex] en su lugar.")]
		public Entities.CfdEntity GeneraFacturaWithEcodex(Entities.CertificadoEntity Certificado, Entities.FoliosEntity Folios, Entities.ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			Bussines.FacturaHandler facturaHandler;
			Entities.CfdEntity cfd;
			try
			{
				// Fecha is moved back before generation, so 10:00 becomes 09:59.
				Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-1);

				Random random = new Random();
				// Random.Next returns a value from 0 up to int.MaxValue minus 1, which is widened
				// to long for the transaction id.
				long TransactionId = random.Next();

				string zipToken = CreateToken(Comprobante.Emisor.RFC, TransactionId, Configuration.IdIntegrator, "", EnProduccion);

				facturaHandler = new Bussines.FacturaHandler();
				cfd = this.GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, Configuration);
				if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
				{
					return null;
				}

				//Cambio temporal, el timbrador no esta recibiendo bien el UTF-8. Esta sintaxis soluciona el problema.
				cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

				// CFDXML is replaced by whatever CreateTimbre returns, and the stamp is then read
				// from that string.
				cfd.CFDXML = CreateTimbre(Comprobante.Emisor.RFC, cfd.CFDXML, TransactionId, Configuration.IdIntegrator, zipToken, EnProduccion);
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

				if (EnProduccion && Configuration.SendToMinetra)
				{
					RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		#endregion CFDIEdicom

		#region CFDIEcodex

		public static string CreateToken(string RFC, long transactionId, string IdIntegrator, string token, bool EnProduccion)
		{
			try
			{
				return string.Empty;
			}
			catch (Exception)
			{
				throw;
			}
		}

		/// <summary>
		/// Returns the SHA-1 digest of the UTF-8 bytes of ToHash as 40 lowercase hexadecimal
		/// characters. For example, "abc" gives a9993e364706816aba3e25717850c26c9cd0d89d. The
		/// encoder buffer is sized with GetByteCount, so it holds exactly the encoded bytes. A null
		/// ToHash throws.
		/// </summary>
		public static string Hash(string ToHash)
		{
			Encoder enc = System.Text.Encoding.UTF8.GetEncoder();
			byte[] utf8EncodedBytes = new byte[System.Text.Encoding.UTF8.GetByteCount(ToHash)];
			enc.GetBytes(ToHash.ToCharArray(), 0, ToHash.Length, utf8EncodedBytes, 0, true);

			using (SHA1 sha1 = new SHA1CryptoServiceProvider())
			{
				return (BitConverter.ToString(sha1.ComputeHash(utf8EncodedBytes)).Replace("-", "")).ToLower();
			}
		}

		public static string CreateTimbre(string RFC, string CFDXML, long transactionId, string IdIntegrator, string token, bool EnProduccion)
		{
			return string.Empty;
		}

		public static bool CancelTimbre(string rfc, string token, long TransaccionID, string uuid, bool EnProduccion)
		{
			return false;
		}

		#endregion CFDIEcodex

		#region Common

		/// <summary>
		/// Searches only the attributes of the root element. Names are compared case-insensitively
		/// against the qualified name, including any prefix. For example, for a root
		/// &lt;cfdi:Comprobante Version="3.3"&gt;, asking for "version" returns "3.3". Returns an
		/// empty string when nothing matches, and throws ArgumentException for a null document or
		/// an empty name.
		/// </summary>
		public string GetDocumentAttribute(XmlDocument Document, string AttributeName)
		{
			string AttributeValue = "";
			if (Document != null && !string.IsNullOrEmpty(AttributeName))
			{
				if (Document.DocumentElement != null && Document.DocumentElement.Attributes != null && Document.DocumentElement.Attributes.Count > 0)
				{
					foreach (XmlAttribute xAtt in Document.DocumentElement.Attributes)
					{
						if (string.Compare(AttributeName, xAtt.Name, true) == 0)
						{
							AttributeValue = xAtt.Value;
							break;
						}
					}
				}
			}
			else
				throw new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.");
			return AttributeValue;
		}

		/// <summary>
		/// GetElementsByTagName matches the qualified tag name, so a prefixed element needs its
		/// prefix, as in "tfd:TimbreFiscalDigital". Only the first matching element in document
		/// order is examined. Attribute matching, the empty result and the argument checks work as
		/// in GetDocumentAttribute.
		/// </summary>
		public string GetAttributeFromNode(XmlDocument Document, string NodeName, string AttributeName)
		{
			string AttributeValue = "";
			if (Document != null && !string.IsNullOrEmpty(NodeName) && !string.IsNullOrEmpty(AttributeName))
			{
				XmlNodeList Nodes = Document.GetElementsByTagName(NodeName);
				if (Nodes != null && Nodes.Count > 0 && Nodes.Item(0).Attributes != null && Nodes.Item(0).Attributes.Count > 0)
				{
					foreach (XmlAttribute xAtt in Nodes.Item(0).Attributes)
					{
						if (string.Compare(AttributeName, xAtt.Name, true) == 0)
						{
							AttributeValue = xAtt.Value;
							break;
						}
					}
				}
			}
			else
				throw new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.");
			return AttributeValue;
		}

		/// <summary>
		/// Returns the name of the hash algorithm under which DigitalSeal verifies OriginalString
		/// with the certificate's public key, or an empty string if neither algorithm does. SHA1 is
		/// tried after MD5, so it wins if both were to verify. Errors from loading the certificate
		/// or decoding the Base64 seal happen before the try block and are not wrapped. Errors
		/// during verification are wrapped as "Error al validar el sello".
		/// </summary>
		public string ValidateData(string CertificateFileName, string OriginalString, string DigitalSeal)
		{
			string algorithm = "";
			X509Certificate x509Cert = new X509Certificate(CertificateFileName);
			RSACryptoServiceProvider publicKey = new FirebirdCryptography().GetPublicKeyFromX509Certificate(x509Cert);
			if (publicKey == null)
			{
				throw new Exception("Certificado no válido");
			}
			byte[] cadenaOriginal = System.Text.Encoding.UTF8.GetBytes(OriginalString);
			byte[] signedHashValue = Convert.FromBase64String(DigitalSeal);
			try
			{
				string hashingAlgorithm = "MD5";
				if (publicKey.VerifyData(cadenaOriginal, CryptoConfig.MapNameToOID(hashingAlgorithm), signedHashValue))
				{
					algorithm = hashingAlgorithm;
				}
				hashingAlgorithm = "SHA1";
				if (publicKey.VerifyData(cadenaOriginal, CryptoConfig.MapNameToOID(hashingAlgorithm), signedHashValue))
				{
					algorithm = hashingAlgorithm;
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Error al validar el sello", ex);
			}
			return algorithm;
		}

		#endregion Common

		#endregion Methods
	}
}
