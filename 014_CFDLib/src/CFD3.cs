/*
 * Builds a signed invoice document and then sends it to one of several stamping web services,
 * returning a CfdEntity that carries the XML and the parsed TimbreFiscalDigital. GeneraFacturaEx
 * copies certificate and folio data into the ComprobanteEntity, builds the CadenaOriginal through
 * FacturaHandler, signs it with the private key, and produces Cfd.Xml and, when a file path is
 * given, Cfd.CFDXML. Each CertifyInvoiceWith method takes that CfdEntity, rewrites "utf-8" in
 * CFDXML, may ask PuedeTimbrar first in production, calls its service's test or production client,
 * and in most paths replaces CFDXML with the returned text before parsing the stamp.
 * GeneraFacturaEx must run first, because every Certify method reads cfd.CFDXML; in production
 * with SendToMinetra set, a stamped result is passed to RegistraCFDI with a label for the service
 * used.
 */
using System;
using System.Text;

using lib_rest2;
using System.IO;
using CFDLib.Entities;
using CFDLib.Bussines;
using CFDLib.CFDIFacturaInteligente;
using System.Net;
using Cryptography.Components;
using CFDLib.CFDIInvoiceOne;
using CFDLib.CFDIKonesh;
using Ionic.Zip;
using LORVAVEX.EVRERA.BusinessLayer;
using CFDLib.CFDISolucionFactible;
using CFDLib.CFDIEdicom;

namespace CFDLib
{
    public partial class CFD3
    {
        private DalvatixCFDIService.Service m_DalvatixCFDIService;
        public CFD3()
        {
        }

        /// <summary>
        /// Overload that fills in a default ConfiguracionEntity, so the decimal count, sealing flag
        /// and other settings come from that type's defaults.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath)
        {
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity());
        }
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration)
        {
            FacturaHandler oProcessHandler = new FacturaHandler();
            CfdEntity Cfd = new CfdEntity();

            // The same cryptography object reads the key's expiry date here and later produces the
            // Sello, so PrivateKeySize must match the key at PrivateKeyPath for both steps.
            FirebirdCryptography oFirebirdCryptography = new FirebirdCryptography { PrivateKeySize = Certificado.PrivateKeyLength };
            DateTime dtExpirationOfDate = oFirebirdCryptography.GetDateOfExpiry(PrivateKeyPath);
            // The expiry check uses the date as given, before the five-minute shift below. A
            // document dated exactly on the expiry instant is rejected, because the test is >=.
            if (Comprobante.Fecha >= dtExpirationOfDate)
            {
                throw new Exception("Certificado Expiro");
            }

            // Certificate and folio values are copied onto the Comprobante before the
            // CadenaOriginal is built, so they become part of the signed text.
            Comprobante.NoCertificado = Certificado.SerialNumber;

            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            Comprobante.Folio = Folios.NextFolio;
            Comprobante.NoAprobacion = Folios.ApprovalNumber;
            Comprobante.AnoAprobacion = Folios.ApprovalYear;
            // LugarExpedicion is filled only when empty, trying three sources in order. The first
            // is the ExpedidoEn postal code, the second is the DomicilioFiscal postal code, and
            // the last is "Municipio, Estado" from ExpedidoEn. A value the caller already set is
            // kept.
            if (string.IsNullOrEmpty(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.ExpedidoEn != null
            && !string.IsNullOrEmpty(Comprobante.Emisor.ExpedidoEn.CodigoPostal))
            {
                Comprobante.LugarExpedicion = Comprobante.Emisor.ExpedidoEn.CodigoPostal;
            }
            if (string.IsNullOrEmpty(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.DomicilioFiscal != null
            && !string.IsNullOrEmpty(Comprobante.Emisor.DomicilioFiscal.CodigoPostal))
            {
                Comprobante.LugarExpedicion = Comprobante.Emisor.DomicilioFiscal.CodigoPostal;
            }
            // This last fallback tests IsNullOrWhiteSpace, so a whitespace-only LugarExpedicion
            // that skipped the two checks above is overwritten here. With Municipio "X" and Estado
            // "Y" the result is "X, Y". A null Municipio gives ", Y".
            if (string.IsNullOrWhiteSpace(Comprobante.LugarExpedicion) && Comprobante.Emisor != null
            && Comprobante.Emisor.ExpedidoEn != null)
            {
                Comprobante.LugarExpedicion = string.Format("{0}, {1}", Comprobante.Emisor.ExpedidoEn.Municipio, Comprobante.Emisor.ExpedidoEn.Estado);
            }
            // Runs after the expiry check and before the CadenaOriginal and XML are built, so both
            // carry the shifted time. For example, 10:00:00 becomes 09:55:00.
            Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);

            Cfd.Version = Comprobante.Version;
            Cfd.NoCertificado = Comprobante.NoCertificado;
            Cfd.Serie = Comprobante.Serie;
            // Cfd.Folio takes Folios.NextFolio directly, the same value that was assigned to
            // Comprobante.Folio above.
            Cfd.Folio = Folios.NextFolio;
            Cfd.ApprovalNumber = Comprobante.NoAprobacion;
            Cfd.ApprovalYear = Comprobante.AnoAprobacion;

            // Order matters here. Mandatory fields are checked first, then special characters are
            // handled on the returned Comprobante, then the CadenaOriginal is built from that
            // cleaned object. The Comprobante variable is reassigned, so every later step uses the
            // handler's result.
            oProcessHandler.VerificarCamposMandatorios(Comprobante, Configuration );

            Comprobante = oProcessHandler.VerificaCaracteresEspeciales(Comprobante, Configuration);
            Comprobante.CadenaOriginal = oProcessHandler.GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

            Cfd.CadenaOriginal = Comprobante.CadenaOriginal;

            // When SellarComprobante is false, no Sello is computed, so Cfd.Sello stays unset and
            // the XML is generated with whatever Comprobante.Sello already held.
            if (Configuration.SellarComprobante)
            {
                // Generación del Sello Digital
                Comprobante.Sello = oFirebirdCryptography.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                // The Sello is computed over CadenaOriginal as it stands after GeneraCadena.
                // Comprobante is not changed between that call and GeneraArchivoXml, so the seal
                // and the XML come from the same data.
                Cfd.Sello = Comprobante.Sello;
            }
            // Genreación del XML del Comprobante
            Cfd.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

            // Cfd.CFDXML is filled only inside this block. Without an XmlFilePath, the
            // CertifyInvoiceWith methods have no CFDXML text to work on.
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                oProcessHandler.GrabarArchivoXml(XmlFilePath, Cfd.Xml);

                // Aqui carga el XML
                Cfd.CFDXML = oProcessHandler.GetArchivoXmlEx(Cfd.Xml);
                Int32 npos = Cfd.CFDXML.IndexOf("<");
                if (npos > 0)
                    Cfd.CFDXML = Cfd.CFDXML.Substring(npos, Cfd.CFDXML.Length - npos);
            }
            return Cfd;
        }
        /// <summary>
        /// Zips the XML, sends the zip bytes to the service, and unzips the reply into cfd.CFDXML,
        /// using four temporary files in the current directory that are deleted afterwards.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                // PuedeTimbrar is consulted only in production and only for documents that are not
                // cancelled. A false answer returns null rather than throwing.
                if ((EnProduccion) && (!Comprobante.IsCancelled)) { if (PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false) { return null; } }

                // Temporary names combine RFC, Serie and Folio. For RFC "ABC", Serie "A" and Folio
                // 15 they are ABC_CFDI_A15.zip and .xml for the request, and
                // ABC_Signed_CFDI_A15.zip and .xml for the reply. Two calls with the same values
                // share these files.
                String tempFileName = String.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                String tempFileName1 = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);

                string strOutPutFile = String.Format("{0}.zip", tempFileName);
                string strOutPutXmlFile = String.Format("{0}.xml", tempFileName);

                string strOutPutFile1 = String.Format("{0}.zip", tempFileName1);
                string strOutPutXmlFile1 = String.Format("{0}.xml", tempFileName1);

                // Replace affects every "utf-8" in the text, not only the XML declaration, and the
                // result is trimmed before it is compressed.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                Boolean bStatus = CompressCFDI(strOutPutXmlFile,cfd.CFDXML.Trim(), strOutPutFile);

                // If compression fails, nothing is sent. cfd.CFDXML keeps the text as prepared
                // above, and the stamp is parsed from it as is.
                if (bStatus)
                {
                    byte[] bufferToSend = GetFileAsByteArray(strOutPutFile);
                    using (var EdicomService = new CFDLib.CFDIEdicom.CFDiService())
                    {
                        // ServerCertificateValidationCallback is a static ServicePointManager
                        // property, so this assignment affects every HTTPS request the process
                        // makes afterwards, not only this call.
                        ServicePointManager.ServerCertificateValidationCallback = OnValidateCertificate;
                        byte[] receive;
                        if (EnProduccion)
                        {
                            // The proxy setup is the same in both branches; only getCfdi and
                            // getCfdiTest differ. Convert.ToInt16 requires ProxyPort to fit in a
                            // short (at most 32767), otherwise it throws.
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential netCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy wpProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                wpProxy.Credentials = netCredential;
                                EdicomService.Proxy = wpProxy;
                            }
                            receive = EdicomService.getCfdi(UserName, Password, bufferToSend);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential netCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy wpProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                wpProxy.Credentials = netCredential;
                                EdicomService.Proxy = wpProxy;
                            }
                            receive = EdicomService.getCfdiTest(UserName, Password, bufferToSend);
                        }

                        // The reply is a zip archive. It is written to the signed zip path and
                        // extracted, and DecompressCFDI returns the path of the extracted XML,
                        // which replaces the name computed earlier.
                        WriteFile(strOutPutFile1, receive);

                        strOutPutXmlFile1 = DecompressCFDI(strOutPutFile1);

                        cfd.CFDXML = ReadTextFile(strOutPutXmlFile1);
                    }
                }
                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // Deletion errors are written to the console and swallowed, so a temporary file
                // that cannot be removed does not fail an invoice that was already stamped.
                try 
                { 
                    if (System.IO.File.Exists(strOutPutFile)) { System.IO.File.Delete(strOutPutFile); }
                    if (System.IO.File.Exists(strOutPutXmlFile)) { System.IO.File.Delete(strOutPutXmlFile); }
                    if (System.IO.File.Exists(strOutPutFile1)) { System.IO.File.Delete(strOutPutFile1); }
                    if (System.IO.File.Exists(strOutPutXmlFile1)) { System.IO.File.Delete(strOutPutXmlFile1); }
                } catch (System.Exception ex ) { Console.WriteLine(ex.Message); }

                // Registration happens only after a successful exchange, in production, and when
                // SendToMinetra is set. Test stamps are never registered.
                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom"); }
            }
            catch (Exception ex)
            {
                // Every exception, including the ones raised inside this method, reaches the
                // caller through this rethrow.
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML text directly to a test or production client, selected by EnProduccion,
        /// and takes the returned text as the stamped document.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { return null; }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // The outer branch chooses the client namespace, CFDIKonesh for test and
                // CFDIKoneshProductivo for production. The inner if statements repeat the same
                // condition, so exactly one get call runs.
                if (!EnProduccion)
                {

                    using (var Konesh = new TimbradorIntegradores())
                    {
                        if (!EnProduccion) { cfd.CFDXML = Konesh.get(cfd.CFDXML.Trim(), Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta); }
                    }
                } else if (EnProduccion)
                {
                    using (var Konesh = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion) { cfd.CFDXML = Konesh.get(cfd.CFDXML.Trim(), Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta); }
                    }
                }
                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // The returned text replaces CFDXML whether or not it is a stamped document. When
                // no UUID can be parsed, that text becomes the exception message, which brings the
                // service's reply back to the caller.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh"); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Creates a token from a random seed, then sends the XML through CreateTimbre with the
        /// same seed and token.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodex(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                Random rndc = new Random();
                // Random.Next returns a non-negative int, widened to long. The same seed must
                // reach both CreateToken and CreateTimbre.
                long vaSeed = rndc.Next();
                // The token is requested before the PuedeTimbrar check, so a refused production
                // call still makes this request before returning null.
                String vaToken = CreateToken(Comprobante.Emisor.RFC, vaSeed, Configuration.IdIntegrator, "", EnProduccion);
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { oProcessHandler = null; return null; }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.RFC, cfd.CFDXML, vaSeed, Configuration.IdIntegrator, vaToken, EnProduccion);

                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex"); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML through the generated Timbrado clients. Production and test use different
        /// endpoint names, and the first argument is built differently in each.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodexEx(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // The seed is passed by ref to TimbraXML, so the service call can change vaSeed.
                Random rndc = new Random();
                long vaSeed = rndc.Next();

                FacturaHandler oProcessHandler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { oProcessHandler = null; return null; }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // Event log entries before and after the call record the folio with the current
                // date and time. The fourth field is always the literal "00:00:00".
                CLS_EventLog.WriteToEventLog(string.Format("Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}", Comprobante.Folio.ToString() , DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");
                if (EnProduccion)
                {
                    // vaEsq is passed to the client constructor as the endpoint configuration
                    // name, so an entry with this name must exist in the application
                    // configuration.
                    string vaEsq = "PuertoTimbradoReal";
                    // In production the first argument is the Base64 form of a fixed string. In
                    // test it is the Base64 form of the issuer RFC.
                    string vaUsername = EncodeTo64("ECODEX_INTEGRATOR_ID"); // Para puerto real
                    using (CFDLib.Ecodex.Real.Timbrado.TimbradoClient Timbrado = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient(vaEsq))
                    {
                        var vaComprobanteXML = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML();
                        vaComprobanteXML.DatosXML = cfd.CFDXML;
                        // ComprobanteXML is passed by ref, and DatosXML is read back afterwards as
                        // the stamped document. This method does not check the UUID, so the text
                        // returned in DatosXML is parsed as it comes.
                        Timbrado.TimbraXML(vaUsername, ref vaComprobanteXML, Comprobante.Emisor.RFC, ref vaSeed);
                        cfd.CFDXML = vaComprobanteXML.DatosXML;
                    }
                }
                else
                {
                    string vaEsq = "PuertoTimbradoTest";
                    string vaUsername = EncodeTo64(Comprobante.Emisor.RFC); // Para puerto test

                    using (CFDLib.Ecodex.Test.Timbrado.TimbradoClient Timbrado = new CFDLib.Ecodex.Test.Timbrado.TimbradoClient(vaEsq))
                    {
                        var vaComprobanteXML = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML();
                        vaComprobanteXML.DatosXML = cfd.CFDXML;
                        Timbrado.TimbraXML(vaUsername, ref vaComprobanteXML, Comprobante.Emisor.RFC, ref vaSeed);
                        cfd.CFDXML = vaComprobanteXML.DatosXML;
                    }
                }

                CLS_EventLog.WriteToEventLog(string.Format("Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}", Comprobante.Folio.ToString(), DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex"); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML as UTF-8 bytes and reads the stamped document from the first entry of the
        /// result list.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSolucionFactible(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { return null; }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (!EnProduccion)
                {
                    Byte[] bfr = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (var CFDI = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {
                        var resultado = CFDI.timbrar("testing@solucionfactible.com", "SF_TEST_PASSWORD", bfr, false, true);
                        // Only resultados[0] is examined. A null list or null first entry raises
                        // an error with the top-level mensaje, an empty array throws at the index,
                        // and an entry without cfdiTimbrado raises an error with that entry's
                        // mensaje.
                        if ((resultado.resultados != null) && (resultado.resultados[0] != null))
                        {
                            if (resultado.resultados[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado.resultados[0].cfdiTimbrado);
                            }
                            else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.resultados[0].mensaje)); }
                        }
                        else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.mensaje)); }
                    }
                }
                else if (EnProduccion)
                {
                    Byte[] bfr = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (var CFDI = new CFDLib.CFDISolucionFactible.Timbrado())
                    {
                        // Production uses UsuarioPAC and PasswordPAC from the configuration, and
                        // test uses fixed values. The two boolean arguments are the same in both
                        // branches.
                        var resultado = CFDI.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, bfr, false, true);
                        if ((resultado.resultados != null) && (resultado.resultados[0] != null))
                        {
                            if (resultado.resultados[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado.resultados[0].cfdiTimbrado);
                            }
                            else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.resultados[0].mensaje)); }
                        }
                        else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.mensaje)); }
                    }
                }
                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // The returned bytes are decoded as UTF-8 before parsing. If no UUID is found, the
                // decoded text is thrown as the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID)) { throw new Exception(cfd.CFDXML); }
                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible"); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Calls H.ws_rest and then H.add_timbre, after pointing H.host at its test or production
        /// value.
        /// </summary>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { return null; }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (Configuration.IsProxy)
                {
                    // H.config is assigned only when IsProxy is true. It is not cleared otherwise.
                    H.config= Configuration;
                }

                if (!EnProduccion)
                {
                    // H.host is reassigned on every call, test here and production below, before
                    // ws_rest runs.
                    H.host = H.hostTest;
                    string escaped_string_time;
                    int errorcode;
                    string message;

                    // The test branch uses fixed credentials and ignores UserName and Password.
                    // Only production uses the caller's values.
                    string result = H.ws_rest("AAA010101AAA", "PWD", cfd.CFDXML, out escaped_string_time, out message, out errorcode);

                    // An empty result string means success. The escaped_string_time value from
                    // ws_rest is then passed to add_timbre along with the original XML to build
                    // the stamped text. Any other result text is put into the exception message.
                    // The message and errorcode outputs are not examined.
                    if (result == "")
                    {
                        cfd.CFDXML = H.add_timbre(cfd.CFDXML, escaped_string_time);
                    }
                    else
                    {
                        throw new Exception(string.Format("ComercioDigital.Resultado: {0}", result));
                    }
                }
                else if (EnProduccion)
                {
                    H.host = H.hostProd;

                    string escaped_string_time;
                    int errorcode;
                    string message;

                    string result = H.ws_rest(UserName, Password, cfd.CFDXML, out escaped_string_time, out message, out errorcode);

                    if (result == "")
                    {
                        cfd.CFDXML = H.add_timbre(cfd.CFDXML, escaped_string_time);
                    }
                    else
                    {
                        throw new Exception(string.Format("ComercioDigital.Resultado: {0}", result));
                    }
                }


                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID)) { throw new Exception(cfd.CFDXML); }
                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital"); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Calls the FI_TFD client and takes the stamped XML from the fourth entry of the string
        /// array it returns.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { return null; }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (!EnProduccion)
                {
                    using (FI_TFD FI = new FI_TFD())
                    {
                        // The five-element array is replaced by the service's return value, so its
                        // size here has no effect on the checks below.
                        string[] arrLog = new string[5];

                        arrLog = FI.TimbrarCFDIPrueba("DEMO_TEST_USER", "FI_TEST_PASSWORD", cfd.CFDXML);

                        // Success requires a non-null array whose first three entries are empty
                        // strings and whose entry at index 3 is non-empty. Any other shape throws
                        // with arrLog[1] in the message. A null entry among the first three counts
                        // as a failure.
                        if ((arrLog != null) && (arrLog[0] == string.Empty) && (arrLog[1] == string.Empty) && (arrLog[2] == string.Empty))
                        {
                            if ((arrLog[3] != null) && (arrLog[3] != string.Empty))
                            {
                                cfd.CFDXML = arrLog[3];
                            }
                            else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}", arrLog[1])); }
                        }
                        else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}", arrLog[1])); }
                    }
                }
                else if (EnProduccion)
                {
                    using (FI_TFD FI = new FI_TFD())
                    {
                        string[] arrLog = new string[5];

                        // Production also sends an identifier made of the trimmed Serie followed
                        // by the Folio. With Serie "A " and Folio 15 this gives "A15".
                        arrLog = FI.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, String.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));

                        if ((arrLog != null) && (arrLog[0] == string.Empty) && (arrLog[1] == string.Empty) && (arrLog[2] == string.Empty))
                        {
                            if ((arrLog[3] != null) && (arrLog[3] != string.Empty))
                            {
                                cfd.CFDXML = arrLog[3];
                            }
                            else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", arrLog[1])); }
                        }
                        else { throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", arrLog[1])); }
                    }
                }
                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID)) { throw new Exception(cfd.CFDXML); }
                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente."); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// The production path sends UTF-8 bytes of CFDXML and stores the returned XML through a
        /// temporary file. The test path sends cfd.Xml and only checks isError.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFactureHoy(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler oProcessHandler = new FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))) { return null; }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // The temporary file name uses the same RFC, Serie and Folio pattern as the signed
                // reply in CertifyInvoiceWithEdicom, so both methods write to the same name for
                // the same document.
                string tempFileName = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                string strOutPutXmlFile = String.Format("{0}.xml", tempFileName);

                int idUsuario = 0;
                if (!EnProduccion)
                {
                    // Each branch passes its own fixed idUsuario to the service.
                    idUsuario = 41692353;
                    using (var FH = new CFDLib.CFDIFactureHoy.WsEmisionTimbradoService())
                    {
                        // The test path sends cfd.Xml, the bytes produced by GeneraFacturaEx, and
                        // does not copy anything from Resultado back into cfd.CFDXML. The UUID
                        // check below therefore runs on the XML as it was sent.
                        var Resultado = FH.EmitirTimbrarTest("AAA010101AAA.Certus.Facturehoy.Sistemas", "FH_TEST_PASSWORD", idUsuario, cfd.Xml);
                        if (Resultado.isError)
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", Resultado.message));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    idUsuario = 90767303; 

                    var FH = new CFDLib.CFDIFactureHoy.WsEmisionTimbradoService();
                    try
                    {
                        // cfd.Xml is overwritten with the UTF-8 bytes of the prepared CFDXML. The
                        // caller's CfdEntity then holds the bytes that were actually sent.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        var Resultado = FH.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, idUsuario, cfd.Xml);
                        if (!Resultado.isError)
                        {
                            // Resultado.XML is written to disk and read back as text to fill
                            // cfd.CFDXML.
                            WriteFile(strOutPutXmlFile, Resultado.XML);
                            cfd.CFDXML = ReadTextFile(strOutPutXmlFile);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", Resultado.message));
                        }
                    }
                    finally
                    {
                        // This try/finally disposes the client the same way the using block in the
                        // test branch does.
                        if (FH != null)
                        {
                            FH.Dispose();
                        }
                    }
                }
                
                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // If the UUID check throws, the deletion below does not run and the temporary file
                // stays on disk.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID)) { throw new Exception(cfd.CFDXML); }

                try
                {
                    if (System.IO.File.Exists(strOutPutXmlFile)) { System.IO.File.Delete(strOutPutXmlFile); }
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }

                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy."); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML text to ObtenerCFDI or ObtenerCFDIPrueba, with the same proxy and
        /// certificate-callback setup as CertifyInvoiceWithEdicom.
        /// </summary>
        public CfdEntity CertifyInvoiceWithInvoiceOne(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // This shift changes only Comprobante.Fecha. The XML sent below is the text
                // already held in cfd.CFDXML, so it keeps the date it was built with.
                Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);
                FacturaHandler oProcessHandler = new FacturaHandler();
                // As in CertifyInvoiceWithEdicom, cancelled documents skip the PuedeTimbrar check.
                if ((EnProduccion) && (!Comprobante.IsCancelled)) { if (PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false) { return null; } }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                using (CFDLib.CFDIInvoiceOne.TimbreCFDI invoiceOneTest = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {

                    ServicePointManager.ServerCertificateValidationCallback = OnValidateCertificate;
                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi TimbradoCFDIObj = null;
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential netCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wpProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wpProxy.Credentials = netCredential;
                            invoiceOneTest.Proxy = wpProxy;
                        }
                        TimbradoCFDIObj = invoiceOneTest.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential netCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wpProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wpProxy.Credentials = netCredential;
                            invoiceOneTest.Proxy = wpProxy;
                        }
                        TimbradoCFDIObj = invoiceOneTest.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // A null reply or an empty Xml leaves cfd.CFDXML as it was sent. No UUID is
                    // then found, and the fixed message below is thrown.
                    if ((TimbradoCFDIObj != null) && (!string.IsNullOrEmpty(TimbradoCFDIObj.Xml)))
                    {
                        cfd.CFDXML = TimbradoCFDIObj.Xml;
                    }
                }
                cfd.TimbreFiscalDigital = oProcessHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID)) { throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado"); }

                if ((EnProduccion) && (Configuration.SendToMinetra)) { RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne"); }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }
    }
}
