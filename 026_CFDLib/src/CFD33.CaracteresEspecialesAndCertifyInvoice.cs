/*
 * Cleans the text fields of a CFDI 3.3 Comprobante and sends its XML to one of several stamping
 * web services, returning the CfdEntity with the stamped XML and its parsed TimbreFiscalDigital.
 * VerificaCaracteresEspeciales walks the invoice tree and rewrites its strings in place through
 * EliminaCaracteresEspeciales. Each CertifyInvoiceWith method follows one order: in production it
 * checks PuedeTimbrar, changes "utf-8" to "UTF-8" in cfd.CFDXML, calls the test or production
 * client chosen by EnProduccion, and stores the reply in cfd.CFDXML. It then extracts the stamp
 * with FacturaHandler and, in production with SendToMinetra set, records the result through
 * RegistraCFDI. The caller's cfd object is read and overwritten, two of the methods pass data
 * through temporary files in the working directory, and every exception except a file-cleanup
 * failure reaches the caller.
 */
using System;
using System.IO;
using System.Net;
using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
///1. PUERTO DE TIMBRADO EDICOM
using CFDLib.CFDIEdicom;
//2. PUERTO DE TIMBRADO KONESH
using CFDLib.CFDIKonesh;
using CFDLib.CFDIKoneshProductivo;
//3. PUERTO DE TIMBRADO ECODEX
using CFDLib.Ecodex.Test.Timbrado;
using CFDLib.Ecodex.Real.Timbrado;
using System.Text;
//6. PUERTO DE TIMBRADO SOLUCIÓN FACTIBLE
using CFDLib.CFDISolucionFactibleTest;
using CFDLib.CFDISolucionFactible;
using CFDLib.FacturakCFDIService;
//7. PUERTO DE TIMBRADO COMERCIO DIGITAL
using cte_tim5;
//8. PUERTO DE TIMBRADO FACTURE HOY
using CFDLib.CFDI33FactureHoyPruebas;
using CFDLib.com.facturehoy.wsprod3;
//9. PUERTO DE TIMBRADO FACTURA INTELIGENTE
using CFDLib.CFDIFacturaInteligente;
//10. PUERTO DE TIMBRADO INVOICEONE
using CFDLib.CFDIInvoiceOne;
using LORVAVEX.PROCNASA.BusinessLayer;
using System.Diagnostics;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Changes the passed Comprobante in place and returns that same instance, so a caller may
        /// ignore the return value; a null argument returns null. Emisor is guarded, but Receptor
        /// is dereferenced without a check, so a Comprobante without a Receptor throws
        /// NullReferenceException.
        /// </summary>
        public Comprobante VerificaCaracteresEspeciales(Comprobante Comprobante, ConfiguracionEntity configuracion)
        {
            if (Comprobante == null) return null;
            // Version, NoCertificado and Certificado are cleaned without a null check;
            // EliminaCaracteresEspeciales returns null or empty input unchanged, so a null value
            // stays null.
            Comprobante.Version = EliminaCaracteresEspeciales(Comprobante.Version);
            if (Comprobante.Serie != null)
                Comprobante.Serie = EliminaCaracteresEspeciales(Comprobante.Serie);
            if (Comprobante.Folio != null)
                Comprobante.Folio = EliminaCaracteresEspeciales(Comprobante.Folio);
            Comprobante.NoCertificado = EliminaCaracteresEspeciales(Comprobante.NoCertificado);
            Comprobante.Certificado = EliminaCaracteresEspeciales(Comprobante.Certificado);
            if (Comprobante.CondicionesDePago != null)
                Comprobante.CondicionesDePago = EliminaCaracteresEspeciales(Comprobante.CondicionesDePago);
            if (Comprobante.Confirmacion != null)
                Comprobante.Confirmacion = EliminaCaracteresEspeciales(Comprobante.Confirmacion);
            // Each related CFDI UUID is cleaned in turn; the guard skips a missing
            // CfdiRelacionados node, a missing list or an empty list.
            if (Comprobante.CfdiRelacionados != null && Comprobante.CfdiRelacionados.CfdiRelacionado != null && Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
            {
                foreach (CfdiRelacionado c in Comprobante.CfdiRelacionados.CfdiRelacionado)
                {
                    c.UUID = EliminaCaracteresEspeciales(c.UUID);
                }
            }
            // Emisor is optional here, and within it only Nombre is null-checked; Rfc and
            // RegimenFiscal go through the cleaner as they are.
            if (Comprobante.Emisor != null)
            {
                Comprobante.Emisor.Rfc = EliminaCaracteresEspeciales(Comprobante.Emisor.Rfc);
                if (Comprobante.Emisor.Nombre != null)
                    Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
            }
            // Receptor.Rfc is always cleaned, while Nombre and NumRegIdTrib are optional and only
            // cleaned when present.
            Comprobante.Receptor.Rfc = EliminaCaracteresEspeciales(Comprobante.Receptor.Rfc);
            if (Comprobante.Receptor.Nombre != null)
                Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
            if (Comprobante.Receptor.NumRegIdTrib != null)
                Comprobante.Receptor.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.NumRegIdTrib);
            // Each Concepto has NoIdentificacion, Unidad, Descripcion and CuentaPredial.Numero
            // cleaned, then the same text fields of every nested Parte; Descripcion is passed
            // without a null check because the cleaner returns null unchanged.
            if (Comprobante.Conceptos != null && Comprobante.Conceptos.Concepto != null && Comprobante.Conceptos.Concepto.Count > 0)
            {
                foreach (Concepto c in Comprobante.Conceptos.Concepto)
                {
                    if (c.NoIdentificacion != null)
                        c.NoIdentificacion = EliminaCaracteresEspeciales(c.NoIdentificacion);
                    if (c.Unidad != null)
                        c.Unidad = EliminaCaracteresEspeciales(c.Unidad);
                    c.Descripcion = EliminaCaracteresEspeciales(c.Descripcion);
                    if (c.InformacionAduanera != null && c.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduanera c1 in c.InformacionAduanera)
                        {
                            c1.NumeroPedimento = c1.NumeroPedimento;
                        }
                    }
                    // CuentaPredial.Numero is cleaned only when the CuentaPredial node exists,
                    // since its property is read through that node.
                    if (c.CuentaPredial != null)
                        c.CuentaPredial.Numero = EliminaCaracteresEspeciales(c.CuentaPredial.Numero);
                    // Parte entries are optional per concept; for each one NoIdentificacion,
                    // Unidad and Descripcion are cleaned only when non-null.
                    if (c.Parte != null && c.Parte.Count > 0)
                    {
                        foreach (Parte c1 in c.Parte)
                        {
                            if (c1.NoIdentificacion != null)
                                c1.NoIdentificacion = EliminaCaracteresEspeciales(c1.NoIdentificacion);
                            if (c1.Unidad != null)
                                c1.Unidad = EliminaCaracteresEspeciales(c1.Unidad);
                            if (c1.Descripcion != null)
                                c1.Descripcion = EliminaCaracteresEspeciales(c1.Descripcion);
                            if (c1.InformacionAduanera != null && c1.InformacionAduanera.Count > 0)
                            {
                                foreach (InformacionAduanera c2 in c1.InformacionAduanera)
                                {
                                    c2.NumeroPedimento = c2.NumeroPedimento;
                                }
                            }
                        }
                    }
                }
            }
            // Returns the instance received, now holding the cleaned strings.
            return Comprobante;
        }
        /// <summary>
        /// Appends a trimmed value to the shared _fields list, ignoring null and empty input. A
        /// whitespace-only value passes the check and is stored as an empty string, since "
        /// ".Trim() gives "".
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
            {
                _fields.Add(field.Trim());
            }
        }
        /// <summary>
        /// Este método se invoca para eliminar caracteres especiales de la cadena original, ya que nos dan error en la certificación
        /// </summary>
        /// <param name="Field"></param>
        /// <returns></returns>
        private string EliminaCaracteresEspeciales(string Field)
        {
            // Null and empty input are returned as is, so callers need not guard optional fields.
            if (!string.IsNullOrEmpty(Field))
            {
                // Pipe characters are removed outright rather than turned into spaces, as the
                // cadena original uses | as its field separator.
                Field = Field.Replace("|", "");
                // Tab, vertical tab (11), line feed (10), carriage return (13), form feed (12) and
                // NUL (0) each become a space, so words that were on separate lines stay
                // separated.
                Field = Field.Replace("\t", " ");
                Field = Field.Replace((char)11, (char)32);
                Field = Field.Replace((char)10, (char)32);
                Field = Field.Replace((char)13, (char)32);
                Field = Field.Replace((char)12, (char)32);
                Field = Field.Replace((char)00, (char)32);
                // Trim runs after the replacements so control characters at either end, now
                // spaces, are removed as well.
                Field = Field.Trim();
                // One Replace pass only halves a run of spaces: four spaces become two, which need
                // a second pass to become one. Example: "a|b\t\nc" becomes "ab  c" after the
                // replacements, then "ab c" after this loop.
                while (Field.Contains("  "))
                {
                    Field = Field.Replace("  ", " ");
                }
            }
            return Field;
        }
        /// <summary>
        /// Zips the XML, sends the zip bytes to the stamping service, and unzips the returned bytes
        /// into the stamped XML, using files in the current directory for each step.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();
                // In production a cancelled Comprobante skips the PuedeTimbrar check; in test mode
                // the check is never made.
                if (EnProduccion && !Comprobante.IsCancelled && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                // File names come from issuer RFC, serie and folio, and the empty prefix leaves
                // them relative to the process's current directory. Example: Rfc "AAA010101AAA",
                // Serie "A", Folio "15" gives AAA010101AAA_CFDI_A15.zip holding
                // AAA010101AAA_CFDI_A15.xml, and the reply is saved as
                // AAA010101AAA_Signed_CFDI_A15.zip.
                string prefix = "";
                string zip_name = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string zip_result = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string zip_path = string.Format("{0}{1}.zip", prefix, zip_name);
                string cfdi_path = string.Format("{0}.xml", zip_name);
                string cfdi_path_order = string.Format("{0}{1}.zip", prefix, zip_result);
                string cfdi_path_result = string.Format("{0}.xml", zip_result);

                // String.Replace changes every "utf-8" in the document text, not only the one in
                // the XML declaration.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // When CompressCFDI returns false nothing is sent, and the unstamped XML goes on
                // to GetTimbreFiscalDigital.
                if (CompressCFDI(cfdi_path, cfd.CFDXML.Trim(), zip_path))
                {
                    byte[] file_to_send = GetFileAsByteArray(zip_path);
                    using (CFDiService ws_cfdi = new CFDiService())
                    {
                        byte[] cfdi_resultv4;
                        if (EnProduccion)
                        {
                            // A proxy is set only when IsProxy is on; the port goes through
                            // Convert.ToInt16, which throws OverflowException for values above
                            // 32767.
                            if (Configuration.IsProxy)
                            {
                                var credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                var proxy = new WebProxy(Configuration.ProxyServer, System.Convert.ToInt16(Configuration.ProxyPort));
                                proxy.Credentials = credentials;
                                ws_cfdi.Proxy = proxy;
                            }
                            // getCfdi is the production operation; both branches pass the same
                            // UserName, Password and zip bytes.
                            cfdi_resultv4 = ws_cfdi.getCfdi(UserName, Password, file_to_send);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                var credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                var proxy = new WebProxy(Configuration.ProxyServer, System.Convert.ToInt16(Configuration.ProxyPort));
                                proxy.Credentials = credentials;
                                ws_cfdi.Proxy = proxy;
                            }
                            // getCfdiTest is the test operation, with the same arguments as the
                            // production call.
                            cfdi_resultv4 = ws_cfdi.getCfdiTest(UserName, Password, file_to_send);
                        }


                        // The reply bytes are saved as a zip, and the path returned by
                        // DecompressCFDI replaces cfdi_path_result, so the cleanup below deletes
                        // the file that was actually read.
                        WriteFile(cfdi_path_order, cfdi_resultv4);
                        cfdi_path_result = DecompressCFDI(cfdi_path_order);
                        cfd.CFDXML = ReadTextFile(cfdi_path_result);
                    }
                }

                // This method makes no UUID check after parsing; the stamp is taken from whatever
                // XML is now in cfd.CFDXML.
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                // Deletion failures are only printed to the console, so a leftover file does not
                // abort the method after stamping has succeeded.
                try
                {
                    if (File.Exists(zip_path)) File.Delete(zip_path);
                    if (File.Exists(cfdi_path)) File.Delete(cfdi_path);
                    if (File.Exists(cfdi_path_order)) File.Delete(cfdi_path_order);
                    if (File.Exists(cfdi_path_result)) File.Delete(cfdi_path_result);
                }
                catch (Exception exp)
                {
                    Console.WriteLine(exp.Message);
                }

                // Registration happens only in production with SendToMinetra set, and only after
                // stamping and parsing did not throw.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Sends the XML text and receives the stamped XML text; token, user, password and account
        /// all come from the Konesh_ settings in the configuration.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // The test and production clients are separate generated classes in different
                // namespaces, with the same get signature.
                if (!EnProduccion)
                {
                    using (CFDLib.CFDIKonesh.TimbradorIntegradores ws_cfdi = new CFDLib.CFDIKonesh.TimbradorIntegradores())
                    {
                        if (!EnProduccion)
                            cfd.CFDXML = ws_cfdi.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }
                else
                if (EnProduccion)
                {
                    using (CFDLib.CFDIKoneshProductivo.TimbradorIntegradores ws_cfdi = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                            cfd.CFDXML = ws_cfdi.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }
                // An empty UUID means the reply is not a stamped document, so the whole reply text
                // is thrown as the exception message to surface what the service returned.
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Stamps through CreateToken and CreateTimbre instead of calling a client here.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodex(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                ///Number for procedure purchase
                var ramdom = new Random();
                // Random.Next gives a non-negative int that identifies this request; the same
                // value goes to CreateToken and CreateTimbre so the token and the stamping request
                // match. The token is created before the PuedeTimbrar check.
                var procedure = ramdom.Next();

                /// Token
                var procedureKey = CreateToken(Comprobante.Emisor.Rfc, procedure, Configuration.IdIntegrator, "", EnProduccion);

                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // CreateTimbre's result replaces the XML and is parsed next, with no UUID check in
                // this method.
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, procedure, Configuration.IdIntegrator, procedureKey, EnProduccion);

                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (EnProduccion && Configuration.SendToMinetra)

                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Calls the stamping service's TimbraXML directly, logging a step entry to the Windows
        /// event log before and after the call.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodexEx(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                ///Number for procedure purchase
                var ramdom = new Random();
                // The request number is held as a long because TimbraXML takes it by ref, so the
                // service may change it.
                long procedure = ramdom.Next();
                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                string PuertoTimbrado;
                string usuario;

                // The last placeholder is always the fixed text "00:00:00"; date and time use
                // dd/MM/yyyy and HH:mm:ss from the local clock.
                var error = string.Format(
                    "Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}",
                    Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"),
                    "00:00:00");
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(error, "Facturak",
                    EventLogEntryType.Information, "Application");
                // The strings passed to TimbradoClient name client endpoint configurations, so a
                // matching endpoint entry must exist in the application's configuration.
                // Production sends the Base64 of a fixed integrator id as the user, and test mode
                // sends the Base64 of the issuer RFC.
                if (EnProduccion)
                {
                    PuertoTimbrado = "PuertoTimbradoReal";
                    usuario = EncodeTo64("YOUR_ECODEX_INTEGRATOR_ID");
                    using (var ws = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient(PuertoTimbrado))
                    {
                        var usr = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML() { DatosXML = cfd.CFDXML };
                        // ComprobanteXML is passed by ref and the service puts the stamped
                        // document into its DatosXML, which is copied back into cfd.CFDXML on the
                        // next line.
                        var adv = ws.TimbraXML(usuario, ref usr, Comprobante.Emisor.Rfc, ref procedure);
                        cfd.CFDXML = usr.DatosXML;
                    }
                }
                else
                {
                    PuertoTimbrado = "PuertoTimbradoTest";
                    usuario = EncodeTo64(Comprobante.Emisor.Rfc);
                    using (var ws = new CFDLib.Ecodex.Test.Timbrado.TimbradoClient(PuertoTimbrado))
                    {
                        var usr = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML() { DatosXML = cfd.CFDXML };
                        var adv = ws.TimbraXML(usuario, ref usr, Comprobante.Emisor.Rfc, ref procedure);
                        cfd.CFDXML = usr.DatosXML;
                    }
                }
                error = string.Format(
                    "Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}",
                    Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"),
                    "00:00:00");
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(error, "Facturak",
                    EventLogEntryType.Information, "Application");

                // As in the other Ecodex method, no UUID check follows the parsing.
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
                }
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Sends the XML as UTF-8 bytes and takes back stamped bytes; test mode uses a fixed test
        /// account and production uses UsuarioPAC and PasswordPAC from the configuration.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSolucionFactible(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    var fileBytes = Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactibleTest.Timbrado ws_cfdi = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {
                        var respCFDI = ws_cfdi.timbrar("testing@solucionfactible.com", "YOUR_TEST_PASSWORD", fileBytes, false, true);
                        // Only the first element of resultados is read. Success needs non-null
                        // cfdiTimbrado bytes, which are decoded as UTF-8; otherwise that result's
                        // mensaje, or the top-level mensaje when results are missing, becomes the
                        // exception text.
                        if (respCFDI.resultados != null && respCFDI.resultados[0] != null)
                        {
                            var respCFDITimbre = respCFDI.resultados;
                            if (respCFDITimbre[0].cfdiTimbrado != null)
                                cfd.CFDXML = Encoding.UTF8.GetString(respCFDITimbre[0].cfdiTimbrado);
                            else
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", respCFDITimbre[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", respCFDI.mensaje));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    var fileBytes = Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactible.Timbrado ws_cfdi = new CFDLib.CFDISolucionFactible.Timbrado())
                    {
                        var respCFDI = ws_cfdi.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, fileBytes, false, true);
                        // Same reply handling as the test branch: the first result's bytes, or an
                        // exception carrying the service's message.
                        if (respCFDI.resultados != null && respCFDI.resultados[0] != null)
                        {
                            var respCFDITimbre = respCFDI.resultados;
                            if (respCFDITimbre[0].cfdiTimbrado != null)
                                cfd.CFDXML = Encoding.UTF8.GetString(respCFDITimbre[0].cfdiTimbrado);
                            else
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", respCFDITimbre[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", respCFDI.mensaje));
                        }
                    }
                }
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                // A decoded reply without a UUID is thrown as the exception message, in the same
                // way as the other providers.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }


                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Calls the cte_tim5.T5 wrapper twice: timbrarV5 acts as the gate, and timbrarV5Xml
        /// produces the stamped XML.
        /// </summary>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                string prefix = "";
                string zip_name = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string zip_path = string.Format("{0}{1}.xml", prefix, zip_name);

                // The T5 instance is built from the environment flag and the caller's credentials,
                // and exposes the host, user and password later read back as Thost, Tusr and
                // Tpass.
                cte_tim5.T5 timbrado = new cte_tim5.T5(EnProduccion, UserName, Password);

                int intnroTimbresDisponibles;
                string strCodigoError;
                string strError;
                string strArchivoAsociado;
                string strArchivoAsociado64;
                int intAno;
                string strMes;
                string strDia;
                DateTime dtFechaCertificacion;
                string strFilesBase64;
                timbrado.timbrarV5(timbrado.Thost, timbrado.Tusr, timbrado.Tpass, "XML", cfd.CFDXML, "facturacion@empresa.example", out intnroTimbresDisponibles, out strError, out strCodigoError, out strArchivoAsociado, out intAno, out strMes, out dtFechaCertificacion, out strArchivoAsociado64, out strDia, out strFilesBase64);

                // Only an exact empty error string counts as success; a null strError differs from
                // "" and leads to the exception branch.
                if (strError == "")
                {
                    // The second call reuses the same out variables, so strArchivoAsociado now
                    // holds this call's result, which becomes the new XML.
                    cte_tim5.T5.timbrarV5Xml(timbrado.Thost, timbrado.Tusr, timbrado.Tpass, "XML", cfd.Xml, "facturacion@empresa.example", "", out intnroTimbresDisponibles, out strError, out strArchivoAsociado, out strMes, out intAno, out strCodigoError);
                    cfd.CFDXML = strArchivoAsociado;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", strError));
                }
                // If the returned text holds no stamp, the UUID check throws with that text as the
                // message.
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// The service answers with a string array: elements 0 to 2 must all equal string.Empty,
        /// since a null element fails that test, and element 3 must be non-empty to be taken as the
        /// stamped XML.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD ws_cfdi = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] respCFDI = new string[5];
                        // Test mode calls TimbrarCFDIPrueba with fixed demo credentials; the array
                        // built on the line above is replaced by the reply.
                        respCFDI = ws_cfdi.TimbrarCFDIPrueba("DEMO100316I55", "YOUR_TEST_PASSWORD", cfd.CFDXML);
                        if (respCFDI != null && respCFDI[0] == string.Empty && respCFDI[1] == string.Empty && respCFDI[2] == string.Empty)
                        {
                            var respCFDiTimbre = respCFDI;
                            if (respCFDiTimbre[3] != null && respCFDiTimbre[3] != string.Empty) cfd.CFDXML = respCFDiTimbre[3];
                            else
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", respCFDiTimbre[1]));
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", respCFDI[1]));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD ws_cfdi = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] respCFDI = new string[5];
                        // Production passes Serie.Trim() joined to Folio as a reference, e.g.
                        // Serie "A " with Folio "15" gives "A15"; a null Serie throws
                        // NullReferenceException.
                        respCFDI = ws_cfdi.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, string.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));
                        if (respCFDI != null && respCFDI[0] == string.Empty && respCFDI[1] == string.Empty && respCFDI[2] == string.Empty)
                        {
                            var respCFDiTimbre = respCFDI;
                            if (respCFDiTimbre[3] != null && respCFDiTimbre[3] != string.Empty)
                                cfd.CFDXML = respCFDiTimbre[3];
                            else
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", respCFDiTimbre[1]));
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", respCFDI[1])); //1.- CÓDIGO ERROR; 2.- MENSAJE ERROR; 3.- N° CERTIFICADO DIGITALES UTILIZADOS EN EL PAC; 4.- TFD TIMBRADO (en base64)","5.- Qr (imagen)";
                        }
                    }
                }

                // Even after a non-empty element 3, the UUID check confirms the returned text is a
                // stamped document.
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente.");

            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Sends the XML bytes with a fixed per-environment request key, and writes the returned
        /// bytes to a file to read them back as text.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFactureHoy(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();

                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // The result file name follows the signed name used elsewhere in this class, e.g.
                // AAA010101AAA_Signed_CFDI_A15.xml, relative to the current directory.
                string zip_name = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string cfdi_path_result = string.Format("{0}.xml", zip_name);
                int reqKey = 0;
                byte[] cfdi_result;

                if (!EnProduccion)
                {
                    reqKey = 5906390;
                    using (CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33 ws_cfdi = new CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        // Test mode sends cfd.Xml as the caller supplied it, without rebuilding it
                        // from the normalized CFDXML.
                        var respCFDI = ws_cfdi.EmitirTimbrar("AAA010101AAA.Test.User", "YOUR_TEST_PASSWORD", reqKey, cfd.Xml); //reqKey=RETURN DE PROCEDUREPUUCHACE EN MINETRA_FACTURAK
                        if (!respCFDI.isError)
                        {
                            cfdi_result = respCFDI.XML;
                            WriteFile(cfdi_path_result, cfdi_result);
                            cfd.CFDXML = ReadTextFile(cfdi_path_result);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", respCFDI.message));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    reqKey = 90767303;
                    // The production client is not in a using block; the finally below disposes it
                    // on both success and failure.
                    CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33 ws_cfdi = new CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33();
                    try
                    {
                        // cfd.Xml is rebuilt from the normalized CFDXML as UTF-8 bytes, so the
                        // bytes sent match the text just edited.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

                        var respCFDI =
                            ws_cfdi.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, reqKey,
                                cfd.Xml);
                        if (!respCFDI.isError)
                        {
                            cfdi_result = respCFDI.XML;
                            WriteFile(cfdi_path_result, cfdi_result);
                            cfd.CFDXML = ReadTextFile(cfdi_path_result);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}",
                                respCFDI.message));
                        }
                    }
                    finally
                    {
                        ws_cfdi.Dispose();
                    }
                }

                // The temporary file is deleted only after the UUID check passes, so a failed
                // check leaves it on disk.
                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                try
                {
                    if (File.Exists(cfdi_path_result)) File.Delete(cfdi_path_result);
                }
                catch (Exception exp)
                {
                    Console.WriteLine(exp.Message);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;
        }
        /// <summary>
        /// Sends the XML text and reads the stamped XML from the acknowledgment's Xml property,
        /// with the same proxy setup as the zip-based method.
        /// </summary>
        public CfdEntity CertifyInvoiceWithInvoiceOne(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var objFactura = new FacturaHandler();

                // As in the zip-based method, a cancelled Comprobante skips the PuedeTimbrar check
                // in production.
                if (EnProduccion && !Comprobante.IsCancelled && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (var ws_cfdi = new TimbreCFDI())
                {
                    IOAcuseTimbradoCfdi cfdi_result = null;
                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            var credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            var proxy = new WebProxy(Configuration.ProxyServer, System.Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            ws_cfdi.Proxy = proxy;
                        }
                        // ObtenerCFDI is the production operation and ObtenerCFDIPrueba the test
                        // one, both with the caller's credentials.
                        cfdi_result = ws_cfdi.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            var credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            var proxy = new WebProxy(Configuration.ProxyServer, System.Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            ws_cfdi.Proxy = proxy;
                        }
                        cfdi_result = ws_cfdi.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // A null result or an empty Xml leaves the unstamped input in cfd.CFDXML,
                    // which the UUID check below turns into an exception with a fixed message.
                    if (cfdi_result != null && !string.IsNullOrEmpty(cfdi_result.Xml))
                        cfd.CFDXML = cfdi_result.Xml;
                }

                cfd.TimbreFiscalDigital = objFactura.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");

            }
            catch (Exception exc)
            {
                throw exc;
            }

            return cfd;

        }
        /// <summary>
        /// Returns true or throws. When SendToMinetra is false it returns true without contacting
        /// the service.
        /// </summary>
        public bool PuedeTimbrar(Comprobante comprobante, bool SendToMinetra)
        {
            string strResult = "";

            try
            {

                if (SendToMinetra)
                {
                    // The service client is created on first use and kept in a field, so later
                    // calls on the same CFD33 object reuse it.
                    if (m_FacturakCFDIService == null)
                        m_FacturakCFDIService = new Service();

                    // An empty reply means stamping is allowed, and any non-empty reply is taken
                    // as the reason it is not.
                    strResult = m_FacturakCFDIService.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch { }

            // A refusal reason is rethrown with a "FacturakCFDIService:" prefix so callers see it
            // as an exception rather than a false result.
            if (!string.IsNullOrEmpty(strResult))
                throw new Exception(string.Format("FacturakCFDIService: {0}", strResult));

            return true;
        }
    }
}
