/*
 * Client for a SOAP service with one operation that sends XML text with a token, user credentials
 * and an account value and returns the reply as a single string. The address is read from the
 * settings key given in the constructor. A null reply element yields null.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIKonesh
{
    [WebServiceBinding(Name = "TimbradorIntegradoresSoap", Namespace = "http://tempuri.org/")]
    public class TimbradorIntegradores : SoapHttpClientProtocol
    {
        public TimbradorIntegradores() { Url = CFDLib.PacEndpoints.Url("CFDIKonesh.TimbradorIntegradores"); }

        /// <summary>
        /// On the wire the elements follow the argument order, with xml first and cuenta last.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/get", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string get(string xml, string token, string usuario, string password, string cuenta) { object[] r = Invoke("get", new object[] { xml, token, usuario, password, cuenta }); return (string)r[0]; }
    }
}
