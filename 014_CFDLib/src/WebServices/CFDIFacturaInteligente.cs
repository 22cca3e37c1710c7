/*
 * Wraps a SOAP web service behind a typed client with three operations, each sending the caller's
 * strings as a wrapped, literal request and returning the service's reply as a string array. The
 * address is assigned once in the constructor, but a caller can still change Url on an instance.
 * Each method passes its arguments to Invoke in declaration order and casts the first returned
 * value. A reply of any other shape fails that cast with an exception.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIFacturaInteligente
{
    [WebServiceBinding(Name = "FI_TFDSoap", Namespace = "http://tempuri.org/")]
    public class FI_TFD : SoapHttpClientProtocol
    {
        public FI_TFD() { Url = CFDLib.PacEndpoints.Url("CFDIFacturaInteligente.FI_TFD"); }

        /// <summary>
        /// In the wrapped style each parameter name becomes an element name inside the request, so
        /// renaming usuario, password, xml or referencia changes what the service receives.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/TimbrarCFD", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] TimbrarCFD(string usuario, string password, string xml, string referencia) { object[] r = Invoke("TimbrarCFD", new object[] { usuario, password, xml, referencia }); return (string[])r[0]; }
        /// <summary>
        /// Invoke finds the method metadata by this name string, so the string and the C# method
        /// name must stay identical.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/TimbrarCFDIPrueba", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] TimbrarCFDIPrueba(string usuario, string password, string xml) { object[] r = Invoke("TimbrarCFDIPrueba", new object[] { usuario, password, xml }); return (string[])r[0]; }
        [SoapDocumentMethod("http://tempuri.org/CancelarCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] CancelarCFDI(string usuario, string password, string rfc, string[] uuid, string pfx, string pfxPassword) { object[] r = Invoke("CancelarCFDI", new object[] { usuario, password, rfc, uuid, pfx, pfxPassword }); return (string[])r[0]; }
    }
}
