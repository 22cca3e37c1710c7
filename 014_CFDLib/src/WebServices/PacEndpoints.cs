using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace CFDLib
{
    // Addresses of the stamping providers' and the maker's web services. Each comes from the
    // appSettings key "<Namespace>.<Class>.Url" (for example "CFDIEdicom.CFDiService.Url"); without
    // the setting a client points at this machine.
    internal static class PacEndpoints
    {
        internal static string Url(string service)
        {
            string url = Setting(service + ".Url");
            return string.IsNullOrEmpty(url) ? "http://127.0.0.1/" + service.Replace('.', '/') : url;
        }

        /// <summary>The address in appSettings[key] when set, else the one the code names.</summary>
        internal static string Host(string key, string named)
        {
            string url = Setting(key);
            return string.IsNullOrEmpty(url) ? named : url;
        }
    
        // appSettings[key] of the program's .config. Under Mono, once a web service client has loaded System.Web,
        // ConfigurationManager.AppSettings answers from the web configuration, so the file is read itself then.
        private static string Setting(string key)
        {
            string value = ConfigurationManager.AppSettings[key];
            string file = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
            if (value != null || !File.Exists(file)) return value;
            XElement add = XDocument.Load(file).Root.Elements("appSettings").Elements("add").FirstOrDefault(a => (string)a.Attribute("key") == key);
            return add == null ? null : (string)add.Attribute("value");
        }
    }
}
