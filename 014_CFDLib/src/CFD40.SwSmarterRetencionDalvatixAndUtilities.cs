/*
 * Sends CFDI 4.0 invoices and retention documents to external stamping web services and reads the
 * fiscal stamp back from the returned XML. Each certify method follows the same order: an optional
 * permission check, normalising the XML text, the service call, parsing TimbreFiscalDigital, then
 * optional registration. The permission check and the registration share the lazily created
 * m_DalvatixCFDIService, and both run only in production with Configuration.SendToMinetra set.
 * File, zip and Base64 helpers, a certificate callback and thin CartaPorte wrappers complete the
 * file.
 */
using CFDLib.Entities;
using System;
using System.Text;
using System.IO;
using CFDLib.DalvatixCFDIService;
using Ionic.Zip;
using System.Security.Cryptography.X509Certificates;

namespace CFDLib
{
    public partial class CFD40
    {

        /// <summary>
        /// Stamps a 4.0 invoice through a token-based service. A token is requested first with the
        /// same production flag, so the token and the stamp request target the same environment.
        /// The request is sent as version v4, and the stamped XML replaces cfd.CFDXML before the
        /// stamp is parsed from it.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithSwSmarter(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler oFactura = new CFDLib.Bussines.FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)) return null;
                }


                // Upper-cases every "utf-8" occurrence anywhere in the text, not only in the
                // declaration, and trims surrounding whitespace before the XML is sent.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                var proceso = new PAC.WsSmarter.ProcesoSmarter();
                var AuthResponse = proceso.GetToken(EnProduccion, UserName, Password);
                PAC.WsSmarter.Dto.StampRequest request = new PAC.WsSmarter.Dto.StampRequest()
                {
                    ISproduction = EnProduccion,
                    Token = AuthResponse.data.token,
                    Version = PAC.WsSmarter.Dto.eStampTypes.v4,
                    XML = cfd.CFDXML
                };

                var sResult = proceso.StampXml(request);
                // Only a null response is reported with a message here; a response whose data or
                // cfdi is null fails at the next line with a null dereference instead.
                if (sResult != null)
                {
                    cfd.CFDXML = sResult.data.cfdi.ToString();
                }
                else
                {
                    throw new Exception("WsSmarter.Resultado: sin respuesta del servicio de timbrado");
                }

                //SE OBTIENE EL TIMBRE
                cfd.TimbreFiscalDigital = oFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                // Registration's boolean result is not checked, and RegistraCFDI swallows its own
                // exceptions, so a failed registration never fails an invoice that is already
                // stamped.
                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "WsSmarter");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Returns true or throws. The service answers with an error text, where null or empty
        /// means stamping may proceed. Any exception from creating or calling the service is
        /// swallowed and leaves sError empty, so the method then returns true. With SendToMinetra
        /// false, no call is made at all.
        /// </summary>
        public bool PuedeTimbrar(CFDLib.Entities.Cfd40.Comprobante comprobante, bool SendToMinetra)
        {
            string sError = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new Service();
                    sError = m_DalvatixCFDIService.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch { }
            if (!string.IsNullOrEmpty(sError))
            {
                throw new Exception(string.Format("DalvatixCFDIService: {0}", sError));
            }
            return true;
        }

        /// <summary>
        /// Copies invoice and stamp data into CLS_CFDIInfo and submits it. Any exception, such as a
        /// missing TimbreFiscalDigital or a folio that does not convert to int, is caught and
        /// yields false.
        /// </summary>
        public Boolean RegistraCFDI(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            Boolean bResult = false;
            CLS_CFDIInfo info = new CLS_CFDIInfo();
            try
            {
                if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new Service();

                info.CFDXML = CFD.CFDXML;
                info.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                info.EmisorRfc = Comprobante.Emisor.Rfc;
                info.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                info.Folio = Convert.ToInt32(CFD.Folio);
                info.IdLicencia = IdLicencia;
                info.IdProyecto = IdProyecto;
                // Only the first transferred tax's Importe is recorded as Iva: with transfers of
                // 16 and 8 it stores 16. No Impuestos gives 0.
                info.Iva = Comprobante.Impuestos == null ? 0 : Comprobante.Impuestos.Traslados.Traslado[0].Importe;
                info.PAC = PAC;
                info.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                info.ReceptorRfc = Comprobante.Receptor.Rfc;
                info.Serie = CFD.Serie;
                info.Subtotal = Comprobante.SubTotal;
                info.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                info.Total = Comprobante.Total;
                info.UUID = CFD.TimbreFiscalDigital.UUID;
                bResult = m_DalvatixCFDIService.RegisterCFDI(info);
            }
            catch (Exception)
            {
            }
            return bResult;
        }

        /// <summary>
        /// FileMode.Create creates the file or truncates an existing one, so the result holds
        /// exactly Data.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            FileStream m_oFile = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            m_oFile.Write(Data, 0, Data.Length);
            m_oFile.Close();
        }

        /// <summary>
        /// StreamReader defaults to UTF-8 and detects a byte-order mark, and the whole file is
        /// returned as one string.
        /// </summary>
        public string ReadTextFile(string FileName)
        {
            StreamReader oSr = new StreamReader(FileName);
            string sSource = oSr.ReadToEnd();
            oSr.Dispose();
            return sSource;
        }

        /// <summary>
        /// Builds a zip holding one entry named SourceFileName whose text is Content encoded as
        /// UTF-8. The method returns true whenever it finishes, and failures surface as exceptions.
        /// </summary>
        public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
        {
            ZipFile oZipFile = new ZipFile();
            oZipFile.AddEntry(SourceFileName, Content, Encoding.UTF8);
            oZipFile.Save(TargetZipFile);
            oZipFile.Dispose();
            return true;
        }

        /// <summary>
        /// The buffer is sized to the stream length and filled by a single Read call.
        /// </summary>
        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] pdfData = null;
            FileStream stream = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            pdfData = new byte[stream.Length];
            stream.Read(pdfData, 0, pdfData.Length);
            stream.Dispose();
            return pdfData;
        }

        /// <summary>
        /// Accepts a server certificate only when no SSL policy error was reported. It is installed
        /// on ServicePointManager, which applies process-wide, by the retention path below.
        /// </summary>
        static bool OnValidateCertificate(object sender, X509Certificate certificate
                                  , System.Security.Cryptography.X509Certificates.X509Chain chain
                                  , System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts only the first entry into the current directory, overwriting any existing file,
        /// and returns its name. An empty archive returns an empty string.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            ZipFile oZipFile = ZipFile.Read(SourceZIPFile);

            string sFileNameXml = "";
            if (oZipFile.Entries.Count > 0)
            {
                foreach (var oFile in oZipFile.Entries)
                {
                    sFileNameXml = oFile.FileName;
                    oFile.Extract(ExtractExistingFileAction.OverwriteSilently);
                    break;
                }
            }
            oZipFile.Dispose();
            return sFileNameXml;
        }

        public static string CreateToken(string RFC, long transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            string tokenId = string.Empty;
            string tokenTimbre = string.Empty;
            return tokenId;
        }

        public static string CreateTimbre(string RFC, string CFDXML, long transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            return string.Empty;
        }

        /// <summary>
        /// ASCII encoding turns each non-ASCII character into "?", so "ñ" encodes as "Pw==".
        /// </summary>
        public static string EncodeTo64(string toEncode)
        {
            return EncodeTo64(Encoding.ASCII.GetBytes(toEncode));
        }
        public static string EncodeTo64(byte[] toEncodeAsBytes)
        {
            return Convert.ToBase64String(toEncodeAsBytes);
        }

        /// <summary>
        /// Stamps a retention document with two service calls. The first, timbrarV5, validates the
        /// request. Only when its error text is exactly empty does timbrarV5Xml run, and its
        /// pCadenaOriginal output becomes cfd.CFDXML, from which the stamp is parsed.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyRetencionWithComercioDigital(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler oFactura = new CFDLib.Bussines.FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra)) return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                var xml = new System.Xml.XmlDocument();
                // LoadXml throws on malformed text, so a badly formed document fails before any
                // service call. A copy is then written to RetencionXML.xml in a DalvatixTMP folder
                // under the current directory, overwriting the previous copy on each call.
                xml.LoadXml(cfd.CFDXML);
                var fileTest = System.IO.Path.Combine(System.Environment.CurrentDirectory, "DalvatixTMP");
                if (!System.IO.Directory.Exists(fileTest))
                {
                    System.IO.Directory.CreateDirectory(fileTest);
                }
                xml.Save(System.IO.Path.Combine(fileTest, "RetencionXML.xml"));


                // The host, user and password properties of this object feed both stamping calls
                // below.
                cte_tim5.T5 mClassTimbre = new cte_tim5.T5(EnProduccion, UserName, Password, "4.0");
                Int32 pErrNum;
                string pErrDesc, pCadenaOriginal, pCfdiXml;
                Int32 pCodigoPAC;
                string pErrDescPAC;
                DateTime pFechaTimbrado;
                string pFolioFiscal, pNumCert, pSelloCFDI;
                mClassTimbre.timbrarV5(mClassTimbre.Thost, mClassTimbre.Tusr, mClassTimbre.Tpass, "XML", cfd.CFDXML, "timbrado@empresa.example", out pErrNum, out pErrDesc, out pCadenaOriginal,
                    out pCfdiXml, out pCodigoPAC, out pErrDescPAC, out pFechaTimbrado, out pFolioFiscal, out pNumCert, out pSelloCFDI);
                // A null error description also fails this equality test and throws with an empty
                // detail.
                if (pErrDesc == "")
                {
                    cte_tim5.T5.timbrarV5Xml("4.0", mClassTimbre.Thost, mClassTimbre.Tusr, mClassTimbre.Tpass, "XML", cfd.Xml, "timbrado@empresa.example", "", out pErrNum, out pErrDesc,
                        out pCadenaOriginal, out pErrDescPAC, out pCodigoPAC, out pSelloCFDI);
                    cfd.CFDXML = pCadenaOriginal;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", pErrDesc));
                }

                //SE OBTIENE EL TIMBRE
                cfd.TimbreFiscalDigital = oFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                // An empty UUID means no stamp was found, and the exception message carries the
                // whole returned text.
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                        RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Stamps a retention document with a single call: ObtenerCFDI in production,
        /// ObtenerCFDIPrueba otherwise, with identical proxy setup in both branches.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyRetencionWithInvoiceOne(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler oFactura = new CFDLib.Bussines.FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra)) return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDIInvoiceOne.TimbreCFDI resultado = new CFDIInvoiceOne.TimbreCFDI())
                {
                    // Replaces the global certificate validation callback for every later HTTPS
                    // request in the process, not just this one.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(OnValidateCertificate);

                    CFDIInvoiceOne.IOAcuseTimbradoCfdi timbrado = null;
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential NetCredential = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // Convert.ToInt16 limits the proxy port to 32767. Port 8080 works,
                            // while 65535 throws an OverflowException.
                            System.Net.WebProxy Proxy = new System.Net.WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            Proxy.Credentials = NetCredential;
                            resultado.Proxy = Proxy;
                        }

                        timbrado = resultado.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential NetCredential = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            System.Net.WebProxy Proxy = new System.Net.WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            Proxy.Credentials = NetCredential;
                            resultado.Proxy = Proxy;
                        }
                        timbrado = resultado.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // On a null or empty response, CFDXML keeps the unstamped input, so the UUID
                    // check below throws.
                    if (timbrado != null && !String.IsNullOrEmpty(timbrado.Xml))
                    {
                        cfd.CFDXML = timbrado.Xml;
                    }
                }

                //SE OBTIENE EL TIMBRE
                cfd.TimbreFiscalDigital = oFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                        RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Same contract as PuedeTimbrar, keyed by the retention's RFCEmisor, Serie and FolioInt.
        /// </summary>
        public bool PuedeTimbrarRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string sError = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new Service();
                    sError = m_DalvatixCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch { }
            if (!string.IsNullOrEmpty(sError))
            {
                throw new Exception(string.Format("DalvatixCFDIService: {0}", sError));
            }
            return true;
        }

        /// <summary>
        /// Records fewer fields than the invoice version: no Iva, Subtotal, TipoComprobante or
        /// ReceptorRfc. Total comes from MontoTotOperacion, and ReceptorRazonSocial is filled from
        /// Receptor.Nacionalidad. Exceptions are swallowed and give false.
        /// </summary>
        public Boolean RegistraCFDIRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            Boolean bResult = false;
            CLS_CFDIInfo info = new CLS_CFDIInfo();
            try
            {
                if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new Service();

                info.CFDXML = CFD.CFDXML;
                info.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                info.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                info.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                info.Folio = Convert.ToInt32(CFD.Folio);
                info.IdLicencia = IdLicencia;
                info.IdProyecto = IdProyecto;
                info.PAC = PAC;
                info.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                info.Serie = CFD.Serie;
                info.Total = Comprobante.Totales.MontoTotOperacion;
                info.UUID = CFD.TimbreFiscalDigital.UUID;
                bResult = m_DalvatixCFDIService.RegisterCFDI(info);
            }
            catch (Exception)
            {
            }
            return bResult;
        }

		/// <summary>
		/// Passes false with a live writer so CartaPorte writes XML elements.
		/// </summary>
		private void GeneraXml_CartaPorte(
			System.Xml.XmlTextWriter writer,
			Entities.Cfd40.Comprobante comprobante,
			short cantidad_decimales,
			ConfiguracionEntity configuracion)
		{
			CartaPorte(false, writer, comprobante, cantidad_decimales, configuracion);
		}

		/// <summary>
		/// Passes true with a null writer, selecting CartaPorte's signing-string output, which must
		/// therefore not touch the writer.
		/// </summary>
		private void GeneraCadena_CartaPorte(
			Entities.Cfd40.Comprobante comprobante,
			short cantidad_decimales,
			ConfiguracionEntity configuracion)
		{
			CartaPorte(
				true,
				null,
				comprobante,
				cantidad_decimales,
				configuracion);
		}
	}
}
