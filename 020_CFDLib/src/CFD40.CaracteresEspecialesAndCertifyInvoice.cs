/*
 * Cleans text fields of a CFDI 4.0 Comprobante and sends the XML to a stamping provider. Every
 * CertifyInvoiceWith method follows the same path: a PuedeTimbrar gate in production, rewriting
 * "utf-8" to "UTF-8" in cfd.CFDXML, the provider's test or production call, replacing cfd.CFDXML
 * with the reply, reading TimbreFiscalDigital through FacturaHandler, and RegistraCFDI when in
 * production with SendToMinetra set. cfd is changed in place and returned; null comes back only
 * when the gate refuses. EliminaCaracteresEspeciales serves VerificaCaracteresEspeciales, while
 * AddToList fills the shared _fields list.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using Ionic.Zip;
using System.Net;
using System.Web;
using System.Text;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using CFDLib.Util;
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using CFDLib.Bussines;
using TimbreFiscalDigital.SAT.Cfdi.Schema.TimbreFiscalDigital;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace CFDLib
{
    /// <summary>
    /// Clase nueva para certificar CFDI 4.0
    /// </summary>
    public partial class CFD40
    {
        #region Metodos generales.
        /// <summary>
        /// Método que nos ayudará a eliminar los caracteres especiales de un comprobante.
        /// </summary>
        /// <param name="Comprobante">Recibe el objeto de tipo Comprobante con las propiedades a eliminar.</param>
        /// <param name="configuracion">Recibe las propiedades de la Configuración.</param>
        public Comprobante VerificaCaracteresEspeciales(Comprobante Comprobante, ConfiguracionEntity configuracion)
        {
            // A null Comprobante comes back as is. Otherwise every change is made on the object
            // passed in, so the return value is that same reference.
            if (Comprobante != null)
            {
                // Version, NoCertificado and Certificado have no null check.
                // EliminaCaracteresEspeciales hands null and "" back unchanged, so these calls
                // cannot fail on an absent value.
                Comprobante.Version = this.EliminaCaracteresEspeciales(Comprobante.Version);
                if (Comprobante.Serie != null) //no obligatorio
                {
                    Comprobante.Serie = this.EliminaCaracteresEspeciales(Comprobante.Serie);
                }
                if (Comprobante.Folio != null) //no obligatorio
                {
                    Comprobante.Folio = this.EliminaCaracteresEspeciales(Comprobante.Folio);
                }
                Comprobante.NoCertificado = this.EliminaCaracteresEspeciales(Comprobante.NoCertificado);
                Comprobante.Certificado = this.EliminaCaracteresEspeciales(Comprobante.Certificado);
                if (Comprobante.CondicionesDePago != null) //no obligatorio
                {
                    Comprobante.CondicionesDePago = EliminaCaracteresEspeciales(Comprobante.CondicionesDePago);
                }
                if (Comprobante.Confirmacion != null) //no obligatorio
                {
                    Comprobante.Confirmacion = EliminaCaracteresEspeciales(Comprobante.Confirmacion);
                }
                // All three levels are tested because CfdiRelacionados or its list may be absent.
                // An empty list is skipped by the Count test.
                if (Comprobante.CfdiRelacionados != null && Comprobante.CfdiRelacionados.CfdiRelacionado != null && Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    foreach (var extraValue in Comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        extraValue.UUID = this.EliminaCaracteresEspeciales(extraValue.UUID);
                    }
                }
                // Emisor is optional here. Receptor, below, is read without a check, so a
                // Comprobante without a Receptor raises NullReferenceException.
                if (Comprobante.Emisor != null)
                {
                    Comprobante.Emisor.Rfc = this.EliminaCaracteresEspeciales(Comprobante.Emisor.Rfc);
                    //no obligatorio
                    if (Comprobante.Emisor.Nombre!=null)
                    {
                        Comprobante.Emisor.Nombre = EliminaCaracteresEspeciales(Comprobante.Emisor.Nombre);
                    }
                    // RegimenFiscal is cleaned without its own null test; null passes through
                    // unchanged.
                    Comprobante.Emisor.RegimenFiscal = EliminaCaracteresEspeciales(Comprobante.Emisor.RegimenFiscal);
                }
                
                Comprobante.Receptor.Rfc = this.EliminaCaracteresEspeciales(Comprobante.Receptor.Rfc);
                //no obligatorio
                if (Comprobante.Receptor.Nombre!=null)
                {
                    Comprobante.Receptor.Nombre = EliminaCaracteresEspeciales(Comprobante.Receptor.Nombre);
                }
                //no obligatorio
                if (Comprobante.Receptor.NumRegIdTrib!=null)
                {
                    Comprobante.Receptor.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.NumRegIdTrib);
                }

                // Each Concepto is cleaned in place. Its optional fields are tested first, while
                // Descripcion is always passed, null included.
                if (Comprobante.Conceptos != null && Comprobante.Conceptos.Concepto != null && Comprobante.Conceptos.Concepto.Count > 0)
                {
                    foreach (var extraValue in Comprobante.Conceptos.Concepto)
                    {
                        //no obligatorios
                        if (extraValue.NoIdentificacion!=null)
                        {
                            extraValue.NoIdentificacion = EliminaCaracteresEspeciales(extraValue.NoIdentificacion);
                        }
                        if (extraValue.Unidad!=null)
                        {
                            extraValue.Unidad = EliminaCaracteresEspeciales(extraValue.Unidad);
                        }
                        extraValue.Descripcion = EliminaCaracteresEspeciales(extraValue.Descripcion);
                        if (extraValue.InformacionAduanera != null && extraValue.InformacionAduanera.Count > 0)
                        {
                            foreach (var extraValue2 in extraValue.InformacionAduanera)
                            {
                                extraValue2.NumeroPedimento = extraValue2.NumeroPedimento;
                            }
                        }
                        //no obligatorios
                        if (extraValue.CuentaPredial!=null)
                        {
                            // CuentaPredial is tested, but its Numero is not; a null Numero passes
                            // through unchanged.
                            extraValue.CuentaPredial.Numero = this.EliminaCaracteresEspeciales(extraValue.CuentaPredial.Numero);
                        }
                        // Parte entries get the same treatment as their Concepto. Here Descripcion
                        // is tested too, because it is optional at this level.
                        if (extraValue.Parte != null && extraValue.Parte.Count > 0)
                        {
                            foreach (var extraValue2 in extraValue.Parte)
                            {
                                // no obligatorios
                                if (extraValue2.NoIdentificacion!=null)
                                {
                                    extraValue2.NoIdentificacion = this.EliminaCaracteresEspeciales(extraValue2.NoIdentificacion);
                                }
                                if (extraValue2.Unidad!=null)
                                {
                                    extraValue2.Unidad = this.EliminaCaracteresEspeciales(extraValue2.Unidad);
                                }
                                if (extraValue2.Descripcion!=null)
                                {
                                    extraValue2.Descripcion = this.EliminaCaracteresEspeciales(extraValue2.Descripcion);
                                }
                                if (extraValue2.InformacionAduanera != null && extraValue2.InformacionAduanera.Count > 0)
                                {
                                    foreach (var extraValue3 in extraValue2.InformacionAduanera)
                                    {
                                        extraValue3.NumeroPedimento = extraValue3.NumeroPedimento;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return Comprobante;
        }
        /// <summary>
        /// Método que alimenta la cadena original de todos los datos del comprobante, si no existe el valor no lo tomará en cuenta en la cadena
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
            {
                _fields.Add(field.Trim());
            }
        }
        /// <summary>
        /// Método que nos ayudará a eliminar los caracteres especiales de un campo string.
        /// </summary>
        /// <param name="Field">Recibe la cadena con caracteres especiales.</param>
        private string EliminaCaracteresEspeciales(string Field)
        {
            // Null and "" are returned untouched. Any other value gets the replacements, the trim
            // and the space collapsing, in that order.
            if (!string.IsNullOrEmpty(Field))
            {
                // Pipes are deleted rather than replaced by a space, since | is the field
                // separator in the pipe-delimited original strings.
                Field = Field.Replace("|", "");
                // Tab, vertical tab, newline, carriage return, form feed and NUL each become one
                // space. The trim and the collapsing below then absorb them.
                Field = Field.Replace("\t", " ");
                Field = Field.Replace("\v", " ");
                Field = Field.Replace("\n", " ");
                Field = Field.Replace("\r", " ");
                Field = Field.Replace("\f", " ");
                Field = Field.Replace("\0", " ");
                // Trimming happens before collapsing so edge whitespace disappears entirely. For
                // example, "A\t\tB\n" becomes "A  B " after replacement, "A  B" after Trim, and "A
                // B" after the loop.
                Field = Field.Trim();
                // A single Replace pass is not enough for longer runs. Three spaces become two on
                // the first pass, since matches do not overlap, and one on the second; the loop
                // repeats until no double space remains.
                while (Field.Contains("  "))
                {
                    Field = Field.Replace("  ", " ");
                }
            }
            return Field;
        }
        #endregion
        #region Certificar CFDI
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando EDICOM como PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithEdicom(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Sends the CFDI as a zip file and reads the stamped CFDI back from the zip the
            // service returns. Both pass through temporary files in the current directory.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                // Cancelled comprobantes skip the PuedeTimbrar gate even in production. When the
                // gate returns false, the method returns null without contacting the service, so
                // callers must test for null.
                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                // sUrl is empty, so every temporary path is relative to the process's current
                // directory. For example, Rfc AAA010101AAA, Serie A and Folio 15 give
                // AAA010101AAA_CFDI_A15.zip and AAA010101AAA_Signed_CFDI_A15.zip.
                string sUrl = "";
                string inputFile = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string filesigned = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string ZipInputFile = string.Format("{0}{1}.zip", sUrl, inputFile);
                string xmlInputFile = string.Format("{0}.xml", inputFile);
                string ZipFilenamesigned = string.Format("{0}{1}.zip", sUrl, filesigned);
                string XmlFilenamesigned = string.Format("{0}.xml", filesigned);
                // comprimimos el xml del CFD a .zip
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // If CompressCFDI returns false, the service call is skipped. The method then
                // continues with the unstamped XML still in cfd.CFDXML.
                if (CompressCFDI(xmlInputFile, cfd.CFDXML.Trim(), ZipInputFile))
                {
                    // The zip is read back from disk as bytes, because the service takes the file
                    // content rather than a path.
                    byte[] zipFileToCF = GetFileAsByteArray(ZipInputFile);

                    using (CFDIEdicom.CFDiService svc = new CFDIEdicom.CFDiService())
                    {
                        // ServicePointManager.ServerCertificateValidationCallback is process-wide.
                        // From here on, OnValidateCertificate decides certificate acceptance for
                        // every later HTTPS request in the AppDomain, not only this call.
                        ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(OnValidateCertificate);
                        byte[] cfdi2;
                        //realizamos la llamada WS
                        if (EnProduccion)
                        {
                            //verificamos datos del proxy
                            if (Configuration.IsProxy)
                            {
                                // The proxy is built from Configuration in the same way in both
                                // branches.
                                NetworkCredential oCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                // Convert.ToInt16 limits ProxyPort to 32767. A port such as 40000
                                // raises OverflowException, which reaches the caller through the
                                // outer catch.
                                WebProxy oProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                oProxy.Credentials = oCredential;
                                svc.Proxy = oProxy;
                            }
                            // Production uses getCfdi and test uses getCfdiTest. Both take the
                            // UserName and Password parameters and return the reply as bytes.
                            cfdi2 = svc.getCfdi(UserName, Password, zipFileToCF);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential oCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy oProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                oProxy.Credentials = oCredential;
                                svc.Proxy = oProxy;
                            }
                            cfdi2 = svc.getCfdiTest(UserName, Password, zipFileToCF);
                        }
                        // The reply is written as the signed zip. DecompressCFDI returns the path
                        // of the extracted XML, which replaces XmlFilenamesigned, so ReadTextFile
                        // and the cleanup below both use that returned path.
                        WriteFile(ZipFilenamesigned, cfdi2);
                        // descomprimimos el xml
                        XmlFilenamesigned = DecompressCFDI(ZipFilenamesigned);
                        // asignamos el xml a la propiedad Factura.CFDXML
                        cfd.CFDXML = ReadTextFile(XmlFilenamesigned);
                    }
                }
                // obtenemos el nodo TimbreFiscalDigital del xml y lo asociamos a la propiedad Factura.TimbreFiscalDigital
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                #region eliminar archivos temporales
                // One try covers all four deletions. The first failure stops the rest and is only
                // written to the console, so it never turns a finished stamp into an exception.
                try
                {
                    if (File.Exists(ZipInputFile))
                        File.Delete(ZipInputFile);
                    if (File.Exists(xmlInputFile))
                        File.Delete(xmlInputFile);
                    if (File.Exists(ZipFilenamesigned))
                        File.Delete(ZipFilenamesigned);
                    if (File.Exists(XmlFilenamesigned))
                        File.Delete(XmlFilenamesigned);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e.Message);
                }
                #endregion
                // Registration happens only after the TimbreFiscalDigital has been read and the
                // temporary files handled. The last argument is the provider label that
                // RegistraCFDI receives.
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando KONESH como PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithKonesh(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Sends the CFDI text and takes the whole reply string as the new CFDXML. Test and
            // production use two separately generated clients.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                // Unlike CertifyInvoiceWithEdicom, this gate also applies to cancelled
                // comprobantes.
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                // Replace is case-sensitive and changes every "utf-8" in the document, not only
                // the declaration. For example, encoding="utf-8" becomes encoding="UTF-8".
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // Exactly one branch runs. The inner tests repeat the outer condition, so each
                // client makes a single get call.
                if (!EnProduccion)
                {
                    using (CFDIKonesh.TimbradorIntegradores ws = new CFDIKonesh.TimbradorIntegradores())
                    {
                        if (!EnProduccion)
                        {
                            // get's return value replaces CFDXML whatever it holds. An error reply
                            // is stored the same way and is caught by the UUID test below.
                            cfd.CFDXML = ws.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                        }
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDIKoneshProductivo.TimbradorIntegradores ws = new CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                        {
                            cfd.CFDXML = ws.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
                        }
                    }
                }
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // An empty UUID means the reply carried no stamp. The reply text itself becomes
                // the exception message, so the provider's own wording reaches the caller.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando ECODEX como PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithEcodex(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Gets a token from CreateToken and then the stamped XML from CreateTimbre. Both calls
            // use the same transaction id and integrator id.
            try
            {
                // Random().Next() gives a non-negative int below int.MaxValue, widened to long. A
                // new Random per call is seeded from the clock.
                long pIdTransaccion = new Random().Next();
                // The token is requested before the PuedeTimbrar gate, so a refused production
                // stamp has already made this CreateToken call.
                string tken = CreateToken(Comprobante.Emisor.Rfc, pIdTransaccion, Configuration.IdIntegrator, "", EnProduccion);

                FacturaHandler FacturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // CreateTimbre's return value replaces CFDXML. This method has no UUID test, so
                // TimbreFiscalDigital is read from whatever comes back.
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, pIdTransaccion, Configuration.IdIntegrator, tken, EnProduccion);
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando ECODEX como PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithEcodexEx(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Stamps through the Timbrado client, test or production, and writes event log entries
            // before and after the call.
            try
            {
                // pIdTransaccion is passed by ref to TimbraXML, so the service can write a value
                // back into it.
                long pIdTransaccion = new Random().Next();               
                FacturaHandler FacturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                string pMensaje = "Paso 4.3.1: CFD3 Timbrando enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}";
                // Because the string[] is held as object[], string.Format receives the four values
                // as {0} to {3}: folio, date as dd/MM/yyyy, time as HH:mm:ss, and the fixed text
                // "00:00:00".
                object[] vParams = new string[]{ Comprobante.Folio, System.DateTime.Now.ToString("dd/MM/yyyy"), System.DateTime.Now.ToString("HH:mm:ss"), "00:00:00" };
                CLS_EventLog.WriteToEventLog(string.Format(pMensaje, vParams), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                string tken; 
                // Production builds its token with EncodeTo64 of a constant, test with EncodeTo64
                // of the issuer's RFC. The client type and the name given to its constructor also
                // differ per branch.
                if (EnProduccion)
                {
                    String puerto = "PuertoTimbradoReal";
                    tken = EncodeTo64("ECODEX_INTEGRATOR_ID_PLACEHOLDER");
                    using (CFDLib.Ecodex.Real.Timbrado.TimbradoClient serv = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient(puerto))
                    {
                        CFDLib.Ecodex.Real.Timbrado.ComprobanteXML Documento = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML()
                        {
                            DatosXML = cfd.CFDXML
                        };
                        // Documento is passed by ref. The stamped XML comes back in its DatosXML,
                        // which replaces cfd.CFDXML.
                        serv.TimbraXML(tken, ref Documento, Comprobante.Emisor.Rfc, ref pIdTransaccion);
                        cfd.CFDXML = Documento.DatosXML;
                    }
                }
                else
                {
                    String puerto = "PuertoTimbradoTest";
                    tken = EncodeTo64(Comprobante.Emisor.Rfc);
                    using (CFDLib.Ecodex.Test.Timbrado.TimbradoClient serv = new CFDLib.Ecodex.Test.Timbrado.TimbradoClient(puerto))
                    {
                        CFDLib.Ecodex.Test.Timbrado.ComprobanteXML Documento = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML()
                        {
                            DatosXML = cfd.CFDXML
                        };
                        serv.TimbraXML(tken, ref Documento, Comprobante.Emisor.Rfc, ref pIdTransaccion);
                        cfd.CFDXML = Documento.DatosXML;
                    }
                }

                string pMensaje2 = "Paso 4.3.2: CFD3 Termina enviando documento a PAC Ecodex archivo {0} // {1} // {2} // {3}";
                vParams = new string[]{ Comprobante.Folio, System.DateTime.Now.ToString("dd/MM/yyyy"), System.DateTime.Now.ToString("HH:mm:ss"), "00:00:00" };
                CLS_EventLog.WriteToEventLog(string.Format(pMensaje2, vParams), "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application");

                // No UUID test follows here. TimbreFiscalDigital is read from whatever DatosXML
                // held after the call.
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando SOLUCIONFACTIBLE como PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithSolucionFactible(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Sends the CFDI as UTF-8 bytes and takes the stamped XML from the first result of the
            // reply.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (!EnProduccion)
                {
                    // UTF8Encoding.GetBytes writes no byte order mark, so the bytes start with the
                    // XML declaration that was just set to UTF-8.
                    var encoding = new System.Text.UTF8Encoding();
                    byte[] bytesXml = encoding.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactibleTest.Timbrado ws = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {
                        // The test call uses fixed test credentials. The production call uses
                        // Configuration.UsuarioPAC and PasswordPAC.
                        CFDLib.CFDISolucionFactibleTest.CFDICertificacion resultado = ws.timbrar("testing@solucionfactible.com", "SOLUCIONFACTIBLE_TEST_PASSWORD", bytesXml, false, true);
                        // Only the first result is read. A null array or null first entry throws
                        // with the top-level mensaje; an empty array raises
                        // IndexOutOfRangeException on resultados[0].
                        if (resultado.resultados != null && resultado.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactibleTest.CFDIResultadoCertificacion[] resultadoCFDI = resultado.resultados;
                            // A result without cfdiTimbrado counts as a rejection, and its own
                            // mensaje becomes the exception text.
                            if (resultadoCFDI[0].cfdiTimbrado != null)
                            {
                                // The stamped bytes are decoded as UTF-8 back into the CFDXML
                                // string.
                                cfd.CFDXML = Encoding.UTF8.GetString(resultadoCFDI[0].cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultadoCFDI[0].mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.mensaje));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    var encoding = new System.Text.UTF8Encoding();
                    byte[] bytesXml = encoding.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactible.Timbrado ws = new CFDLib.CFDISolucionFactible.Timbrado())
                    {
                        CFDLib.CFDISolucionFactible.CFDICertificacion resultado = ws.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, bytesXml, false, true);
                        if (resultado.resultados != null && resultado.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactible.CFDIResultadoCertificacion[] resultadoCFDI = resultado.resultados;
                            if (resultadoCFDI[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = Encoding.UTF8.GetString(resultadoCFDI[0].cfdiTimbrado);
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultadoCFDI[0].mensaje));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado.mensaje));
                        }
                    }
                }
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // This catches a decoded document that carries no TimbreFiscalDigital UUID. The
                // XML text becomes the message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando ComercioDigital como PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Stamps through two calls that share the host and credentials held by the cte_tim5.T5
            // object.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                string sUrl = "";
                string inputFile = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string filesigned = string.Format("{0}{1}.xml", sUrl, inputFile);
                int timbreFiscalDigitalV2, codigoEstatus;
                string strXmlTimbrado;
                string msgError, pngQrCode, uuid, cadenaTimbreSAT, cadenaSello, noCertificadoSAT;
                DateTime fechaTimbrado;
                // Built from the production flag, the UserName and Password parameters, and "4.0".
                // Thost, Tusr and Tpass are read back from it for both calls.
                cte_tim5.T5 timResult = new cte_tim5.T5(EnProduccion, UserName, Password, "4.0");
                // The outputs of this call that share variables with the second call are
                // overwritten there. Only msgError decides the path.
                timResult.timbrarV5(timResult.Thost, timResult.Tusr, timResult.Tpass, "XML", cfd.CFDXML, "timbrado@facturas.example", out timbreFiscalDigitalV2, out msgError, out strXmlTimbrado, out pngQrCode, out codigoEstatus, out uuid, out fechaTimbrado, out cadenaTimbreSAT, out cadenaSello, out noCertificadoSAT);
                // Only "" means success. A null msgError fails this comparison and is thrown like
                // any error text.
                if (msgError == "")
                {
                    // This second call sends cfd.Xml rather than the CFDXML string. Whatever it
                    // returns in strXmlTimbrado replaces CFDXML, and the UUID test below is what
                    // rejects a reply without a stamp.
                    cte_tim5.T5.timbrarV5Xml("4.0", timResult.Thost, timResult.Tusr, timResult.Tpass, "XML", cfd.Xml, "timbrado@facturas.example", string.Empty, out timbreFiscalDigitalV2, out msgError, out strXmlTimbrado, out uuid, out codigoEstatus, out noCertificadoSAT);
                    cfd.CFDXML = strXmlTimbrado;
                }
                else
                {
                    throw new Exception(string.Format("ComercioDigital.Resultado: {0}", msgError));
                }
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando Factura Inteligente PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Stamps through TimbrarCFDIPrueba in test and TimbrarCFD in production. Both return a
            // string array read by position.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (!EnProduccion)
                {
                    using(CFDLib.CFDIFacturaInteligente.FI_TFD itd = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] resultado = new string[5];
                        resultado = itd.TimbrarCFDIPrueba("DEMO100316I55", "FACTURAINTELIGENTE_TEST_PASSWORD", cfd.CFDXML);
                        // Success needs a non-null array whose entries 0 to 2 all equal "", with
                        // the stamped XML in entry 3. For example, {"", "", "", xml} passes, while
                        // {"x", "msg", "", ...} throws with "msg". A null entry among the first
                        // three fails the comparison.
                        if (resultado != null && resultado[0] == string.Empty && resultado[1] == string.Empty && resultado[2] == string.Empty)
                        {
                            string[] resultActions = resultado;
                            if (resultActions[3] != null && resultActions[3] != string.Empty)
                            {
                                cfd.CFDXML = resultActions[3];
                            }
                            else
                            {
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultActions[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", resultado[1]));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    using (CFDLib.CFDIFacturaInteligente.FI_TFD itd = new CFDLib.CFDIFacturaInteligente.FI_TFD())
                    {
                        string[] resultado = new string[5];
                        // The production call also sends a document name of trimmed Serie plus
                        // Folio. For example, "A " and 15 give "A15"; a null Serie raises
                        // NullReferenceException here.
                        resultado = itd.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, string.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));
                        if (resultado != null && resultado[0] == string.Empty && resultado[1] == string.Empty && resultado[2] == string.Empty)
                        {
                            string[] resultActions = resultado;
                            if (resultActions[3] != null && resultActions[3] != string.Empty)
                            {
                                cfd.CFDXML = resultActions[3];
                            }
                            else
                            {
                                // The "(*)" suffix sets production error messages apart from test
                                // ones with the same prefix.
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", resultActions[1]));
                            }
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}(*)", resultado[1]));
                        }
                    }
                }
                // The UUID test still applies after a non-empty entry 3, so text that is not a
                // stamped CFDI is rejected here.
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente.");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando Factura Hoy PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithFactureHoy(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Sends the CFDI bytes and gets the stamped XML back as bytes. These are written to a
            // temporary file and read back as text.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                // The signed file is named from the RFC, Serie and Folio and is created in the
                // current directory.
                string filesigned = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                string filenameSignedXml = string.Format("{0}.xml", filesigned);
                int pAppKey = 0;
                byte[] respuesta;
                if (!EnProduccion)
                {
                    pAppKey = 0; // APP_KEY_PLACEHOLDER
                    // The test branch sends cfd.Xml as the caller left it. Only the production
                    // branch rebuilds cfd.Xml from the normalised CFDXML first.
                    using (CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33 wsEmisionTimbrado = new CFDLib.CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        CFDLib.CFDI33FactureHoyPruebas.wsResponseBO respuestaTim = wsEmisionTimbrado.EmitirTimbrar("AAA010101AAA.Test.User", "FACTUREHOY_TEST_PASSWORD", pAppKey, cfd.Xml);
                        // isError true means rejection. The service's message is wrapped in the
                        // exception text.
                        if (respuestaTim.isError)
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", respuestaTim.message));
                        }
                        WriteFile(filenameSignedXml, respuestaTim.XML);
                        cfd.CFDXML = ReadTextFile(filenameSignedXml);
                    }
                }
                else if (EnProduccion)
                {
                    pAppKey = 0; // APP_KEY_PLACEHOLDER
                    // This client's Url comes from PacEndpoints, under the key
                    // "com.facturehoy.wsprod3.WsEmisionTimbrado33.Url".
                    using (CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33 wsEmisionTimbrado = new CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33())
                    {
                        // cfd.Xml is overwritten with the UTF-8 bytes of the normalised string, so
                        // afterwards the caller holds the bytes actually sent.
                        cfd.Xml = Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDLib.com.facturehoy.wsprod3.wsResponseBO respuestaTim = wsEmisionTimbrado.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, pAppKey, cfd.Xml);
                        if (!respuestaTim.isError)
                        {
                            respuesta = respuestaTim.XML;
                            // Writing the bytes and reading the file back lets ReadTextFile decide
                            // how the reply is decoded into CFDXML.
                            WriteFile(filenameSignedXml, respuesta);
                            cfd.CFDXML = ReadTextFile(filenameSignedXml);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", respuestaTim.message));
                        }
                    }
                }
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // This test runs before the cleanup block, so a rejected reply leaves
                // filenameSignedXml on disk.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);                    
                }
                #region eliminar archivos temporales
                // A deletion failure is only printed, so it never undoes a stamp that has already
                // been read.
                try
                {
                    if (File.Exists(filenameSignedXml))
                        File.Delete(filenameSignedXml);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e.Message);
                }
                #endregion
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        /// <summary>
        /// Timbrar factura y registrar en Minetra, usando Invoice One PAC
        /// </summary>
        /// <param name="Comprobante">comprobante fiscal digital por internet</param>
        /// <param name="cfd">Datos de facturacion</param>
        /// <param name="Configuration">Configuraciòn</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Password del PAC</param>
        /// <param name="EnProduccion">Es true si se envía a producción</param>
        /// <param name="IdLicencia">Identificador de la licencia</param>
        /// <param name="IdProyecto">Identificador del Proyecto</param>
        /// <returns>Objeto<see cref="CFDLib.Entities.CfdEntity"/>Regresa el CFDI timbrado en el objeto.</returns>
        public CfdEntity CertifyInvoiceWithInvoiceOne(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // Sends the CFDI text and takes the stamped XML from the Xml of the returned acuse.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();
                // As in CertifyInvoiceWithEdicom, cancelled comprobantes skip the PuedeTimbrar
                // gate in production.
                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    {
                        return null;
                    }
                }
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                using (CFDLib.CFDIInvoiceOne.TimbreCFDI svc = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    // Like the Edicom path, this replaces the process-wide certificate callback
                    // for all later HTTPS requests.
                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(OnValidateCertificate);
                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi oAcuse = null;
                    //realizamos la llamada WS
                    if (EnProduccion)
                    {
                        //verificamos datos del proxy
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential oCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy oProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            oProxy.Credentials = oCredential;
                            svc.Proxy = oProxy;
                        }
                        // Production calls ObtenerCFDI and test calls ObtenerCFDIPrueba. Both use
                        // the UserName and Password parameters, not Configuration values.
                        oAcuse = svc.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else if (!EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential oCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy oProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            oProxy.Credentials = oCredential;
                            svc.Proxy = oProxy;
                        }
                        oAcuse = svc.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }
                    // A null acuse or an empty Xml leaves the unstamped CFDXML in place. The UUID
                    // test then turns that into the fixed error below.
                    if (oAcuse != null && !string.IsNullOrEmpty(oAcuse.Xml))
                    {
                        cfd.CFDXML = oAcuse.Xml;
                    }
                }
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }
                // Registration runs only after a UUID has been found, in production with
                // SendToMinetra set.
                if (EnProduccion && Configuration.SendToMinetra)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }
            }
            catch (Exception err)
            {
                throw err;
            }
            return cfd;
        }
        #endregion
    }
}
