/*
 * Prepares CFDI 3.3 invoice data and sends the finished XML to an external stamping service, then
 * reads the digital tax stamp back out of the reply. VerificaCaracteresEspeciales cleans the text
 * fields of a Comprobante in place, using EliminaCaracteresEspeciales for each field. Each
 * CertifyInvoiceWith method starts from XML already serialized into cfd.CFDXML. It runs the
 * PuedeTimbrar gate in production, uppercases the encoding name and calls one provider in test or
 * production mode. It then replaces cfd.CFDXML with the stamped reply, parses the stamp with
 * FacturaHandler.GetTimbreFiscalDigital, and calls RegistraCFDI only in production with
 * SendToMinetra set.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml;
using System.IO;
using System.Data;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace CFDLib
{
    public partial class CFD33
    {
        #region "Public Methods"

        /// <summary>
        /// Cleans the invoice's text fields in place and returns the same instance, so the return
        /// value is optional for callers; a null Comprobante comes back as null. Optional fields
        /// are null-checked first, while Version, NoCertificado, Certificado and similar required
        /// fields go straight to EliminaCaracteresEspeciales, which returns null or empty input
        /// unchanged.
        /// </summary>
        public Comprobante VerificaCaracteresEspeciales(Comprobante Comprobante, ConfiguracionEntity configuracion)
        {
            if (Comprobante != null)
            {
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
                // Related UUIDs are cleaned only when both the relation block and its list exist
                // and the list has entries.
                if (Comprobante.CfdiRelacionados != null)
                {
                    if ((Comprobante.CfdiRelacionados.CfdiRelacionado != null) && (Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0))
                    {
                        foreach (var item in Comprobante.CfdiRelacionados.CfdiRelacionado)
                        {
                            item.UUID = EliminaCaracteresEspeciales(item.UUID);
                        }
                    }
                }
                // Emisor fields are cleaned only when Emisor exists; Nombre is optional, while Rfc
                // and RegimenFiscal need no check because the cleaner tolerates null.
                if (Comprobante.Emisor != null)
                {
                    Comprobante.Emisor.Rfc = EliminaCaracteresEspeciales(Comprobante.Emisor.Rfc);
                    if (Comprobante.Emisor.Nombre != null)
                    {
                        Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    }
                    Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                }
                // Receptor has no null guard, unlike Emisor, so a Comprobante without a Receptor
                // throws NullReferenceException here.
                Comprobante.Receptor.Rfc = EliminaCaracteresEspeciales(Comprobante.Receptor.Rfc);
                if (Comprobante.Receptor.Nombre != null)
                {
                    Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
                }
                if (Comprobante.Receptor.NumRegIdTrib != null)
                {
                    Comprobante.Receptor.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.NumRegIdTrib);
                }
                // Verifica los campos encadenados dentro del Concepto
                if (Comprobante.Conceptos != null)
                {
                    // Verifica los campos encadenados dentro del Concepto
                    if ((Comprobante.Conceptos.Concepto != null) && (Comprobante.Conceptos.Concepto.Count > 0))
                    {
                        // Each Concepto is cleaned together with its CuentaPredial number and
                        // every nested Parte entry.
                        foreach (Concepto item in Comprobante.Conceptos.Concepto)
                        {
                            if (item.NoIdentificacion != null)
                            {
                                item.NoIdentificacion = EliminaCaracteresEspeciales(item.NoIdentificacion);
                            }
                            if (item.Unidad != null)
                            {
                                item.Unidad = EliminaCaracteresEspeciales(item.Unidad);
                            }
                            // Descripcion is not null-checked, because the cleaner returns null
                            // unchanged.
                            item.Descripcion = EliminaCaracteresEspeciales(item.Descripcion);
                            if (item.InformacionAduanera != null)
                            {
                                if (item.InformacionAduanera.Count > 0)
                                {
                                    foreach (var ia in item.InformacionAduanera)
                                    {
                                        ia.NumeroPedimento = ia.NumeroPedimento;
                                    }

                                }
                            }
                            // CuentaPredial is optional per Concepto; only its Numero is cleaned.
                            if (item.CuentaPredial != null)
                            {
                                item.CuentaPredial.Numero = EliminaCaracteresEspeciales(item.CuentaPredial.Numero);
                            }
                            // Parte entries follow the same rules as their Concepto, except that
                            // Descripcion is null-checked here as well.
                            if (item.Parte != null)
                            {
                                if (item.Parte.Count > 0)
                                {
                                    foreach (var p in item.Parte)
                                    {
                                        if (p.NoIdentificacion != null)
                                        {
                                            p.NoIdentificacion = EliminaCaracteresEspeciales(p.NoIdentificacion);
                                        }
                                        if (p.Unidad != null)
                                        {
                                            p.Unidad = EliminaCaracteresEspeciales(p.Unidad);
                                        }
                                        if (p.Descripcion != null)
                                        {
                                            p.Descripcion = EliminaCaracteresEspeciales(p.Descripcion);
                                        }
                                        if (p.InformacionAduanera != null)
                                        {
                                            if (p.InformacionAduanera.Count > 0)
                                            {
                                                foreach (var ia in p.InformacionAduanera)
                                                {
                                                    ia.NumeroPedimento = ia.NumeroPedimento;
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
            // The object returned is the instance passed in, now modified; no copy is made.
            return Comprobante;
        }

        #endregion "Public Methods"

        #region "Form data xml"

        /// <summary>
        /// Appends a trimmed value to the shared _fields list and skips null or empty strings. A
        /// whitespace-only value passes the check and is added as an empty string after Trim.
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
                _fields.Add(field.Trim());
        }

        /// <summary>
        /// Returns null and empty input unchanged. Otherwise it removes every pipe, turns tab,
        /// vertical tab, line feed, carriage return, form feed and NUL into spaces, trims, and
        /// collapses runs of spaces. Pipes are dropped rather than replaced because they delimit
        /// fields in the CFDI original chain.
        /// </summary>
        private string EliminaCaracteresEspeciales(string Field)
        {
            if (!string.IsNullOrEmpty(Field))
            {
                Field = Field.Replace("|", "");
                Field = Field.Replace("\x0009", " "); //Tabulado
                Field = Field.Replace("\x000B", " "); //Tabulado Vertical
                Field = Field.Replace("\x000A", " "); //Salto de Linea(Line Feed)
                Field = Field.Replace("\x000D", " "); //Retorno de Carro
                Field = Field.Replace("\x000C", " "); //Salto de Pagina(Form Feed)
                Field = Field.Replace("\x0000", " "); //Caracter Nulo
                // Trimming comes after the control characters become spaces, so a leading tab or
                // trailing newline is removed as well.
                Field = Field.Trim();
                // One Replace pass turns three spaces into two, so the loop repeats until no
                // double space remains. Example: two spaces, "A|B", tab, "C", CR, LF, " D "
                // becomes "  AB C   D ", then trims to "AB C   D", then collapses to "AB C D".
                while (Field.Contains("  "))
                    Field = Field.Replace("  ", " ");
            }
            return Field;
        }

        #endregion "Form data xml"

        #region "CertifyInvoice"

        /// <summary>
        /// Uses files and a zip round trip. It zips the XML to a local file, sends the zip bytes to
        /// the service, and writes the signed zip back to disk. It then extracts that zip and reads
        /// the stamped XML from the extracted file. Cancelled comprobantes skip the PuedeTimbrar
        /// gate and reach the service even in production.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if (!Comprobante.IsCancelled)
                {
                    // Test mode never consults PuedeTimbrar. A production refusal returns null
                    // before any file is written, so callers must check for null before using the
                    // result.
                    if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                    {
                        return null;
                    }
                }

                // DirFolder is empty, so every path below is relative to the process's current
                // working directory. With Rfc ABC010101XYZ, Serie A and Folio 15, the request zip
                // is ABC010101XYZ_CFDI_A15.zip holding ABC010101XYZ_CFDI_A15.xml, and the reply
                // zip is ABC010101XYZ_Signed_CFDI_A15.zip.
                string DirFolder = "";
                string FileNameCfdi = String.Format("{0}_CFDI_{1}{2}",
                    Comprobante.Emisor.Rfc,
                    cfd.Serie,
                    cfd.Folio);
                string FileNameSignedCfdi = String.Format("{0}_Signed_CFDI_{1}{2}",
                    Comprobante.Emisor.Rfc,
                    cfd.Serie,
                    cfd.Folio);

                string FileNameZipCfdi = String.Format("{0}{1}.zip",
                    DirFolder,
                    FileNameCfdi);

                string FileNameXmlCfdi = String.Format("{0}.xml",
                    FileNameCfdi);

                string FileNameZipCfdiTemporal = String.Format("{0}{1}.zip",//With Source path
                    DirFolder,
                    FileNameSignedCfdi);

                string FileNameXmlCfdiTemporal = String.Format("{0}.xml",
                    FileNameSignedCfdi);

                // Every lowercase "utf-8" in the text is uppercased, not only the one in the XML
                // declaration. Trim removes whitespace that would otherwise sit before the
                // declaration.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // When CompressCFDI reports failure, the service is never called. cfd.CFDXML then
                // stays the unsigned XML, and the stamp parse below runs on it.
                if (CompressCFDI(FileNameXmlCfdi, cfd.CFDXML.Trim(), FileNameZipCfdi))
                {
                    // The whole zip is read into memory and sent as the request body.
                    byte[] CfdiZip = GetFileAsByteArray(FileNameZipCfdi);

                    // Both branches apply the same optional proxy and differ only in calling
                    // getCfdi or getCfdiTest. ProxyPort goes through Convert.ToInt16, so a port
                    // above 32767 throws OverflowException.
                    using (CFDIEdicom.CFDiService service = new CFDIEdicom.CFDiService())
                    {
                        byte[] CfdiSigned;
                        if (EnProduccion)
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential credentialCache = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                proxy.Credentials = credentialCache;
                                service.Proxy = proxy;
                            }

                            CfdiSigned = service.getCfdi(UserName, Password, CfdiZip);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential credentialCache = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                proxy.Credentials = credentialCache;
                                service.Proxy = proxy;
                            }
                            CfdiSigned = service.getCfdiTest(UserName, Password, CfdiZip);
                        }

                        // The reply bytes are written as a zip. DecompressCFDI returns the name of
                        // the file it extracted, and that name replaces FileNameXmlCfdiTemporal so
                        // the cleanup deletes the file actually created.
                        WriteFile(FileNameZipCfdiTemporal, CfdiSigned);

                        FileNameXmlCfdiTemporal = DecompressCFDI(FileNameZipCfdiTemporal);

                        // From here on, cfd.CFDXML holds the provider's stamped document instead
                        // of the request.
                        cfd.CFDXML = ReadTextFile(FileNameXmlCfdiTemporal);
                    }
                }

                // The stamp is read from whatever cfd.CFDXML now holds, which is the provider's
                // reply when the round trip ran.
                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);

                // Deletion is best effort: failures are only printed to the console, so a locked
                // file never turns a completed stamp into an error.
                try
                {
                    if (File.Exists(FileNameZipCfdi))
                    {
                        File.Delete(FileNameZipCfdi);
                    }
                    if (File.Exists(FileNameXmlCfdi))
                    {
                        File.Delete(FileNameXmlCfdi);
                    }
                    if (File.Exists(FileNameZipCfdiTemporal))
                    {
                        File.Delete(FileNameZipCfdiTemporal);
                    }
                    if (File.Exists(FileNameXmlCfdiTemporal))
                    {
                        File.Delete(FileNameXmlCfdiTemporal);
                    }
                }
                catch (Exception ex)
                {
                    // Log
                    Console.WriteLine(ex.Message);
                }
                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
                {
                    // Registration only happens in production with SendToMinetra set, and only
                    // after the stamp has been parsed.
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
        /// Sends the XML string directly, without temporary files, to one of two generated clients
        /// chosen by EnProduccion. Both clients receive the token, user, password and account
        /// fields of the configuration rather than the UserName and Password parameters. An empty
        /// UUID after parsing throws with the whole reply as the message, so the caller sees
        /// exactly what the service returned.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // The inner EnProduccion checks repeat the outer ones, so exactly one client is
                // created and called per invocation.
                if (!EnProduccion)
                {
                    using (CFDIKonesh.TimbradorIntegradores service = new CFDIKonesh.TimbradorIntegradores())
                    {
                        if (!EnProduccion)
                        {
                            // The reply string replaces the request XML outright; no file or byte
                            // conversion is involved.
                            cfd.CFDXML = service.@get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                        }
                    }
                }
                if (EnProduccion)
                {
                    using (CFDIKoneshProductivo.TimbradorIntegradores service = new CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                        {
                            cfd.CFDXML = service.@get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);

                // Parsing alone does not prove success, so a missing UUID is treated as a failed
                // stamp.
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
                {
                    // This runs only after the UUID check has passed; the last argument tags the
                    // record with the provider name.
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Obtains a token through CreateToken and the stamped XML through CreateTimbre. Both calls
        /// get the same random number and the IdIntegrator value, so that number must be generated
        /// once and passed unchanged to both. CreateToken runs before the PuedeTimbrar gate, so a
        /// refused production call has still executed it.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodex(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // Create a token ecodex
                long LongNumber = new Random().Next();
                string Token = CreateToken(Comprobante.Emisor.Rfc, LongNumber, Configuration.IdIntegrator, "", EnProduccion);

                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // CreateTimbre returns the complete replacement XML, which overwrites cfd.CFDXML
                // before the stamp is parsed.
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, LongNumber, Configuration.IdIntegrator, Token, EnProduccion);

                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);

                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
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

        /// <summary>
        /// Calls the generated TimbradoClient for the chosen mode directly and logs an event before
        /// and after the call. The same random number is passed by ref as the transaction value, as
        /// in the token-based variant.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodexEx(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                long LongNumber = new Random().Next();

                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();
                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // The event text carries the folio, the current date, the current time and a fixed
                // 00:00:00 in the last slot; it is written to the Application log as an
                // Information entry.
                string Msg = "Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}";
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format(Msg,
                        Comprobante.Folio,
                        DateTime.Now.ToString("dd/MM/yyyy"),
                        DateTime.Now.ToString("HH:mm:ss"),
                        "00:00:00"),
                        "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                if (EnProduccion)
                {
                    // The client constructor takes this string as the name of an endpoint
                    // configuration, so the application config must define it or construction
                    // throws.
                    string PuertoTimbrado = "PuertoTimbradoReal";
                    string Usuario = EncodeTo64("<ECODEX_INTEGRATOR_ID>");
                    using (Ecodex.Real.Timbrado.TimbradoClient client = new Ecodex.Real.Timbrado.TimbradoClient(PuertoTimbrado))
                    {
                        Ecodex.Real.Timbrado.ComprobanteXML comp = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML() { DatosXML = cfd.CFDXML };
                        // comp and LongNumber are both passed by ref. The service writes the
                        // stamped XML into comp.DatosXML, which the next line reads back.
                        client.TimbraXML(Usuario, ref comp, Comprobante.Emisor.Rfc, ref LongNumber);
                        cfd.CFDXML = comp.DatosXML;
                    }
                }
                else
                {
                    string PuertoTimbrado = "PuertoTimbradoTest";
                    // In test mode the user value is the issuer RFC passed through EncodeTo64,
                    // instead of the fixed integrator value used in production.
                    string Usuario = EncodeTo64(Comprobante.Emisor.Rfc);
                    using (Ecodex.Test.Timbrado.TimbradoClient client = new Ecodex.Test.Timbrado.TimbradoClient(PuertoTimbrado))
                    {
                        Ecodex.Test.Timbrado.ComprobanteXML comp = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML() { DatosXML = cfd.CFDXML };
                        client.TimbraXML(Usuario, ref comp, Comprobante.Emisor.Rfc, ref LongNumber);
                        cfd.CFDXML = comp.DatosXML;
                    }
                }
                // The closing event uses the same layout as the opening one, so the pair brackets
                // the remote call in the log.
                Msg = "Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}";
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format(Msg,
                        Comprobante.Folio,
                        DateTime.Now.ToString("dd/MM/yyyy"),
                        DateTime.Now.ToString("HH:mm:ss"),
                        "00:00:00"),
                        "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);

                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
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

        /// <summary>
        /// Sends the XML as UTF-8 bytes and looks only at the first entry of the reply's resultados
        /// array. Its cfdiTimbrado bytes become the new XML. A missing array or first entry raises
        /// an exception with the reply's mensaje; missing stamped bytes raise one with that entry's
        /// mensaje.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSolucionFactible(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                #region "TEST"
                if (!EnProduccion)
                {
                    // The request is encoded as UTF-8 bytes, matching the UTF-8 declaration set
                    // just above.
                    byte[] srcBytes = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDISolucionFactibleTest.Timbrado service = new CFDISolucionFactibleTest.Timbrado())
                    {
                        // The test branch uses fixed test credentials, while production takes
                        // UsuarioPAC and PasswordPAC from the configuration.
                        CFDISolucionFactibleTest.CFDICertificacion cfdix = service.timbrar("testing@solucionfactible.com", "<SF_TEST_PASSWORD>", srcBytes, false, true);

                        if (cfdix.resultados != null && cfdix.resultados[0] != null)
                        {
                            CFDISolucionFactibleTest.CFDIResultadoCertificacion resultado = cfdix.resultados[0];
                            if (resultado.cfdiTimbrado != null)
                            {
                                // The stamped bytes are decoded as UTF-8, the same encoding used
                                // for the request.
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado.cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", cfdix.mensaje));
                        }
                    }
                }
                #endregion "TEST"

                #region "PRODUCCION"
                if (EnProduccion)
                {
                    byte[] srcBytes = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDISolucionFactible.Timbrado service = new CFDISolucionFactible.Timbrado())
                    {

                        // Production uses the same call shape as the test client; only the client
                        // type and the credentials differ.
                        CFDISolucionFactible.CFDICertificacion cfdix = service.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, srcBytes, false, true);

                        if (cfdix.resultados != null && cfdix.resultados[0] != null)
                        {
                            CFDISolucionFactible.CFDIResultadoCertificacion resultado = cfdix.resultados[0];
                            if (resultado.cfdiTimbrado != null)
                            {
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado.cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", cfdix.mensaje));
                        }
                    }
                }
                #endregion "PRODUCCION"

                // A reply that decoded but has no UUID still fails here, with the whole XML as the
                // exception message.
                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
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

        /// <summary>
        /// Calls the T5 helper twice. timbrarV5 is called first with the string XML. Only when it
        /// leaves tMsg empty is the static timbrarV5Xml called, with cfd.Xml, and its xmlTimbrado
        /// becomes the new XML. Result and Cadena each receive several out values, so only the last
        /// write to each survives, and neither is read afterwards.
        /// </summary>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                string DirFolder = "";
                string FileNameCfdi = String.Format("{0}_CFDI_{1}{2}",
                    Comprobante.Emisor.Rfc, 
                    cfd.Serie, 
                    cfd.Folio);
                string FileNameXmlCfdi = String.Format("{0}{1}.xml",
                DirFolder,
                    FileNameCfdi);
                // T5 is built from the mode flag, the caller's UserName and Password and the CFDI
                // version; its Thost, Tusr and Tpass are passed back into both calls.
                cte_tim5.T5 Tecs = new cte_tim5.T5(EnProduccion, UserName, Password, "3.3");
                int Result;
                string tMsg, xmlTimbrado, xmlCMD, Cadena, sCFDI;
                DateTime tFecha;
                Tecs.timbrarV5(Tecs.Thost, Tecs.Tusr, Tecs.Tpass, "XML", cfd.CFDXML, "timbrado@empresa.example", out Result, out tMsg, out xmlTimbrado, out xmlCMD, out Result,
                    out Cadena, out tFecha, out Cadena, out Cadena, out Cadena);
                // An empty tMsg from the first call is the success signal. Any other text,
                // including null, goes into the exception below.
                if (tMsg == "")
                {
                    cte_tim5.T5.timbrarV5Xml("3.3", Tecs.Thost, Tecs.Tusr, Tecs.Tpass, "XML", cfd.Xml, "timbrado@empresa.example", "", out Result,
                        out tMsg, out xmlTimbrado, out Cadena, out Result, out sCFDI);

                    // The second call's xmlTimbrado replaces the request XML; if it is empty, the
                    // UUID check below throws.
                    cfd.CFDXML = xmlTimbrado;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", tMsg));
                }

                // The UUID check catches a second call that returned no usable stamp, since its
                // own message output is not examined.
                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);

                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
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
        /// The service replies with a string array. Success requires the first three entries to
        /// equal string.Empty and the fourth to be non-empty; that fourth entry becomes the stamped
        /// XML. Otherwise the second entry goes into the exception message. A null in any of the
        /// first three entries counts as failure, because null does not equal string.Empty.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                #region "TEST"
                if (!EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD service = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        // The allocated array is replaced at once by the service reply, so its
                        // length comes from the service, not from this allocation.
                        string[] cfdix = new string[5];
                        cfdix = service.TimbrarCFDIPrueba("DEMO100316I55", "<FI_TEST_PASSWORD>", cfd.CFDXML);

                        if (cfdix != null && cfdix[0] == string.Empty && cfdix[1] == string.Empty && cfdix[2] == string.Empty) // Valida errorNumber
                        {
                            if (cfdix[3] != null && cfdix[3] != string.Empty)
                            {
                                cfd.CFDXML = cfdix[3];
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", cfdix[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", cfdix[1]));
                        }
                    }
                }
                #endregion "TEST"

                #region "PRODUCCION"
                if (EnProduccion)
                {

                    using (CFDLib.CFDIFacturaInteligente.FI_TFD service = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] cfdix = new string[5];

                        // Production also sends a reference made of the trimmed Serie followed by
                        // Folio, so Serie must not be null. With Serie "A " and Folio 15 the
                        // reference is "A15".
                        cfdix = service.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, string.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));

                        if (cfdix != null && cfdix[0] == string.Empty && cfdix[1] == string.Empty && cfdix[2] == string.Empty) // Valida errorNumber
                        {
                            if (cfdix[3] != null && cfdix[3] != string.Empty)
                            {
                                // Only the fourth entry is used; the other entries matter only for
                                // the success test and the error text.
                                cfd.CFDXML = cfdix[3];
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", cfdix[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", cfdix[1]));
                        }
                    }
                }
                #endregion "PRODUCCION"

                // The stamp is parsed from the array's fourth entry, and a missing UUID throws
                // with that XML as the message.
                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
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

        /// <summary>
        /// Receives the stamped XML as bytes and writes them to a temporary file named from the
        /// issuer RFC, Serie and Folio. It reads that file back as text to set cfd.CFDXML. The file
        /// is deleted after the UUID check, and deletion errors are only printed.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFactureHoy(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                string FileNameSignedCfdi = String.Format("{0}_Signed_CFDI_{1}{2}",
                    Comprobante.Emisor.Rfc,
                    cfd.Serie,
                    cfd.Folio);

                // With Rfc ABC010101XYZ, Serie A and Folio 15 the temporary file is
                // ABC010101XYZ_Signed_CFDI_A15.xml in the current working directory.
                string FileNameXmlCfdiTemporal = String.Format("{0}.xml",
                    FileNameSignedCfdi);
                
                // PAC starts at zero and each mode assigns its own value before the call, which
                // passes it as the third argument.
                int PAC = 0;

                #region "TEST"
                if (!EnProduccion)
                {
                    // TEST Parameters
                    PAC = 5906390;                                                                           // Indica el PAC que timbra un test
                    // The test reply is checked for isError, then its stamped XML replaces
                    // cfd.CFDXML, as in production.
                    using (CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33 servicewb = new CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        CFDLib.CFDI33FactureHoyPruebas.wsResponseBO wsResponseBO = servicewb.EmitirTimbrar("AAA010101AAA.Test.User", "<FH_TEST_PASSWORD>", PAC, cfd.Xml);
                        if (wsResponseBO.isError)
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", wsResponseBO.message));
                        }
                        WriteFile(FileNameXmlCfdiTemporal, wsResponseBO.XML);
                        cfd.CFDXML = ReadTextFile(FileNameXmlCfdiTemporal);
                    }
                }
                #endregion "TEST"

                #region "PRODUCCION"
                if (EnProduccion)
                {
                    // Production parameters
                    PAC = 90767303;                                                                           // Indica el PAC que timbra  
                    // This client is not in a using block; the finally below disposes it even when
                    // the call or the error check throws.
                    com.facturehoy.wsprod3.WsEmisionTimbrado33 servicewb = new com.facturehoy.wsprod3.WsEmisionTimbrado33();
                    try
                    {
                        // cfd.Xml is refreshed from the normalized string so the bytes sent match
                        // cfd.CFDXML; after the call the caller still holds these request bytes in
                        // cfd.Xml.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);	
                        com.facturehoy.wsprod3.wsResponseBO wsResponseBO = servicewb.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, PAC, cfd.Xml);
                        if (!wsResponseBO.isError)
                        {

                            byte[] CfdiCertificado = wsResponseBO.XML;

                            // The reply bytes go through a file so that ReadTextFile turns them
                            // into text.
                            WriteFile(FileNameXmlCfdiTemporal, CfdiCertificado);

                            cfd.CFDXML = ReadTextFile(FileNameXmlCfdiTemporal);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", wsResponseBO.message));
                        }
                    }
                    finally
                    {
                        if (servicewb != null)
                        {
                            servicewb.Dispose();
                        }
                    }
                }

                #endregion "PRODUCCION"

                // Both branches arrive here with the provider's reply in cfd.CFDXML; an empty UUID
                // throws with that XML as the message.
                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);
                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // Only the XML file exists for this method, since no zip is involved; removing it
                // is best effort.
                try
                {
                    if (File.Exists(FileNameXmlCfdiTemporal))
                    {
                        File.Delete(FileNameXmlCfdiTemporal);
                    }
                }
                catch (Exception ex)
                {
                    // Log
                    Console.WriteLine(ex.Message);
                }

                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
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

        /// <summary>
        /// Sends the XML string to ObtenerCFDI or ObtenerCFDIPrueba with the caller's UserName and
        /// Password, using the same optional proxy setup as the zip-based method. Cancelled
        /// comprobantes bypass the PuedeTimbrar gate even in production.
        /// </summary>
        public CfdEntity CertifyInvoiceWithInvoiceOne(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Bussines.FacturaHandler fac = new Bussines.FacturaHandler();

                if (!Comprobante.IsCancelled)
                {
                    if ((EnProduccion) && (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra)))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                using (CFDIInvoiceOne.TimbreCFDI service = new CFDIInvoiceOne.TimbreCFDI())
                {
                    CFDIInvoiceOne.IOAcuseTimbradoCfdi cfd_CFD_return = null;
                    if (EnProduccion)
                    {
                        // As elsewhere, ProxyPort must fit a 16-bit signed integer or
                        // Convert.ToInt16 throws OverflowException.
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential credentialCache = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentialCache;
                            service.Proxy = proxy;
                        }
                        cfd_CFD_return = service.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential credentialCache = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxy.Credentials = credentialCache;
                            service.Proxy = proxy;
                        }
                        cfd_CFD_return = service.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // A null reply or empty Xml leaves cfd.CFDXML unstamped. The UUID check below
                    // then raises an exception with a fixed message instead of the reply text.
                    if ((cfd_CFD_return != null) && (!String.IsNullOrEmpty(cfd_CFD_return.Xml)))
                    {
                        cfd.CFDXML = cfd_CFD_return.Xml;
                    }
                }

                cfd.TimbreFiscalDigital = fac.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }
                // optional into database registration
                if ((EnProduccion) && (Configuration.SendToMinetra))
                {
                    // Registration happens only once the stamp has a UUID, tagged with the
                    // provider name.
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        #endregion "CertifyInvoice"

    }
}
