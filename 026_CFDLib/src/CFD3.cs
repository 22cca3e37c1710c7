/*
 * Builds signed invoice XML from a ComprobanteEntity and has it stamped by one of several web
 * services. GeneraFacturaEx fills the document with certificate and folio data, rejects it if the
 * key has expired, validates it, builds and signs the original string, and returns the XML in a
 * CfdEntity. Each CertifyInvoiceWith method then takes that CfdEntity, whose CFDXML must already
 * be set, and sends it in test or production mode. It replaces CFDXML with the stamped XML and
 * parses TimbreFiscalDigital from it. In production each one first asks PuedeTimbrar and returns
 * null if refused, though two skip that check for cancelled documents; after stamping it calls
 * RegistraCFDI when SendToMinetra is set.
 */
using System;
using System.Text;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.CFDIEdicom;
using CFDLib.Ecodex.Test.Timbrado;
using CFDLib.Ecodex.Real.Timbrado;
using LORVAVEX.PROCNASA.BusinessLayer;
using CFDLib.DalvatixCFDIService;
using CFDLib.CFDIInvoiceOne;

namespace CFDLib
{
    public partial class CFD3
    {
        private Service m_DalvatixCFDIService;

        #region Methods

        #region Constructor

        /// <summary>
        /// Does no setup; every method below creates its own FacturaHandler and service client on
        /// each call.
        /// </summary>
        public CFD3()
        {
        }
        #endregion

        #region Genera archivo de la factura

        /// <summary>
        /// Uses a default ConfiguracionEntity, so decimals, signing and validation follow whatever
        /// that object starts with.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, 
                                         String PrivateKeyPath, String XmlFilePath)
        {
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity());
        }

        /// <summary>
        /// Works on the caller's Comprobante in place: it sets certificate, series, folio and place
        /// of issue, moves Fecha back, and may swap the object for the one
        /// VerificaCaracteresEspeciales returns. The returned CfdEntity gets Xml in every case. It
        /// gets CFDXML only when XmlFilePath is non-empty, and the CertifyInvoiceWith methods need
        /// CFDXML because they call Replace on it.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, 
                                         String PrivateKeyPath, String XmlFilePath, ConfiguracionEntity Configuration)
        {
            Cryptography.Components.FirebirdCryptography oComponent;
            CFDLib.Bussines.FacturaHandler factura = new CFDLib.Bussines.FacturaHandler();
            CfdEntity cfd = new CfdEntity();

            //   Intializing component
            oComponent = new Cryptography.Components.FirebirdCryptography();
            // The key size must be set before the expiry date is read and before the data is
            // signed with the same component.
            oComponent.PrivateKeySize = Certificado.PrivateKeyLength;
            // The expiry date comes from the file at PrivateKeyPath and is compared with the
            // unshifted Fecha. For example, with an expiry of 10:00, a Fecha of 10:00 throws while
            // 09:59 passes.
            DateTime timeExpired = oComponent.GetDateOfExpiry(PrivateKeyPath);
            //  SI SE ENCUENTRA VENCIDO EL CERTIFICADO NO SE TIMBRA
            if (Comprobante.Fecha >= timeExpired)
            {
                throw new Exception("Certificado Expiro");
            }
            // Seteando valores en la factura
            Comprobante.NoCertificado = Certificado.SerialNumber;
            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            // The same NextFolio is copied into cfd.Folio below, so the document and the result
            // carry one folio. This method does not advance Folios.
            Comprobante.Folio = Folios.NextFolio;
            Comprobante.NoAprobacion = Folios.ApprovalNumber;
            Comprobante.AnoAprobacion = Folios.ApprovalYear;
            // no quitar estos if de abajo
            if (String.IsNullOrEmpty(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.ExpedidoEn != null &&
                !String.IsNullOrEmpty(Comprobante.Emisor.ExpedidoEn.CodigoPostal))
                Comprobante.LugarExpedicion = Comprobante.Emisor.ExpedidoEn.CodigoPostal;
            // This is the second fallback and runs only if the branch-office postal code above
            // left LugarExpedicion empty. The order matters: ExpedidoEn wins over DomicilioFiscal
            // when both have a postal code.
            if (String.IsNullOrEmpty(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.DomicilioFiscal != null &&
                !String.IsNullOrEmpty(Comprobante.Emisor.DomicilioFiscal.CodigoPostal))
                Comprobante.LugarExpedicion = Comprobante.Emisor.DomicilioFiscal.CodigoPostal;
            // This is the last fallback, and the Trim makes a LugarExpedicion of only spaces count
            // as empty. It builds "Municipio, Estado"; when both parts are null it still yields ",
            // ".
            if (String.IsNullOrEmpty((Comprobante.LugarExpedicion ?? String.Empty).Trim()) && Comprobante.Emisor != null && Comprobante.Emisor.ExpedidoEn != null)
                Comprobante.LugarExpedicion = String.Format("{0}, {1}", Comprobante.Emisor.ExpedidoEn.Municipio, Comprobante.Emisor.ExpedidoEn.Estado);
            //Si es un CFDi, la fecha no debe ser mayor a la actual
            Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);

            // The five-minute shift above changes the caller's object, so a second call with the
            // same Comprobante moves Fecha back five minutes more. The expiry check has already
            // run on the earlier value.
            cfd.Version = Comprobante.Version;
            cfd.NoCertificado = Comprobante.NoCertificado;
            cfd.Serie = Comprobante.Serie;
            // NextFolio is read again, matching the Comprobante.Folio set above.
            cfd.Folio = Folios.NextFolio;
            cfd.ApprovalNumber = Comprobante.NoAprobacion;
            cfd.ApprovalYear = Comprobante.AnoAprobacion;

            // Validando campos mandatorios
            factura.VerificarCamposMandatorios(Comprobante, Configuration);
            // verificando caracteres especiales
            Comprobante = factura.VerificaCaracteresEspeciales(Comprobante, Configuration);
            // Generando Cadena Original
            Comprobante.CadenaOriginal = factura.GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            // The original string is built from the object after special characters are handled,
            // and the XML below is generated from that same object. Reordering these steps would
            // sign text that differs from the XML content.
            cfd.CadenaOriginal = Comprobante.CadenaOriginal;
            // Sellando la cadena original
            if (Configuration.SellarComprobante)
            {
                // SHA-1 signature over the original string using the key file. When
                // SellarComprobante is false, Sello keeps whatever the Comprobante already held,
                // cfd.Sello stays unset, and XML is still generated.
                Comprobante.Sello = oComponent.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                cfd.Sello = Comprobante.Sello;
            }
            // Generando el archivo XML
            cfd.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

            // Only this branch writes the file and fills CFDXML; with a null or empty path the
            // result has Xml bytes but no CFDXML text.
            if (!String.IsNullOrEmpty(XmlFilePath))
            {
                // Guardando la Factura
                factura.GrabarArchivoXml(XmlFilePath, cfd.Xml);
                cfd.CFDXML = factura.GetArchivoXmlEx(cfd.Xml);
                int pos = cfd.CFDXML.IndexOf("<");
                if (pos > 0)
                {
                    // Length - pos is the rest of the string, so this keeps everything from the
                    // first '<' to the end.
                    cfd.CFDXML = cfd.CFDXML.Substring(pos, cfd.CFDXML.Length - pos);
                }
            }
            return cfd;
        }
               
        #endregion

        #region CertifyInvoice
        /// <summary>
        /// Zips the XML, sends the zip bytes, writes the returned zip to disk, unpacks it and reads
        /// the stamped XML back as text. All files use relative names, so they land in the
        /// process's current directory and are deleted after the stamp is parsed.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(ComprobanteEntity Comprobante, CfdEntity cfd, 
                                                  ConfiguracionEntity Configuration, String UserName, 
                                                  String Password, bool EnProduccion, int IdLicencia,
                                                  int IdProyecto)
        {
            try
            {
                FacturaHandler factura = new FacturaHandler();
                // Cancelled documents skip the PuedeTimbrar check; all others in production need
                // its approval.
                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    // A refusal returns null rather than throwing, so callers must check for null
                    // before using the result.
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }
                // For example, RFC "XAXX010101000", Serie "A" and Folio 15 give
                // "XAXX010101000_CFDI_A15", then ".zip" and ".xml" names below. The signed names
                // insert "Signed_".
                String fileName = String.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                String fileNameSigno = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                String zipFileName = String.Format("{0}.zip", fileName);
                String onlyXMLFileName = String.Format("{0}.xml", fileName);
                String zipFileSignedName = String.Format("{0}.zip", fileNameSigno);
                String onlyXMLSignedFileName = String.Format("{0}.xml", fileNameSigno);

                // The replace is case-sensitive and touches every "utf-8" in the text, not only
                // the XML declaration.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // Compress Cfdi
                if (CompressCFDI(onlyXMLFileName, cfd.CFDXML.Trim(), zipFileName))
                {
                    //   Extraer bytes del archivo a procesar
                    byte[] cfdiToProcess = GetFileAsByteArray(zipFileName);

                    //   Enviar Cfdi a timbrar
                    using (CFDiService service = new CFDiService())
                    {
                        // ServicePointManager is process-wide, so this callback also governs later
                        // HTTPS requests made anywhere in the process.
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);
                       
                        byte[] result = null;
                        // Both branches set up the proxy the same way; only the service operation
                        // differs between production and test.
                        if (EnProduccion)
                        {
                            if (Configuration.IsProxy)
                            {
                                System.Net.NetworkCredential nc = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                // Convert.ToInt16 throws OverflowException for a port above 32767
                                // and FormatException for non-numeric text, before any request is
                                // sent.
                                System.Net.WebProxy wp = new System.Net.WebProxy(Configuration.ProxyServer,
                                                                      Convert.ToInt16(Configuration.ProxyPort));
                                wp.Credentials = nc;
                                service.Proxy = wp;
                            }
                            result = service.getCfdi(UserName, Password, cfdiToProcess);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                System.Net.NetworkCredential nc = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                System.Net.WebProxy wp = new System.Net.WebProxy(Configuration.ProxyServer,
                                                                      Convert.ToInt16(Configuration.ProxyPort));
                                wp.Credentials = nc;
                                service.Proxy = wp;
                            }
                            result = service.getCfdiTest(UserName, Password, cfdiToProcess);
                        }
                        //   Generando un archivo temporal con el resultado del cfdi
                        WriteFile(zipFileSignedName, result);
                        //   Descompirimir archivo obtenido
                        onlyXMLSignedFileName = DecompressCFDI(zipFileSignedName);
                        // Reads the file named by DecompressCFDI, whose return value replaced the
                        // computed signed name; that returned name is the one deleted below.
                        cfd.CFDXML = ReadTextFile(onlyXMLSignedFileName);
                    }
                }
                else
                {
                    // Without a zip nothing is sent; the outer catch rethrows this to the caller.
                    throw new Exception(String.Format("Edicom: No se pudo comprimir el archivo {0}", onlyXMLFileName));
                }
                // Parsed after the service is disposed; the stamp comes only from the XML read
                // back from disk.
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                try
                {
                    // Cleanup errors are only printed, so a locked temporary file does not fail an
                    // invoice that is already stamped. If an earlier step throws, this block is
                    // never reached and the files stay.
                    if (File.Exists(zipFileName))
                        File.Delete(zipFileName);
                    if (File.Exists(onlyXMLFileName))
                        File.Delete(onlyXMLFileName);
                    if (File.Exists(zipFileSignedName))
                        File.Delete(zipFileSignedName);
                    if (File.Exists(onlyXMLSignedFileName))
                        File.Delete(onlyXMLSignedFileName);
                }
                catch (Exception exx)
                {
                    Console.WriteLine(exx.Message);
                }
                // Registration runs last, only in production and only after a stamp was parsed.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// Unlike the zip-based method, this one sends the XML string directly and receives the
        /// stamped XML as a string. It has no cancelled-document exception to the PuedeTimbrar
        /// check.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                  ConfiguracionEntity Configuration, String UserName,
                                                  String Password, bool EnProduccion, int IdLicencia,
                                                  int IdProyecto)
        {
            try
            {
                FacturaHandler factura = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                // CFDXML must be non-null here; the only normalising applied is the UTF-8 spelling
                // and trimming.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (!EnProduccion)
                {
                    using (CFDLib.CFDIKonesh.TimbradorIntegradores service = new CFDLib.CFDIKonesh.TimbradorIntegradores())
                    {
                        if (!EnProduccion)
                            cfd.CFDXML = service.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDLib.CFDIKoneshProductivo.TimbradorIntegradores service = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                            cfd.CFDXML = service.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }
                // The reply replaces CFDXML even when it is not a stamped document, so the UUID
                // test below is what detects failure.
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                // With no UUID the whole reply text becomes the exception message, so the caller
                // sees what the service returned.
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))                    
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// The same random ticket links the token request and the stamping request.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodex(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                  ConfiguracionEntity Configuration, String UserName,
                                                  String Password, bool EnProduccion, int IdLicencia,
                                                  int IdProyecto)
        {
            try
            {
                Random random = new Random();
                // Random.Next yields a value from 0 to Int32.MaxValue - 1, widened to long to fit
                // the ticket parameters.
                long Ticket = random.Next();

                // //obtiene el token con el idintegrador y el certificado(por rfc) 
                String authToken = CreateToken(Comprobante.Emisor.RFC, Ticket, Configuration.IdIntegrator, string.Empty, EnProduccion);

                FacturaHandler factura = new FacturaHandler();

                // This check runs after the token was already requested, so a refused document
                // still costs one token call.
                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                // The stamped XML returned by CreateTimbre replaces this text entirely.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // //regresa el cfd timbrado                                 
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.RFC, cfd.CFDXML, Ticket, Configuration.IdIntegrator, authToken, EnProduccion);

                // Se extrae el Timbre
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);

                // The provider name passed here matches the one used by
                // CertifyInvoiceWithEcodexEx, so both record the same way.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }
        
        /// <summary>
        /// Calls the TimbraXML operation of a generated client, choosing the production or test
        /// client classes by EnProduccion. It logs an information event before and after the call.
        /// UserName and Password are not used.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodexEx(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                    ConfiguracionEntity Configuration, String UserName,
                                                    String Password, bool EnProduccion, int IdLicencia,
                                                    int IdProyecto)
        {
            try
            {
                Random random = new Random();
                // The ticket is passed by ref to TimbraXML, so the service may hand back a changed
                // value.
                long Ticket = random.Next();

                FacturaHandler factura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                String puerto = "";
                String strSystemAccountToken = "";

                // The placeholders are folio, date, time and a fixed "00:00:00".
                string logInformacionTimbrado = "Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}";
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format(logInformacionTimbrado, Comprobante.Folio.ToString(),
                                      DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Dalvatix",
                                      System.Diagnostics.EventLogEntryType.Information, "Application");
                
                if (EnProduccion)
                {
                    // The name is passed to the client constructor as the endpoint to use, so it
                    // must match a configured endpoint.
                    puerto = "PuertoTimbradoReal";
                    // In production the token is the Base64 of a fixed account value; in test
                    // (below) it is the Base64 of the issuer RFC.
                    strSystemAccountToken = EncodeTo64("<ECODEX_SYSTEM_ACCOUNT_ID>");

                    using (CFDLib.Ecodex.Real.Timbrado.TimbradoClient _timbrado = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient(puerto))
                    {
                        CFDLib.Ecodex.Real.Timbrado.ComprobanteXML _docXML = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML();
                        _docXML.DatosXML = cfd.CFDXML;
                        // _docXML goes by ref: the XML is sent in DatosXML and the stamped XML
                        // comes back in the same field. The returned validation warnings are not
                        // read.
                        CFDLib.Ecodex.Real.Timbrado.AdvertenciasValidacion _svalidacion = _timbrado.TimbraXML(strSystemAccountToken, ref _docXML, Comprobante.Emisor.RFC, ref Ticket);
                        cfd.CFDXML = _docXML.DatosXML;
                    }
                }
                else
                {
                    puerto = "PuertoTimbradoTest";
                    // The test token is derived from the issuer RFC rather than a fixed account
                    // value.
                    strSystemAccountToken = EncodeTo64(Comprobante.Emisor.RFC);

                    using (CFDLib.Ecodex.Test.Timbrado.TimbradoClient _timbrado = new CFDLib.Ecodex.Test.Timbrado.TimbradoClient(puerto))
                    {
                        CFDLib.Ecodex.Test.Timbrado.ComprobanteXML _docXML = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML();
                        _docXML.DatosXML = cfd.CFDXML;
                        CFDLib.Ecodex.Test.Timbrado.AdvertenciasValidacion _svalidacion = _timbrado.TimbraXML(strSystemAccountToken, ref _docXML, Comprobante.Emisor.RFC, ref Ticket);
                        cfd.CFDXML = _docXML.DatosXML;
                    }
                }

                // The second log entry is written only when TimbraXML returned without throwing.
                string logInformacionTimbradoFinal = "Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}";
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format(logInformacionTimbradoFinal, Comprobante.Folio.ToString(),
                                      DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Dalvatix",
                                      System.Diagnostics.EventLogEntryType.Information, "Application");

                // Se extrae el Timbre
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);

                // Registration happens only after the stamp has been parsed from the returned XML.
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
                }
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML as UTF-8 bytes and reads the stamped document from the first certification
        /// result. Production uses UsuarioPAC and PasswordPAC from the configuration; the UserName
        /// and Password parameters are not used.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSolucionFactible(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                 ConfiguracionEntity Configuration, String UserName,
                                                 String Password, bool EnProduccion, int IdLicencia,
                                                 int IdProyecto)
        {
            try
            {
                FacturaHandler factura = new FacturaHandler();
                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    // UTF-8 matches the encoding name forced to "UTF-8" in the text just above.
                    byte[] cfdiToProcess = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactibleTest.Timbrado service = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {
                        // Test mode uses fixed credentials regardless of configuration.
                        CFDLib.CFDISolucionFactibleTest.CFDICertificacion resultado = service.timbrar("testing@solucionfactible.com", "<SOLUCIONFACTIBLE_TEST_PASSWORD>", cfdiToProcess, false, true);
                        // Only the first result is examined. An empty resultados array throws
                        // IndexOutOfRangeException here, which the outer catch rethrows.
                        if (resultado.resultados != null && resultado.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactibleTest.CFDIResultadoCertificacion[] cr = resultado.resultados;
                            // A result with no stamped bytes throws with that result's message;
                            // otherwise the bytes are decoded as UTF-8 into CFDXML.
                            if (cr[0].cfdiTimbrado != null)
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(cr[0].cfdiTimbrado);
                            else throw new Exception(String.Format("SolucionFactible.Resultado: {0}", cr[0].mensaje));
                        }
                        else
                        {
                            // With no result list the top-level message is reported instead.
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}", resultado.mensaje));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    byte[] cfdiToProcess = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactible.Timbrado service = new CFDLib.CFDISolucionFactible.Timbrado())
                    {
                        // Same flow as test mode, but with the configured credentials.
                        CFDLib.CFDISolucionFactible.CFDICertificacion resultado = service.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfdiToProcess, false, true);
                        if (resultado.resultados != null && resultado.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactible.CFDIResultadoCertificacion[] cr = resultado.resultados;
                            if (cr[0].cfdiTimbrado != null)
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(cr[0].cfdiTimbrado);
                            else throw new Exception(String.Format("SolucionFactible.Resultado: {0}", cr[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}", resultado.mensaje));
                        }
                    }
                }
                // Even after a successful reply the UUID is checked, and a missing one throws with
                // the XML text as the message.
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))                    
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML text with credentials through lib_rest2.H.ws_rest, choosing the host by
        /// EnProduccion. On success it builds the stamped XML with add_timbre. An empty error
        /// string is the only success signal.
        /// </summary>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                 ConfiguracionEntity Configuration, String UserName,
                                                 String Password, bool EnProduccion, int IdLicencia,
                                                 int IdProyecto)
        {
            try
            {
                FacturaHandler factura = new FacturaHandler();
                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // Se pasa la configuracion del proxy si es necesario
                if (Configuration.IsProxy)
                    lib_rest2.H.config = Configuration;

                if (!EnProduccion)
                {
                    // The host is assigned before every call, so each call uses the host for its
                    // own mode.
                    lib_rest2.H.host = lib_rest2.H.hostTest;
                    string pdfBase64;
                    string xmlBase64;
                    int errorcode;
                    // Test mode uses fixed credentials; xmlBase64 and errorcode are received but
                    // not read.
                    string msgError = lib_rest2.H.ws_rest("AAA010101AAA", "PWD", cfd.CFDXML, out pdfBase64, out xmlBase64, out errorcode);
                    // Only an exact empty string counts as success; a null msgError takes the
                    // error branch.
                    if (msgError == "")
                    {
                        // add_timbre receives the XML as sent plus pdfBase64, and its result
                        // becomes CFDXML.
                        cfd.CFDXML = lib_rest2.H.add_timbre(cfd.CFDXML,pdfBase64);
                    }
                    else
                    {
                        throw new Exception(String.Format("ComercioDigital.Resultado: {0}", msgError));
                    }                      
                }
                else if (EnProduccion)
                {
                    lib_rest2.H.host = lib_rest2.H.hostProd;
                    string pdfBase64;
                    string xmlBase64;
                    int errorcode;
                    // Production uses the UserName and Password parameters, unlike the configured
                    // credentials used by several other methods.
                    string msgError = lib_rest2.H.ws_rest(UserName, Password, cfd.CFDXML, out pdfBase64,out xmlBase64,out errorcode);
                    if (msgError == "")
                    {
                        cfd.CFDXML = lib_rest2.H.add_timbre(cfd.CFDXML, pdfBase64);
                    }
                    else
                    {
                        throw new Exception(String.Format("ComercioDigital.Resultado: {0}", msgError));
                    }                     
                }
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                // The UUID check catches an add_timbre result that carries no stamp.
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
                
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// The service returns a string array. Success requires elements 0, 1 and 2 to equal
        /// String.Empty exactly and element 3 to hold the stamped XML; a null in the first three
        /// counts as failure.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                        ConfiguracionEntity Configuration, String UserName,
                                                        String Password, bool EnProduccion, int IdLicencia,
                                                        int IdProyecto)
        {
            try
            {
                FacturaHandler factura = new FacturaHandler();
                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD service = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        // This new array is replaced by the service result on the next line, so
                        // its size has no effect.
                        string[] resultado = new string[5];
                        resultado = service.TimbrarCFDIPrueba("DEMO100316I55", "<FACTURAINTELIGENTE_TEST_PASSWORD>", cfd.CFDXML);
                        if (resultado != null && resultado[0] == String.Empty && resultado[1] == String.Empty && resultado[2] == String.Empty)
                        {
                            string[] resT = resultado;
                            // An empty or null element 3 throws with element 1 as the message.
                            if (resT[3] != null && resT[3] != String.Empty)
                                cfd.CFDXML = resT[3];
                            else throw new Exception(String.Format("SolucionFactible.Resultado: {0}", resT[1]));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}", resultado[1]));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD service = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] resultado = new string[5];
                        // Production adds a reference built from the trimmed series and the folio;
                        // Serie "A " with Folio 15 gives "A15". A null Serie throws
                        // NullReferenceException before the call.
                        resultado = service.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, String.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));
                        if (resultado != null && resultado[0] == String.Empty && resultado[1] == String.Empty && resultado[2] == String.Empty)
                        {
                            string[] resT = resultado;
                            if (resT[3] != null && resT[3] != String.Empty)
                                cfd.CFDXML = resT[3];
                            else throw new Exception(String.Format("SolucionFactible.Resultado: {0}(*)", resT[1]));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}(*)", resultado[1]));
                        }
                    }
                }
                // The UUID check covers an element 3 that is non-empty but not a stamped document.
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))                
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente.");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// Sends XML bytes with an organization id chosen by mode, writes the returned bytes to a
        /// temporary file, and reads them back as text. Only that one file is deleted afterwards.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFactureHoy(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                        ConfiguracionEntity Configuration, String UserName,
                                                        String Password, bool EnProduccion, int IdLicencia,
                                                        int IdProyecto)
        {
            try
            {
                FacturaHandler factura = new FacturaHandler();
                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                String fileNameSigno = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                String onlyXMLSignedFileName = String.Format("{0}.xml", fileNameSigno);
                // The id is fixed per mode: one value in the test branch and another in the
                // production branch.
                Int32 IdOrganization = 0;
                if (!EnProduccion)
                {
                    IdOrganization = 41692353;
                    using (CFDLib.CFDIFactureHoy.WsEmisionTimbradoService service = new CFDLib.CFDIFactureHoy.WsEmisionTimbradoService())
                    {
                        // Test mode sends cfd.Xml as produced by GeneraFacturaEx, not the
                        // normalized CFDXML text.
                        CFDLib.CFDIFactureHoy.wsResponseBO resultado = service.EmitirTimbrarTest("AAA010101AAA.Certus.Facturehoy.Sistemas", "<FACTUREHOY_TEST_PASSWORD>",
                                                                        IdOrganization, cfd.Xml);
                        if (!resultado.isError)
                        {
                            // The response bytes go through a file so that ReadTextFile decodes
                            // them.
                            WriteFile(onlyXMLSignedFileName, resultado.XML);
                            cfd.CFDXML = ReadTextFile(onlyXMLSignedFileName);
                        }
                        else
                        {
                            throw new Exception(String.Format("FactureHoy.Resultado: {0}", resultado.message));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    IdOrganization = 90767303;
                    // It is created outside a using block; the finally below disposes it once the
                    // call completes or throws.
                    CFDLib.CFDIFactureHoy.WsEmisionTimbradoService service = new CFDLib.CFDIFactureHoy.WsEmisionTimbradoService();
                    try
                    {
                        // Production sends the normalized CFDXML re-encoded as UTF-8 and
                        // overwrites cfd.Xml, so afterwards cfd.Xml no longer holds the
                        // GeneraFacturaEx bytes.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDLib.CFDIFactureHoy.wsResponseBO resultado = service.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC,
                                                                        IdOrganization, cfd.Xml);
                        if (!resultado.isError)
                        {
                            byte[] xmlFile = resultado.XML;
                            WriteFile(onlyXMLSignedFileName, xmlFile);
                            cfd.CFDXML = ReadTextFile(onlyXMLSignedFileName);
                        }
                        else
                        {
                            throw new Exception(String.Format("FactureHoy.Resultado: {0}", resultado.message));
                        }
                    }
                    finally
                    {
                        if (service != null)
                            service.Dispose();
                    }
                }
                // A failed stamp leaves the temporary file on disk, because the delete below comes
                // after this check.
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))                
                {
                    throw new Exception(cfd.CFDXML);
                }
                // Delete errors are only printed, so cleanup never fails a stamped invoice.
                try
                {
                    if (File.Exists(onlyXMLSignedFileName))
                        File.Delete(onlyXMLSignedFileName);
                }
                catch (Exception exx)
                {
                    Console.WriteLine(exx.Message);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }

        /// <summary>
        /// Sends the XML string and takes the stamped XML from the returned acknowledgement. The
        /// proxy and certificate callback are set up as in the zip-based method.
        /// </summary>
        public CfdEntity CertifyInvoiceWithInvoiceOne(ComprobanteEntity Comprobante, CfdEntity cfd,
                                                 ConfiguracionEntity Configuration, String UserName,
                                                 String Password, bool EnProduccion, int IdLicencia,
                                                 int IdProyecto)
        {
            try
            {
                // This changes only the Comprobante object, since the XML sent is cfd.CFDXML as
                // already built. After GeneraFacturaEx this leaves Fecha ten minutes before the
                // original input.
                Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);
                FacturaHandler factura = new FacturaHandler();
                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDLib.CFDIInvoiceOne.TimbreCFDI service = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // ServicePointManager is process-wide, so this callback stays in effect for
                    // later HTTPS requests in the process.
                    ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);
                    
                    IOAcuseTimbradoCfdi resultado = null;
                    // Both branches configure the proxy identically; only ObtenerCFDI versus
                    // ObtenerCFDIPrueba differs.
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential nc = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            // ProxyPort must fit in Int16; a larger port throws OverflowException
                            // before the request.
                            System.Net.WebProxy wp = new System.Net.WebProxy(Configuration.ProxyServer,
                                                                  Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = nc;
                            service.Proxy = wp;
                        }
                        resultado = service.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential nc = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            System.Net.WebProxy wp = new System.Net.WebProxy(Configuration.ProxyServer,
                                                                  Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = nc;
                            service.Proxy = wp;
                        }
                        resultado = service.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // A null reply or empty Xml leaves CFDXML as the unstamped input, so the UUID
                    // check below throws.
                    if (resultado != null)
                        if (!String.IsNullOrEmpty(resultado.Xml))
                            cfd.CFDXML = resultado.Xml;
                }
                // The stamp is parsed after the service is disposed, from whichever XML CFDXML
                // ended up holding.
                cfd.TimbreFiscalDigital = factura.GetTimbreFiscalDigital(cfd.CFDXML);
                // A missing UUID raises a fixed message instead of echoing the reply.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }
                // Registration is reached only with a parsed UUID, in production, with
                // SendToMinetra set.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
            }
            catch (Exception exx)
            {
                throw exx;
            }
            return cfd;
        }
        #endregion

        #endregion
    }
}
