/*
 * Cleans the text fields of a version 4.0 invoice object and sends the XML held in cfd.CFDXML to
 * one of several external stamping web services, each wrapped in its own CertifyInvoiceWith
 * method. VerificaCaracteresEspeciales runs EliminaCaracteresEspeciales over the Comprobante's
 * text fields in place, so cleaning has to happen before the XML that is sent is built from that
 * object. Every certify method follows the same path. In production it first asks PuedeTimbrar and
 * returns null when refused. It then rewrites "utf-8" as "UTF-8" and calls the test or production
 * client. It replaces cfd.CFDXML with the reply and parses the stamp with
 * FacturaHandler.GetTimbreFiscalDigital. Only in production with SendToMinetra set does it pass
 * the result to RegistraCFDI.
 */
using CFDLib.Entities;
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Text;
using System.Net.Security;
using System.Net;
using System.Security.Cryptography;
using Cryptography;
using System.Data;
using LORVAVEX.PROCNASA.BusinessLayer;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities;

namespace CFDLib
{
    /// <summary>
    /// Represnta el Comprobante Fiscal Digital
    /// Recibe y Devuelve la información en tipo de datos String
    /// </summary>
    public partial class CFD40
    {
        /// <summary>
        /// Verifica que el comprobante venga en un formato valido
        /// </summary>
        /// <param name="Comprobante"></param>
        public Comprobante VerificaCaracteresEspeciales(Comprobante Comprobante, ConfiguracionEntity configuracion)
        {
            // A null Comprobante comes back as null with nothing done. Otherwise each cleaned
            // value is written back into the same object, so the caller's instance changes and the
            // returned reference is that same instance.
            if (Comprobante != null)
            {
                // Fields that get no null test here, such as Version, NoCertificado and
                // Certificado, still pass through safely, because EliminaCaracteresEspeciales
                // hands null and empty strings back unchanged. The null tests on optional fields
                // such as Serie and Folio give the same result.
                Comprobante.Version = EliminaCaracteresEspeciales(Comprobante.Version);

                if (Comprobante.Serie != null)
                {
                    Comprobante.Serie = EliminaCaracteresEspeciales(Comprobante.Serie);
                }

                if (Comprobante.Folio != null)
                {
                    Comprobante.Folio = EliminaCaracteresEspeciales(Comprobante.Folio);
                }

                Comprobante.NoCertificado = EliminaCaracteresEspeciales(Comprobante.NoCertificado);

                Comprobante.Certificado = EliminaCaracteresEspeciales(Comprobante.Certificado);

                if (Comprobante.CondicionesDePago != null)
                {
                    Comprobante.CondicionesDePago = EliminaCaracteresEspeciales(Comprobante.CondicionesDePago);
                }

                if (Comprobante.Confirmacion != null)
                {
                    Comprobante.Confirmacion = EliminaCaracteresEspeciales(Comprobante.Confirmacion);
                }

                // Related documents are cleaned only when the container, its list and at least one
                // entry all exist. Only each entry's UUID is rewritten.
                if (Comprobante.CfdiRelacionados != null)
                {
                    if (Comprobante.CfdiRelacionados.CfdiRelacionado != null)
                    {
                        if (Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                        {
                            foreach (CfdiRelacionado cfdiR in Comprobante.CfdiRelacionados.CfdiRelacionado)
                            {
                                cfdiR.UUID = EliminaCaracteresEspeciales(cfdiR.UUID);
                            }
                        }
                    }
                }

                // A missing Emisor is skipped without error. When it is present, Rfc and
                // RegimenFiscal are always cleaned and Nombre only when it is set.
                if (Comprobante.Emisor != null)
                {
                    Comprobante.Emisor.Rfc = EliminaCaracteresEspeciales(Comprobante.Emisor.Rfc);

                    if (Comprobante.Emisor.Nombre != null)
                    {
                        Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    }

                    Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                }

                // Receptor.Rfc is cleaned whenever the Comprobante exists. Nombre and NumRegIdTrib
                // are cleaned only when set.
                Comprobante.Receptor.Rfc = EliminaCaracteresEspeciales(Comprobante.Receptor.Rfc);

                if (Comprobante.Receptor.Nombre != null)
                {
                    Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
                }

                if (Comprobante.Receptor.NumRegIdTrib != null)
                {
                    Comprobante.Receptor.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.NumRegIdTrib);
                }

                // The line-item walk needs Conceptos, its list and a positive count. An empty or
                // missing list is skipped without any error, unlike the mandatory-field check.
                if (Comprobante.Conceptos != null)
                {

                    if (Comprobante.Conceptos.Concepto != null)
                    {
                        if (Comprobante.Conceptos.Concepto.Count > 0)
                        {
                            foreach (Concepto concepto in Comprobante.Conceptos.Concepto)
                            {
                                if (concepto.NoIdentificacion != null)
                                {
                                    concepto.NoIdentificacion = EliminaCaracteresEspeciales(concepto.NoIdentificacion);
                                }

                                if (concepto.Unidad != null)
                                {
                                    concepto.Unidad = EliminaCaracteresEspeciales(concepto.Unidad);
                                }

                                // Descripcion is cleaned for every line item. NoIdentificacion and
                                // Unidad are cleaned only when present.
                                concepto.Descripcion = EliminaCaracteresEspeciales(concepto.Descripcion);

                                // Customs entries are visited, but NumeroPedimento is written back
                                // with its characters as they were and is not passed through
                                // EliminaCaracteresEspeciales.
                                if (concepto.InformacionAduanera != null)
                                {
                                    if (concepto.InformacionAduanera.Count > 0)
                                    {
                                        foreach (InformacionAduanera informacion in concepto.InformacionAduanera)
                                        {
                                            //No se puede mandar con decimal, regresa la fila y al interntar leerla da excepción.
                                            informacion.NumeroPedimento = informacion.NumeroPedimento;

                                        }
                                    }
                                }

                                if (concepto.CuentaPredial != null)
                                {
                                    // CuentaPredial is optional. When it is present, its Numero
                                    // goes through the same cleaning as the other text fields.
                                    concepto.CuentaPredial.Numero = EliminaCaracteresEspeciales(concepto.CuentaPredial.Numero);
                                }

                                if (concepto.Parte != null)
                                {
                                    if (concepto.Parte.Count > 0)
                                    {
                                        // Each sub-part has its identifier, unit and description
                                        // cleaned when present, just like its line item.
                                        foreach (Parte parte in concepto.Parte)
                                        {

                                            if (parte.NoIdentificacion != null)
                                            {
                                                parte.NoIdentificacion = EliminaCaracteresEspeciales(parte.NoIdentificacion);
                                            }

                                            if (parte.Unidad != null)
                                            {
                                                parte.Unidad = EliminaCaracteresEspeciales(parte.Unidad);
                                            }

                                            if (parte.Descripcion != null)
                                            {
                                                parte.Descripcion = EliminaCaracteresEspeciales(parte.Descripcion);
                                            }

                                            if (parte.InformacionAduanera != null)
                                            {
                                                if (parte.InformacionAduanera.Count > 0)
                                                {
                                                    foreach (InformacionAduanera informacion in parte.InformacionAduanera)
                                                    {
                                                        // As at line-item level, a sub-part's customs
                                                        // numbers are written back unchanged.
                                                        informacion.NumeroPedimento = informacion.NumeroPedimento;
                                                    }
                                                }
                                            }

                                        }
                                    }
                                }
                            }
                        }
                    }
                }

            }

            // The same instance that was passed in is returned, so callers may use either the
            // argument or the result.
            return Comprobante;
        }

        /// <summary>
        /// Agrega un dato a lista
        /// </summary>
        /// <param name="field"></param>
        private void AddToList(string field)
        {
            // Null or empty values are skipped. Anything else is trimmed before it is appended to
            // _fields, so " X " is stored as "X" and a value made only of spaces is stored as an
            // empty string.
            if (!string.IsNullOrEmpty(field))
            {
                this._fields.Add(field.Trim());
            }
        }

        /// <summary>
        /// Elimina algunos caracteres que no se deben enviar a timbrar a los diferentes PACs ya que rechazan el CFDI
        /// </summary>
        /// <param name="Field">Campo dentro del XML </param>
        /// <returns>El campo sin caracteres que impidan la correcta Validación del CFDI</returns>
        private string EliminaCaracteresEspeciales(string Field)
        {
            // Null and empty input is returned as it came, which lets callers pass optional fields
            // without testing them first.
            if (!String.IsNullOrEmpty(Field))
            {
                // Pipes are deleted outright rather than replaced by a space, so "A|B" becomes
                // "AB".
                Field = Field.Replace("|", "");
                // Tab, vertical tab, line feed, carriage return, form feed and NUL each become one
                // space, so a multi-line description turns into one line before it is trimmed.
                Field = Field.Replace("\t", " ");
                Field = Field.Replace("\x0B", " ");
                Field = Field.Replace("\n", " ");
                Field = Field.Replace("\r", " ");
                Field = Field.Replace("\f", " ");
                Field = Field.Replace("\0", " ");
                // Trim runs before the collapse loop, so spaces at either end are dropped and only
                // inner runs remain to be collapsed.
                Field = Field.Trim();

                // Each pass turns pairs of spaces into single ones. For example, " A\t\tB|C\r\n"
                // becomes " A\t\tBC\r\n" after the pipe step, " A  BC  " after the
                // control-character steps, "A  BC" after Trim, and "A BC" after one pass. A run of
                // four spaces needs two passes, and the loop ends because every pass shortens the
                // string.
                while (Field.Contains("  "))
                {
                    Field = Field.Replace("  ", " ");
                }
            }

            return Field;
        }

        /// <summary>
        /// Sends the invoice as a zip archive and reads the stamped XML back out of a returned zip,
        /// using files on disk for both directions.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // The handler is created before the gate but is used only after the service call,
                // to parse the stamp out of the returned XML.
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                // The gate is skipped for cancelled invoices, since !IsCancelled == true holds
                // only when IsCancelled is false. A non-cancelled production invoice that
                // PuedeTimbrar refuses makes the method return null instead of cfd.
                if (EnProduccion && !Comprobante.IsCancelled == true && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }

                // With an empty PathTemporal, every file name below is relative and resolves
                // against the process's current directory. For example, Rfc RFC1, Serie A and
                // Folio 15 give RFC1_CFDI_A15.zip, RFC1_CFDI_A15.xml and RFC1_Signed_CFDI_A15.zip.
                string PathTemporal = "";

                string FileName = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string FileNameSigned = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);

                string ArchivoZipProduccion = string.Format("{0}{1}.zip", PathTemporal, FileName);
                string ArchivoXMLProduccion = string.Format("{0}.xml", FileName);

                string ArchivoResultante = string.Format("{0}{1}.zip", PathTemporal, FileNameSigned);
                string ArchivoXMLResultanteDescomprimido = string.Format("{0}.xml", FileNameSigned);

                // Every occurrence of "utf-8" in the document is rewritten, not only the one in
                // the XML declaration. The trimmed result is what gets compressed.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // When CompressCFDI returns false, no request is made and CFDXML keeps the
                // unstamped text, which is still parsed below.
                if (CompressCFDI(ArchivoXMLProduccion, cfd.CFDXML.Trim(), ArchivoZipProduccion))
                {
                    // The zip written by CompressCFDI is read back into memory because the service
                    // takes the archive as a byte array.
                    byte[] resultZip = GetFileAsByteArray(ArchivoZipProduccion);

                    using (CFDIEdicom.CFDiService pac = new CFDIEdicom.CFDiService())
                    {
                        // ServerCertificateValidationCallback is a process-wide setting on
                        // ServicePointManager. OnValidateCertificate therefore decides for every
                        // later HTTPS connection that goes through ServicePointManager, not only
                        // for this request.
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

                        byte[] dataResult;

                        if (EnProduccion)
                        {
                            // ProxyPort goes through Convert.ToInt16, so it must fit between
                            // -32768 and 32767. A port of 8080 works, while 40000 throws an
                            // OverflowException that leaves the method.
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential nc = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                wp.Credentials = nc;
                                pac.Proxy = wp;
                            }

                            // Production and test use the same UserName, Password and zip bytes.
                            // They differ only in the operation called.
                            dataResult = pac.getCfdi(UserName, Password, resultZip);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential nc = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                wp.Credentials = nc;
                                pac.Proxy = wp;
                            }

                            // The test operation receives the same arguments as the production
                            // one, so switching environments needs no other change here.
                            dataResult = pac.getCfdiTest(UserName, Password, resultZip);
                        }

                        // The reply bytes are saved as a zip named ArchivoResultante.
                        // DecompressCFDI returns the path of the extracted XML, and that path
                        // replaces the name computed earlier so the cleanup below deletes the file
                        // that was actually extracted.
                        WriteFile(ArchivoResultante, dataResult);
                        ArchivoXMLResultanteDescomprimido = DecompressCFDI(ArchivoResultante);
                        cfd.CFDXML = ReadTextFile(ArchivoXMLResultanteDescomprimido);
                    }
                }

                // Unlike most of the other certify methods, this one raises no error when the
                // parsed stamp has no UUID.
                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // Deletion errors are printed to the console and swallowed, so a failed cleanup
                // does not discard a stamped result.
                try
                {
                    if (File.Exists(ArchivoZipProduccion))
                    {
                        File.Delete(ArchivoZipProduccion);
                    }

                    if (File.Exists(ArchivoXMLProduccion))
                    {
                        File.Delete(ArchivoXMLProduccion);
                    }

                    if (File.Exists(ArchivoResultante))
                    {
                        File.Delete(ArchivoResultante);
                    }

                    if (File.Exists(ArchivoXMLResultanteDescomprimido))
                    {
                        File.Delete(ArchivoXMLResultanteDescomprimido);
                    }
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }

                // Registration happens only after the temporary files are handled, and only in
                // production with SendToMinetra set.
                if (EnProduccion && Configuration.SendToMinetra == true)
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
        /// Every production invoice goes through the PuedeTimbrar gate here, with no exemption for
        /// cancelled ones. The service credentials come from the Configuration.Konesh_* values.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8
                if (!EnProduccion)
                {
                    using (CFDIKonesh.TimbradorIntegradores tm = new CFDIKonesh.TimbradorIntegradores())
                    {
                        if (!EnProduccion)
                        {
                            // The service reply replaces CFDXML directly, whether it is stamped
                            // XML or other text.
                            cfd.CFDXML = tm.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                        }
                    }
                }

                if (EnProduccion)
                {
                    using (CFDIKoneshProductivo.TimbradorIntegradores tm = new CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                        {
                            // The production client gets the same four configuration values as the
                            // test client, so one configuration serves both environments.
                            cfd.CFDXML = tm.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // A reply without a UUID is raised as an exception whose message is the whole
                // returned text, so the service's own error text reaches the caller verbatim.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra == true)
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

        public CfdEntity CertifyInvoiceWithEcodex(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // Random.Next gives a non-negative int below int.MaxValue, widened to long. The
                // same value goes to both CreateToken and CreateTimbre, so the two calls share one
                // timestamp.
                Random rn = new Random();
                long access_timestamp = rn.Next();

                // The token is built before the PuedeTimbrar gate, so it is created even on calls
                // that then return null.
                string token = CreateToken(Comprobante.Emisor.Rfc, access_timestamp, Configuration.IdIntegrator, "", EnProduccion);

                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8
                // The text CreateTimbre returns replaces CFDXML. No UUID check follows in this
                // method.
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, access_timestamp, Configuration.IdIntegrator, token, EnProduccion);

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion && Configuration.SendToMinetra == true)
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

        public CfdEntity CertifyInvoiceWithEcodexEx(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Random rn = new Random();
                // The random timestamp is passed by ref to TimbraXML below, so the service call
                // receives it as a reference argument.
                long access_timestamp = rn.Next();
        
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8

                // Event log entries bracket the service call. Each records the folio with the
                // current date and time, and the fourth field is always the fixed text "00:00:00".
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format("Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}",
                    Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                if (EnProduccion)
                {
                    // The string passed to the client constructor names its endpoint configuration
                    // entry, so production and test read different endpoint settings.
                    string _EndPoint = "PuertoTimbradoReal";
                    // The production token is EncodeTo64 of a fixed string, while the test branch
                    // below encodes the issuer's Rfc instead.
                    string token = EncodeTo64("ECODEX_INTEGRATOR_ID_PLACEHOLDER");
                    using (Ecodex.Real.Timbrado.TimbradoClient er = new Ecodex.Real.Timbrado.TimbradoClient(_EndPoint))
                    {
                        Ecodex.Real.Timbrado.ComprobanteXML xml = new Ecodex.Real.Timbrado.ComprobanteXML();
                        xml.DatosXML = cfd.CFDXML;
                        // The request wrapper is passed by ref, and the DatosXML it holds after
                        // the call replaces CFDXML.
                        er.TimbraXML(token, ref xml, Comprobante.Emisor.Rfc, ref access_timestamp);
                        cfd.CFDXML = xml.DatosXML;
                    }
                }
                else
                {
                    string _EndPoint = "PuertoTimbradoTest";
                    string token = EncodeTo64(Comprobante.Emisor.Rfc);
                    using (Ecodex.Test.Timbrado.TimbradoClient et = new Ecodex.Test.Timbrado.TimbradoClient(_EndPoint))
                    {
                        Ecodex.Test.Timbrado.ComprobanteXML xml = new Ecodex.Test.Timbrado.ComprobanteXML();
                        xml.DatosXML = cfd.CFDXML;
                        // The test client follows the same exchange as production: the wrapper is
                        // passed by ref and its returned DatosXML becomes the new CFDXML.
                        et.TimbraXML(token, ref xml, Comprobante.Emisor.Rfc, ref access_timestamp);
                        cfd.CFDXML = xml.DatosXML;
                    }
                }

                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format("Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}",
                    Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                // As in CertifyInvoiceWithEcodex, the parsed stamp is not checked for a UUID
                // before registration.
                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion && Configuration.SendToMinetra == true)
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

        public CfdEntity CertifyInvoiceWithSolucionFactible(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8

                if (!EnProduccion)
                {
                    // The service takes the XML as UTF-8 bytes and returns the stamped document as
                    // bytes, which are decoded back with the same encoding.
                    byte[] cfdixml = Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDISolucionFactibleTest.Timbrado pac = new CFDISolucionFactibleTest.Timbrado())
                    {
                        CFDISolucionFactibleTest.CFDICertificacion certificacion;
                        // The test branch signs in with a fixed account, while production uses
                        // Configuration.UsuarioPAC and PasswordPAC.
                        certificacion = pac.timbrar("testing@solucionfactible.com", "SOLUCIONFACTIBLE_TEST_PASSWORD_PLACEHOLDER", cfdixml, false, true);
                        // Only the first result is read. Stamped bytes become the new CFDXML; a
                        // first result without stamped bytes raises its own mensaje; a null result
                        // list raises the overall mensaje.
                        if (certificacion.resultados != null && certificacion.resultados[0] != null)
                        {
                            var resultados = certificacion.resultados;
                            if (resultados[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = Encoding.UTF8.GetString(resultados[0].cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultados[0].mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", certificacion.mensaje));
                        }
                    }
                }

                if (EnProduccion)
                {
                    byte[] cfdixml = Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDISolucionFactible.Timbrado pac = new CFDISolucionFactible.Timbrado())
                    {
                        CFDISolucionFactible.CFDICertificacion certificacion;
                        // Production follows the same three outcomes as the test branch.
                        certificacion = pac.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfdixml, false, true);
                        if (certificacion.resultados != null && certificacion.resultados[0] != null)
                        {
                            var resultados = certificacion.resultados;
                            if (resultados[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = Encoding.UTF8.GetString(resultados[0].cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultados[0].mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", certificacion.mensaje));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // A parse without a UUID raises the returned XML as the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");
                }


            }
            catch (Exception ex)
            {
                throw ex;
            }

            return cfd;
        }

        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8

                string PathTemporal = "";

                string FileName = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string ArchivoXMLProduccion = string.Format("{0}{1}.xml", PathTemporal, FileName);


                // These variables receive the out values of the two service calls. cfd.CFDXML is
                // taken from xmltimbrado.
                int cuentapac33 = 0;
                string mensajeResultado = "";
                string textoqr = "";
                string cadenaoriginal = "";
                string sellodigital = "";
                int codigo = 0;
                string xmltimbrado = "";
                DateTime fecha = DateTime.MinValue;
                string sat = "";
                string uuid = "";

                if (!EnProduccion)
                {
                    // T5 is built from EnProduccion and the caller's credentials. Its Thost, Tusr
                    // and Tpass are what the calls use, so the two branches differ only in the
                    // flag given to the constructor.
                    cte_tim5.T5 t5 = new cte_tim5.T5(EnProduccion, UserName, Password, "4.0");

                    t5.timbrarV5(t5.Thost, t5.Tusr, t5.Tpass, "XML", cfd.CFDXML, "timbrado@correo.example", out cuentapac33, out mensajeResultado, out xmltimbrado, out uuid, out codigo, out sat, out fecha, out textoqr, out cadenaoriginal, out sellodigital);
                    // The second call, timbrarV5Xml, runs only when the first returned an empty
                    // message. It sends cfd.Xml and overwrites the shared out variables, so CFDXML
                    // ends up holding the XML from that second call.
                    if (mensajeResultado == "")
                    {
                        cte_tim5.T5.timbrarV5Xml("4.0", t5.Thost, t5.Tusr, t5.Tpass, "XML", cfd.Xml, "timbrado@correo.example", "", out cuentapac33,
                            out mensajeResultado, out xmltimbrado, out sat, out codigo, out textoqr);

                        cfd.CFDXML = xmltimbrado;
                    }
                    else
                    {
                        // A non-empty message from the first call stops the method with that text.
                        throw new Exception(string.Format("ComercioDigital.Resultado: {0}", mensajeResultado));
                    }
                }
                else
                {
                    cte_tim5.T5 t5 = new cte_tim5.T5(EnProduccion, UserName, Password, "4.0");

                    t5.timbrarV5(t5.Thost, t5.Tusr, t5.Tpass, "XML", cfd.CFDXML, "timbrado@correo.example", out cuentapac33, out mensajeResultado, out xmltimbrado, out uuid, out codigo, out sat, out fecha, out textoqr, out cadenaoriginal, out sellodigital);
                    if (mensajeResultado == "")
                    {
                        cte_tim5.T5.timbrarV5Xml("4.0", t5.Thost, t5.Tusr, t5.Tpass, "XML", cfd.Xml, "timbrado@correo.example", "", out cuentapac33,
                            out mensajeResultado, out xmltimbrado, out sat, out codigo, out textoqr);

                        cfd.CFDXML = xmltimbrado;
                    }
                    else
                    {
                        throw new Exception(string.Format("ComercioDigital.Resultado: {0}", mensajeResultado));
                    }

                }

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // An empty or missing UUID raises the returned XML as the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra == true)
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

        public CfdEntity CertifyInvoiceWithFacturaInteligente(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8

                if (!EnProduccion)
                {
                    using (CFDIFacturaInteligente.FI_TFD pac = new CFDIFacturaInteligente.FI_TFD())
                    {
                        // The new five-element array is replaced at once by the service reply, so
                        // its length comes from the service.
                        string[] response = new string[5];
                        response = pac.TimbrarCFDIPrueba("DEMO100316I55", "FACTURAINTELIGENTE_TEST_PASSWORD_PLACEHOLDER", cfd.CFDXML);
                        // Success means indexes 0 to 2 are empty strings and index 3 holds the
                        // stamped XML. In every other case the exception message is built from
                        // index 1.
                        if (response != null && response[0] == string.Empty && response[1] == string.Empty &&
                            response[2] == string.Empty)
                        {
                            if (response[3] != null && response[3] != string.Empty)
                            {
                                cfd.CFDXML = response[3];
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", response[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", response[1]));
                        }
                    }
                }

                if (EnProduccion)
                {
                    using (CFDIFacturaInteligente.FI_TFD pac = new CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] response = new string[5];
                        // The production call also sends a reference made from the trimmed Serie
                        // followed by Folio; for example, Serie "A " and Folio 15 give "A15". Trim
                        // is called on cfd.Serie, so Serie must not be null on this path.
                        response = pac.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, string.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));
                        if (response != null && response[0] == string.Empty && response[1] == string.Empty && response[2] == string.Empty)
                        {

                            if (response[3] != null && response[3] != string.Empty)
                            {
                                cfd.CFDXML = response[3];
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", response[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", response[1]));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // A parse without a UUID raises the returned XML as the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente.");
                }


            }
            catch (Exception ex)
            {
                throw ex;
            }

            return cfd;
        }

        public CfdEntity CertifyInvoiceWithFactureHoy(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                if (EnProduccion && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8


                // The stamped reply is written to RFC_Signed_CFDI_SerieFolio.xml in the current
                // directory and read back as text.
                string FileNameSigned = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string ArchivoXMLResultanteDescomprimido = string.Format("{0}.xml", FileNameSigned);


                int cuentapac33 = 0;

                if (!EnProduccion)
                {
                    // Each environment uses its own fixed account number, which the service
                    // receives together with the credentials.
                    cuentapac33 = 5906390;
                    using (CFDI33FactureHoyPruebas.WsEmisionTimbrado33 pac = new CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        // cfd.Xml is overwritten with the UTF-8 bytes of the XML being sent, so
                        // after the call it holds the request rather than any earlier value.
                        cfd.Xml = Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDI33FactureHoyPruebas.wsResponseBO result = pac.EmitirTimbrar("AAA010101AAA.Test.User", "FACTUREHOY_TEST_PASSWORD_PLACEHOLDER",
                            cuentapac33, cfd.Xml);
                        // An error reply raises its message. Otherwise the returned XML bytes go
                        // through the temporary file to become the new CFDXML.
                        if (result.isError == true)
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", result.message));
                        }
                        else
                        {
                            WriteFile(ArchivoXMLResultanteDescomprimido, result.XML);
                            cfd.CFDXML = ReadTextFile(ArchivoXMLResultanteDescomprimido);
                        }
                    }

                }

                if (EnProduccion)
                {
                    byte[] bXML;
                    cuentapac33 = 90767303;
                    using (com.facturehoy.wsprod3.WsEmisionTimbrado33 pac = new com.facturehoy.wsprod3.WsEmisionTimbrado33())
                    {

                        cfd.Xml = Encoding.UTF8.GetBytes(cfd.CFDXML);

                        // Production takes its credentials from Configuration.UsuarioPAC and
                        // PasswordPAC instead of the fixed test account.
                        com.facturehoy.wsprod3.wsResponseBO xmlTimbrado = pac.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, cuentapac33, cfd.Xml);

                        if (!xmlTimbrado.isError)
                        {
                            bXML = xmlTimbrado.XML;
                            WriteFile(ArchivoXMLResultanteDescomprimido, bXML);
                            cfd.CFDXML = ReadTextFile(ArchivoXMLResultanteDescomprimido);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", xmlTimbrado.message));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // The UUID check comes before the cleanup, so a reply without a UUID throws before
                // the temporary file is deleted.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                try
                {
                    // Deletion failures are printed and ignored, so they never undo a successful
                    // stamp.
                    if (File.Exists(ArchivoXMLResultanteDescomprimido))
                    {
                        File.Delete(ArchivoXMLResultanteDescomprimido);
                    }
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }

                if (EnProduccion && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
                }


            }
            catch (Exception ex)
            {
                throw ex;
            }

            return cfd;
        }

        public CfdEntity CertifyInvoiceWithInvoiceOne(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fH = new Bussines.FacturaHandler();

                // As in CertifyInvoiceWithEdicom, cancelled invoices skip the PuedeTimbrar gate in
                // production.
                if (EnProduccion && Comprobante.IsCancelled == false && PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();//Temporalmente hasta que se resuelva el tema de que si es UTF-8 o UTF8

                // This is the same process-wide certificate callback that CertifyInvoiceWithEdicom
                // sets.
                ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);

                if (EnProduccion)
                {
                    using (CFDIInvoiceOne.TimbreCFDI pac = new CFDIInvoiceOne.TimbreCFDI())
                    {
                        // The proxy port has the same 16-bit limit as in CertifyInvoiceWithEdicom.
                        if (Configuration.IsProxy == true)
                        {
                            NetworkCredential nc = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = nc;
                            pac.Proxy = wp;
                        }

                        CFDIInvoiceOne.IOAcuseTimbradoCfdi resutado = null;
                        resutado = pac.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                        // A null result or empty Xml leaves CFDXML as the unstamped input. The
                        // parse below then finds no UUID, and the fixed message is raised.
                        if (resutado != null)
                        {
                            if (!string.IsNullOrEmpty(resutado.Xml))
                            {
                                cfd.CFDXML = resutado.Xml;
                            }
                        }
                    }
                }
                else
                {
                    using (CFDIInvoiceOneTest.TimbreCFDI pac = new CFDIInvoiceOneTest.TimbreCFDI())
                    {
                        if (Configuration.IsProxy == true)
                        {
                            NetworkCredential nc = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = nc;
                            pac.Proxy = wp;
                        }

                        CFDIInvoiceOneTest.IOAcuseTimbradoCfdi resutado = null;
                        // The test service is called with the same UserName and Password, and its
                        // result is handled exactly like the production one.
                        resutado = pac.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                        if (resutado != null)
                        {
                            if (!string.IsNullOrEmpty(resutado.Xml))
                            {
                                cfd.CFDXML = resutado.Xml;
                            }
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fH.GetTimbreFiscalDigital(cfd.CFDXML);

                // Any reply that left CFDXML without a stamp ends here with a fixed message
                // instead of the returned XML.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }


            }
            catch (Exception ex)
            {
                throw ex;
            }

            return cfd;
        }
    }
}
