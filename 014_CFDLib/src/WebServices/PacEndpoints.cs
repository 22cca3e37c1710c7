using System.Configuration;

namespace CFDLib
{
    // Addresses of the stamping providers' and the maker's web services. Each comes from the
    // appSettings key "<Namespace>.<Class>.Url" (for example "CFDIEdicom.CFDiService.Url"); without
    // the setting a client points at this machine.
    internal static class PacEndpoints
    {
        internal static string Url(string service)
        {
            string url = ConfigurationManager.AppSettings[service + ".Url"];
            return string.IsNullOrEmpty(url) ? "http://127.0.0.1/" + service.Replace('.', '/') : url;
        }

        /// <summary>The address in appSettings[key] when set, else the one the code names.</summary>
        internal static string Host(string key, string named)
        {
            string url = ConfigurationManager.AppSettings[key];
            return string.IsNullOrEmpty(url) ? named : url;
        }
    }
}
