/*
 * SOAP client for the test cancela_uuid call; it has the same signature as the production client
 * and differs only in the key passed to PacEndpoints.Url.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIComercioDigitalCancelaRetenPruebas
{
    [WebServiceBinding(Name = "SoapSoap", Namespace = "http://tempuri.org/")]
    public class Soap : SoapHttpClientProtocol
    {
        public Soap() { Url = CFDLib.PacEndpoints.Url("CFDIComercioDigitalCancelaRetenPruebas.Soap"); }

        /// <summary>
        /// The return string comes from r[0] and xmlSat from r[1]. A SOAP fault from the service is
        /// thrown by Invoke as a SoapException before either value is read.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/cancela_uuid", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string cancela_uuid(string usuario, string password, string rfc, string uuid, string passPrivada, byte[] key, byte[] cer, bool pruebas, out byte[] xmlSat) { object[] r = Invoke("cancela_uuid", new object[] { usuario, password, rfc, uuid, passPrivada, key, cer, pruebas }); xmlSat = (byte[])r[1]; return (string)r[0]; }
    }
}
