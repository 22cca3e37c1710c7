using System;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Xml;

namespace lib_r
{
    // XML and text helpers used by the Comercio Digital stamping client (cte_tim5).
    public static class R
    {
        /// <summary>Value of the first attribute called name in the XML text; "" when absent.</summary>
        public static string get_xml(string xml, string name)
        {
            Match m = Regex.Match(xml ?? "", @"\b" + Regex.Escape(name) + "\\s*=\\s*\"([^\"]*)\"");
            return m.Success ? m.Groups[1].Value : "";
        }

        /// <summary>Date of an ISO text such as 2024-01-31T10:20:30; 1900-01-01 when it can't be read.</summary>
        public static DateTime str_dt(string s)
        {
            DateTime d;
            return DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? d : new DateTime(1900, 1, 1);
        }

        public static bool valida_email(string email)
        {
            return email != null && Regex.IsMatch(email.Trim(), @"^[^@\s;,]+@[^@\s;,]+\.[^@\s;,]+$");
        }

        /// <summary>Original string of the stamp: ||1.0|UUID|FechaTimbrado|selloCFD|noCertificadoSAT||.</summary>
        public static string gen_cadena_tim(string uuid, DateTime fecha, string selloCFD, string noCertificadoSAT)
        {
            return "||1.0|" + uuid + "|" + fecha.ToString("yyyy-MM-ddTHH:mm:ss") + "|" + selloCFD + "|" + noCertificadoSAT + "||";
        }

        /// <summary>The CFDI with the stamp XML (a TimbreFiscalDigital) put in its Complemento;
        /// text starting with '@' when it can't be done.</summary>
        public static string add_timbre_cfdi(string cfdi, string timbre)
        {
            try
            {
                XmlDocument doc = new XmlDocument { PreserveWhitespace = true };
                doc.LoadXml(cfdi);
                XmlDocument tfd = new XmlDocument();
                tfd.LoadXml(timbre);
                XmlElement root = doc.DocumentElement;
                XmlNode comp = null;
                foreach (XmlNode n in root.ChildNodes)
                    if (n.LocalName == "Complemento") comp = n;
                if (comp == null)
                    comp = root.AppendChild(doc.CreateElement(root.Prefix, "Complemento", root.NamespaceURI));
                comp.AppendChild(doc.ImportNode(tfd.DocumentElement, true));
                return doc.OuterXml;
            }
            catch (Exception ex)
            {
                return "@" + ex.Message;
            }
        }
    }
}
