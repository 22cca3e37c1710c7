/*
 * SOAP client for a stamping service. timbrar sends a document's bytes and returns a certification
 * result; cancelar sends a list of UUIDs with certificate data and returns a cancellation result.
 * Both go through SoapHttpClientProtocol.Invoke, which serializes the arguments as wrapped literal
 * XML in the service namespace and returns the decoded reply with the return value as the first
 * element.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDISolucionFactibleTest
{
    [WebServiceBinding(Name = "TimbradoSoap", Namespace = "http://timbrado.ws.cfdi.solucionfactible.com")]
    public class Timbrado : SoapHttpClientProtocol
    {
        /// <summary>
        /// The settings key is the namespace-qualified class name, so changing this string makes
        /// the client read a different address.
        /// </summary>
        public Timbrado() { Url = CFDLib.PacEndpoints.Url("CFDISolucionFactibleTest.Timbrado"); }

        /// <summary>
        /// In the wrapped style each parameter name becomes an element name inside the request, so
        /// renaming a parameter changes the message. Byte arrays are sent as base64 text.
        /// </summary>
        [SoapDocumentMethod("http://timbrado.ws.cfdi.solucionfactible.com/timbrar", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICertificacion timbrar(string usuario, string password, byte[] cfdi, bool zip, bool incluirTimbre) { object[] r = Invoke("timbrar", new object[] { usuario, password, cfdi, zip, incluirTimbre }); return (CFDICertificacion)r[0]; }
        [SoapDocumentMethod("http://timbrado.ws.cfdi.solucionfactible.com/cancelar", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICancelacion cancelar(string usuario, string password, string[] uuids, byte[] derCertCSD, byte[] derKeyCSD, string contrasenaCSD) { object[] r = Invoke("cancelar", new object[] { usuario, password, uuids, derCertCSD, derKeyCSD, contrasenaCSD }); return (CFDICancelacion)r[0]; }
    }

    /// <summary>
    /// status and mensaje give the outcome of the whole request, while resultados holds one entry
    /// per document, each with its own status, message and UUID.
    /// </summary>
    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com")]
    public class CFDICertificacion
    {
        public string mensaje { get; set; }
        public CFDIResultadoCertificacion[] resultados { get; set; }
        public int status { get; set; }
    }

    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com")]
    public class CFDIResultadoCertificacion
    {
        /// <summary>
        /// The stamped document as raw bytes, decoded from base64 by the serializer.
        /// </summary>
        public byte[] cfdiTimbrado { get; set; }
        public string mensaje { get; set; }
        public int status { get; set; }
        public string uuid { get; set; }
    }

    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com")]
    public class CFDICancelacion
    {
        public string mensaje { get; set; }
        public CFDIResultadoCancelacion[] resultados { get; set; }
        public int status { get; set; }
    }

    [XmlType(Namespace = "http://timbrado.ws.cfdi.solucionfactible.com")]
    public class CFDIResultadoCancelacion
    {
        public string mensaje { get; set; }
        public int status { get; set; }
        public string uuid { get; set; }
    }
}
