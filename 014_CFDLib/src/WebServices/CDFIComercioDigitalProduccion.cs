/*
 * SOAP client for the production RetencionXml call. It sends a user, a password and the XML as
 * base64 bytes, and it returns a result text and a file.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CDFIComercioDigitalProduccion
{
    [WebServiceBinding(Name = "TimbrarV3Soap", Namespace = "http://tempuri.org/")]
    public class TimbrarV3 : SoapHttpClientProtocol
    {
        /// <summary>
        /// The constructor sets Url once from this key string, so every call made on this instance
        /// goes to that address.
        /// </summary>
        public TimbrarV3() { Url = CFDLib.PacEndpoints.Url("CDFIComercioDigitalProduccion.TimbrarV3"); }

        /// <summary>
        /// Invoke finds the method by the name passed to it, so that string must match the C#
        /// method name. Because the method is void, the returned array holds only the out values in
        /// order: r[0] is resultado and r[1] is archivo.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/RetencionXml", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public void RetencionXml(string usuario, string password, byte[] xml, out string resultado, out byte[] archivo) { object[] r = Invoke("RetencionXml", new object[] { usuario, password, xml }); resultado = (string)r[0]; archivo = (byte[])r[1]; }
    }
}
