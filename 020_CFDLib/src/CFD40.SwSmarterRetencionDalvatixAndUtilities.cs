/*
 * Sends CFDI 4.0 invoices and withholding documents to outside stamping services and reads back
 * the stamped XML and its TimbreFiscalDigital. In production, each Certify method first asks the
 * m_DalvatixCFDIService registry whether the document may be stamped. It then normalizes the XML,
 * calls the stamping service, parses the stamp and, when Configuration.SendToMinetra is set,
 * registers the result with the same registry. That registry client is created lazily and shared
 * through the m_DalvatixCFDIService field. File, zip and Base64 helpers and the Carta Porte entry
 * points sit alongside.
 */
namespace CFDLib
{
    using CfdiVal;
    using CFDLib;
    using CFDLib.Bussines;
    using CFDLib.CFDCommonTools;
    using CFDLib.Entities;
    using CFDLib.Entities.Cfd.Complementos;
    using CFDLib.Entities.Cfd.Complementos.CartaPorte;
    using CFDLib.Entities.Cfd.Complementos.Implocal;
    using CFDLib.Entities.Cfd.Complementos.Notarios;
    using CFDLib.Entities.Cfd.Complementos.Pagos;
    using CFDLib.Entities.Cfd.Complementos.TimbreFiscalDigital;
    using CFDLib.Entities.Cfd40;
    using CFDLib.Entities.Cfd40.Complementos.Comercio_Exterior_11;
    using CFDLib.Entities.Cfd40.Complementos.DonatariasComprobantePago;
    using CFDLib.Entities.Cfd40.Complementos.DonatariasINE;
    using CFDLib.Entities.Cfd40.Complementos.DonatariasINE.ClavesVigentes;
    using CFDLib.Entities.Cfd40.Complementos.InstEducativas;
    using CFDLib.Entities.Cfd40.Complementos.OtrosPagos;
    using CFDLib.Entities.Cfd40.Complementos.Pedimentos;
    using CFDLib.Entities.Cfd40.Complementos.PFintegranteCoordinado;
    using CFDLib.Entities.Cfd40.Complementos.Recepcion_de_Pagos;
    using CFDLib.Entities.Cfd40.Complementos.TimbreFiscal;
    using CFDLib.Entities.Cfd40.Complementos.Turisticos;
    using CFDLib.Entities.Retenciones;
    using CFDLib.PACHandler.FacturacionModerna;
    using CFDLib.PACHandler.FinkokSistemasDigitales;
    using CFDLib.Validation;
    using Ionic.Zip;
    using System;
    using System.Configuration;
    using System.Data;
    using System.IO;
    using System.Net;
    using System.Net.Security;
    using System.Security.Cryptography.X509Certificates;
    using System.Security.Policy;
    using System.Text;
    using System.Xml;

    public partial class CFD40
    {
        /// <summary>
        /// Flow: gate with PuedeTimbrar (production only), get a token, stamp as version 4, parse
        /// the stamp, then register the result in production when SendToMinetra is on.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSwSmarter(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }

                // Replace changes every occurrence, so encoding="utf-8" in the prolog becomes
                // encoding="UTF-8", and so does any lowercase "utf-8" text inside the content.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                CFDLib.PAC.WsSmarter.ProcesoSmarter wsSmarter = new CFDLib.PAC.WsSmarter.ProcesoSmarter();
                // The token must be fetched before the stamp request is built, because
                // token.data.token is copied into the request.
                CFDLib.PAC.WsSmarter.Response.AuthResponse token = wsSmarter.GetToken(EnProduccion, UserName, Password);

                CFDLib.PAC.WsSmarter.Dto.StampRequest request = new CFDLib.PAC.WsSmarter.Dto.StampRequest()
                {
                    ISproduction = EnProduccion,
                    Token = token.data.token,
                    Version = CFDLib.PAC.WsSmarter.Dto.eStampTypes.v4,
                    XML = cfd.CFDXML,
                };

                CFDLib.PAC.WsSmarter.Response.StampResponse resp = wsSmarter.StampXml(request);

                // A null response ends the call with an exception, so cfd keeps its unstamped XML.
                if (resp != null)
                {
                    cfd.CFDXML = resp.data.cfdi.ToString();
                }
                else
                {
                    throw new Exception("WsSmarter.Resultado: sin respuesta del servicio de timbrado");
                }


                // Parses the stamp out of the returned XML; registration on the next lines reads
                // its UUID and FechaTimbrado.
                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "WsSmarter");
                }

                return cfd;

            }

            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Returns true or throws. When SendToMinetra is false, or the service call itself fails,
        /// text stays empty and the method returns true. A non-empty reply is the service's reason
        /// for refusing and becomes the exception message.
        /// </summary>
        public bool PuedeTimbrar(Comprobante comprobante, bool SendToMinetra)
        {
            string text = "";
            try
            {

                if (SendToMinetra)
                {
                    // Creates the shared client on first use. RegistraCFDI and the withholding
                    // methods reuse the same field.
                    if (this.m_DalvatixCFDIService == null)
                    {
                        this.m_DalvatixCFDIService = new CFDLib.DalvatixCFDIService.Service();
                    }
                    text = this.m_DalvatixCFDIService.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch
            {
            }
            if (!string.IsNullOrEmpty(text))
            {
                throw new Exception(string.Format("DalvatixCFDIService: {0}", text));
            }
            return true;
        }

        /// <summary>
        /// Returns the service's answer, or false if building the record or calling the service
        /// throws. Failures never reach the caller, so a stamped invoice is still returned by the
        /// Certify method.
        /// </summary>
        public bool RegistraCFDI(Comprobante Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool flag = false;
            try
            {
                if (this.m_DalvatixCFDIService == null)
                {
                    this.m_DalvatixCFDIService = new CFDLib.DalvatixCFDIService.Service();
                }

                CFDLib.DalvatixCFDIService.CLS_CFDIInfo clInfo = new CFDLib.DalvatixCFDIService.CLS_CFDIInfo();
                clInfo.CFDXML = CFD.CFDXML;
                clInfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                clInfo.EmisorRfc = Comprobante.Emisor.Rfc;
                clInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                // Convert.ToInt32 turns "125" into 125. Non-numeric text throws FormatException,
                // and the catch below then makes the method return false.
                clInfo.Folio = Convert.ToInt32(CFD.Folio);
                clInfo.IdLicencia = IdLicencia;
                clInfo.IdProyecto = IdProyecto;
                // Only the first transfer tax is sent. With traslados of 16.00 and 8.00, Iva is
                // 16.00, and with no Impuestos node it is 0.
                clInfo.Iva = Comprobante.Impuestos == null ? (decimal)0m : Comprobante.Impuestos.Traslados.Traslado[0].Importe;
                clInfo.PAC = PAC;
                clInfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                clInfo.ReceptorRfc = Comprobante.Receptor.Rfc;
                clInfo.Serie = CFD.Serie;
                clInfo.Subtotal = Comprobante.SubTotal;
                clInfo.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                clInfo.Total = Comprobante.Total;
                clInfo.UUID = CFD.TimbreFiscalDigital.UUID;
                flag = this.m_DalvatixCFDIService.RegisterCFDI(clInfo);
            }
            catch (Exception)
            {
            }
            return flag;
        }

        /// <summary>
        /// FileMode.Create truncates an existing file before writing, so the file ends up holding
        /// exactly Data.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            FileStream stream = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            stream.Write(Data, 0, Data.Length);
            stream.Close();
        }

        public string ReadTextFile(string FileName)
        {
            // StreamReader without an encoding argument reads as UTF-8 and honors a byte order
            // mark if one is present.
            StreamReader reader = new StreamReader(FileName);
            string str = reader.ReadToEnd();
            reader.Dispose();
            return str;
        }

        /// <summary>
        /// Builds an archive with a single entry named SourceFileName that holds Content encoded as
        /// UTF-8, and saves it to TargetZipFile. It returns true whenever no exception is thrown.
        /// </summary>
        public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
        {
            ZipFile file = new ZipFile();
            file.AddEntry(SourceFileName, Content, System.Text.Encoding.UTF8);
            file.Save(TargetZipFile);
            file.Dispose();
            return true;
        }

        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] buffer = null;
            // FileShare.Read lets other readers open the file while it is being read.
            FileStream stream = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            buffer = new byte[stream.Length];
            // The buffer is sized from stream.Length and filled with one Read call.
            stream.Read(buffer, 0, buffer.Length);
            stream.Dispose();
            return buffer;
        }

        /// <summary>
        /// Accepts a server certificate only when the SSL policy check reported no errors.
        /// </summary>
        private static bool OnValidateCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts only the first entry, overwriting any existing file, and returns its name. An
        /// empty archive returns an empty string.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            ZipFile file = ZipFile.Read(SourceZIPFile);
            string fileName = "";
            if (file.Entries.Count > 0)
            {
                foreach (ZipEntry entry in file.Entries)
                {
                    fileName = entry.FileName;
                    entry.Extract(ExtractExistingFileAction.OverwriteSilently);
                    break;
                }
            }
            file.Dispose();
            return fileName;
        }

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

        public static string CreateTimbre(string RFC, string CFDXML, long transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            string str = string.Empty;
            return str;
        }

        /// <summary>
        /// ASCII maps every non-ASCII character to '?', so "Ñ" is encoded as if it were "?". "abc"
        /// yields "YWJj".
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
        /// Same gate, normalize, stamp, parse and register sequence as the invoice path, using the
        /// cte_tim5.T5 client and the withholding variants of the gate and registration.
        /// </summary>
        public CfdEntity CertifyRetencionWithComercioDigital(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                XmlDocument doc = new XmlDocument();
                doc.LoadXml(cfd.CFDXML);

                // Creates the folder under the current working directory if it is missing. The XML
                // is saved there as RetencionXML.xml, replacing the previous call's copy.
                string FolderToCheck = Path.Combine(Environment.CurrentDirectory, "DalvatixTMP");
                if (!Directory.Exists(FolderToCheck))
                {
                    Directory.CreateDirectory(FolderToCheck);
                }

                doc.Save(Path.Combine(FolderToCheck, "RetencionXML.xml"));

                cte_tim5.T5 Timbrado = new cte_tim5.T5(EnProduccion, UserName, Password, "4.0");
                Timbrado.timbrarV5(Timbrado.Thost, Timbrado.Tusr, Timbrado.Tpass, "XML", cfd.CFDXML, "soporte@empresa.example", out int iErr, out string sErr,
                                    out string sXmlTmbr, out string Serie, out int Estatus, out string sComprobante, out DateTime FechaTimbrado, out string SerieCSD, out string sCdnaOriginal, out string sSelloEmisor);
                // An empty sErr from timbrarV5 triggers the timbrarV5Xml call, and its sXmlTmbr
                // output becomes the new CFDXML. Any other sErr is thrown with the service's text.
                if (sErr == "")
                {
                    cte_tim5.T5.timbrarV5Xml("4.0", Timbrado.Thost, Timbrado.Tusr, Timbrado.Tpass, "XML", cfd.Xml, "soporte@empresa.example", "", out iErr, out sErr, out sXmlTmbr, out sComprobante, out Estatus, out sSelloEmisor);
                    cfd.CFDXML = sXmlTmbr;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", sErr));
                }


                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);

                // An empty UUID means the returned XML holds no usable stamp. The whole XML is
                // then thrown as the message so it can be inspected.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }

                return cfd;

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Stamps a withholding document with the TimbreCFDI service, calling ObtenerCFDI in
        /// production and ObtenerCFDIPrueba otherwise. Success is judged by whether the parsed
        /// stamp carries a UUID.
        /// </summary>
        public CfdEntity CertifyRetencionWithInvoiceOne(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDLib.CFDIInvoiceOne.TimbreCFDI service = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // ServicePointManager.ServerCertificateValidationCallback is process-wide, so
                    // OnValidateCertificate also applies to later HTTPS requests made by other
                    // code in the same process.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi Timbre = null;

                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential myWebProxyCredentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // Convert.ToInt16 accepts ports up to 32767: "8080" works, while
                            // "50000" throws OverflowException, which is rethrown to the caller.
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = myWebProxyCredentials;
                            service.Proxy = proxy;
                        }
                        Timbre = service.ObtenerCFDI(UserName, Password, cfd.CFDXML);

                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential myWebProxyCredentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = myWebProxyCredentials;
                            service.Proxy = proxy;
                        }
                        Timbre = service.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }

                    // A null acuse or empty Xml leaves CFDXML unstamped, and the UUID check below
                    // turns that into an exception.
                    if (Timbre != null && !string.IsNullOrEmpty(Timbre.Xml))
                    {
                        cfd.CFDXML = Timbre.Xml;
                    }
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }

                return cfd;

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Same contract as PuedeTimbrar, but reads the issuer RFC, serie and integer folio from
        /// the withholding entity.
        /// </summary>
        public bool PuedeTimbrarRetencion(RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string text = "";
            try
            {

                if (SendToMinetra)
                {
                    if (this.m_DalvatixCFDIService == null)
                    {
                        this.m_DalvatixCFDIService = new CFDLib.DalvatixCFDIService.Service();
                    }
                    text = this.m_DalvatixCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch
            {
            }
            if (!string.IsNullOrEmpty(text))
            {
                throw new Exception(string.Format("DalvatixCFDIService: {0}", text));
            }
            return true;
        }

        /// <summary>
        /// Builds a smaller record than RegistraCFDI: no Iva, Subtotal, TipoComprobante or receptor
        /// RFC is set, and Total comes from MontoTotOperacion. Any exception yields false.
        /// </summary>
        public bool RegistraCFDIRetencion(RetencionesEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool flag = false;
            try
            {
                if (this.m_DalvatixCFDIService == null)
                {
                    this.m_DalvatixCFDIService = new CFDLib.DalvatixCFDIService.Service();
                }

                CFDLib.DalvatixCFDIService.CLS_CFDIInfo clInfo = new CFDLib.DalvatixCFDIService.CLS_CFDIInfo();
                clInfo.CFDXML = CFD.CFDXML;
                clInfo.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                clInfo.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                clInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                clInfo.Folio = Convert.ToInt32(CFD.Folio);
                clInfo.IdLicencia = IdLicencia;
                clInfo.IdProyecto = IdProyecto;
                clInfo.PAC = PAC;
                clInfo.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                clInfo.Serie = CFD.Serie;
                clInfo.Total = Comprobante.Totales.MontoTotOperacion;
                clInfo.UUID = CFD.TimbreFiscalDigital.UUID;
                flag = this.m_DalvatixCFDIService.RegisterCFDI(clInfo);
            }
            catch (Exception)
            {
            }
            return flag;
        }


        #region Carta porte
        /// <summary>
        /// Both Carta Porte entry points share one routine. This one passes false and the writer
        /// that receives the XML.
        /// </summary>
        private void GeneraXml_CartaPorte(XmlTextWriter writer, Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            CartaPorte(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        /// <summary>
        /// Passes true and no writer, unlike GeneraXml_CartaPorte.
        /// </summary>
        private void GeneraCadena_CartaPorte(Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            CartaPorte(true, null, comprobante, cantidad_decimales, configuracion);
        }

        #endregion
    }
}
