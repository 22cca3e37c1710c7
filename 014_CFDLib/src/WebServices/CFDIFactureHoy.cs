/*
 * Calls a SOAP service whose four operations send credentials with either a document as bytes or a
 * list of identifiers. Every reply is deserialized into one response type that carries an error
 * flag, a message and optional XML bytes. The binding, each operation and the response class all
 * use the same XML namespace, and deserialization only matches while they agree. A reply with the
 * error flag set comes back as an ordinary return value, not an exception, so callers must check
 * isError themselves.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIFactureHoy
{
    [WebServiceBinding(Name = "WsEmisionTimbradoServiceSoap", Namespace = "http://cfdi.ws2.facturehoy.certus.com/")]
    public class WsEmisionTimbradoService : SoapHttpClientProtocol
    {
        public WsEmisionTimbradoService() { Url = CFDLib.PacEndpoints.Url("CFDIFactureHoy.WsEmisionTimbradoService"); }

        /// <summary>
        /// idServicio travels as an xs:int element, and xml is a byte array that the serializer
        /// writes as base64 text, so the caller turns the document text into bytes before the call.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.ws2.facturehoy.certus.com/EmitirTimbrar", RequestNamespace = "http://cfdi.ws2.facturehoy.certus.com/", ResponseNamespace = "http://cfdi.ws2.facturehoy.certus.com/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public wsResponseBO EmitirTimbrar(string usuario, string contrasena, int idServicio, byte[] xml) { object[] r = Invoke("EmitirTimbrar", new object[] { usuario, contrasena, idServicio, xml }); return (wsResponseBO)r[0]; }
        /// <summary>
        /// Differs from EmitirTimbrar only in the operation name and SOAP action it sends; the
        /// arguments and reply type are the same.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.ws2.facturehoy.certus.com/EmitirTimbrarTest", RequestNamespace = "http://cfdi.ws2.facturehoy.certus.com/", ResponseNamespace = "http://cfdi.ws2.facturehoy.certus.com/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public wsResponseBO EmitirTimbrarTest(string usuario, string contrasena, int idServicio, byte[] xml) { object[] r = Invoke("EmitirTimbrarTest", new object[] { usuario, contrasena, idServicio, xml }); return (wsResponseBO)r[0]; }
        [SoapDocumentMethod("http://cfdi.ws2.facturehoy.certus.com/Cancelar", RequestNamespace = "http://cfdi.ws2.facturehoy.certus.com/", ResponseNamespace = "http://cfdi.ws2.facturehoy.certus.com/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public wsResponseBO Cancelar(string usuario, string contrasena, string[] uuids, string keyEncode) { object[] r = Invoke("Cancelar", new object[] { usuario, contrasena, uuids, keyEncode }); return (wsResponseBO)r[0]; }
        /// <summary>
        /// Same shape as Cancelar, except that the fourth argument is raw bytes sent as base64
        /// instead of a string.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.ws2.facturehoy.certus.com/CancelarPFX", RequestNamespace = "http://cfdi.ws2.facturehoy.certus.com/", ResponseNamespace = "http://cfdi.ws2.facturehoy.certus.com/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public wsResponseBO CancelarPFX(string usuario, string contrasena, string[] uuids, byte[] pfx) { object[] r = Invoke("CancelarPFX", new object[] { usuario, contrasena, uuids, pfx }); return (wsResponseBO)r[0]; }
    }

    /// <summary>
    /// The property names are the element names read from the reply, so their exact spelling,
    /// including the lowercase ones, is part of the contract.
    /// </summary>
    [XmlType(Namespace = "http://cfdi.ws2.facturehoy.certus.com/")]
    public class wsResponseBO
    {
        /// <summary>
        /// Stays null when the reply has no XML element; otherwise it holds the bytes decoded from
        /// base64.
        /// </summary>
        public byte[] XML { get; set; }
        /// <summary>
        /// Not nullable, so a reply that omits this element leaves it false, the same as an
        /// explicit success.
        /// </summary>
        public bool isError { get; set; }
        public string message { get; set; }
    }
}
