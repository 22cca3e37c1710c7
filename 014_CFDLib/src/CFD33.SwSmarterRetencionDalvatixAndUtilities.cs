/*
 * Certifies CFDI invoices and withholding (retención) documents through remote stamping services,
 * and adds file, zip and Base64 helpers. Each Certify method first replaces "utf-8" with "UTF-8"
 * in the XML text. In production it then asks PuedeTimbrar or PuedeTimbrarRetencion whether
 * stamping may go ahead, and sends the XML to its service. It replaces cfd.CFDXML with the
 * returned XML and extracts the TimbreFiscalDigital through FacturaHandler. In production with
 * SendToMinetra on, it reports the result through RegistraCFDI or RegistraCFDIRetencion. These
 * permission and registration helpers share the lazily created m_FacturakCFDIService, so whichever
 * runs first creates it.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Xml;
using System.Xml.Xsl;
using System.Net;
using CFDLib.Entities.Cfd33;
using CFDLib.Bussines;
using CFDLib.CFDIInvoiceOne;
using static CFDLib.PAC.WsSmarter.Response;
using CFDLib.FacturakCFDIService;
using CFDLib.Entities;
using System.Net.Security;
using System.ServiceModel;
using System.Data;
using DevExpress.XtraReports.Utils;
using DevExpress.XtraReports.UI;
using DevExpress.XtraCharts;
using System.Linq.Expressions;
using CFDLib.PAC.WsSmarter.Dto;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Returns the same cfd instance it was given, with CFDXML replaced by the stamped XML and
        /// TimbreFiscalDigital filled in. In production, a document that is not cancelled must
        /// first pass PuedeTimbrar, which throws when the registry reports a reason; cancelled
        /// documents skip that check.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSwSmarter(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto) {
            try {
                var handler = new FacturaHandler();
                if ((EnProduccion) && (!Comprobante.IsCancelled)){
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)){
                        return null;
                    }
                }
                // Replace is case-sensitive and acts on every occurrence in the whole text, not
                // only the XML declaration, so a value containing "utf-8" is changed as well.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                var iMSmarter = new CFDLib.PAC.WsSmarter.ProcesoSmarter();
                // A new token is requested on every call, and the stamp request below reads
                // authResponse.data.token, so authentication must succeed before stamping can
                // start.
                AuthResponse authResponse = iMSmarter.GetToken(EnProduccion, UserName, Password);
                StampRequest stampRequest = new CFDLib.PAC.WsSmarter.Dto.StampRequest
                {
                    ISproduction = EnProduccion,
                    Token = authResponse.data.token,
                    Version = eStampTypes.v3,
                    XML = cfd.CFDXML
                };


                var response = iMSmarter.StampXml(stampRequest);
                // Only a null response reaches the explicit error below; any non-null response is
                // read as carrying data.cfdi, whose text replaces the unsigned XML.
                if (response != null){
                        cfd.CFDXML = response.data.cfdi.ToString();
                }
                else {
                    throw new Exception("WsSmarter.Resultado: sin respuesta del servicio de timbrado");
                }

                // Parses the stamped XML for the fiscal stamp; RegistraCFDI later reads its
                // FechaTimbrado and UUID.
                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if ((EnProduccion) && (Configuration.SendToMinetra))
                {
                    // The bool result is ignored, so a failed registration does not stop the
                    // stamped cfd from being returned.
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "WsSmarter");
                }
            }
            catch (Exception e) {
                throw e;
            }
            return cfd;
        }

        #region "CFDService"

        /// <summary>
        /// A non-empty string from the service is treated as a refusal reason and thrown as an
        /// exception. The empty catch swallows service errors, including a failure to construct the
        /// service, which leaves responseService empty so the check passes. When SendToMinetra is
        /// false, no call is made and the method returns true.
        /// </summary>
        public bool PuedeTimbrar(CFDLib.Entities.Cfd33.Comprobante comprobante, bool SendToMinetra)
        {
            string responseService = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_FacturakCFDIService == null)
                    {
                        m_FacturakCFDIService = new Service();
                    }
                    // The folio is sent as text here, while the retención variant passes
                    // Retenciones.FolioInt directly.
                    responseService = m_FacturakCFDIService.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch
            {
            }
            if (!String.IsNullOrEmpty(responseService))
            {
                throw new Exception(String.Format("FacturakCFDIService: {0}", responseService));
            }
            return true;
        }

        /// <summary>
        /// Copies invoice and stamp data into a CLS_CFDIInfo and sends it to the registry. Any
        /// exception is swallowed and false is returned, for example when Convert.ToInt32 meets a
        /// non-numeric CFD.Folio or when TimbreFiscalDigital is null.
        /// </summary>
        public bool RegistraCFDI(CFDLib.Entities.Cfd33.Comprobante Comprobante, CFDLib.Entities.CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            var OKRegistraCFDI = false;
            try
            {
                if (m_FacturakCFDIService == null)
                {
                    m_FacturakCFDIService = new Service();
                }

                var objinfo = new CLS_CFDIInfo();
                objinfo.CFDXML = CFD.CFDXML;
                objinfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                objinfo.EmisorRfc = Comprobante.Emisor.Rfc;
                objinfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                objinfo.Folio = Convert.ToInt32(CFD.Folio);
                objinfo.IdLicencia = IdLicencia;
                objinfo.IdProyecto = IdProyecto;
                // IVA comes from the first transferred-tax entry only. For example, with Traslado
                // amounts of 16.00 and 8.00, it records 16.00. If Impuestos is present but holds
                // no Traslado entries, this line throws, and the catch below makes the method
                // return false.
                objinfo.Iva = (Comprobante.Impuestos == null) ? Decimal.Zero : Comprobante.Impuestos.Traslados.Traslado[0].Importe;
                objinfo.PAC = PAC;
                objinfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                objinfo.ReceptorRfc = Comprobante.Receptor.Rfc;
                objinfo.Serie = CFD.Serie;
                objinfo.Subtotal = Comprobante.SubTotal;
                objinfo.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                objinfo.Total = Comprobante.Total;
                objinfo.UUID = CFD.TimbreFiscalDigital.UUID;
                OKRegistraCFDI = m_FacturakCFDIService.RegisterCFDI(objinfo);
            }
            catch (Exception)
            {

            }
            return OKRegistraCFDI;
        }
        #endregion
        #region "Utilerias"

        /// <summary>
        /// FileMode.Create truncates an existing file or creates a new one, so the previous
        /// contents are replaced entirely.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            var fs = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            fs.Write(Data, 0, Data.Length);
            fs.Close();
        }

        public String ReadTextFile(string FileName)
        {
            String DatosArchivo;
            // StreamReader picks the encoding from a byte-order mark if there is one; otherwise it
            // reads the file as UTF-8.
            var sr = new StreamReader(FileName);
            DatosArchivo = sr.ReadToEnd();
            sr.Dispose();
            return DatosArchivo;
        }

        /// <summary>
        /// Writes Content as a single UTF-8 entry named SourceFileName. The method always returns
        /// true, so any failure shows up as an exception rather than a false result.
        /// </summary>
        public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
        {
            var zip = new Ionic.Zip.ZipFile();
            zip.AddEntry(SourceFileName, Content, System.Text.Encoding.UTF8);
            zip.Save(TargetZipFile);
            zip.Dispose();
            return true;
        }

        /// <summary>
        /// FileShare.Read lets other readers keep the file open; the buffer is sized to the file
        /// length at the moment it is opened.
        /// </summary>
        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] buffer = null;
            // Open file for reading
            var fileStream = new System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
            // read entire file into buffer
            buffer = new byte[fileStream.Length];
            fileStream.Read(buffer, 0, buffer.Length);
            // close file reader
            fileStream.Dispose();
            return buffer;
        }

        /// <summary>
        /// Accepts a server certificate only when there are no SSL policy errors. The InvoiceOne
        /// path assigns this callback to the static ServicePointManager, so it governs every later
        /// HTTPS connection in the process.
        /// </summary>
        private static bool OnValidateCertificate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts only the first entry, into the current directory, silently overwriting any
        /// existing file, and returns that entry's name. An archive with no entries returns an
        /// empty string.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            var zip = Ionic.Zip.ZipFile.Read(SourceZIPFile);
            string s = "";
            if (zip.Entries.Count > 0)
            {
                foreach (Ionic.Zip.ZipEntry e in zip)
                {
                    s = e.FileName;
                    e.Extract(Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
                    break;
                }
            }
            zip.Dispose();
            return s;
        }
        #endregion

        public static string CreateToken(string RFC, long transactionId, string IdIntegrator, string token, bool EnProduccion)
         {
            var sURI = string.Empty;
            var sExt = string.Empty;
            
            try
            {
                    return string.Empty;

            }
            catch (Exception)
            { throw; }
        }
         
        public static string CreateTimbre(string RFC, string CFDXML, long transactionId, string IdIntegrator, string token, bool EnProduccion)
         {
            var sURI = string.Empty;
             return string.Empty;
         }

        /// <summary>
        /// Converts the text to ASCII before Base64, so each non-ASCII character becomes '?' first;
        /// "ñ", for example, encodes as the Base64 of "?".
        /// </summary>
        public static string EncodeTo64(string toEncode){return EncodeTo64(System.Text.Encoding.ASCII.GetBytes(toEncode));}
        public static string EncodeTo64(byte[] toEncodeAsBytes){return System.Convert.ToBase64String(toEncodeAsBytes);}

        #region "CFDI COMPLEMENTARIAS"
        #region "Comercio Digital"

        /// <summary>
        /// Follows the invoice flow but for withholding documents, and has no cancelled-document
        /// exemption. In production, it returns null if PuedeTimbrarRetencion returns false.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyRetencionWithComercioDigital(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var handler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                var doc = new XmlDocument();
                // LoadXml rejects malformed XML before anything is written to disk or sent to the
                // service.
                doc.LoadXml(cfd.CFDXML);
                var sPath = Path.Combine(System.Environment.CurrentDirectory, "FacturakTMP");
                if(!Directory.Exists(sPath))
                {
                    Directory.CreateDirectory(sPath);
                }
                // Saves a copy to FacturakTMP\RetencionXML.xml under the current directory,
                // overwriting it on every call.
                doc.Save(Path.Combine(sPath, "RetencionXML.xml"));

                int ncodRetorno;
                string sResultado, sRespuesta, snuevoxml;
                int nincidencia;
                string msgIncidencia;
                DateTime dFechatim;
                string sCadOrigcomplemento, sSellocomplemento, sNocertificadosat;

                var oConectaF = new cte_tim5.T5(EnProduccion, UserName, Password, "3.3");
                oConectaF.timbrarV5(oConectaF.Thost, oConectaF.Tusr, oConectaF.Tpass,
                                  "XML", cfd.CFDXML, "usuario@correo.example",
                                  out ncodRetorno, out sResultado, out sRespuesta, out snuevoxml, out nincidencia, out msgIncidencia, out dFechatim, out sCadOrigcomplemento, out sSellocomplemento, out sNocertificadosat);
                // An empty sResultado from timbrarV5 means success. The stamped XML then comes
                // from a second call, timbrarV5Xml, and its sRespuesta becomes CFDXML. That second
                // call passes cfd.Xml rather than the normalized CFDXML.
                if (sResultado == "")
                {
                    cte_tim5.T5.timbrarV5Xml("3.3", oConectaF.Thost, oConectaF.Tusr, oConectaF.Tpass,
                                       "XML", cfd.Xml, "usuario@correo.example", "",
                                       out ncodRetorno, out sResultado, out sRespuesta,
                                       out msgIncidencia, out nincidencia, out sNocertificadosat);
                    cfd.CFDXML = sRespuesta;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", sResultado));
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                // An empty UUID means the reply was not a stamped document, so the whole reply is
                // used as the exception message to show what the service returned.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if ((EnProduccion) && (Configuration.SendToMinetra))
                {
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
            }
            catch (Exception e)
            {
                throw e;
            }
            return cfd;
        }

        #endregion

        #region "InvoiceOne"
        /// <summary>
        /// Uses the same gate and registration steps as the ComercioDigital variant, but stamps
        /// through TimbreCFDI, with an optional proxy taken from the configuration.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyRetencionWithInvoiceOne(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var handler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                using (var instance = new TimbreCFDI())
                {
                    // This assignment is process-wide and stays in effect after the using block
                    // ends.
                    ServicePointManager.ServerCertificateValidationCallback = OnValidateCertificate;
                    IOAcuseTimbradoCfdi timbrado = null;
                    // Production and test call different service methods, ObtenerCFDI and
                    // ObtenerCFDIPrueba; the proxy setup is the same in both branches.
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            var credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // Convert.ToInt16 requires ProxyPort to fit in a short, up to 32767; a
                            // port such as 40000 throws an OverflowException.
                            var proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            instance.Proxy = proxy;
                        }
                        timbrado = instance.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            var credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            var proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            instance.Proxy = proxy;
                        }
                        timbrado = instance.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // If timbrado is null or its Xml is empty, CFDXML keeps the unstamped input,
                    // and the UUID check below turns that into an exception.
                    if ((timbrado != null) && (!String.IsNullOrEmpty(timbrado.Xml)))
                    {
                        cfd.CFDXML = timbrado.Xml;
                    }
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }
                if ((EnProduccion) && (Configuration.SendToMinetra))
                {
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }
            }
            catch (Exception e)
            {
                throw e;
            }
            return cfd;
        }
        #endregion
        #endregion
        #region "CFDService Retenciones"

        /// <summary>
        /// Behaves like PuedeTimbrar: an empty service reply, or a swallowed service error, returns
        /// true; a non-empty reply is thrown as an exception.
        /// </summary>
        public bool PuedeTimbrarRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string responseService = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_FacturakCFDIService == null)
                    {
                        m_FacturakCFDIService = new Service();
                    }
                    responseService = m_FacturakCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch
            {
            }
            if (!String.IsNullOrEmpty(responseService))
            {
                throw new Exception(String.Format("FacturakCFDIService: {0}", responseService));
            }
            return true;
        }

        /// <summary>
        /// Fills a smaller set of CLS_CFDIInfo fields than RegistraCFDI, leaving IVA, subtotal,
        /// receptor RFC and document type unset, and takes Total from Totales.MontoTotOperacion.
        /// Any exception is swallowed and false is returned.
        /// </summary>
        public bool RegistraCFDIRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            var OKRegistraCFDI = false;
            try
            {
                if (m_FacturakCFDIService == null)
                {
                    m_FacturakCFDIService = new Service();
                }

                var objinfo = new CLS_CFDIInfo();
                objinfo.CFDXML = CFD.CFDXML;
                objinfo.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                objinfo.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                objinfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                // CFD.Folio must parse as an Int32, or the conversion throws and registration
                // returns false.
                objinfo.Folio = Convert.ToInt32(CFD.Folio);
                objinfo.IdLicencia = IdLicencia;
                objinfo.IdProyecto = IdProyecto;
                objinfo.PAC = PAC;
                objinfo.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                objinfo.Serie = CFD.Serie;
                objinfo.Total = Comprobante.Totales.MontoTotOperacion;
                objinfo.UUID = CFD.TimbreFiscalDigital.UUID;
                OKRegistraCFDI = m_FacturakCFDIService.RegisterCFDI(objinfo);
            }
            catch (Exception)
            {

            }
            return OKRegistraCFDI;
        }
        #endregion

        #region "CFDI CARTA PORTE"
        /// <summary>
        /// Passes the flag as false, together with the caller's writer, so CartaPorte emits XML
        /// nodes into that writer.
        /// </summary>
        private void GeneraXml_CartaPorte(XmlTextWriter writer, CFDLib.Entities.Cfd33.Comprobante comprobante, short cantidad_decimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            CartaPorte(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        /// <summary>
        /// Passes the flag as true with a null writer, which selects the original-string mode of
        /// the same CartaPorte routine.
        /// </summary>
        private void GeneraCadena_CartaPorte(CFDLib.Entities.Cfd33.Comprobante comprobante, short cantidad_decimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            CartaPorte(true, null, comprobante, cantidad_decimales, configuracion);
        }
        #endregion
    }
}
