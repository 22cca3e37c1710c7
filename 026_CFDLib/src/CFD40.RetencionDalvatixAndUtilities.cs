/*
 * Registers stamped tax documents and withholding vouchers with a remote registration service,
 * stamps withholding XML through two different stamping clients, and supplies file, zip and Base64
 * helpers. Each Certify method follows the same path: in production it asks PuedeTimbrarRetencion
 * for permission, normalizes the XML text, sends it for stamping, replaces cfd.CFDXML with the
 * stamped XML, reads the TimbreFiscalDigital back through FacturaHandler, and throws when no UUID
 * comes back. In production with SendToMinetra set, it then records the result with
 * RegistraCFDIRetencion. PuedeTimbrarRetencion and both Registra methods share one lazily created
 * service client per CFD40 instance.
 */
namespace CFDLib
{
    using System;
    using System.IO;
    using System.Net;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Xml;
    using Ionic.Zip;

    public partial class CFD40
    {
        /// <summary>
        /// Created on first use by whichever of PuedeTimbrarRetencion, RegistraCFDI or
        /// RegistraCFDIRetencion runs first, then reused by the others on the same instance.
        /// </summary>
        FacturakCFDIService.Service m_FacturakCFDIService;
        /// <summary>
        /// Copies issuer, receiver, totals and stamp data into a CLS_CFDIInfo and returns the
        /// service's answer. Any exception while filling it or calling the service is swallowed, so
        /// the caller only ever sees false. Examples are a null Emisor, a non-numeric folio or a
        /// missing Traslados.
        /// </summary>
        public bool RegistraCFDI(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Result = false;
            try
            {
                if (m_FacturakCFDIService == null)
                    m_FacturakCFDIService = new FacturakCFDIService.Service();

                FacturakCFDIService.CLS_CFDIInfo cfdi = new FacturakCFDIService.CLS_CFDIInfo();
                cfdi.CFDXML = CFD.CFDXML;
                cfdi.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                cfdi.EmisorRfc = Comprobante.Emisor.Rfc;
                cfdi.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                // A null folio converts to 0. A folio such as "A12" throws FormatException, which
                // the empty catch turns into a false result without calling the service.
                cfdi.Folio = Convert.ToInt32(CFD.Folio);
                cfdi.IdLicencia = IdLicencia;
                cfdi.IdProyecto = IdProyecto;
                // Only the first transferred tax counts, so traslados of 16 and 8 give an Iva of
                // 16. A null Impuestos gives 0, but an Impuestos without traslados throws and the
                // method returns false.
                cfdi.Iva = Comprobante.Impuestos == null ? 0 : Comprobante.Impuestos.Traslados.Traslado[0].Importe;
                cfdi.PAC = PAC;
                cfdi.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                cfdi.ReceptorRfc = Comprobante.Receptor.Rfc;
                cfdi.Serie = CFD.Serie;
                cfdi.Subtotal = Comprobante.SubTotal;
                cfdi.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                cfdi.Total = Comprobante.Total;
                cfdi.UUID = CFD.TimbreFiscalDigital.UUID;
                // The result is exactly what the service returns.
                Result = m_FacturakCFDIService.RegisterCFDI(cfdi);
            }
            catch (Exception)
            {

            }
            return Result;
        }
        /// <summary>
        /// FileMode.Create truncates an existing file, so the whole of Data replaces any earlier
        /// content.
        /// </summary>
        public void WriteFile(string FileName, Byte[] Data)
        {
            FileStream oFileStream;
            //Escribe la información en un archivo.
            oFileStream = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            oFileStream.Write(Data, 0, Data.Length);
            oFileStream.Close();
        }
        public string ReadTextFile(string FileName)
        {
            string data;
            // With no encoding given, StreamReader detects the encoding from a byte order mark and
            // otherwise reads UTF-8.
            StreamReader sr = new StreamReader(FileName);
            data = sr.ReadToEnd();
            sr.Dispose();
            return data;
        }
        /// <summary>
        /// Writes one archive entry named SourceFileName, holding Content as UTF-8 text, and
        /// overwrites TargetZipFile. Failures surface as exceptions, because the method returns
        /// true whenever it finishes.
        /// </summary>
        public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
        {
            ZipFile zip = new ZipFile();
            zip.AddEntry(SourceFileName, Content, Encoding.UTF8);
            zip.Save(TargetZipFile);
            zip.Dispose();
            return true;
        }
        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] Retorno = null;
            FileStream sFile = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            Retorno = new byte[sFile.Length];
            sFile.Read(Retorno, 0, Retorno.Length);
            sFile.Dispose();
            return Retorno;
        }
        /// <summary>
        /// Accepts a server certificate only when the SSL policy check reported no errors.
        /// </summary>
        private static bool OnValidateCertificate(object sender, X509Certificate certificate, X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts only the first entry, overwriting any existing file, into the process's current
        /// directory and returns its name. An archive with no entries extracts nothing and returns
        /// "".
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            ZipFile zip = ZipFile.Read(SourceZIPFile);
            string nombrearchivo = "";
            if (zip.Entries.Count > 0)
            {
                foreach (ZipEntry entry in zip.Entries)
                {
                    nombrearchivo = entry.FileName;
                    entry.Extract(ExtractExistingFileAction.OverwriteSilently);
                    break;
                }

            }
            zip.Dispose();
            return nombrearchivo;
        }

        public static string CreateToken(string RFC, long transactionId, string IdIntegrator, String token, Boolean EnProduccion)
        {
            return string.Empty;
        }
        public static string CreateTimbre(string RFC, string CFDXML, long transactionId, string IdIntegrator, String token, Boolean EnProduccion)
        {
            return string.Empty;
        }

        /// <summary>
        /// ASCII encoding turns every non-ASCII character into '?', so "ñ" encodes as "Pw==".
        /// Likewise "AB" becomes the bytes 65 and 66 and then "QUI=".
        /// </summary>
        public static string EncodeTo64(string toEncode)
        {
            byte[] toEncodeAsBytes
                  = System.Text.Encoding.ASCII.GetBytes(toEncode);
            string returnValue
                  = EncodeTo64(toEncodeAsBytes);
            return returnValue;
        }

        public static string EncodeTo64(byte[] toEncodeAsBytes)
        {
            string returnValue
                  = System.Convert.ToBase64String(toEncodeAsBytes);
            return returnValue;
        }

        public CFDLib.Entities.CfdEntity CertifyRetencionWithComercioDigital(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler _FacturaHandler = new CFDLib.Bussines.FacturaHandler();
                // PuedeTimbrarRetencion either returns true or throws, so a refusal reaches the
                // caller as an exception rather than as a null result.
                if (EnProduccion)
                    if (!this.PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra))
                        return null;

                // The Replace is case-sensitive and changes every "utf-8" in the text, not just
                // the declaration. Trim removes leading whitespace, which would make LoadXml
                // reject the XML declaration.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                XmlDocument d = new XmlDocument();
                // Parsing here makes malformed XML throw XmlException before any network call is
                // made.
                d.LoadXml(cfd.CFDXML);
                string TmpPath = System.IO.Path.Combine(System.Environment.CurrentDirectory, "FacturakTMP");
                if (!System.IO.Directory.Exists(TmpPath))
                {
                    System.IO.Directory.CreateDirectory(TmpPath);
                }
                // Each call overwrites the same file in FacturakTMP under the current directory,
                // so concurrent calls share one copy.
                d.Save(System.IO.Path.Combine(TmpPath, "RetencionXML.xml"));

                int iCodEstatus; string sCodError, xmlCFDi, AcuseSAT;
                int numMensOptiguradas; string mensErrorOpti;
                DateTime fechaTimbrado; string selloCFD, selloSAT, noCertificadoSAT;

                cte_tim5.T5 t5 = new cte_tim5.T5(EnProduccion, UserName, Password);
                // The first call sends cfd.CFDXML. Only its sCodError decides whether the method
                // continues.
                t5.timbrarV5(
                        t5.Thost,
                        t5.Tusr,
                        t5.Tpass,
                        /*TIPO*/"XML",
                        cfd.CFDXML,
                        "timbrado@correo.example",
                        out iCodEstatus,
                        out sCodError,
                        out xmlCFDi,
                        out AcuseSAT,
                        out numMensOptiguradas,
                        out mensErrorOpti,
                        out fechaTimbrado,
                        out selloCFD,
                        out selloSAT,
                        out noCertificadoSAT);
                // Only an empty error code continues. Any other value, including null, becomes an
                // exception carrying that code.
                if (sCodError == "")
                {
                    // The second call sends cfd.Xml rather than cfd.CFDXML and reuses the same out
                    // variables. Its xmlCFDi replaces the one from the first call and becomes the
                    // stored document.
                    cte_tim5.T5.timbrarV5Xml(
                                t5.Thost,
                                t5.Tusr,
                                t5.Tpass,
                                /*TIPO*/"XML",
                                cfd.Xml,
                                "timbrado@correo.example",
                                "",
                                out iCodEstatus,
                                out sCodError,
                                out xmlCFDi,
                                out mensErrorOpti,
                                out numMensOptiguradas,
                                out noCertificadoSAT);
                    cfd.CFDXML = xmlCFDi;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", sCodError));
                }
                cfd.TimbreFiscalDigital = _FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // A missing UUID means the service returned no stamp, so the exception message
                // carries the whole returned XML.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // The registration result is ignored, and RegistraCFDIRetencion swallows its own
                // errors, so a failed registration never fails an already stamped document.
                if (EnProduccion && Configuration.SendToMinetra)
                    this.RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }
        public CFDLib.Entities.CfdEntity CertifyRetencionWithInvoiceOne(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler _FacturaHandler = new CFDLib.Bussines.FacturaHandler();
                if (EnProduccion)
                    if (!this.PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // The using block disposes the stamping client once the call has returned.
                using (CFDLib.CFDIInvoiceOne.TimbreCFDI TimbreCFDi = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // This replaces the process-wide certificate callback. It applies to later
                    // HTTPS connections everywhere in the application, not just this client, and
                    // stays after the method returns.
                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(OnValidateCertificate);
                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi _Retorno = null;
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential myNetworkCredential = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // Convert.ToInt16 limits the port to 32767. A port such as 40000
                            // throws OverflowException here.
                            WebProxy myWebProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            myWebProxy.Credentials = myNetworkCredential;
                            TimbreCFDi.Proxy = myWebProxy;
                        }
                        // Production calls ObtenerCFDI and the else branch calls ObtenerCFDIPrueba
                        // with the same credentials and XML.
                        _Retorno = TimbreCFDi.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential myNetworkCredential = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy myWebProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            myWebProxy.Credentials = myNetworkCredential;
                            TimbreCFDi.Proxy = myWebProxy;
                        }
                        _Retorno = TimbreCFDi.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // With a null reply or empty Xml, CFDXML stays the unstamped input, so the
                    // UUID check below throws.
                    if ((_Retorno != null) && (!string.IsNullOrEmpty(_Retorno.Xml)))
                        cfd.CFDXML = _Retorno.Xml;
                }
                cfd.TimbreFiscalDigital = _FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    this.RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }
        /// <summary>
        /// Never returns false. It returns true when SendToMinetra is off, when the service answers
        /// with an empty string, or when the call itself throws, because the catch leaves Resultado
        /// empty. A non-empty answer is treated as the refusal text and thrown.
        /// </summary>
        public bool PuedeTimbrarRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string Resultado = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_FacturakCFDIService == null)
                        m_FacturakCFDIService = new FacturakCFDIService.Service();
                    Resultado = m_FacturakCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch
            {
            }
            if (!string.IsNullOrEmpty(Resultado))
                throw new Exception(string.Format("FacturakCFDIService: {0}", Resultado));
            return true;
        }
        /// <summary>
        /// Mirrors RegistraCFDI for withholding vouchers, taking the issuer name and RFC, the stamp
        /// and the operation total from the voucher. Tax, subtotal, receiver RFC and document type
        /// are never assigned. As in RegistraCFDI, any exception, such as a non-numeric folio, ends
        /// in a false result.
        /// </summary>
        public bool RegistraCFDIRetencion(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CFDLib.Entities.CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Result = false;
            try
            {
                if (m_FacturakCFDIService == null)
                    m_FacturakCFDIService = new FacturakCFDIService.Service();

                FacturakCFDIService.CLS_CFDIInfo cfdi = new FacturakCFDIService.CLS_CFDIInfo();
                cfdi.CFDXML = CFD.CFDXML;
                cfdi.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                cfdi.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                cfdi.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                cfdi.Folio = Convert.ToInt32(CFD.Folio);
                cfdi.IdLicencia = IdLicencia;
                cfdi.IdProyecto = IdProyecto;
                cfdi.PAC = PAC;
                cfdi.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                cfdi.Serie = CFD.Serie;
                cfdi.Total = Comprobante.Totales.MontoTotOperacion;
                cfdi.UUID = CFD.TimbreFiscalDigital.UUID;
                Result = m_FacturakCFDIService.RegisterCFDI(cfdi);
            }
            catch (Exception)
            {

            }
            return Result;
        }
        private void GeneraXml_CartaPorte(XmlTextWriter writer, CFDLib.Entities.Cfd40.Comprobante comprobante, short cantidad_decimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            // The XML variant passes false with the caller's writer, while GeneraCadena_CartaPorte
            // passes true and a null writer to the same CartaPorte method.
            this.CartaPorte(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        private void GeneraCadena_CartaPorte(CFDLib.Entities.Cfd40.Comprobante comprobante, short cantidad_decimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            this.CartaPorte(true, null, comprobante, cantidad_decimales, configuracion);
        }
    }
}
