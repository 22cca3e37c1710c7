/*
 * Stamps CFDI 3.3 invoices and retention documents through external stamping services, then
 * reports the stamped result to a registration web service; it also has small helpers for files,
 * zip archives and Base64. Each Certify method follows the same path: in production it first asks
 * PuedeTimbrar or PuedeTimbrarRetencion whether stamping is allowed, normalizes the XML encoding
 * text, sends the XML to a stamping service, parses the TimbreFiscalDigital from the returned XML
 * and requires a UUID, and only in production with SendToMinetra set calls RegistraCFDI or
 * RegistraCFDIRetencion. The four service methods share the m_DalvatixCFDIService field, which
 * each one creates on first use and then reuses.
 */
using CFDLib.CFDIInvoiceOne;
using CFDLib.Entities;
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Xml;
using System.Text;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Retenciones;
using CFDLib.Bussines;
using Ionic.Zip;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using CFDLib.DalvatixCFDIService;
using CFDLib.PAC.WsSmarter;
using CFDLib.PAC.WsSmarter.Response;
using CFDLib.PAC.WsSmarter.Dto;
using CFDLib.Entities.Cfd33.Pagos10;
using CFDLib.PAC.Prodigia;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Returns the same cfd object with CFDXML replaced by the stamped XML and
        /// TimbreFiscalDigital filled in. Any failure, from the pre-check, token request, stamp
        /// call or missing UUID, leaves the method as an exception.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSwSmarter(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler ly = new FacturaHandler();

                // The permission check runs only in production and is skipped for cancelled
                // documents; PuedeTimbrar reports a refusal by throwing, not by returning false.
                if (EnProduccion)
                {
                    if (!Comprobante.IsCancelled)
                    {
                        if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        {
                            return null;
                        }
                    }
                }

                // String.Replace is case-sensitive and applies to every occurrence in the XML, not
                // only the declaration; for example encoding="utf-8" becomes encoding="UTF-8".
                // Trim removes leading and trailing whitespace.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                ProcesoSmarter procesoSmarter = new ProcesoSmarter();
                // A fresh token is requested on every call, and the stamp request must carry it,
                // so GetToken has to come before StampXml.
                AuthResponse auhtResonse = procesoSmarter.GetToken(EnProduccion, UserName, Password);

                StampRequest stampRequest = new StampRequest
                {
                    XML = cfd.CFDXML,
                    ISproduction = EnProduccion,
                    Token = auhtResonse.data.token,
                    Version = eStampTypes.v3
                };
                StampResponse stampResponse = procesoSmarter.StampXml(stampRequest);
                // A null response is turned into an exception so that the caller never gets the
                // unstamped XML back as if it had been stamped.
                if (stampResponse != null)
                {
                    cfd.CFDXML = stampResponse.data.cfdi.ToString();
                }
                else
                {
                    throw new Exception("WsSmarter: sin respuesta del servicio de timbrado");
                }

                // The UUID read from the returned XML is the proof of stamping; an empty UUID is
                // treated as failure even when the service did answer.
                cfd.TimbreFiscalDigital = ly.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("WsSmarter.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                // Registration happens only after a successful stamp, and its boolean result is
                // ignored, so a failed registration does not undo or fail the stamp.
                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "WsSmarter");
                    }
                }

                return cfd;
            }

            catch (Exception exe)
            {
                throw exe;
            }
        }

        /// <summary>
        /// Returns true or throws; it never returns false. With SendToMinetra off no remote call is
        /// made and the result is true.
        /// </summary>
        public bool PuedeTimbrar(Comprobante comprobante, bool SendToMinetra)
        {
            string msg = "";

            try
            {
                if (SendToMinetra)
                {
                    if (m_DalvatixCFDIService == null)
                    {
                        m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                    }

                    // The service answers with a message string, and an empty string means
                    // stamping is allowed. The folio is sent as text.
                    msg = m_DalvatixCFDIService.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch { }

            // Any exception inside the try, including a failure to reach the service, is caught
            // and leaves msg empty, so only a non-empty answer from the service blocks stamping.
            if (!string.IsNullOrEmpty(msg))
            {
                throw new Exception(String.Format("DalvatixCFDIService: {0}", msg));
            }

            return true;
        }

        /// <summary>
        /// Builds a CLS_CFDIInfo from the invoice and the stamped cfd and sends it. Returns the
        /// service's answer, or false when any step throws, including a non-numeric Folio or a
        /// missing TimbreFiscalDigital.
        /// </summary>
        public bool RegistraCFDI(Comprobante Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool regresa = false;

            try
            {
                if (m_DalvatixCFDIService == null)
                {
                    m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                }

                CFDLib.DalvatixCFDIService.CLS_CFDIInfo _CFDIInfo = new CFDLib.DalvatixCFDIService.CLS_CFDIInfo();

                _CFDIInfo.CFDXML = CFD.CFDXML;
                _CFDIInfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                _CFDIInfo.EmisorRfc = Comprobante.Emisor.Rfc;
                _CFDIInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                _CFDIInfo.Folio = Convert.ToInt32(CFD.Folio);
                _CFDIInfo.IdLicencia = IdLicencia;
                _CFDIInfo.IdProyecto = IdProyecto;
                // Only the first transfer tax's Importe is reported as the tax amount; with no
                // Impuestos node it is 0. If Impuestos exists but has no transfer list, the
                // exception is caught and the method returns false.
                _CFDIInfo.Iva = (Comprobante.Impuestos == null) ? 0 : Comprobante.Impuestos.Traslados.Traslado[0].Importe;
                _CFDIInfo.PAC = PAC;
                _CFDIInfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                _CFDIInfo.ReceptorRfc = Comprobante.Receptor.Rfc;
                _CFDIInfo.Serie = CFD.Serie;
                _CFDIInfo.Subtotal = Comprobante.SubTotal;
                _CFDIInfo.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                _CFDIInfo.Total = Comprobante.Total;
                _CFDIInfo.UUID = CFD.TimbreFiscalDigital.UUID;

                regresa = m_DalvatixCFDIService.RegisterCFDI(_CFDIInfo);
            }
            catch (Exception exe) { }

            return regresa;
        }

        /// <summary>
        /// FileMode.Create replaces an existing file, so the file ends up holding exactly Data.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            FileStream fs = null;

            fs = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            fs.Write(Data, 0, Data.Length);
            fs.Close();
        }

        /// <summary>
        /// Reads the whole file with StreamReader's default encoding detection.
        /// </summary>
        public string ReadTextFile(string FileName)
        {
            string resultado;

            StreamReader sr = new StreamReader(FileName);

            resultado = sr.ReadToEnd();
            sr.Dispose();

            return resultado;
        }

        /// <summary>
        /// Writes a new zip containing one entry named SourceFileName whose content is Content
        /// encoded as UTF-8. It returns true or throws.
        /// </summary>
        public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
        {
            ZipFile z = new ZipFile();

            z.AddEntry(SourceFileName, Content, System.Text.Encoding.UTF8);
            z.Save(TargetZipFile);

            z.Dispose();

            return true;
        }

        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] ByteArray = null;

            FileStream fs = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);

            // The buffer is sized from the file length at open time and filled with a single Read
            // call.
            ByteArray = new byte[fs.Length];
            fs.Read(ByteArray, 0, ByteArray.Length);
            fs.Dispose();
            fs = null;

            return ByteArray;
        }

        /// <summary>
        /// Accepts a server certificate only when there are no SSL policy errors.
        /// </summary>
        static bool OnValidateCertificate(object sender, X509Certificate certificate, X509Chain chain,
                                          SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts only the first entry of the archive into the current working directory,
        /// overwriting any file already there, and returns that entry's name. An archive with no
        /// entries returns an empty string.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            ZipFile zip = ZipFile.Read(SourceZIPFile);
            string TagetFile = "";

            if (zip.Entries.Count > 0)
            {
                foreach (ZipEntry ze in zip.Entries)
                {
                    TagetFile = ze.FileName;
                    ze.Extract(ExtractExistingFileAction.OverwriteSilently);
                    break; //Solo extraigo archivo #1
                }
            }

            zip.Dispose();

            return TagetFile;
        }

        public static string CreateToken(string RFC, long transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            String strTimbre = string.Empty;

            String strTimbreBase64 = string.Empty;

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
            string timbre = string.Empty;

            return string.Empty;
        }

        /// <summary>
        /// Encodes the text as ASCII before Base64, so characters outside ASCII become '?'; for
        /// example "AB" gives "QUI=", while "ñ" gives "?" and then "Pw==".
        /// </summary>
        public static string EncodeTo64(string toEncode)
        {
            byte[] toEncodeAsBytes = ASCIIEncoding.ASCII.GetBytes(toEncode);

            return EncodeTo64(toEncodeAsBytes);

        }

        public static string EncodeTo64(byte[] toEncodeAsBytes)
        {
            return Convert.ToBase64String(toEncodeAsBytes);
        }

        /// <summary>
        /// Same flow as the invoice path, but for retention documents. It makes two calls to
        /// cte_tim5.T5 and uses the second call's output as the stamped XML.
        /// </summary>
        public CfdEntity CertifyRetencionWithComercioDigital(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
                                                            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler ly = new FacturaHandler();

                if (EnProduccion)
                {
                    if (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                XmlDocument XmlRet = new XmlDocument();
                // Loading the XML first means malformed XML throws an XmlException before any
                // network call is made.
                XmlRet.LoadXml(cfd.CFDXML);
                // A copy of the XML is written under the current working directory to a fixed file
                // name, so each call overwrites the previous copy.
                string TemportaryDir = Path.Combine(Environment.CurrentDirectory, "DalvatixTMP");
                if (!Directory.Exists(TemportaryDir)) Directory.CreateDirectory(TemportaryDir);
                XmlRet.Save(Path.Combine(TemportaryDir, "RetencionXML.xml"));


                int _codigo = 0;
                string _resultado = string.Empty;
                string _nombre_archivo = string.Empty;
                string _codigoqr = string.Empty;
                string _NoCertificadoSAT = string.Empty;
                int _stransaccion = 0;
                string _SelloCFD = string.Empty;
                XmlDocument _Xml = new XmlDocument();

                DateTime _FechaCertificacionSAT = DateTime.Now;

                cte_tim5.T5 _Timbra = new cte_tim5.T5(EnProduccion, UserName, Password, "3.3");
                _Timbra.timbrarV5(_Timbra.Thost, _Timbra.Tusr, _Timbra.Tpass, "XML", cfd.CFDXML, "usuario@correo.example", out _codigo, out _resultado, out _nombre_archivo, out _codigoqr, out _stransaccion, out _NoCertificadoSAT, out _FechaCertificacionSAT, out _SelloCFD, out _SelloCFD, out _SelloCFD);

                // The second call runs only when the first one leaves _resultado empty; a
                // non-empty _resultado becomes the exception message.
                if (_resultado == "")
                {
                    cte_tim5.T5.timbrarV5Xml("3.3", _Timbra.Thost, _Timbra.Tusr, _Timbra.Tpass, "XML", cfd.Xml, "usuario@correo.example", "",
                out _codigo, out _resultado, out _nombre_archivo, out _NoCertificadoSAT, out _stransaccion, out _SelloCFD);

                    // After the second call, CFDXML holds the _nombre_archivo output, and the
                    // TimbreFiscalDigital parse below reads it as XML.
                    cfd.CFDXML = _nombre_archivo;
                }
                else
                {
                    throw new Exception(String.Format("ComercioDigital.Resultado: {0}", _resultado));
                }

                cfd.TimbreFiscalDigital = ly.GetTimbreFiscalDigital(cfd.CFDXML);

                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    // When no UUID is found, the whole returned content is used as the exception
                    // text so that the service's reply is visible to the caller.
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                    }
                }

                return cfd;
            }
            catch (Exception exe)
            {
                throw exe;
            }
        }

        /// <summary>
        /// Sends the retention XML to the TimbreCFDI service, to the production or test method
        /// depending on EnProduccion, through an optional authenticated proxy built from
        /// Configuration.
        /// </summary>
        public CfdEntity CertifyRetencionWithInvoiceOne(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
                                                            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler ly = new FacturaHandler();

                if (EnProduccion)
                {
                    if (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDLib.CFDIInvoiceOne.TimbreCFDI Timbre = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // This assignment to ServicePointManager is process-wide, so the callback
                    // stays in effect for later HTTPS connections in the application as well.
                    ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);
                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi TimbreResul = null;
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential NC = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // Convert.ToInt16 throws OverflowException for a port above 32767, and
                            // that exception propagates to the caller.
                            WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = NC;
                            Timbre.Proxy = wp;
                        }
                        TimbreResul = Timbre.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential NC = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = NC;
                            Timbre.Proxy = wp;
                        }
                        TimbreResul = Timbre.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }

                    // When the result is null or empty, CFDXML stays unstamped and the UUID check
                    // below throws.
                    if ((TimbreResul != null) && (!string.IsNullOrEmpty(TimbreResul.Xml)))
                    {
                        cfd.CFDXML = TimbreResul.Xml;
                    }
                }

                cfd.TimbreFiscalDigital = ly.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                    }
                }

                return cfd;
            }
            catch (Exception exe)
            {
                throw exe;
            }
        }

        /// <summary>
        /// Mirrors PuedeTimbrar for retention documents, using the emitter RFC, the series and
        /// FolioInt. It likewise returns true unless the service answers with a non-empty message.
        /// </summary>
        public bool PuedeTimbrarRetencion(RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string msg = "";

            try
            {
                if (SendToMinetra)
                {
                    if (m_DalvatixCFDIService == null)
                    {
                        m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                    }

                    msg = m_DalvatixCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor
                                                            , Comprobante.Retenciones.Serie
                                                            , Comprobante.Retenciones.FolioInt);
                }
            }
            catch { }

            if (!string.IsNullOrEmpty(msg))
            {
                throw new Exception(String.Format("DalvatixCFDIService: {0}", msg));
            }

            return true;
        }

        /// <summary>
        /// Reports a stamped retention document with the fields that exist on the retention model.
        /// Subtotal, Iva and TipoComprobante are not set here, and any exception yields false.
        /// </summary>
        public bool RegistraCFDIRetencion(RetencionesEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool regresa = false;

            try
            {
                if (m_DalvatixCFDIService == null)
                {
                    m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                }

                CFDLib.DalvatixCFDIService.CLS_CFDIInfo _CFDIInfo = new CFDLib.DalvatixCFDIService.CLS_CFDIInfo();

                _CFDIInfo.CFDXML = CFD.CFDXML;
                _CFDIInfo.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                _CFDIInfo.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                _CFDIInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                _CFDIInfo.Folio = Convert.ToInt32(CFD.Folio);
                _CFDIInfo.IdLicencia = IdLicencia;
                _CFDIInfo.IdProyecto = IdProyecto;
                _CFDIInfo.PAC = PAC;
                _CFDIInfo.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                _CFDIInfo.Serie = CFD.Serie;
                // The total of the operation is reported as the document total.
                _CFDIInfo.Total = Comprobante.Totales.MontoTotOperacion;
                _CFDIInfo.UUID = CFD.TimbreFiscalDigital.UUID;

                regresa = m_DalvatixCFDIService.RegisterCFDI(_CFDIInfo);
            }
            catch (Exception exe) { }

            return regresa;
        }

        /// <summary>
        /// Passes false together with a writer to CartaPorte, so the shared CartaPorte code serves
        /// both the XML and the chain-string paths.
        /// </summary>
        private void GeneraXml_CartaPorte(XmlTextWriter writer, Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            this.CartaPorte(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        /// <summary>
        /// The chain-string variant passes true and no writer to the same CartaPorte method.
        /// </summary>
        private void GeneraCadena_CartaPorte(Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            this.CartaPorte(true, null, comprobante, cantidad_decimales, configuracion);
        }
    }
}
