/*
 * Cleans the text fields of a version 4.0 invoice and sends its XML to one of several remote
 * stamping services, then reads the stamp back out of the reply. The certify methods share one
 * path. In production they first call PuedeTimbrar, then normalize the encoding name in cfd.CFDXML
 * and call the service in test or production mode as EnProduccion selects. The returned stamped
 * XML replaces cfd.CFDXML, and FacturaHandler.GetTimbreFiscalDigital parses the stamp from it.
 * When both production and the configuration's registration flag are set, RegistraCFDI runs. The
 * cfd entity is changed in place and also returned. Some methods pass data through temporary files
 * in the current working directory and delete them afterwards.
 */
using System;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Xsl;
using Ionic.Zip;
using CFDLib;
using CFDLib.ProdigiaCFDIWCFService;
using CFDLib.Lib;
using CFDLib.Lib.Nomina12;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.PROCNASA.DataObjects;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Rewrites the invoice's free-text and identifier fields in place through
        /// EliminaCaracteresEspeciales and returns the same object, so a caller that ignores the
        /// return value still sees the cleaned data. A null invoice is returned as null and nothing
        /// else runs.
        /// </summary>
        public CFDLib.Entities.Cfd40.Comprobante VerificaCaracteresEspeciales(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            if (Comprobante != null)
            {
                // Version, NoCertificado and Certificado need no null test here, because
                // EliminaCaracteresEspeciales returns a null or empty value unchanged. The
                // optional fields below are tested only to skip the call.
                Comprobante.Version = EliminaCaracteresEspeciales(Comprobante.Version);
                if (Comprobante.Serie != null)
                 Comprobante.Serie = EliminaCaracteresEspeciales(Comprobante.Serie);

                if (Comprobante.Folio != null)
                 Comprobante.Folio = EliminaCaracteresEspeciales(Comprobante.Folio);


                Comprobante.NoCertificado = EliminaCaracteresEspeciales(Comprobante.NoCertificado);
                Comprobante.Certificado = EliminaCaracteresEspeciales(Comprobante.Certificado);

                if (Comprobante.CondicionesDePago != null)
                  Comprobante.CondicionesDePago = EliminaCaracteresEspeciales(Comprobante.CondicionesDePago);

                if(Comprobante.Confirmacion!=null)
                    Comprobante.Confirmacion = EliminaCaracteresEspeciales(Comprobante.Confirmacion);
                // For related documents only the UUID is cleaned. Nothing is done when the
                // container or its list is null or when the list is empty.
                if (Comprobante.CfdiRelacionados != null && Comprobante.CfdiRelacionados.CfdiRelacionado != null && Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    foreach (CFDLib.Entities.Cfd40.CfdiRelacionado cfdRelacionado in Comprobante.CfdiRelacionados.CfdiRelacionado)
                        cfdRelacionado.UUID = EliminaCaracteresEspeciales(cfdRelacionado.UUID);
                }

                // The issuer block is skipped as a whole when Emisor is null. Rfc and
                // RegimenFiscal are always passed through, and Nombre only when it is present.
                if (Comprobante.Emisor!=null)
                {
                    Comprobante.Emisor.Rfc = EliminaCaracteresEspeciales(Comprobante.Emisor.Rfc);

                    if (Comprobante.Emisor.Nombre != null)
                        Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    
                    Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                }

                Comprobante.Receptor.Rfc = EliminaCaracteresEspeciales(Comprobante.Receptor.Rfc);

                // An empty recipient name is left as it is, just as EliminaCaracteresEspeciales
                // itself would leave it.
                if (Comprobante.Receptor.Nombre != null &&  !string.IsNullOrEmpty(Comprobante.Receptor.Nombre))
                    Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);

                if(Comprobante.Receptor.NumRegIdTrib!=null)
                    Comprobante.Receptor.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.NumRegIdTrib);

                // For each line item the code cleans the identifier, the unit, the description and
                // the property account number, and it walks the item's parts. An empty or null
                // item list skips this block.
                if (Comprobante.Conceptos!=null && Comprobante.Conceptos.Concepto!=null && Comprobante.Conceptos.Concepto.Count>0)
                {
                    foreach (CFDLib.Entities.Cfd40.Concepto concepto in Comprobante.Conceptos.Concepto)
                    {
                        if(concepto.NoIdentificacion!=null)
                           concepto.NoIdentificacion = EliminaCaracteresEspeciales(concepto.NoIdentificacion);

                        if (concepto.Unidad != null)
                            concepto.Unidad = EliminaCaracteresEspeciales(concepto.Unidad);

                        concepto.Descripcion = EliminaCaracteresEspeciales(concepto.Descripcion);
                        
                        if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                        {
                            foreach(CFDLib.Entities.Cfd40.InformacionAduanera informacionAduanera in concepto.InformacionAduanera)
                                informacionAduanera.NumeroPedimento = informacionAduanera.NumeroPedimento;
                        }

                        
                        if(concepto.CuentaPredial!=null)
                            concepto.CuentaPredial.Numero = EliminaCaracteresEspeciales(concepto.CuentaPredial.Numero);

                        // Each part's identifier, unit and description are cleaned when present.
                        // Its customs entries are visited the same way as the item's own entries.
                        if (concepto.Parte != null && concepto.Parte.Count > 0)
                        {
                            foreach (CFDLib.Entities.Cfd40.Parte parte in concepto.Parte)
                            {
                                if (parte.NoIdentificacion != null)
                                    parte.NoIdentificacion = EliminaCaracteresEspeciales(parte.NoIdentificacion);

                                if (parte.Unidad != null)
                                    parte.Unidad = EliminaCaracteresEspeciales(parte.Unidad);

                                if (parte.Descripcion != null)
                                    parte.Descripcion = EliminaCaracteresEspeciales(parte.Descripcion);

                                if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                                {
                                    foreach (CFDLib.Entities.Cfd40.InformacionAduanera informacionAduanera in parte.InformacionAduanera)
                                        informacionAduanera.NumeroPedimento = informacionAduanera.NumeroPedimento;
                                }
                            }
                        }
                    }
                }

            }
            return Comprobante;
        }

        /// <summary>
        /// Appends a trimmed copy of a non-empty value to the class's _fields list. Null and "" are
        /// dropped. The emptiness test comes before the trim, so "  a " is stored as "a" and a lone
        /// " " is stored as "".
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
            {
                _fields.Add(field.Trim());               
            }
        }

        /// <summary>
        /// Normalizes one text value for the invoice XML. It removes pipes, turns control
        /// whitespace into spaces, trims, and collapses runs of spaces. Example: "A|B\t\tC " loses
        /// the pipe to give "AB\t\tC ". The tabs then become spaces, giving "AB  C ", the trim
        /// gives "AB  C", and the collapse gives "AB C". Null or empty input comes back unchanged.
        /// </summary>
        private String EliminaCaracteresEspeciales(string Field)
        {
            if (!string.IsNullOrEmpty(Field))
            {
             // The pipe is deleted rather than replaced with a space, so "12|34" becomes "1234".
             // Every other character below becomes a space, which keeps words apart.
             Field = Field.Replace("|", "");
             Field = Field.Replace("\t", " ");
             Field = Field.Replace("\v", " ");
             Field = Field.Replace("\n", " ");
             Field = Field.Replace("\r", " ");
             Field = Field.Replace("\f", " ");
             Field = Field.Replace("\0", " ");
             // The trim comes before the collapse, so leading and trailing runs are removed whole
             // and are never reduced to a single space.
             Field = Field.Trim();
             // One Replace pass is not enough, because replacements do not overlap. Three spaces
             // become two and four spaces become two, so the loop repeats until no double space is
             // left.
             while (Field.Contains("  "))
                 Field = Field.Replace("  ", " ");
            }
            return Field;            
        }
        /// <summary>
        /// Stamps the invoice through a service that takes and returns zip archives. The XML is
        /// zipped to a file, the file's bytes are sent, the reply bytes are written to another zip,
        /// and that zip is extracted and read back as the stamped XML.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithEdicom(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                // A cancelled invoice skips the PuedeTimbrar pre-check even in production.
                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                // The directory prefix is empty, so every temporary path below is relative to the
                // process's current working directory.
                String currentAssemblyDirectory = string.Empty;

                // File names come from the issuer RFC, Serie and Folio. For serie "A" and folio 15
                // the files are "{Rfc}_CFDI_A15.zip" holding "{Rfc}_CFDI_A15.xml", and the reply
                // goes to "{Rfc}_Signed_CFDI_A15.zip".
                String currentFile = String.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                String currentSignedFile = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);

                String unsignedZippedFile = String.Format("{0}{1}.zip", currentAssemblyDirectory, currentFile);
                String unsignedUnZippedFile = String.Format("{0}.xml", currentFile);
                String signedZippedFile = String.Format("{0}{1}.zip", currentAssemblyDirectory, currentSignedFile);
                String signedUnZippedFile = String.Format("{0}.xml", currentSignedFile);

                // This Replace is case-sensitive and changes every lowercase "utf-8" anywhere in
                // the text, not only in the XML declaration. The same step appears in each certify
                // method.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // When CompressCFDI returns false, the service is not called. cfd.CFDXML then
                // still holds the unsigned XML when the stamp is parsed below.
                if (CompressCFDI(unsignedUnZippedFile, cfd.CFDXML.Trim(), unsignedZippedFile) == true)
                {
                    byte[] compressedFrameInvoice = GetFileAsByteArray(unsignedZippedFile);

                    using (CFDLib.CFDIEdicom.CFDiService service = new CFDLib.CFDIEdicom.CFDiService())
                    {
                        // ServicePointManager.ServerCertificateValidationCallback is static. The
                        // callback set here therefore applies to every later HTTPS request in the
                        // application domain, not only to this service.
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

                        byte[] signedInvoice;

                        if (EnProduccion)
                        {
                            if (Configuration.IsProxy == true)
                            {
                                NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                // The port text goes through Convert.ToInt16, so it must be a
                                // number from -32768 to 32767. For example, "8080" works, while
                                // "40000" makes Convert.ToInt16 throw an OverflowException.
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                proxy.Credentials = credentials;
                                service.Proxy = proxy;
                            }


                            // Production and test use different service operations, but both take
                            // the same user name, password and zipped bytes.
                            signedInvoice = service.getCfdi(UserName, Password, compressedFrameInvoice);
                        }
                        else
                        {
                            if (Configuration.IsProxy == true)
                            {
                                NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                proxy.Credentials = credentials;
                                service.Proxy = proxy;
                            }


                            signedInvoice = service.getCfdiTest(UserName, Password, compressedFrameInvoice);
                        }


                        // The reply is assumed to be a zip archive. DecompressCFDI returns the
                        // path of the extracted file, and that path replaces signedUnZippedFile so
                        // that the cleanup below deletes the file that was actually written.
                        WriteFile(signedZippedFile, signedInvoice);

                        signedUnZippedFile = DecompressCFDI(signedZippedFile);

                        cfd.CFDXML = ReadTextFile(signedUnZippedFile);
                    }
                }

                // The stamp is parsed from whatever cfd.CFDXML now holds.
                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

                //borramos archivos temporales
                try
                {
                    // Cleanup errors are only printed, so a locked or missing temporary file does
                    // not turn an invoice that has already been stamped into a failure.
                    if (File.Exists(unsignedZippedFile))
                        File.Delete(unsignedZippedFile);

                    if (File.Exists(unsignedUnZippedFile))
                        File.Delete(unsignedUnZippedFile);

                    if (File.Exists(signedZippedFile))
                        File.Delete(signedZippedFile);

                    if (File.Exists(signedUnZippedFile))
                        File.Delete(signedUnZippedFile);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }


                // Registration happens only after a stamp has been parsed, and only in production
                // with the registration flag set.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");

            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }

        /// <summary>
        /// Sends the XML text directly, with no files. The test and production clients share one
        /// call shape, and the text that comes back is either the stamped XML or the service's
        /// error text.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithKonesh(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (!EnProduccion)
                {
                    using (CFDLib.CFDIKonesh.TimbradorIntegradores Prueba = new CFDLib.CFDIKonesh.TimbradorIntegradores())
                    {
                        // The returned text replaces cfd.CFDXML whether or not it contains a
                        // stamp. The UUID test below tells the two cases apart.
                        if (!EnProduccion) cfd.CFDXML = Prueba.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDLib.CFDIKoneshProductivo.TimbradorIntegradores Productivo = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion) cfd.CFDXML = Productivo.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }

                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

                // With no UUID, the whole reply becomes the exception message, so the service's
                // error text reaches the caller.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");


            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }
        /// <summary>
        /// Stamps through two helpers, CreateToken and CreateTimbre, that receive the issuer RFC, a
        /// random number, the integrator id and the mode. The token request is made before the
        /// PuedeTimbrar pre-check.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithEcodex(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Random rnd = new Random();
                // Random.Next yields a non-negative int below int.MaxValue, which is widened to
                // long. The same tok value goes to both CreateToken and CreateTimbre.
                long tok = rnd.Next();
                string nsolicitud = CreateToken(Comprobante.Emisor.Rfc, tok, Configuration.IdIntegrator, "", EnProduccion);

                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // CreateTimbre takes the request id returned by CreateToken and returns the XML
                // that becomes cfd.CFDXML.
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, tok, Configuration.IdIntegrator, nsolicitud, EnProduccion);

                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }

        /// <summary>
        /// Stamps through generated service clients instead of helpers and writes an event log
        /// entry before and after the call.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithEcodexEx(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Random rnd = new Random();
                long tok = rnd.Next();

                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // The fourth placeholder of the log line is always the fixed text "00:00:00". The
                // date and time come from DateTime.Now at the moment of logging.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}", Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                if (EnProduccion)
                {
                    // The client constructor takes an endpoint configuration name, so the address
                    // and binding come from the application's configuration under that name.
                    string endpointName = "PuertoTimbradoReal";

                    // In production the credential passed to TimbraXML is EncodeTo64 of a fixed
                    // integrator id. The test branch instead passes EncodeTo64 of the issuer RFC.
                    string PasswordCrypto = EncodeTo64("<ECODEX_INTEGRATOR_ID>");

                    using (CFDLib.Ecodex.Real.Timbrado.TimbradoClient client = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient(endpointName))
                    {
                        CFDLib.Ecodex.Real.Timbrado.ComprobanteXML xml = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML()
                        {
                            DatosXML = cfd.CFDXML
                        };

                        // The XML and tok are passed by ref. The stamped XML comes back in the
                        // same ComprobanteXML object and is read from its DatosXML property.
                        CFDLib.Ecodex.Real.Timbrado.AdvertenciasValidacion res = client.TimbraXML(PasswordCrypto, ref xml, Comprobante.Emisor.Rfc, ref tok);

                        cfd.CFDXML = xml.DatosXML;
                    }

                }
                else //pruebas
                {
                    String endpointNameTEST = "PuertoTimbradoTest";

                    String PasswordCryptoTEST = EncodeTo64(Comprobante.Emisor.Rfc);

                    using (CFDLib.Ecodex.Test.Timbrado.TimbradoClient client = new CFDLib.Ecodex.Test.Timbrado.TimbradoClient(endpointNameTEST))
                    {
                        CFDLib.Ecodex.Test.Timbrado.ComprobanteXML xml = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML()
                        {
                            DatosXML = cfd.CFDXML
                        };

                        CFDLib.Ecodex.Test.Timbrado.AdvertenciasValidacion res = client.TimbraXML(PasswordCryptoTEST, ref xml, Comprobante.Emisor.Rfc, ref tok);

                        cfd.CFDXML = xml.DatosXML;
                    }
                }

                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}", Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);


                if (EnProduccion && Configuration.SendToMinetra)
                {                   
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
                }

            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }

        /// <summary>
        /// Stamps by sending the UTF-8 bytes of the XML and receiving the stamped XML as bytes
        /// inside a result array.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithSolucionFactible(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    byte[] data = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDLib.CFDISolucionFactibleTest.Timbrado service = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {

                        // The test branch logs in with a fixed test account. Production uses
                        // UsuarioPAC and PasswordPAC from the configuration.
                        CFDLib.CFDISolucionFactibleTest.CFDICertificacion theResult = service.timbrar("testing@solucionfactible.com", "<SOLUCIONFACTIBLE_TEST_PASSWORD>", data, false, true);

                        // Only the first result is examined. If the result list or its first entry
                        // is null, the top-level mensaje is thrown. If the first entry has no
                        // stamped bytes, that entry's own mensaje is thrown.
                        if (theResult.resultados != null && theResult.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactibleTest.CFDIResultadoCertificacion[] xx = theResult.resultados;

                            if (xx[0].cfdiTimbrado !=null)
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(xx[0].cfdiTimbrado);
                            else
                                throw new Exception(String.Format("SolucionFactible.Resultado: {0}", xx[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}", theResult.mensaje));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    byte[] data = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDLib.CFDISolucionFactible.Timbrado service = new CFDLib.CFDISolucionFactible.Timbrado())
                    {

                        CFDLib.CFDISolucionFactible.CFDICertificacion theResult = service.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, data, false, true);

                        if (theResult.resultados != null && theResult.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactible.CFDIResultadoCertificacion[] xx = theResult.resultados;

                            if (xx[0].cfdiTimbrado != null)
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(xx[0].cfdiTimbrado);
                            else
                                throw new Exception(String.Format("SolucionFactible.Resultado: {0}", xx[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}", theResult.mensaje));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");


            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }

        /// <summary>
        /// Stamps through the T5 helper, which is built with the mode and credentials and exposes
        /// host, user and password back as Thost, Tusr and Tpass.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithComercioDigitalHTML(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();


                String currentAssemblyDirectory = string.Empty;

                String currentFile = String.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                String currentSignedFile = String.Format("{0}{1}.xml", currentAssemblyDirectory, currentFile);

                int status, resultCode;
                string message, xmlTimbrado, cadenaO, selloCFD, selloSAT, noCertificadoSAT, timbreXml, qrCode, print;
                DateTime fechaTimbrado;

                cte_tim5.T5 main = new cte_tim5.T5(EnProduccion, UserName, Password);

                // Only message is checked from this first call. An empty message means success,
                // and any other text is thrown as the error.
                main.timbrarV5(main.Thost, main.Tusr, main.Tpass, "XML", cfd.CFDXML, "timbrado@empresa.example", out status, out message, out xmlTimbrado, out timbreXml,
                                   out resultCode, out cadenaO, out fechaTimbrado, out selloCFD, out selloSAT, out noCertificadoSAT);
                if (message == "")
                {
                     // After the first call succeeds, a second call with cfd.Xml is made, and its
                     // xmlTimbrado is what replaces cfd.CFDXML.
                     cte_tim5.T5.timbrarV5Xml(main.Thost, main.Tusr, main.Tpass, "XML", cfd.Xml, "timbrado@empresa.example", "", out status, out message, out xmlTimbrado, out qrCode, out resultCode, out print);

                    cfd.CFDXML =  xmlTimbrado;
                }
                else
                {
                    throw new Exception(String.Format("ComercioDigital.Resultado: {0}", message));
                }

                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                {
                    
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
            }

            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// The service returns a string array. The call counts as successful when elements 0, 1 and
        /// 2 are all empty and element 3 holds the stamped XML. Otherwise element 1 is used as the
        /// error text.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithFacturaInteligente(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD Prueba = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] results = new string[5];
                        // The five-element array is replaced by the array the service returns, so
                        // its length is whatever the service sends.
                        results = Prueba.TimbrarCFDIPrueba("DEMO100316I55", "<FACTURAINTELIGENTE_TEST_PASSWORD>", cfd.CFDXML);

                        if (results != null && results[0] == String.Empty && results[1] == String.Empty && results[2] == String.Empty)
                        {
                            string[] x = results;
                            if (x[3] != null && x[3] != String.Empty)
                                cfd.CFDXML = x[3];
                            else
                                throw new Exception(String.Format("SolucionFactible.Resultado: {0}", x[1]));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}", results[1]));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD Productivo = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] results = new string[5];
                        // Production also sends an id made of the trimmed Serie followed by the
                        // Folio. For example, serie " A " and folio 15 give "A15".
                        results = Productivo.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, String.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));

                        if (results != null && results[0] == String.Empty && results[1] == String.Empty && results[2] == String.Empty)
                        {
                            string[] x = results;
                            if (x[3] != null && x[3] != String.Empty)
                                cfd.CFDXML = x[3];
                            else
                                throw new Exception(String.Format("SolucionFactible.Resultado: {0}(*)", x[1]));
                        }
                        else
                        {
                            throw new Exception(String.Format("SolucionFactible.Resultado: {0}(*)", results[1]));
                        }
                    }
                }

    cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

    if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
    {
        throw new Exception(cfd.CFDXML);
    }

    if (EnProduccion && Configuration.SendToMinetra)
        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente.");

}
            catch (Exception ex) { throw ex; }
            return cfd;
        }
        /// <summary>
        /// Stamps by sending the XML bytes together with a fixed associate id per mode. The stamped
        /// bytes in the reply are written to a file and read back as text.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithFactureHoy(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                String currentSignedFile = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                String signedUnZippedFile = String.Format("{0}.xml", currentSignedFile);

                int IdAsociado = 0;

                if (!EnProduccion)
                {
                    IdAsociado = 5906390;

                    using (CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33 client = new CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        // cfd.Xml is overwritten with the UTF-8 bytes that are sent, so after the
                        // call the entity's byte form matches the XML submitted.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDLib.CFDI33FactureHoyPruebas.wsResponseBO x = client.EmitirTimbrar("AAA010101AAA.Test.User", "<FACTUREHOY_TEST_PASSWORD>", IdAsociado, cfd.Xml);

                        // A reply with isError set is thrown with its message, before anything is
                        // written to disk.
                        if (x.isError)
                        {
                            throw new Exception(String.Format("FactureHoy.Resultado: {0}", x.message));
                        }

                        WriteFile(signedUnZippedFile, x.XML);
                        cfd.CFDXML = ReadTextFile(signedUnZippedFile);
                    }
                }
                else if (EnProduccion)
                {
                    IdAsociado = 90767303;

                    // This client is not in a using block. The finally below disposes it, so it is
                    // released on both success and error.
                    CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33 client = new CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33();
                    try
                    {
                      cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    CFDLib.com.facturehoy.wsprod3.wsResponseBO x = client.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, IdAsociado, cfd.Xml);

                        if (!x.isError)
                        {
                            byte[] buffer = x.XML;

                            WriteFile(signedUnZippedFile, buffer);


                            cfd.CFDXML = ReadTextFile(signedUnZippedFile);
                        }
                        else
                        {
                            throw new Exception(String.Format("FactureHoy.Resultado: {0}", x.message));
                        }
                    }
                    finally { if (client != null) ((IDisposable)client).Dispose(); }                 
                }



                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);

                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }


                //borramos archivos temporales
                try
                {
                    // The temporary file is deleted only after the stamp has been parsed and
                    // checked. Deletion errors are only printed, as in the zip-based method.
                    if (File.Exists(signedUnZippedFile))
                        File.Delete(signedUnZippedFile);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }


                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }

        /// <summary>
        /// Sends the XML text directly and takes the stamped XML from the acknowledgement's Xml
        /// property. A cancelled invoice skips the pre-check, as in the zip-based method.
        /// </summary>
        public CFDLib.Entities.CfdEntity CertifyInvoiceWithInvoiceOne(CFDLib.Entities.Cfd40.Comprobante Comprobante, CFDLib.Entities.CfdEntity cfd, CFDLib.Entities.ConfiguracionEntity Configuration, String UserName, String Password, Boolean EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                CFDLib.Bussines.FacturaHandler bll = new CFDLib.Bussines.FacturaHandler();

                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDLib.CFDIInvoiceOne.TimbreCFDI service = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi results = null;

                    if (EnProduccion) {
                        if (Configuration.IsProxy == true)
                        {
                            NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            service.Proxy = proxy;
                        }


                        results = service.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    
                    else
                    {
                        if (Configuration.IsProxy == true)
                        {
                            NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            service.Proxy = proxy;
                        }


                        results = service.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }

                    // A null acknowledgement or an empty Xml leaves cfd.CFDXML as the unsigned
                    // input. The UUID test below then fails, and a fixed message is thrown.
                    if (results != null && !string.IsNullOrEmpty(results.Xml))
                        cfd.CFDXML = results.Xml;

                }


                cfd.TimbreFiscalDigital = bll.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
            }
            catch (Exception ex) { throw ex; }
            return cfd;
        }

      
        /// <summary>
        /// Asks a remote service whether this RFC, Serie and Folio may be stamped, but only when
        /// the send flag is set. The service client is created on first use and kept in a class
        /// field for later calls.
        /// </summary>
        public Boolean PuedeTimbrar(CFDLib.Entities.Cfd40.Comprobante comprobante, Boolean SendToMinetra)
        {
            string anError = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_FacturakCFDIService == null)
                        m_FacturakCFDIService = new CFDLib.FacturakCFDIService.Service();

                    // A non-empty answer means refusal and becomes the exception message below.
                    // Folio is converted with ToString before it is sent.
                    anError = m_FacturakCFDIService.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch {

            }
            // Errors in creating or calling the client are swallowed, which leaves anError empty.
            // The method therefore either throws with the service's answer or returns true.
            if (!string.IsNullOrEmpty(anError))
                throw new Exception(string.Format("FacturakCFDIService: {0}", anError));

            return true;
        }

    }
}
