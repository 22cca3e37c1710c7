/*
 * Adds to the partial CFD33 class the calls that stamp a withholding (retenciones) document
 * through one of two external stamping services, plus file, zip and Base64 helpers. Each Certify
 * method upper-cases the encoding text, sends the XML to its service and replaces cfd.CFDXML with
 * the stamped XML it gets back. It then reads the TimbreFiscalDigital from that XML and throws
 * when it has no UUID. In production, PuedeTimbrarRetencion is consulted before stamping and, when
 * SendToMinetra is set, RegistraCFDIRetencion reports the stamped document afterwards. Both of
 * those and RegistraCFDI share the lazily created m_DalvatixCFDIService field.
 */
using System;
using System.IO;
using Ionic.Zip;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Net.Security;
using CFDLib.CFDIInvoiceOne;
using CFDLib.Entities.Cfd33;
using CFDLib.Bussines;
using CFDLib.Entities;
using System.Net;
using CFDLib.Bussines.Cfdi33;
using System.Security.Cryptography.X509Certificates;
using Microsoft.Reporting.WinForms;
using System.Data;
using Evrera.Timbrado;
using System.Security.Cryptography;
using System.Data.SqlClient;
using RealbaDictionary = CFDLib.Entities.Cfd33.RealbaDictionary;

namespace CFDLib
{
    public partial class CFD33
    {

        #region "External CFDIServices Dalvatix"
        /// <summary>
        /// Created on first use by whichever of RegistraCFDI, PuedeTimbrarRetencion or
        /// RegistraCFDIRetencion runs first, then reused by the others for the life of this
        /// instance.
        /// </summary>
        DalvatixCFDIService.Service m_DalvatixCFDIService;
        /// <summary>
        /// Copies emitter, receiver, totals and stamp data of an already stamped CFDI 3.3 into a
        /// CLS_CFDIInfo and sends it to the registration service. Any exception, such as a
        /// non-numeric Folio in Convert.ToInt32 or a missing stamp, is caught, so the caller just
        /// gets false.
        /// </summary>
        public bool RegistraCFDI(Comprobante Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Resultado = false;
            try
            {
                if (m_DalvatixCFDIService == null)
                    m_DalvatixCFDIService = new DalvatixCFDIService.Service();

                DalvatixCFDIService.CLS_CFDIInfo Tmp = new DalvatixCFDIService.CLS_CFDIInfo();
                Tmp.CFDXML = CFD.CFDXML;
                Tmp.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                Tmp.EmisorRfc = Comprobante.Emisor.Rfc;
                Tmp.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                Tmp.Folio = Convert.ToInt32(CFD.Folio);
                Tmp.IdLicencia = IdLicencia;
                Tmp.IdProyecto = IdProyecto;
                // IVA is the amount of the first transfer tax only; with no Impuestos node it is
                // 0.
                Tmp.Iva = Comprobante.Impuestos == null ? 0 : Comprobante.Impuestos.Traslados.Traslado[0].Importe;
                Tmp.PAC = PAC;
                Tmp.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                Tmp.ReceptorRfc = Comprobante.Receptor.Rfc;
                Tmp.Serie = CFD.Serie;
                Tmp.Subtotal = Comprobante.SubTotal;
                Tmp.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                Tmp.Total = Comprobante.Total;
                Tmp.UUID = CFD.TimbreFiscalDigital.UUID;

                Resultado = m_DalvatixCFDIService.RegisterCFDI(Tmp);
            }
            catch (Exception) { }
            return Resultado;
        }
        #endregion

        #region funciones de soporte

        /// <summary>
        /// Creates or truncates the file and writes the whole array; exceptions from opening or
        /// writing reach the caller.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            FileStream Fichero;
            Fichero = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            Fichero.Write(Data, 0, Data.Length);
            Fichero.Close();
        }

        /// <summary>
        /// Reads the whole file as text with StreamReader's default encoding detection, which is
        /// UTF-8 unless a byte order mark says otherwise.
        /// </summary>
        public string ReadTextFile(string FileName)
        {
            StreamReader Fichero;
            string Contenido = string.Empty;

            Fichero = new StreamReader(FileName);
            Contenido = Fichero.ReadToEnd();
            Fichero.Dispose();

            return Contenido;
        }

        /// <summary>
        /// Builds an archive with a single entry named SourceFileName holding Content encoded as
        /// UTF-8, then writes it to TargetZipFile. Returns true whenever it finishes; failures
        /// surface as exceptions.
        /// </summary>
        public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
        {
            ZipFile Fichero = new ZipFile();

            Fichero.AddEntry(SourceFileName, Content, System.Text.Encoding.UTF8);
            Fichero.Save(TargetZipFile);
            Fichero.Dispose();
            return true;
        }

        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] Result = null;
            FileStream Fichero;

            // FileShare.Read lets other readers keep the file open while it is loaded; the array
            // is sized from the stream length and filled by one Read call.
            Fichero = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            Result = new byte[Fichero.Length];
            Fichero.Read(Result, 0, Result.Length);
            Fichero.Dispose();

            return Result;
        }

        /// <summary>
        /// Certificate callback used by the InvoiceOne call: a server certificate is accepted only
        /// when the TLS checks report no errors at all.
        /// </summary>
        static bool OnValidateCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts only the first entry of the archive into the process's current directory,
        /// overwriting any existing file, and returns that entry's name; an archive with no entries
        /// yields an empty string.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            ZipFile Comprimido = Ionic.Zip.ZipFile.Read(SourceZIPFile);
            string FileName = "";
            if (Comprimido.Entries.Count > 0)
            {
                foreach (ZipEntry FileEntry in Comprimido.Entries)
                {
                    FileName = FileEntry.FileName;
                    FileEntry.Extract(ExtractExistingFileAction.OverwriteSilently);
                    break;
                }
            }
            Comprimido.Dispose();
            return FileName;
        }


        public static string CreateToken(string RFC, Int64 transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            string result = string.Empty;
            string chainOut = string.Empty;
            try
            {
                return string.Empty;
            }
            catch (Exception)
            {
                throw;
            }
        }

        public static string CreateTimbre(string RFC, string CFDXML, Int64 transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            string result = string.Empty;

            return result;
        }

        /// <summary>
        /// Converts through ASCII, so any character outside the 7-bit range becomes '?' before
        /// Base64 encoding; for example "abc" gives "YWJj".
        /// </summary>
        public static string EncodeTo64(string toEncode)
        {
            byte[] toEncodeAsBytes = System.Text.Encoding.ASCII.GetBytes(toEncode);
            string returnValue = EncodeTo64(toEncodeAsBytes);
            return returnValue;
        }

        public static string EncodeTo64(byte[] toEncodeAsBytes)
        {
            string returnValue = System.Convert.ToBase64String(toEncodeAsBytes);
            return returnValue;

        }
        #endregion

        #region PAC_ComercioDigital
        /// <summary>
        /// Stamps a withholding document through the ComercioDigital client. An empty status from
        /// timbrarV5 counts as success and leads to timbrarV5Xml, whose cfdUdi output becomes the
        /// new CFDXML; any other status is thrown with its text. The stamp is then parsed from that
        /// XML, and a missing UUID throws with the XML as the message.
        /// </summary>
        public CfdEntity CertifyRetencionWithComercioDigital(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fHandler = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra)) return null;

                // Upper-cases every occurrence of "utf-8" in the text, not just the encoding
                // declaration, and trims surrounding whitespace before the document is parsed and
                // sent.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                XmlDocument cfdi = new XmlDocument();
                // Parsing here makes malformed XML fail with an XmlException before any service is
                // contacted.
                cfdi.LoadXml(cfd.CFDXML);

                string strDirectory = Environment.CurrentDirectory;
                string tmpDirectory = Path.Combine(strDirectory, "DalvatixTMP");

                // Verifica que exista el directorio temporal, en caso de que no exista lo creara.
                if (!Directory.Exists(tmpDirectory))
                {
                    Directory.CreateDirectory(tmpDirectory);
                }

                // A copy of the parsed document is written to DalvatixTMP under the current
                // directory, replacing the one left by the previous call.
                cfdi.Save(Path.Combine(tmpDirectory, "RetencionXML.xml"));

                int respuesta;
                string Satus;
                string cfdUdi;
                string cfdXml;
                int ErrorNumero;
                string ErrorMesage;
                DateTime ComercioDigitalFecha;
                string zip;
                string qr;
                string Ncertificado;

                // The credentials and the EnProduccion flag go to the client constructor; the
                // host, user and password it exposes are what the calls below use.
                cte_tim5.T5 Capa5 = new cte_tim5.T5(EnProduccion, UserName, Password);
                Capa5.timbrarV5(Capa5.Thost, Capa5.Tusr, Capa5.Tpass, "XML", cfd.CFDXML, "timbrado@empresa.example", out respuesta, out Satus, out cfdUdi, out cfdXml, out ErrorNumero, out ErrorMesage, out ComercioDigitalFecha, out zip, out qr, out Ncertificado);
                if (Satus == "")
                {
                    cte_tim5.T5.timbrarV5Xml(Capa5.Thost, Capa5.Tusr, Capa5.Tpass, "XML", cfd.Xml, "timbrado@empresa.example", "", out respuesta, out Satus, out cfdUdi, out ErrorMesage, out ErrorNumero, out Ncertificado);
                    cfd.CFDXML = cfdUdi;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", Satus));
                }

                cfd.TimbreFiscalDigital = fHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // Registration happens only after a UUID was confirmed, and its boolean result is
                // ignored.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
            }
            catch (Exception)
            {
                throw;
            }
            return cfd;
        }
        #endregion

 
 
        #region Invoice One
        /// <summary>
        /// Stamps a withholding document through the InvoiceOne web service, using ObtenerCFDI in
        /// production and ObtenerCFDIPrueba otherwise, with the same proxy setup in both cases. The
        /// service object is disposed when the using block ends, before the stamp is parsed.
        /// </summary>
        public CfdEntity CertifyRetencionWithInvoiceOne(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fHandler = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra)) return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDLib.CFDIInvoiceOne.TimbreCFDI servicio = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // ServicePointManager is process-wide, so from this point this callback also
                    // governs other HTTPS connections made through it.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

                    IOAcuseTimbradoCfdi acuse = null;
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential cr = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // The port goes through Convert.ToInt16, so a value above 32767 or a
                            // non-numeric one throws before the request is sent.
                            var proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = cr;
                            servicio.Proxy = proxy;
                        }

                        acuse = servicio.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential cr = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            var proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = cr;
                            servicio.Proxy = proxy;
                        }

                        acuse = servicio.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }

                    // If the service returned nothing, CFDXML keeps the unstamped input, which has
                    // no UUID and is rejected below.
                    if (acuse != null && !string.IsNullOrEmpty(acuse.Xml))
                        cfd.CFDXML = acuse.Xml;
                }

                cfd.TimbreFiscalDigital = fHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
            }
            catch (Exception)
            {
                throw;
            }
            return cfd;
        }
        #endregion

        /// <summary>
        /// Asks the registration service whether the emitter may stamp this serie and folio. An
        /// empty answer, a skipped check when SendToMinetra is false, or a failed call all lead to
        /// true; only a non-empty answer from the service throws, carrying that text.
        /// </summary>
        public bool PuedeTimbrarRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string Res = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                    Res = m_DalvatixCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch { }
            if (!string.IsNullOrEmpty(Res)) throw new Exception(string.Format("DalvatixCFDIService: {0}", Res));
            return true;
        }

        /// <summary>
        /// Withholding counterpart of RegistraCFDI: maps the retenciones entity and the stamp into
        /// CLS_CFDIInfo, leaving the tax, subtotal and receiver RFC fields unset. Any exception is
        /// swallowed and reported as false.
        /// </summary>
        public bool RegistraCFDIRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Resultado = false;
            try
            {
                if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new DalvatixCFDIService.Service();

                DalvatixCFDIService.CLS_CFDIInfo Tmp = new DalvatixCFDIService.CLS_CFDIInfo();
                Tmp.CFDXML = CFD.CFDXML;
                Tmp.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                Tmp.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                Tmp.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                Tmp.Folio = Convert.ToInt32(CFD.Folio);
                Tmp.IdLicencia = IdLicencia;
                Tmp.IdProyecto = IdProyecto;
                Tmp.PAC = PAC;
                Tmp.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                Tmp.Serie = CFD.Serie;
                // The total sent is the operation's total amount from the Totales node.
                Tmp.Total = Comprobante.Totales.MontoTotOperacion;
                Tmp.UUID = CFD.TimbreFiscalDigital.UUID;

                Resultado = m_DalvatixCFDIService.RegisterCFDI(Tmp);
            }
            catch (Exception)
            {

            }
            return Resultado;
        }

        /// <summary>
        /// Passes false and the writer to CartaPorte; GeneraCadena_CartaPorte below passes true
        /// with no writer, so both results come from the same routine.
        /// </summary>
        private void GeneraXml_CartaPorte(XmlTextWriter writer, CFDLib.Entities.Cfd33.Comprobante comprobante, short cantidad_decimales, 
           ConfiguracionEntity configuracion)
        {
            CartaPorte(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        private void GeneraCadena_CartaPorte(CFDLib.Entities.Cfd33.Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            CartaPorte(true, null, comprobante, cantidad_decimales, configuracion);
        }
    }
}
