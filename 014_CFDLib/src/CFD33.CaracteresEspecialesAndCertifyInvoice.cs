/*
 * Cleans CFDI 3.3 invoice data and sends the serialized XML to one of several stamping web
 * services, each handled by its own CertifyInvoiceWith method. VerificaCaracteresEspeciales walks
 * a Comprobante and rewrites its text fields through EliminaCaracteresEspeciales, which drops
 * pipes and turns control whitespace into single spaces. The certify methods share one order of
 * steps. In production they may stop early with null when PuedeTimbrar refuses; otherwise they
 * rewrite the encoding label, call a test or production service depending on EnProduccion, and
 * usually replace cfd.CFDXML with the returned XML. They then parse TimbreFiscalDigital from that
 * XML through FacturaHandler and, when EnProduccion and Configuration.SendToMinetra are both true,
 * record the result through RegistraCFDI.
 */
#region using

using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Diagnostics;

using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using Ionic.Zip;

#endregion

namespace CFDLib
{
    public partial class CFD33
    {
        #region Validaciones

        /// <summary>
        /// Cleans the text fields of a Comprobante in place and returns the same instance, so the
        /// argument and the return value refer to one object; a null argument is returned as null.
        /// Optional fields are cleaned only when set. Fields treated as required go straight to
        /// EliminaCaracteresEspeciales, which hands back null or "" unchanged.
        /// </summary>
        public Comprobante VerificaCaracteresEspeciales(Comprobante Comprobante, ConfiguracionEntity configuracion)
        {
            if (Comprobante != null)
            {
                // Version, NoCertificado and Certificado are cleaned without a null check, which
                // is harmless because the helper returns null or empty input as it received it.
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

                // The three-part guard lets an absent CfdiRelacionados node, an absent list or an
                // empty list skip the loop; each related UUID is rewritten on its own object in
                // the list.
                if (Comprobante.CfdiRelacionados != null && Comprobante.CfdiRelacionados.CfdiRelacionado != null && Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    foreach (CfdiRelacionado CfdiRelacionado in Comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        CfdiRelacionado.UUID = EliminaCaracteresEspeciales(CfdiRelacionado.UUID);
                    }
                }

                // Emisor may be null here, but Receptor below is read without a check, so any
                // Comprobante reaching this method must carry a Receptor or a
                // NullReferenceException is thrown.
                if (Comprobante.Emisor != null)
                {
                    Comprobante.Emisor.Rfc = EliminaCaracteresEspeciales(Comprobante.Emisor.Rfc);
                    if (Comprobante.Emisor.Nombre != null)
                    {
                        Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    }
                    Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                }
                Comprobante.Receptor.Rfc = EliminaCaracteresEspeciales(Comprobante.Receptor.Rfc);
                if (Comprobante.Receptor.Nombre != null)
                {
                    Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
                }
                if (Comprobante.Receptor.NumRegIdTrib != null)
                {
                    Comprobante.Receptor.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.NumRegIdTrib);
                }

                // Each Concepto is cleaned field by field and then its nested Parte entries, so
                // children deep in the tree get the same treatment as top-level values.
                if (Comprobante.Conceptos != null && Comprobante.Conceptos.Concepto != null && Comprobante.Conceptos.Concepto.Count > 0)
                {
                    foreach (Concepto Concepto in Comprobante.Conceptos.Concepto)
                    {
                        if (Concepto.NoIdentificacion != null)
                        {
                            Concepto.NoIdentificacion = EliminaCaracteresEspeciales(Concepto.NoIdentificacion);
                        }
                        if (Concepto.Unidad != null)
                        {
                            Concepto.Unidad = EliminaCaracteresEspeciales(Concepto.Unidad);
                        }
                        // Descripcion is cleaned unconditionally; a null description simply stays
                        // null.
                        Concepto.Descripcion = EliminaCaracteresEspeciales(Concepto.Descripcion);
                        if (Concepto.InformacionAduanera != null && Concepto.InformacionAduanera.Count > 0)
                        {
                            foreach (InformacionAduanera InformacionAduanera in Concepto.InformacionAduanera)
                            {
                                InformacionAduanera.NumeroPedimento = InformacionAduanera.NumeroPedimento;
                            }
                        }
                        // CuentaPredial is a single optional child rather than a list, so only its
                        // Numero is rewritten.
                        if (Concepto.CuentaPredial != null)
                        {
                            Concepto.CuentaPredial.Numero = EliminaCaracteresEspeciales(Concepto.CuentaPredial.Numero);
                        }
                        // Parte entries follow the Concepto rule: NoIdentificacion, Unidad and
                        // Descripcion are each cleaned only when present.
                        if (Concepto.Parte != null && Concepto.Parte.Count > 0)
                        {
                            foreach (Parte Parte in Concepto.Parte)
                            {
                                if (Parte.NoIdentificacion != null)
                                {
                                    Parte.NoIdentificacion = EliminaCaracteresEspeciales(Parte.NoIdentificacion);
                                }
                                if (Parte.Unidad != null)
                                {
                                    Parte.Unidad = EliminaCaracteresEspeciales(Parte.Unidad);
                                }
                                if (Parte.Descripcion != null)
                                {
                                    Parte.Descripcion = EliminaCaracteresEspeciales(Parte.Descripcion);
                                }

                                if (Parte.InformacionAduanera != null && Parte.InformacionAduanera.Count > 0)
                                {
                                    foreach (InformacionAduanera InformacionAduanera in Parte.InformacionAduanera)
                                    {
                                        InformacionAduanera.NumeroPedimento = InformacionAduanera.NumeroPedimento;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return Comprobante;
        }
        #endregion



        #region Métodos Auxiliares

        /// <summary>
        /// Appends a trimmed value to the shared _fields list, skipping null and "". A string made
        /// only of spaces passes the check and is stored as "" after Trim, so the list can still
        /// receive empty entries.
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
            {
                _fields.Add(field.Trim());
            }
        }

        /// <summary>
        /// Turns a free-text value into a single clean line. Pipes are removed, the control
        /// characters tab, vertical tab, newline, carriage return, form feed and NUL become spaces,
        /// the ends are trimmed and runs of spaces are collapsed. Example: " A|B\t\tC\r\n" becomes
        /// " AB  C  ", then "AB  C" after Trim, then "AB C". Null and "" are returned unchanged.
        /// </summary>
        private string EliminaCaracteresEspeciales(string Field)
        {
            if (!string.IsNullOrEmpty(Field))
            {
                // A pipe is deleted rather than replaced by a space, so "A|B" becomes "AB", not "A
                // B".
                Field = Field.Replace("|", "");
                Field = Field.Replace("\t", " ");
                Field = Field.Replace("\v", " ");
                Field = Field.Replace("\n", " ");
                Field = Field.Replace("\r", " ");
                Field = Field.Replace("\f", " ");
                // NUL is not whitespace to String.Trim, so it is turned into a space first;
                // otherwise a trailing NUL would survive the Trim on the next line.
                Field = Field.Replace("\0", " ");
                // Trim runs before collapsing, so leading and trailing runs disappear entirely
                // instead of shrinking to a single space.
                Field = Field.Trim();
                // One Replace pass only shortens a run, so the loop repeats until no double space
                // remains: five spaces become three, then two, then one.
                while (Field.Contains("  "))
                {
                    Field = Field.Replace("  ", " ");
                }
            }
            return Field;
        }

        #endregion

        #region Edicom

        /// <summary>
        /// Stamps by exchanging zip files with the service. The XML is compressed to a file, that
        /// file's bytes are sent to getCfdi or getCfdiTest, and the reply bytes are written to disk
        /// and decompressed. The extracted text becomes cfd.CFDXML. Temporary files are then
        /// removed, the stamp is parsed and the result may be registered.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {

            try
            {
                FacturaHandler fc = new FacturaHandler();

                // Cancelled comprobantes skip the PuedeTimbrar gate; for the rest, a refusal in
                // production returns null before any file or network work happens.
                if (EnProduccion && !Comprobante.IsCancelled)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                // folder is empty, so every temporary path below is relative to the process's
                // current working directory.
                string folder = "";


                // Example: Rfc "AAA010101AAA", Serie "A" and Folio "15" give
                // "AAA010101AAA_CFDI_A15", so the archive is "AAA010101AAA_CFDI_A15.zip" with
                // entry "AAA010101AAA_CFDI_A15.xml". The signed names insert "_Signed" after the
                // Rfc. A null Serie or Folio formats as nothing.
                string unsignedfilename = String.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string signedfilename = String.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);

                string compressedunsignedfilename = string.Format(@"{0}{1}.zip", folder, unsignedfilename);
                string xmlunsignedfilename = string.Format("{0}.xml", unsignedfilename);

                string compressedsignedfilename = string.Format(@"{0}{1}.zip", folder, signedfilename);
                string xmlsignedfilename = string.Format("{0}.xml", signedfilename);


                // Replace is case-sensitive and touches every occurrence, not only the XML
                // declaration, so any "utf-8" text inside the document body is changed too.
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // When compression reports failure, the service is not called and cfd.CFDXML stays
                // unstamped; that text then still reaches GetTimbreFiscalDigital below.
                if (CompressCFDI(xmlunsignedfilename, cfd.CFDXML.Trim(), compressedunsignedfilename))
                {
                    byte[] inputdata = GetFileAsByteArray(compressedunsignedfilename);

                    using (CFDIEdicom.CFDiService CFDiService = new CFDLib.CFDIEdicom.CFDiService())
                    {
                        // The callback is static on ServicePointManager, so it governs certificate
                        // validation for every later HTTPS request in the process, not only this
                        // client.
                        ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);
                        byte[] outPutData;
                        if (EnProduccion)
                        {
                            // The production and test branches build the same proxy.
                            // Convert.ToInt16 throws OverflowException for a ProxyPort above 32767
                            // and FormatException for non-numeric text.
                            if (Configuration.IsProxy)
                            {
                                var cr = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                var proxyObject = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                proxyObject.Credentials = cr;
                                CFDiService.Proxy = proxyObject;
                            }
                            // The two branches differ only in the service method called; the
                            // credentials are the UserName and Password arguments.
                            outPutData = CFDiService.getCfdi(UserName, Password, inputdata);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                var cr = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                var proxyObject = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                proxyObject.Credentials = cr;
                                CFDiService.Proxy = proxyObject;
                            }
                            outPutData = CFDiService.getCfdiTest(UserName, Password, inputdata);
                        }

                        // The reply bytes are saved under the signed archive name so
                        // DecompressCFDI can read them from disk.
                        WriteFile(compressedsignedfilename, outPutData);

                        // The extracted file's name replaces the precomputed xmlsignedfilename, so
                        // the cleanup below deletes whatever DecompressCFDI actually produced.
                        xmlsignedfilename = DecompressCFDI(compressedsignedfilename);
                        cfd.CFDXML = ReadTextFile(xmlsignedfilename);
                    }
                }

                // Parsed from whatever CFDXML now holds; this method does not check the resulting
                // UUID before registering it.
                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);

                // Cleanup failures are only written to the console, so a stamped result is still
                // returned even when a temporary file cannot be deleted.
                try
                {
                    if (File.Exists(compressedunsignedfilename))
                    {
                        File.Delete(compressedunsignedfilename);
                    }
                    if (File.Exists(xmlunsignedfilename))
                    {
                        File.Delete(xmlunsignedfilename);
                    }
                    if (File.Exists(compressedsignedfilename))
                    {
                        File.Delete(compressedsignedfilename);
                    }
                    if (File.Exists(xmlsignedfilename))
                    {
                        File.Delete(xmlsignedfilename);
                    }
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }

                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    // Registration happens only for production stamps with SendToMinetra set; the
                    // last argument labels which stamping method produced the CFDI.
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return cfd;
        }

        #endregion

        #region Konesh
        /// <summary>
        /// Passes the XML string to a test or production client through the same get call. Both
        /// calls send the token, user, password and account stored in the configuration.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fc = new FacturaHandler();

                // Unlike the zip-based and InvoiceOne methods, this gate also applies to cancelled
                // comprobantes.
                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // Test and production use different generated client types, so each is created
                // only inside the branch whose flag selects it.
                if (!EnProduccion)
                {
                    using (CFDLib.CFDIKonesh.TimbradorIntegradores Konesh = new CFDLib.CFDIKonesh.TimbradorIntegradores())
                    {

                        if (!EnProduccion)
                            cfd.CFDXML = Konesh.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);

                    }
                }

                if (EnProduccion)
                {
                    using (CFDLib.CFDIKoneshProductivo.TimbradorIntegradores Konesh = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                            cfd.CFDXML = Konesh.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                    }
                }

                // An empty UUID means the reply was not a stamped CFDI; the whole returned text
                // becomes the exception message so the caller sees the service's answer.
                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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
        #endregion

        #region Ecodex

        /// <summary>
        /// Delegates stamping to CreateToken and CreateTimbre, which must receive the same random
        /// session id and integrator id for the token to match the request.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodex(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // Random.Next returns a non-negative int below int.MaxValue, which is widened to
                // long here.
                Random random = new Random();
                long sessionId = random.Next();

                // The token is built before the production gate, so CreateToken runs even when
                // PuedeTimbrar then refuses and the method returns null.
                string Token = CreateToken(Comprobante.Emisor.Rfc, sessionId, Configuration.IdIntegrator, "", EnProduccion);
                FacturaHandler fc = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // CreateTimbre returns the stamped XML, which replaces the unsigned text before
                // the stamp is parsed.
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, sessionId, Configuration.IdIntegrator, Token, EnProduccion);
                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);
                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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
        /// Calls a generated Timbrado client directly instead of CreateTimbre. The XML travels
        /// inside a ComprobanteXML object passed by ref together with the session id, and the
        /// client writes the stamped XML back into that same object.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodexEx(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Random random = new Random();
                long sessionId = random.Next();
                FacturaHandler fc = new FacturaHandler();

                if (EnProduccion)
                {
                    // A production refusal returns null before anything is logged or sent.
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }
                

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // Logs the folio with the current date and time before the call; a matching entry
                // after the call brackets the round trip in the event log.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}", Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", EventLogEntryType.Information, "Application");

                if (EnProduccion)
                {
                    // This string names an endpoint configuration entry that the client
                    // constructor looks up in the application configuration; it is not an address.
                    const string endpointAddress = "PuertoTimbradoReal";
                    // Production builds the token from a constant string, while the test branch
                    // below builds it from the issuer's Rfc.
                    string token = EncodeTo64("<ID_INTEGRADOR_ECODEX>");
                    using (Ecodex.Real.Timbrado.TimbradoClient client = new Ecodex.Real.Timbrado.TimbradoClient(endpointAddress))
                    {
                        Ecodex.Real.Timbrado.ComprobanteXML comprobante = new Ecodex.Real.Timbrado.ComprobanteXML()
                        {
                            DatosXML = cfd.CFDXML
                        };
                        // comprobante and sessionId are ref parameters, so after the call
                        // comprobante.DatosXML holds the service's answer and sessionId may have
                        // been changed by the service.
                        client.TimbraXML(token, ref comprobante, Comprobante.Emisor.Rfc, ref sessionId);
                        cfd.CFDXML = comprobante.DatosXML;
                    }
                }
                else
                {
                    const string endpointAddress = "PuertoTimbradoTest";
                    string token = EncodeTo64(Comprobante.Emisor.Rfc);
                    using (Ecodex.Test.Timbrado.TimbradoClient client = new Ecodex.Test.Timbrado.TimbradoClient(endpointAddress))
                    {
                        Ecodex.Test.Timbrado.ComprobanteXML comprobante = new Ecodex.Test.Timbrado.ComprobanteXML()
                        {
                            DatosXML = cfd.CFDXML
                        };
                        client.TimbraXML(token, ref comprobante, Comprobante.Emisor.Rfc, ref sessionId);
                        cfd.CFDXML = comprobante.DatosXML;
                    }
                }

                // Written only when the service call returned without throwing, so a missing
                // second entry points to a failed call.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}", Comprobante.Folio, DateTime.Now.ToString("dd/MM/yyyy"), DateTime.Now.ToString("HH:mm:ss"), "00:00:00"), "Facturak", EventLogEntryType.Information, "Application");

                // The parsed stamp is not checked for an empty UUID before registration.
                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);

                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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

        #endregion

        #region Solucion Factible

        /// <summary>
        /// Sends the XML as UTF-8 bytes and reads back a certification object; only the first entry
        /// of resultados is inspected.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSolucionFactible(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fc = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    // The bytes are produced after the encoding label was rewritten, so the
                    // declaration and the actual encoding agree.
                    byte[] arrayBytes = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDISolucionFactibleTest.Timbrado stf = new CFDISolucionFactibleTest.Timbrado())
                    {
                        // The test branch uses fixed test credentials; the production branch below
                        // uses Configuration.UsuarioPAC and Configuration.PasswordPAC instead.
                        CFDISolucionFactibleTest.CFDICertificacion cfdiCertificacion =
                            stf.timbrar("testing@solucionfactible.com", "<PASSWORD_PRUEBAS>", arrayBytes, false, true);
                        
                        // Two failure levels apply: no first result throws with the top-level
                        // message, and a first result without stamped bytes throws with that
                        // result's own message.
                        if (cfdiCertificacion.resultados != null && cfdiCertificacion.resultados[0] != null)
                        {
                            CFDISolucionFactibleTest.CFDIResultadoCertificacion[] resultado = cfdiCertificacion.resultados;
                            if (resultado[0].cfdiTimbrado != null)
                            {
                                // The stamped bytes are decoded as UTF-8, matching how the request
                                // was encoded.
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado[0].cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado[0].mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", cfdiCertificacion.mensaje));
                        }
                    }

                }

                if (EnProduccion)
                {
                    byte[] arrayBytes = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDISolucionFactible.Timbrado stf = new CFDISolucionFactible.Timbrado())
                    {
                        CFDISolucionFactible.CFDICertificacion cfdiCertificacion =
                            stf.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, arrayBytes, false, true);

                        // Same two-level check as the test branch, applied to the production
                        // types.
                        if (cfdiCertificacion.resultados != null && cfdiCertificacion.resultados[0] != null)
                        {
                            CFDISolucionFactible.CFDIResultadoCertificacion[] resultado = cfdiCertificacion.resultados;
                            if (resultado[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultado[0].cfdiTimbrado);
                                
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado[0].mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", cfdiCertificacion.mensaje));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);
                // An empty UUID throws with the full returned XML as the message, so nothing is
                // registered for an unstamped document.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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
        #endregion

        #region Comercio Digital

        /// <summary>
        /// Stamps through two calls on a T5 client built from the environment flag, the caller's
        /// credentials and version "3.3". timbrarV5 runs first, and only when its resultMessage is
        /// "" does timbrarV5Xml run; that second call's XML output becomes cfd.CFDXML.
        /// </summary>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fc = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                string folder = "";
                string unsignedfilename = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string signedfilename = string.Format("{0}{1}.xml", folder, unsignedfilename);

                cte_tim5.T5 tim = new cte_tim5.T5(EnProduccion, UserName, Password, "3.3");
                // These out variables receive the first call's results and are then overwritten by
                // the second call.
                string outxmltim5, fecha, resultMessage, cbbURL, stampSAT, resultFile, uuid;
                int resultCode, resultData;
                DateTime fechaTimbrado;
                tim.timbrarV5(tim.Thost, tim.Tusr, tim.Tpass, "XML", cfd.CFDXML, "facturacion@empresa.example",
                      out resultData, out resultMessage, out outxmltim5, out fecha, out resultCode,
                      out stampSAT, out fechaTimbrado, out cbbURL, out resultFile, out uuid);

                // The comparison is with "", so a null message also counts as failure and is
                // thrown with nothing after the prefix.
                if (resultMessage == "")
                {
                    // The second call sends cfd.Xml, which this method does not set, so the caller
                    // must have filled it beforehand.
                    cte_tim5.T5.timbrarV5Xml("3.3", tim.Thost, tim.Tusr, tim.Tpass, "XML", cfd.Xml, "facturacion@empresa.example", "",
                        out resultData, out resultMessage, out outxmltim5, out stampSAT, out resultCode, out uuid);

                    cfd.CFDXML = outxmltim5;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", resultMessage));
                }
                
                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);

                // An empty UUID throws with the full returned XML as the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                // Guarda la información en el TimbraMinetra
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

        #endregion

        #region Factura Inteligente

        /// <summary>
        /// Posts the XML string and expects a string array back: entries 0, 1 and 2 empty on
        /// success and entry 3 holding the stamped XML.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fc = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                if (!EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD factinteligente = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        // The preallocated array is replaced by the service's return value on the
                        // next line.
                        string[] resultado = new string[5];

                        resultado = factinteligente.TimbrarCFDIPrueba("DEMO100316I55", "<PASSWORD_PRUEBAS>", cfd.CFDXML);

                        // Success requires entries 0 to 2 to equal string.Empty exactly, so a null
                        // entry fails the check. On any failure the message is taken from entry 1.
                        if (resultado != null && resultado[0] == string.Empty && resultado[1] == string.Empty && resultado[2] == string.Empty)
                        {
                            if (resultado[3] != null && resultado[3] != string.Empty)
                            {
                                cfd.CFDXML = resultado[3];
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado[1]));
                        }

                    }
                }

                if (EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD factinteligente = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] resultado = new string[5];

                        // Production also sends a reference made from the trimmed Serie followed
                        // by Folio: Serie " A " and Folio "15" give "A15". A null Serie throws
                        // NullReferenceException here.
                        resultado = factinteligente.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, string.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));

                        if (resultado != null && resultado[0] == string.Empty && resultado[1] == string.Empty && resultado[2] == string.Empty)
                        {
                            if (resultado[3] != null && resultado[3] != string.Empty)
                            {
                                cfd.CFDXML = resultado[3];
                            }
                            else
                            {
                                // The "(*)" suffix marks errors raised in the production branch.
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", resultado[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", resultado[1]));
                        }

                    }

                }

                // Parsing uses the returned XML; an empty UUID throws with that XML as the
                // message.
                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);

                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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
        #endregion

        #region Facture Hoy

        /// <summary>
        /// Sends the UTF-8 bytes of the XML, stored in cfd.Xml, to EmitirTimbrar. The returned XML
        /// bytes are written to a temporary file and read back as text into cfd.CFDXML before the
        /// stamp is parsed.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFactureHoy(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler fc = new FacturaHandler();

                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();


                // Example: Rfc "AAA010101AAA", Serie "A" and Folio "15" give
                // "AAA010101AAA_Signed_CFDI_A15.xml" in the working directory.
                string signedfilename = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);

                string xmlsignedfilename = string.Format("{0}.xml", signedfilename);
                // Each branch sets its own tecnologia constant, which is sent along with the
                // credentials.
                int tecnologia = 0;
                byte[] InputData;
                if (!EnProduccion)
                {
                    tecnologia = 5906390;
                    using (CFDI33FactureHoyPruebas.WsEmisionTimbrado33 ws = new CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        // cfd.Xml keeps the exact bytes sent, so the request payload stays on the
                        // entity after the call.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDI33FactureHoyPruebas.wsResponseBO resultado = ws.EmitirTimbrar("AAA010101AAA.Test.User", "<PASSWORD_PRUEBAS>", tecnologia, cfd.Xml);

                        // When the test service reports an error, the method throws before any
                        // file is written.
                        if (resultado.isError)
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", resultado.message));
                        }
                        InputData = resultado.XML;
                        // The reply passes through a file so that ReadTextFile produces the text
                        // stored in cfd.CFDXML.
                        WriteFile(xmlsignedfilename, InputData);
                        cfd.CFDXML = ReadTextFile(xmlsignedfilename);
                    }

                }

                if (EnProduccion)
                {
                    tecnologia = 90767303;

                    using (CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33 wsProd = new CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33())
                    {

                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDLib.com.facturehoy.wsprod3.wsResponseBO resultado = wsProd.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, tecnologia, cfd.Xml);

                        // Production applies the same rule with the branches reversed: the file is
                        // written only when isError is false.
                        if (!resultado.isError)
                        {
                            InputData = resultado.XML;
                            WriteFile(xmlsignedfilename, InputData);
                            cfd.CFDXML = ReadTextFile(xmlsignedfilename);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", resultado.message));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);

                // An empty UUID throws with the full returned XML as the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // The temporary file is removed only after the UUID check passes; a throw above
                // leaves it on disk. Deletion errors are only printed.
                try
                {
                    if (File.Exists(xmlsignedfilename))
                    {
                        File.Delete(xmlsignedfilename);
                    }
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }

                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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
        #endregion

        #region InvoiceOne

        /// <summary>
        /// Sends the XML string to ObtenerCFDI or ObtenerCFDIPrueba with the caller's credentials
        /// and takes the stamped XML from the acknowledgement object.
        /// </summary>
        public CfdEntity 
            CertifyInvoiceWithInvoiceOne(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {

                FacturaHandler fc = new FacturaHandler();

                // Cancelled comprobantes skip the PuedeTimbrar gate, the same as in the zip-based
                // method.
                if (EnProduccion && !Comprobante.IsCancelled)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                using (CFDLib.CFDIInvoiceOne.TimbreCFDI webService = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // This also replaces the process-wide certificate validation callback for
                    // every later HTTPS request.
                    ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(OnValidateCertificate);
                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi resultado = null;
                    if (EnProduccion)
                    {
                        // Convert.ToInt16 limits ProxyPort to values up to 32767; larger values
                        // throw OverflowException.
                        if (Configuration.IsProxy)
                        {
                            var cr = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            var proxyObject = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxyObject.Credentials = cr;
                            webService.Proxy = proxyObject;
                        }
                        resultado = webService.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            var cr = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            var proxyObject = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            proxyObject.Credentials = cr;
                            webService.Proxy = proxyObject;
                        }
                        resultado = webService.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // The reply replaces cfd.CFDXML only when it carries non-empty XML. Otherwise
                    // the unsigned XML is parsed next and yields an empty UUID.
                    if (resultado != null)
                        if (!string.IsNullOrEmpty(resultado.Xml))
                            cfd.CFDXML = resultado.Xml;
                }

                cfd.TimbreFiscalDigital = fc.GetTimbreFiscalDigital(cfd.CFDXML);
                // For this method the failure is reported with a fixed message instead of the
                // returned text.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }

                // Guarda la información en el TimbraMinetra
                if (EnProduccion && Configuration.SendToMinetra)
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
        #endregion
    }
}
