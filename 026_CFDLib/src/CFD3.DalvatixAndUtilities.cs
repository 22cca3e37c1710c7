/*
 * Gathers file, zip, XML and Base64 helpers together with calls to a remote
 * stamping-and-registration web service, for both ordinary vouchers and withholding documents.
 * Both PuedeTimbrar overloads and both RegistraCFDI overloads share one service client field and
 * create it on first use, so whichever runs first builds it for the rest. PuedeTimbrar turns a
 * non-empty service reply into an exception, while RegistraCFDI turns any exception into a false
 * result. The zip helpers pack a CFDI string into a one-entry archive and pull the first entry
 * back out to disk.
 */
using System;
using System.Text;
using System.IO;
using Ionic.Zip;

using System.ServiceModel;

using CFDLib.Entities;

namespace CFDLib
{
    public partial class CFD3
    {
        /// <summary>
        /// Reads a whole file into a buffer sized from the stream length; FileShare.Read lets other
        /// readers open the file at the same time.
        /// </summary>
        public byte[] GetFileAsByteArray(string FileName)
        {
            Byte[] ByteContent = null;
            FileStream m_FileStream = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            ByteContent = new byte[m_FileStream.Length];
            int iTotalReaded = m_FileStream.Read(ByteContent, 0, ByteContent.Length);
            m_FileStream.Dispose();
            return ByteContent;
        }

        /// <summary>
        /// FileMode.Create makes a new file or truncates an existing one, so earlier content is
        /// replaced, not appended to.
        /// </summary>
        public void WriteFile(string FileName, Byte[] Data)
        {
            FileStream m_FileStream = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            m_FileStream.Write(Data, 0, Data.Length);
            m_FileStream.Close();
        }

        /// <summary>
        /// StreamReader picks the encoding from a byte order mark if one is present, and otherwise
        /// reads the text as UTF-8.
        /// </summary>
        public string ReadTextFile(string FileName)
        {
            string Tmp;
            StreamReader sr = new StreamReader(FileName);
            Tmp = sr.ReadToEnd();
            sr.Dispose();
            return Tmp;
        }

        /// <summary>
        /// Returns true or throws; it never returns false. When SendToMinetra is false no call is
        /// made and the result is true.
        /// </summary>
        public bool PuedeTimbrar(ComprobanteEntity Comprobante, bool SendToMinetra)
        {
            string sRequest = "";

            try
            {
                // Any exception from creating the client or calling it is swallowed below, leaving
                // sRequest empty, so a failed call lets the caller go on as if allowed.
                if (SendToMinetra)
                {
                    if (m_FacturakCFDIService == null)
                        m_FacturakCFDIService = new FacturakCFDIService.Service();

                    sRequest = m_FacturakCFDIService.PuedeTimbrar(Comprobante.Emisor.RFC, Comprobante.Serie, Comprobante.Folio.ToString());
                }
            }
            catch (Exception ignore) { }

            // This check sits outside the try so the exception it raises reaches the caller; any
            // non-empty reply text is taken as the refusal reason.
            if (!String.IsNullOrEmpty(sRequest))
                throw new Exception(String.Format("FacturakCFDIService: {0}", sRequest));

            return true;
        }

        /// <summary>
        /// Same flow as the voucher overload, but takes the issuer RFC, series and integer folio
        /// from the withholding entity.
        /// </summary>
        public bool PuedeTimbrar(Entities.Retenciones.RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string sRequest = "";

            try
            {
                if (SendToMinetra)
                {
                    if (m_FacturakCFDIService == null)
                        m_FacturakCFDIService = new FacturakCFDIService.Service();

                    sRequest = m_FacturakCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch (Exception ignore) { }

            if (!String.IsNullOrEmpty(sRequest))
                throw new Exception(String.Format("FacturakCFDIService: {0}", sRequest));

            return true;
        }

        /// <summary>
        /// Copies issuer, receiver, stamp and amount data into a service record and returns the
        /// service's answer; any exception while building or sending the record yields false
        /// instead of propagating.
        /// </summary>
        public bool RegistraCFDI(ComprobanteEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Registrado = false;
            try
            {
                if (m_FacturakCFDIService == null)
                    m_FacturakCFDIService = new FacturakCFDIService.Service();

                FacturakCFDIService.CLS_CFDIInfo RegisterInfo = new FacturakCFDIService.CLS_CFDIInfo();

                RegisterInfo.CFDXML = CFD.CFDXML;
                RegisterInfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                RegisterInfo.EmisorRfc = Comprobante.Emisor.RFC;
                RegisterInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                RegisterInfo.Folio = Convert.ToInt32(CFD.Folio);
                RegisterInfo.IdLicencia = IdLicencia;
                RegisterInfo.IdProyecto = IdProyecto;
                // VAT is read from the first transfer tax entry only.
                RegisterInfo.Iva = (decimal)Comprobante.Impuestos.Traslados[0].Importe;
                RegisterInfo.PAC = PAC;
                RegisterInfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                RegisterInfo.ReceptorRfc = Comprobante.Receptor.RFC;
                RegisterInfo.ReceptorEmail = Comprobante.Receptor.Email;
                RegisterInfo.Serie = CFD.Serie;
                RegisterInfo.Subtotal = (decimal)Comprobante.SubTotal;
                RegisterInfo.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                RegisterInfo.Total = (decimal)Comprobante.Total;
                RegisterInfo.UUID = CFD.TimbreFiscalDigital.UUID;

                Registrado = m_FacturakCFDIService.RegisterCFDI(RegisterInfo);
            }
            catch (Exception Ex)
            {
            }
            return Registrado;
        }

        /// <summary>
        /// Fills a smaller record than the voucher overload: there are no VAT, subtotal, receiver
        /// RFC, email or voucher type fields, and the total comes from the operation total amount.
        /// </summary>
        public bool RegistraCFDI(CFDLib.Entities.Retenciones.RetencionesEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Registrado = false;
            try
            {
                if (m_FacturakCFDIService == null)
                    m_FacturakCFDIService = new FacturakCFDIService.Service();

                FacturakCFDIService.CLS_CFDIInfo RegisterInfo = new FacturakCFDIService.CLS_CFDIInfo();

                RegisterInfo.CFDXML = CFD.CFDXML;
                RegisterInfo.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                RegisterInfo.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                RegisterInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                RegisterInfo.Folio = Convert.ToInt32(CFD.Folio);
                RegisterInfo.IdLicencia = IdLicencia;
                RegisterInfo.IdProyecto = IdProyecto;
                RegisterInfo.PAC = PAC;
                RegisterInfo.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                RegisterInfo.Serie = CFD.Serie;
                RegisterInfo.Total = Comprobante.Totales.MontoTotOperacion;
                RegisterInfo.UUID = CFD.TimbreFiscalDigital.UUID;

                Registrado = m_FacturakCFDIService.RegisterCFDI(RegisterInfo);
            }
            catch (Exception Ex)
            {
            }
            return Registrado;
        }

        /// <summary>
        /// Adds a fixed TimbreFiscalDigital element to the voucher XML and returns the reserialized
        /// document; the attribute values are literal and are not computed from the voucher.
        /// </summary>
        public string GetXMLWithFakeTimbre(string CFDXML)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();

            xmlDoc.LoadXml(CFDXML.Trim());
            System.Xml.XmlNode elem = xmlDoc.DocumentElement;

            System.Xml.XmlNode ComplementNode = null;

            //Busca el nodo de complemento
            foreach (System.Xml.XmlNode xNode in elem.ChildNodes)
                if (xNode.Name.Contains("Complemento"))
                    ComplementNode = xNode;

            System.Xml.XmlDocumentFragment xfrag;
            // The stamp goes into an existing complement only when it already has children; an
            // empty or missing complement leads to a new Complemento wrapper appended at the end
            // of the root.
            if (ComplementNode != null && ComplementNode.HasChildNodes)
            {
                xfrag = xmlDoc.CreateDocumentFragment();

                xfrag.InnerXml =
                                "<TimbreFiscalDigital version=\"1.0\" " +
                                "UUID=\"33333333-TEST-TEST-TEST-333333333333\" " +
                                "FechaTimbrado=\"2011-01-01T00:00:00\" " +
                                "selloCFD=\"Wa+1f24NJOKN8Eo2sdE2QgtthddW6RFG4ZHqhAH7qVBt6MxJmj60JGhb/FT21hHJoM8HT48Sjwu6H5qCwoXb1nL+MFvsWVc5VMWqv0Wv3mbY4p8lafaxc8O4gSU0gPE5f+kHuwGPuCe3OnlTuDgj6EntCemBcPvcxqh8gUnTOtM=\" " +
                                "noCertificadoSAT=\"30001000000100000800\" " +
                                "selloSAT=\"timbre para una prefactura.\" />";

                ComplementNode.AppendChild(xfrag);
            }
            else
            {
                xfrag = xmlDoc.CreateDocumentFragment();
                xfrag.InnerXml =
                    "<Complemento>" +
                                "<TimbreFiscalDigital version=\"1.0\" " +
                                "UUID=\"33333333-TEST-TEST-TEST-333333333333\" " +
                                "FechaTimbrado=\"2011-01-01T00:00:00\" " +
                                "selloCFD=\"Wa+1f24NJOKN8Eo2sdE2QgtthddW6RFG4ZHqhAH7qVBt6MxJmj60JGhb/FT21hHJoM8HT48Sjwu6H5qCwoXb1nL+MFvsWVc5VMWqv0Wv3mbY4p8lafaxc8O4gSU0gPE5f+kHuwGPuCe3OnlTuDgj6EntCemBcPvcxqh8gUnTOtM=\" " +
                                "noCertificadoSAT=\"30001000000100000800\" " +
                                "selloSAT=\"timbre para una prefactura.\" />" +
                    "</Complemento>";

                elem.AppendChild(xfrag);

            }
            // Serializes the whole document, including any declaration it holds, into an in-memory
            // string.
            System.IO.StringWriter sw = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xw = new System.Xml.XmlTextWriter(sw);
            xmlDoc.WriteTo(xw);

            return sw.ToString();
        }

        /// <summary>
        /// Builds an archive with one entry named SourceFileName whose text is Content encoded as
        /// UTF-8, then saves it to TargetZipFile; errors propagate as exceptions, so true is the
        /// only value returned.
        /// </summary>
        public bool CompressCFDI(string SourceFileName,string Content, string TargetZipFile)
        {
            //TRY TO COMPRESS THE CFDI
            ZipFile TmpZip = new ZipFile();

            TmpZip.AddEntry(SourceFileName, Content, Encoding.UTF8);
            TmpZip.Save(TargetZipFile);
            TmpZip.Dispose();

            return true;
        }

        /// <summary>
        /// Returns the name of the first archive entry after extracting it, or an empty string when
        /// the archive holds no entries.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
        {
            string TmpExtractedCFD;

            //DESCOMPRIME EL CFDI
            ZipFile zip = Ionic.Zip.ZipFile.Read(SourceZIPFile);

            TmpExtractedCFD = "";
            if (zip.Entries.Count > 0)
            {
                foreach (ZipEntry e in zip.Entries)
                {
                    TmpExtractedCFD = e.FileName;
                    // Extract with no target path writes into the current working directory,
                    // silently replacing a file of the same name; the break stops after that first
                    // entry.
                    e.Extract(ExtractExistingFileAction.OverwriteSilently);
                    break;
                }
            }
            zip.Dispose();

            return TmpExtractedCFD;
        }


        /// <summary>
        /// Matches the remote certificate validation callback signature and accepts a server
        /// certificate only when SSL reported no policy errors.
        /// </summary>
        private static bool OnValidateCertificate(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// ASCII encoding turns each character outside the 7-bit range into '?' before encoding;
        /// for example "Hi" becomes bytes 72 and 105 and then "SGk=".
        /// </summary>
        public static string EncodeTo64(string toEncode)
        {
            byte[] toEncodeAsBytes = System.Text.Encoding.ASCII.GetBytes(toEncode);
            string returnValue = EncodeTo64(toEncodeAsBytes);
            return returnValue;
        }

        /// <summary>
        /// Standard Base64 with padding, so every 3 input bytes become 4 output characters.
        /// </summary>
        public static string EncodeTo64(byte[] toEncodeAsBytes)
        {
            string returnValue = System.Convert.ToBase64String(toEncodeAsBytes);
            return returnValue;
        }
    }
}
