/*
 * Provides the file, zip and remote-service helpers that the stamping methods of CFD3 depend on.
 * Stamping flows write reply bytes with WriteFile, unpack them with DecompressCFDI, and read the
 * text back with ReadTextFile, all relative to the current directory. PuedeTimbrar and
 * RegistraCFDI share one lazily created remote service field: the first checks, before stamping,
 * whether a document may be stamped, and the second records the stamped result afterwards.
 * GetXMLWithFakeTimbre inserts a fixed placeholder stamp into an XML document.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using Ionic.Zip;
using CFDLib.Entities;
using CFDLib.Entities.Retenciones;
using lib_q;
using DevExpress.XtraCharts;
using System.Data;

namespace CFDLib
{
	public partial class CFD3
	{
        /// <summary>
        /// The file is opened read-only while still allowing other readers, and the buffer is sized
        /// to the full file length before a single Read fills it.
        /// </summary>
        public byte[] GetFileAsByteArray(string FileName)
        {
            byte[] RawBytes = null;
            FileStream fsSrc = new
            FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            RawBytes = new Byte[fsSrc.Length];
            fsSrc.Read(RawBytes, 0, RawBytes.Length);
            fsSrc.Dispose();
            return RawBytes;
        }

        /// <summary>
        /// FileMode.Create overwrites an existing file. A null Data throws at Data.Length before
        /// anything is written.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            FileStream FStream = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            FStream.Write(Data, 0, Data.Length);
            FStream.Close();
        }

        /// <summary>
        /// StreamReader detects a byte order mark and removes it, so text returned by a service
        /// comes back without a leading U+FEFF.
        /// </summary>
        public string ReadTextFile(string FileName)
		{
			StreamReader SReader = new StreamReader(FileName);
            string Text = SReader.ReadToEnd();
            SReader.Dispose();
			return Text;
		}

        /// <summary>
        /// The remote service is asked only when SendToMinetra is true. Any exception from that
        /// call is swallowed, which leaves Msg empty so stamping goes ahead. A non-empty message is
        /// thrown with the "DalvatixCFDIService: " prefix. In every other case the method returns
        /// true.
        /// </summary>
        public bool PuedeTimbrar(ComprobanteEntity Comprobante, bool SendToMinetra)
        {
            string Msg = "";
            try
            {
                if (SendToMinetra)
                {
                    // The service object is created on first use and then reused by both
                    // PuedeTimbrar overloads and both RegistraCFDI overloads.
                    if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                    Msg = m_DalvatixCFDIService.PuedeTimbrar(Comprobante.Emisor.RFC, Comprobante.Serie, Comprobante.Folio.ToString());
                }
            }
            catch
            {
            }
            if (!String.IsNullOrEmpty(Msg))
            {
                throw new Exception(string.Format("{0}{1}", "DalvatixCFDIService: ", Msg));
            }
            return true;
        }

        /// <summary>
        /// Same check as the invoice overload, using the withholding's issuer RFC, Serie and
        /// FolioInt.
        /// </summary>
        public bool PuedeTimbrar(RetencionesEntity Comprobante, bool SendToMinetra)
        {
            string Msg = "";
            try
            {
                if (SendToMinetra)
                {
                    if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                    Msg = m_DalvatixCFDIService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch
            {
            }
            if (!String.IsNullOrEmpty(Msg))
            {
                throw new Exception(string.Format("{0}{1}", "DalvatixCFDIService: ", Msg));
            }
            return true;
        }

        /// <summary>
        /// Builds the record sent to the remote service and returns the service's answer. Any
        /// exception is swallowed and the method returns false. For example, a Folio of "A12" makes
        /// Convert.ToInt32 throw, and an invoice with no transferred taxes fails at Traslados[0].
        /// </summary>
        public bool RegistraCFDI(ComprobanteEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Result = false;
            try
            {
                if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                DalvatixCFDIService.CLS_CFDIInfo CfdiInfo = new DalvatixCFDIService.CLS_CFDIInfo();
                CfdiInfo.CFDXML = CFD.CFDXML;
                CfdiInfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                CfdiInfo.EmisorRfc = Comprobante.Emisor.RFC;
                CfdiInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                CfdiInfo.Folio = Convert.ToInt32(CFD.Folio);
                CfdiInfo.IdLicencia = IdLicencia;
                CfdiInfo.IdProyecto = IdProyecto;
                // Only the amount of the first transferred tax is reported as Iva.
                CfdiInfo.Iva = (decimal)Comprobante.Impuestos.Traslados[0].Importe;
                CfdiInfo.PAC = PAC;
                CfdiInfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                CfdiInfo.ReceptorRfc = Comprobante.Receptor.RFC;
                CfdiInfo.ReceptorEmail = Comprobante.Receptor.Email;
                CfdiInfo.Serie = CFD.Serie;
                CfdiInfo.Subtotal = (decimal)Comprobante.SubTotal;
                CfdiInfo.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                CfdiInfo.Total = (decimal)Comprobante.Total;
                CfdiInfo.UUID = CFD.TimbreFiscalDigital.UUID;
                Result = m_DalvatixCFDIService.RegisterCFDI(CfdiInfo);
            }
            catch (Exception)
            {
            }
            return Result;
        }

        /// <summary>
        /// The withholding version fills fewer fields: no Iva, Subtotal, receiver RFC or email is
        /// set. The total comes from Totales.MontoTotOperacion. Failures are swallowed as in the
        /// invoice version.
        /// </summary>
        public bool RegistraCFDI(RetencionesEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool Result = false;
            try
            {
                if (m_DalvatixCFDIService == null) m_DalvatixCFDIService = new DalvatixCFDIService.Service();
                DalvatixCFDIService.CLS_CFDIInfo CfdiInfo = new DalvatixCFDIService.CLS_CFDIInfo();
                CfdiInfo.CFDXML = CFD.CFDXML;
                CfdiInfo.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                CfdiInfo.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                CfdiInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                CfdiInfo.Folio = Convert.ToInt32(CFD.Folio);
                CfdiInfo.IdLicencia = IdLicencia;
                CfdiInfo.IdProyecto = IdProyecto;
                CfdiInfo.PAC = PAC;
                CfdiInfo.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                CfdiInfo.Serie = CFD.Serie;
                CfdiInfo.Total = Comprobante.Totales.MontoTotOperacion;
                CfdiInfo.UUID = CFD.TimbreFiscalDigital.UUID;
                Result = m_DalvatixCFDIService.RegisterCFDI(CfdiInfo);
            }
            catch (Exception)
            {
            }
            return Result;
        }

        /// <summary>
        /// Adds a fixed TimbreFiscalDigital placeholder so that unstamped XML can be handled like a
        /// stamped document. The loop keeps the last direct child of the root whose name contains
        /// "Complemento", which also matches "cfdi:Complemento". If that node has children, the
        /// placeholder is appended to it. Otherwise a new Complemento holding the placeholder is
        /// appended to the root, so an existing but empty Complemento ends up next to a second one.
        /// </summary>
        public string GetXMLWithFakeTimbre(string CFDXML)
        {
            XmlDocument CFDDoc = new XmlDocument();
            CFDDoc.LoadXml(CFDXML.Trim());
            XmlNode RootNode = CFDDoc.DocumentElement;
            XmlNode ComplementoNode = null;
            foreach (XmlNode Node in RootNode.ChildNodes)
            {
                if (Node.Name.Contains("Complemento"))
                {
                    ComplementoNode = Node;
                }
            }
            // ¿Ya existe el nodo? << Entonces solo agregar
            if (ComplementoNode != null
                && ComplementoNode.HasChildNodes)
            {
                XmlDocumentFragment TimbreFC = CFDDoc.CreateDocumentFragment();
                TimbreFC.InnerXml = "<TimbreFiscalDigital version=\"1.0\" UUID=\"33333333-" +
                    "TEST-TEST-TEST-333333333333\" FechaTimbrado=\"2011-01-01T00:00:00\" " +
                    "selloCFD=\"Wa+1f24NJOKN8Eo2sdE2QgtthddW6RFG4ZHqhAH7qVBt6MxJmj60JGhb/" +
                    "FT21hHJoM8HT48Sjwu6H5qCwoXb1nL+MFvsWVc5VMWqv0Wv3mbY4p8lafaxc8O4gSU" +
                    "0gPE5f+kHuwGPuCe3OnlTuDgj6EntCemBcPvcxqh8gUnTOtM=\" " +
                    "noCertificadoSAT=\"30001000000100000800\" selloSAT=\"timbre " +
                    "para una prefactura.\" />";
                ComplementoNode.AppendChild(TimbreFC);
            }
            // << No? >> agregar también el nodo padre Complemento
            else
            {
                XmlDocumentFragment ComplementoFC = CFDDoc.CreateDocumentFragment();
                ComplementoFC.InnerXml = "<Complemento><TimbreFiscalDigital version=\"1.0\" UUID=\"33333333-" +
                    "TEST-TEST-TEST-333333333333\" FechaTimbrado=\"2011-01-01T00:00:00\" " +
                    "selloCFD=\"Wa+1f24NJOKN8Eo2sdE2QgtthddW6RFG4ZHqhAH7qVBt6MxJmj60JGhb/" +
                    "FT21hHJoM8HT48Sjwu6H5qCwoXb1nL+MFvsWVc5VMWqv0Wv3mbY4p8lafaxc8O4gSU" +
                    "0gPE5f+kHuwGPuCe3OnlTuDgj6EntCemBcPvcxqh8gUnTOtM=\" " +
                    "noCertificadoSAT=\"30001000000100000800\" selloSAT=\"timbre " +
                    "para una prefactura.\" /></Complemento>";
                RootNode.AppendChild(ComplementoFC);
            }
            StringWriter Salida = new StringWriter();
            XmlTextWriter xmlwriter = new XmlTextWriter(Salida);
            CFDDoc.WriteTo(xmlwriter);
            return Salida.ToString();
        }

		/// <summary>
		/// Stores Content as one UTF-8 entry named SourceFileName and saves the archive to
		/// TargetZipFile. It returns true once saving completes; any failure throws instead.
		/// </summary>
		public bool CompressCFDI(string SourceFileName, string Content, string TargetZipFile)
		{
            ZipFile Zip = new ZipFile();
            Zip.AddEntry(SourceFileName, Content, Encoding.UTF8);
            Zip.Save(TargetZipFile);
            Zip.Dispose();
			return true;
		}

        /// <summary>
        /// Only the first entry is checked and extracted. Extraction goes into the current
        /// directory and overwrites an existing file. The entry name is returned relative to that
        /// directory, or an empty string when the archive has no entries.
        /// </summary>
        public string DecompressCFDI(string SourceZIPFile)
		{
            ZipFile Zip = ZipFile.Read(SourceZIPFile);
            string FileName = "";
			if(Zip.Entries.Count > 0)
			{
				foreach(ZipEntry Entry in Zip.Entries)
				{
					FileName = Entry.FileName;
                    // An entry whose resolved path leaves the current directory, such as
                    // "..\x.xml", closes the archive and throws before anything is written.
                    if (!IsInsideFolder(Directory.GetCurrentDirectory(), FileName))
                    {
                        Zip.Dispose();
                        throw new IOException(string.Format("La entrada '{0}' del archivo ZIP está fuera de la carpeta de destino.", FileName));
                    }
                    Entry.Extract(ExtractExistingFileAction.OverwriteSilently);
					break;
				}
			}
            Zip.Dispose();
            return FileName;
		}
         
        /// <summary>
        /// The trailing separator keeps sibling folders from matching. For example, with base
        /// C:\work, "out.xml" resolves to C:\work\out.xml and passes. "..\work2\a.xml" resolves to
        /// C:\work2\a.xml, which does not start with "C:\work\", so it fails. The comparison
        /// ignores case.
        /// </summary>
        private static bool IsInsideFolder(string BaseFolder, string EntryName)
        {
            string BaseFull = Path.GetFullPath(BaseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            string TargetFull = Path.GetFullPath(Path.Combine(BaseFull, EntryName));
            return TargetFull.StartsWith(BaseFull, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// This is the callback the stamping paths install process-wide. It accepts a certificate
        /// only when the TLS handshake reports no policy errors.
        /// </summary>
        static bool OnValidateCertificate(object sender, X509Certificate certificate, X509Chain chain,
           System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }

		#region "Base64"

            /// <summary>
            /// The string is converted with ASCII, so each non-ASCII character becomes '?'. For
            /// example, "ñ" encodes as "Pw==", the Base64 of byte 0x3F.
            /// </summary>
            public static string EncodeTo64(string toEncode)
            {
                return EncodeTo64(Encoding.ASCII.GetBytes(toEncode));
            }

            public static string EncodeTo64(byte[] toEncodeAsBytes)
            {
                return Convert.ToBase64String(toEncodeAsBytes);
            }

		#endregion
	}
}
