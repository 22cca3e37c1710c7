using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using CFDLib.Bussines;
using System.Runtime.Serialization.Formatters.Binary;
using CFDLib.Entities;
using Cryptography.Components;
using CFDLib.Entities.Retenciones;
using System.Security.Cryptography.Xml;

namespace CFDLib
{
    public partial class CFD3
    {
        #region Retenciones

        /// <summary>
        /// Certifica un comprobante de retención con el PAC EDICOM
        /// </summary>
        /// <param name="Comprobante">Objeto del comprobante de retención a certificar.</param>
        /// <param name="cfd">Objeto de Edicom serializado.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws de Edicom.</param>
        /// <param name="Password">Contraseña  para el ws de Edicom.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        public CfdEntity CertifyRetencionWithEdicom(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();
                //Valida que el comprobante tenga el Total de Retenciones
                if (EnProduccion && !Comprobante.Retenciones.IsCancelled)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                // Se nombran los archivos físicos pues Edicom solo recibe archivos en el Servicio.
                string FileName = string.Format("{0}_CFDI_{1}{2}", Comprobante.Emisor.RFCEmisor, cfd.Serie, cfd.Folio);
                string SignedFileName = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.RFCEmisor, cfd.Serie, cfd.Folio);
                string ZipFileName = string.Format("{0}.zip", FileName);
                string XmlFileName = string.Format("{0}.xml", FileName);
                string SignedZipFileName = string.Format("{0}.zip", SignedFileName);
                string SignedXmlFileName = string.Format("{0}.xml", SignedFileName);
                
                //Certifica el CFD-I con el PAC
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (CompressCFDI(XmlFileName, cfd.CFDXML.Trim(), ZipFileName))
                {
                    byte[] oComprobante = this.GetFileAsByteArray(ZipFileName);

                    using (CFDLib.CFDIEdicom.CFDiService service = new CFDLib.CFDIEdicom.CFDiService())
                    {
                        System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(this.OnValidateCertificate);
                        byte[] response;

                        if (EnProduccion)
                        {
                            if (Configuration.IsProxy)
                            {
                                System.Net.NetworkCredential cred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                wp.Credentials = cred;
                                service.Proxy = wp;
                            }
                            response = service.getCfdiRetenciones(UserName, Password, oComprobante);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                System.Net.NetworkCredential cred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                                wp.Credentials = cred;
                                service.Proxy = wp;
                            }
                            response = service.getCfdiRetencionesTest(UserName, Password, oComprobante);
                            
                        }

                        WriteFile(SignedZipFileName, response);
                        SignedXmlFileName = DecompressCFDI(SignedZipFileName);
                        
                        cfd.CFDXML = ReadTextFile(SignedXmlFileName);
                    }
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);

                try
                {
                    if (File.Exists(ZipFileName))
                        File.Delete(ZipFileName);

                    if (File.Exists(XmlFileName))
                        File.Delete(XmlFileName);

                    if (File.Exists(SignedZipFileName))
                        File.Delete(SignedZipFileName);

                    if (File.Exists(SignedXmlFileName))
                        File.Delete(SignedXmlFileName);
                }
                catch (Exception exp)
                {
                    Console.WriteLine(exp.Message);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");
            }
            catch (Exception e)
            {
                throw e;
            }

            return cfd;
        }

        /// <summary>
        /// Certifica un comprobante con el PAC SolucionFactible
        /// </summary>
        /// <param name="Comprobante">Objeto del comprobante de retención a certificar.</param>
        /// <param name="cfd">Objeto de SolucionFactible serializado.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws de SolucionFactible.</param>
        /// <param name="Password">Contraseña  para el ws de SolucionFactible.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        public CfdEntity CertifyRetencionWithSolucionFactible(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();
                // Valida que el comprobante se pueda timbrar
                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                //Certifica el Comprobante con el PAC
                if (!EnProduccion)
                {
                    byte[] bXML = Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactibleTest.Timbrado servicio = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {
                        CFDLib.CFDISolucionFactibleTest.CFDICertificacion comprobante = servicio.timbrar(
                            "testing@solucionfactible.com",
                            "SOLUCIONFACTIBLE_TEST_PASSWORD",
                            bXML, false, true);

                        if (comprobante.resultados != null && comprobante.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactibleTest.CFDIResultadoCertificacion[] res = comprobante.resultados;
                            if (res[0].cfdiTimbrado != null)
                                cfd.CFDXML = Encoding.UTF8.GetString(res[0].cfdiTimbrado);
                            else
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", res[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", comprobante.mensaje));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    byte[] bXML = Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactible.Timbrado servicio = new CFDLib.CFDISolucionFactible.Timbrado())
                    {
                        CFDLib.CFDISolucionFactible.CFDICertificacion comprobante = servicio.timbrar(
                            Configuration.UsuarioPAC,
                            Configuration.PasswordPAC,
                            bXML, false, true);

                        if (comprobante.resultados != null && comprobante.resultados[0] != null)
                        {
                            CFDLib.CFDISolucionFactible.CFDIResultadoCertificacion[] res = comprobante.resultados;
                            if (res[0].cfdiTimbrado != null)
                                cfd.CFDXML = Encoding.UTF8.GetString(res[0].cfdiTimbrado);
                            else
                                throw new Exception(string.Format("SolucionFactible.Resultado: {0}", res[0].mensaje));
                        }
                        else
                        {
                            throw new Exception(string.Format("SolucionFactible.Resultado: {0}", comprobante.mensaje));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SolucionFactible");
            }
            catch (Exception e)
            {
                throw e;
            }

            return cfd;
        }

        /// <summary>
        /// Certifica un comprobante con el PAC FactureHoy
        /// </summary>
        /// <param name="Comprobante">Objeto del comprobante de retención a certificar.</param>
        /// <param name="cfd">Objeto de FactureHoy serializado.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws de FactureHoy.</param>
        /// <param name="Password">Contraseña  para el ws de FactureHoy.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        public CfdEntity CertifyRetencionWithFactureHoy(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();
                // Valida que el comprobante se pueda timbrar
                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                string SignedFileName = string.Format("{0}_Signed_CFDI_{1}{2}", Comprobante.Emisor.RFCEmisor, cfd.Serie, cfd.Folio);
                string SignedXmlFileName = string.Format("{0}.xml", SignedFileName);
                int CuentaCliente = 0;

                //Certifica el Comprobante con el PAC
                if (!EnProduccion)
                {
                    // Pruebas *****************************************
                    CuentaCliente = 41692353;
                    using (CFDLib.FactureHoyRetencionesPrueba.WsTimbradoRetenciones Service = new CFDLib.FactureHoyRetencionesPrueba.WsTimbradoRetenciones())
                    {
                        CFDLib.FactureHoyRetencionesPrueba.wsResponseBO response = Service.EmitirTimbrarRetenciones(
                            "AAA010101AAA.Test.User",
                            "FACTUREHOY_TEST_PASSWORD",
                            5906390,
                            cfd.Xml);

                        if (!response.isError)
                        {
                            byte[] bXML = response.XML;
                            this.WriteFile(SignedXmlFileName, bXML);
                            cfd.CFDXML = ReadTextFile(SignedXmlFileName);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", response.message));
                        }
                    }
                }
                else if (EnProduccion)
                {
                    // Prodduccion **************************
                    CuentaCliente = 90767303;
                    using (CFDLib.FactureHoyRetencionesProduccion.WsTimbradoRetenciones Service = new CFDLib.FactureHoyRetencionesProduccion.WsTimbradoRetenciones())
                    {
                        CFDLib.FactureHoyRetencionesProduccion.wsResponseBO response = Service.EmitirTimbrarRetenciones(
                            Configuration.UsuarioPAC,
                            Configuration.PasswordPAC,
                            CuentaCliente,
                            cfd.Xml);

                        if (!response.isError)
                        {
                            byte[] bXML = response.XML;
                            this.WriteFile(SignedXmlFileName, bXML);
                            cfd.CFDXML = ReadTextFile(SignedXmlFileName);
                        }
                        else
                        {
                            throw new Exception(string.Format("FactureHoy.Resultado: {0}", response.message));
                        }
                    }
                }


                // Obteneo el Three Fiscal Digital
                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                try
                {
                    if (File.Exists(SignedXmlFileName))
                        File.Delete(SignedXmlFileName);
                }
                catch (Exception exp)
                {
                    Console.WriteLine(exp.Message);
                }
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy.");
            }
            catch (Exception e)
            {
                throw e;
            }

            return cfd;
        }

        /// <summary>
        /// Certifica un comprobante con el PAC ComercioDigital
        /// </summary>
        /// <param name="Comprobante">Objeto del comprobante de retención a certificar.</param>
        /// <param name="cfd">Objeto de ComercioDigital serializado.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws de ComercioDigital.</param>
        /// <param name="Password">Contraseña  para el ws de ComercioDigital.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        public CfdEntity CertifyRetencionWithComercioDigital(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();
                // Valida que el comprobante se pueda timbrar
                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                XmlDocument RegXML = new XmlDocument();
                RegXML.LoadXml(cfd.CFDXML);
                string YourDocumentsPath = Path.Combine(System.Environment.CurrentDirectory, "DalvatixTMP");
                if (!Directory.Exists(YourDocumentsPath))
                {
                    Directory.CreateDirectory(YourDocumentsPath);
                }
                RegXML.Save(Path.Combine(YourDocumentsPath, "RetencionXML.xml"));

                //Certifica el Comprobante con el PAC
                if (!EnProduccion)
                {
                    string error = "";
                    byte[] bTimbre;

                    CFDLib.CFDIComercioDigitalPruebas.TimbrarV3 service = new CFDLib.CFDIComercioDigitalPruebas.TimbrarV3();
                    service.RetencionXml("AAA010101AAA", "PWD", cfd.Xml, out error, out bTimbre);
                    if (error.ToUpper() != "OK")
                    {
                        throw new Exception(string.Format("ComercioDigital.Resultado: {0}", error));
                    }
                    cfd.CFDXML = Encoding.UTF8.GetString(bTimbre);
                    string preamble = Encoding.UTF8.GetString(Encoding.UTF8.GetPreamble());
                    if (cfd.CFDXML.StartsWith(preamble))
                    {
                        cfd.CFDXML = cfd.CFDXML.Remove(0, preamble.Length);
                    }
                }
                else if (EnProduccion)
                {
                    string error = "";
                    byte[] bTimbre;

                    CFDLib.CDFIComercioDigitalProduccion.TimbrarV3 service = new CFDLib.CDFIComercioDigitalProduccion.TimbrarV3();
                    service.RetencionXml(UserName, Password, cfd.Xml, out error, out bTimbre);
                    if (error.ToUpper() != "OK")
                    {
                        throw new Exception(string.Format("ComercioDigital.Resultado: {0}", error));
                    }
                    cfd.CFDXML = Encoding.UTF8.GetString(bTimbre);
                    string preamble = Encoding.UTF8.GetString(Encoding.UTF8.GetPreamble());
                    if (cfd.CFDXML.StartsWith(preamble))
                    {
                        cfd.CFDXML = cfd.CFDXML.Remove(0, preamble.Length);
                    }

                    XmlDocument RegTimbreXML = new XmlDocument();
                    RegTimbreXML.LoadXml(cfd.CFDXML);
                    RegTimbreXML.Save(Path.Combine(YourDocumentsPath, "RetencionTimbradaXML.xml"));
                }


                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
            }
            catch (Exception e)
            {
                throw e;
            }

            return cfd;
        }

        /// <summary>
        /// Certifica un comprobante con el PAC InvoiceOne
        /// </summary>
        /// <param name="Comprobante">Objeto del comprobante de retención a certificar.</param>
        /// <param name="cfd">Objeto de InvoiceOne serializado.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws de InvoiceOne.</param>
        /// <param name="Password">Contraseña  para el ws de InvoiceOne.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        public CfdEntity CertifyRetencionWithInvoiceOne(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();
                // Valida que el comprobante se pueda timbrar
                if (EnProduccion && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                    return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                // Certifica el Comprobante con el PAC
                using (CFDLib.CFDIInvoiceOne.TimbreCFDI ws = new CFDLib.CFDIInvoiceOne.TimbreCFDI())
                {
                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(this.OnValidateCertificate);
                    CFDLib.CFDIInvoiceOne.IOAcuseTimbradoCfdi response = null;

                    if (EnProduccion)
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential cred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = cred;
                            ws.Proxy = wp;
                        }
                        response = ws.ObtenerCFDI(UserName, Password, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential cred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy wp = new WebProxy(Configuration.ProxyServer, Convert.ToInt16(Configuration.ProxyPort));
                            wp.Credentials = cred;
                            ws.Proxy = wp;
                        }
                        response = ws.ObtenerCFDIPrueba(UserName, Password, cfd.CFDXML);
                    }

                    if (response != null && !string.IsNullOrEmpty(response.Xml))
                        cfd.CFDXML = response.Xml;
                    else
                        throw new Exception("InvoiceOne.Resultado: no se recibió el comprobante timbrado.");
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception("InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado");
                }
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
            }
            catch (Exception e)
            {
                throw e;
            }

            return cfd;
        }

        #endregion

        /// <summary>
        /// Timbra con el PAC de Edicom
        /// </summary>
        /// <param name="Certificado">Información del Certificado.</param>
        /// <param name="Folios">Información de los folios asociados al Emisor.</param>
        /// <param name="Comprobante">Objeto del comprobante.</param>
        /// <param name="PrivateKeyPath">Path de la llave privada.</param>
        /// <param name="XmlFilePath">Path del XML.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws de Edicom.</param>
        /// <param name="Password">Contraseña  para el ws de Edicom.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        [Obsolete("[GeneraFacturaWithEdicom] esta obsoleto, por favor utilice el método [CertifyInvoiceWithEdicom] en su lugar.")]
        public CfdEntity GeneraFacturaWithEdicom(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);
                FacturaHandler handler = new FacturaHandler();
                CfdEntity cfd = GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, Configuration);
                if (EnProduccion && !Comprobante.IsCancelled)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                // Se nombran los archivos físicos pues Edicom solo recibe archivos en el Servicio.
                string FileName = string.Format("CFDI_{0}{1}", cfd.Serie, cfd.Folio);
                string SignedFileName = string.Format("Signed_CFDI_{0}{1}", cfd.Serie, cfd.Folio);
                string ZipFileName = string.Format("{0}.zip", FileName);
                string XmlFileName = string.Format("{0}.xml", FileName);
                string SignedZipFileName = string.Format("{0}.zip", SignedFileName);
                string SignedXmlFileName = string.Format("{0}.xml", SignedFileName);

                //Certifica el CFD-I con el PAC
                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();
                if (CompressCFDI(XmlFileName, cfd.CFDXML.Trim(), ZipFileName))
                {
                    byte[] oComprobante = this.GetFileAsByteArray(ZipFileName);

                    using (CFDLib.CFDIEdicom.CFDiService service = new CFDLib.CFDIEdicom.CFDiService())
                    {
                        System.Net.ServicePointManager.ServerCertificateValidationCallback =
                            new System.Net.Security.RemoteCertificateValidationCallback(this.OnValidateCertificate);
                        byte[] response;

                        if (EnProduccion)
                        {
                            response = service.getCfdi(UserName, Password, oComprobante);
                        }
                        else
                        {
                            response = service.getCfdiTest(UserName, Password, oComprobante);
                        }

                        WriteFile(SignedZipFileName, response);
                        SignedXmlFileName = DecompressCFDI(SignedZipFileName);
                        cfd.CFDXML = ReadTextFile(SignedXmlFileName);
                    }
                }

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                try
                {
                    if (File.Exists(ZipFileName))
                        File.Delete(ZipFileName);

                    if (File.Exists(XmlFileName))
                        File.Delete(XmlFileName);

                    if (File.Exists(SignedZipFileName))
                        File.Delete(SignedZipFileName);

                    if (File.Exists(SignedXmlFileName))
                        File.Delete(SignedXmlFileName);
                }
                catch (Exception exp)
                {
                    Console.WriteLine(exp.Message);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom");

                return cfd;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Timbra con el PAC de Konesh
        /// </summary>
        /// <param name="Certificado">Información del Certificado.</param>
        /// <param name="Folios">Información de los folios asociados al Emisor.</param>
        /// <param name="Comprobante">Objeto del comprobante.</param>
        /// <param name="PrivateKeyPath">Path de la llave privada.</param>
        /// <param name="XmlFilePath">Path del XML.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws del PAC.</param>
        /// <param name="Password">Contraseña  para el ws del PAC.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        [Obsolete("[GeneraFacturaWithKonesh] esta obsoleto, por favor utilice el método [CertifyInvoiceWithKonesh] en su lugar.")]
        public CfdEntity GeneraFacturaWithKonesh(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler handler = new FacturaHandler();
                CfdEntity cfd = GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, Configuration);
                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                //Certifica el Comprobante con el PAC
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

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Konesh");

                return cfd;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Timbra con el PAC de Ecodex
        /// </summary>
        /// <param name="Certificado">Información del Certificado.</param>
        /// <param name="Folios">Información de los folios asociados al Emisor.</param>
        /// <param name="Comprobante">Objeto del comprobante.</param>
        /// <param name="PrivateKeyPath">Path de la llave privada.</param>
        /// <param name="XmlFilePath">Path del XML.</param>
        /// <param name="Configuration">Objeto que espeifica la configuración del PAC</param>
        /// <param name="UserName">Usuario para el ws del PAC.</param>
        /// <param name="Password">Contraseña  para el ws del PAC.</param>
        /// <param name="EnProduccion">Si es true, el timbre es de producción de lo contrario, es de Testing</param>
        /// <returns>El CFD del comprobabte</returns>
        /// <param name="IdLicencia">Id de la licencia en Minetra</param>
        /// <param name="IdProyecto">Id del proyecto que tiene la licencia que consume el timbrado</param>
        [Obsolete("[GeneraFacturaWithEcodex] esta obsoleto, por favor utilice el método [CertifyInvoiceWithEcodex] en su lugar.")]
        public CfdEntity GeneraFacturaWithEcodex(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-1);
                Random Rnd = new Random();
                long transactionId = Rnd.Next();

                string Token = CreateToken(Comprobante.Emisor.RFC, transactionId, Configuration.IdIntegrator, "", EnProduccion);

                FacturaHandler handler = new FacturaHandler();
                CfdEntity cfd = GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, Configuration);
                if (EnProduccion)
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;

                cfd.CFDXML = cfd.CFDXML.Replace("utf-8", "UTF-8").Trim();

                //Certifica el Comprobante con el PAC
                cfd.CFDXML = CreateTimbre(Comprobante.Emisor.RFC, cfd.CFDXML, transactionId, Configuration.IdIntegrator, Token, EnProduccion);

                cfd.TimbreFiscalDigital = handler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Ecodex");

                return cfd;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        public static string CreateToken(string RFC, long transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            string Request = string.Empty;
            string url = string.Empty;

            try
            {
                return string.Empty;
            }
            catch (Exception)
            {
                throw;
            }
        }

        public static string Hash(string ToHash)
        {
            Encoder enc = System.Text.Encoding.UTF8.GetEncoder();

            byte[] buffer = new byte[enc.GetByteCount(ToHash.ToCharArray(), 0, ToHash.Length, true)];
            enc.GetBytes(ToHash.ToCharArray(), 0, ToHash.Length, buffer, 0, true);

            using (System.Security.Cryptography.SHA1 sha1 = new System.Security.Cryptography.SHA1CryptoServiceProvider())
            {
                byte[] result = sha1.ComputeHash(buffer);
                return BitConverter.ToString(result).Replace("-", "").ToLower();
            }
        }

        public static string CreateTimbre(string RFC, string CFDXML, long transactionId, string IdIntegrator, string token, bool EnProduccion)
        {
            string Request = string.Empty;
            return string.Empty;
        }

        public static bool CancelTimbre(string rfc, string token, long TransaccionID, string uuid, bool EnProduccion)
        {
            string Request = string.Empty;
            return false;
        }

        /// <summary>
        /// Devuelve el Atributo del documento XML especificado.
        /// </summary>
        /// <param name="Document">El XmlDocument del cual leer el atributo.</param>
        /// <param name="AttributeName">Nombre del atributo a retornar.</param>
        /// <returns>El valor del atributo que se busca.</returns>
        /// <remarks>Si no existe el atributo en el documento XML, se retorna una cadena vacia.</remarks>
        public string GetDocumentAttribute(XmlDocument Document, string AttributeName)
        {
            string ret = "";

            if ((Document != null) && (!string.IsNullOrEmpty(AttributeName)))
            {
                if ((Document.DocumentElement != null) && (Document.DocumentElement.Attributes != null) && (Document.DocumentElement.Attributes.Count > 0))
                {
                    foreach (System.Xml.XmlAttribute identificator in Document.DocumentElement.Attributes)
                        if (string.Compare(AttributeName, identificator.Name, true) == 0)
                        {
                            ret = identificator.Value;
                            break;
                        }
                }
            }
            else
                throw new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.");

            return ret;
        }

        /// <summary>
        /// Devulve el atributo de un nodo
        /// </summary>
        /// <param name="Document">El XmlDocument del cual leer el atributo.</param>
        /// <param name="NodeName">Nombre del nodo a leer.</param>
        /// <param name="AttributeName">EL atributo del nodo a leer.</param>
        /// <returns>El valor del atributo requerido.</returns>
        /// <remarks>Si el atributo no se encuentra se devuelve un valor vacio para el mismo.</remarks>
        public string GetAttributeFromNode(XmlDocument Document, string NodeName, string AttributeName)
        {
            string ret = "";

            if ((Document != null) && (!string.IsNullOrEmpty(NodeName)) && (!string.IsNullOrEmpty(AttributeName)))
            {
                XmlNodeList Node = Document.GetElementsByTagName(NodeName);
                if ((Node != null) && (Node.Count > 0) && (Node.Item(0).Attributes != null) && (Node.Item(0).Attributes.Count > 0))
                {
                    foreach (System.Xml.XmlAttribute identificator in Node.Item(0).Attributes)
                        if (string.Compare(AttributeName, identificator.Name, true) == 0)
                        {
                            ret = identificator.Value;
                            break;
                        }
                }
            }
            else
                throw new ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.");

            return ret;
        }

        /// <summary>
        /// Valida el sello digital usando un certificado válido, ya sea el Global de Producción o otro de pruebas.
        /// </summary>
        /// <returns>Nos retorna el algoritmo que funcionó exitosamente para poder leer la firma digital</returns>
        /// <remarks>Se prueban los algoritmos MD5 y SHA1; si ninguno funciona se retorna una cadena vacia.</remarks>
        public string ValidateData(string CertificateFileName, string OriginalString, string DigitalSeal)
        {
            string Algorithm = "";
            X509Certificate cert = new X509Certificate(CertificateFileName);
            FirebirdCryptography Crypto = new FirebirdCryptography();
            RSACryptoServiceProvider Provider = Crypto.GetPublicKeyFromX509Certificate(cert);
            if (Provider == null)
                throw new Exception("Certificado no válido");

            byte[] _originalString = System.Text.Encoding.UTF8.GetBytes(OriginalString);
            byte[] _signedString = Convert.FromBase64String(DigitalSeal);
            try
            {
                String TestAlgorithm = "MD5";
                if (Provider.VerifyData(_originalString, CryptoConfig.MapNameToOID(TestAlgorithm), _signedString))
                    Algorithm = TestAlgorithm;
                TestAlgorithm = "SHA1";
                if (Provider.VerifyData(_originalString, CryptoConfig.MapNameToOID(TestAlgorithm), _signedString))
                    Algorithm = TestAlgorithm;
            }
            catch (Exception exp)
            {
                throw new Exception("Error al validar el sello", exp);
            }
            return Algorithm;
        }
    }
}
