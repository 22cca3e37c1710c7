/*
 * SOAP client for the Edicom CFDi service, covering stamping of invoices and retention documents,
 * cancellation, cancellation status and acknowledgement retrieval. Stamping picks test or
 * production by which method is called, the Test-suffixed one or not, whereas cancelCFDiAsync and
 * getCFDiStatus take a test flag instead. Every method packs its arguments into an object array in
 * parameter order, calls Invoke with its own name and casts r[0] to the return type. The response
 * classes below bind by property name, and CancelData nests a CancelQueryData so that an async
 * cancel can return a status together with its acknowledgement.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.CFDIEdicom
{
    [WebServiceBinding(Name = "CFDiServiceSoap", Namespace = "http://cfdi.service.ediwinws.edicom.com")]
    public class CFDiService : SoapHttpClientProtocol
    {
        public CFDiService() { Url = CFDLib.PacEndpoints.Url("CFDIEdicom.CFDiService"); }

        /// <summary>
        /// Sends the file bytes as base64 and returns the service's bytes without inspecting them;
        /// any parsing is left to the caller.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/getCfdi", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public byte[] getCfdi(string user, string password, byte[] file) { object[] r = Invoke("getCfdi", new object[] { user, password, file }); return (byte[])r[0]; }
        /// <summary>
        /// Sends the same request as getCfdi, but to the test operation; only the operation name
        /// and SOAP action differ.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/getCfdiTest", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public byte[] getCfdiTest(string user, string password, byte[] file) { object[] r = Invoke("getCfdiTest", new object[] { user, password, file }); return (byte[])r[0]; }
        /// <summary>
        /// Retention documents have their own operation and return raw bytes, the same way getCfdi
        /// does.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/getCfdiRetenciones", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public byte[] getCfdiRetenciones(string user, string password, byte[] file) { object[] r = Invoke("getCfdiRetenciones", new object[] { user, password, file }); return (byte[])r[0]; }
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/getCfdiRetencionesTest", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public byte[] getCfdiRetencionesTest(string user, string password, byte[] file) { object[] r = Invoke("getCfdiRetencionesTest", new object[] { user, password, file }); return (byte[])r[0]; }
        /// <summary>
        /// uuid is an array, so a single call can name several UUIDs under one pfx and password; an
        /// empty array is sent as it is.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/cancelaCFDi", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CancelaResponse cancelaCFDi(string user, string password, string rfc, string[] uuid, byte[] pfx, string pfxPassword) { object[] r = Invoke("cancelaCFDi", new object[] { user, password, rfc, uuid, pfx, pfxPassword }); return (CancelaResponse)r[0]; }
        /// <summary>
        /// total is a double, so an amount such as 1160.10 cannot be held exactly and travels in
        /// binary floating-point form rather than as an exact decimal.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/cancelCFDiAsync", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CancelData cancelCFDiAsync(string user, string password, string rfcE, string rfcR, string uuid, double total, byte[] pfx, string pfxPassword, string motivo, string folioSustitucion, bool test) { object[] r = Invoke("cancelCFDiAsync", new object[] { user, password, rfcE, rfcR, uuid, total, pfx, pfxPassword, motivo, folioSustitucion, test }); return (CancelData)r[0]; }
        /// <summary>
        /// Takes the same identifying fields as cancelCFDiAsync but no pfx or password, so a status
        /// query needs no key material.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/getCFDiStatus", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CancelQueryData getCFDiStatus(string user, string password, string rfcE, string rfcR, string uuid, double total, bool test) { object[] r = Invoke("getCFDiStatus", new object[] { user, password, rfcE, rfcR, uuid, total, test }); return (CancelQueryData)r[0]; }
        /// <summary>
        /// The result is a single byte array, however many UUIDs the array holds.
        /// </summary>
        [SoapDocumentMethod("http://cfdi.service.ediwinws.edicom.com/getCfdiAck", RequestNamespace = "http://cfdi.service.ediwinws.edicom.com", ResponseNamespace = "http://cfdi.service.ediwinws.edicom.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public byte[] getCfdiAck(string user, string password, string[] uuid) { object[] r = Invoke("getCfdiAck", new object[] { user, password, uuid }); return (byte[])r[0]; }
    }

    [XmlType(Namespace = "http://cfdi.service.ediwinws.edicom.com")]
    public class CancelaResponse
    {
        public string ack { get; set; }
    }

    [XmlType(Namespace = "http://cfdi.service.ediwinws.edicom.com")]
    public class CancelData
    {
        public string ack { get; set; }
        /// <summary>
        /// Null when the response carries no cancelQueryData element.
        /// </summary>
        public CancelQueryData cancelQueryData { get; set; }
        public string rfcE { get; set; }
        public string uuid { get; set; }
    }

    [XmlType(Namespace = "http://cfdi.service.ediwinws.edicom.com")]
    public class CancelQueryData
    {
        /// <summary>
        /// Every status field is kept as text; nothing here parses values such as isCancelable or
        /// statusCode.
        /// </summary>
        public string cancelStatus { get; set; }
        public string isCancelable { get; set; }
        public string status { get; set; }
        public string statusCode { get; set; }
    }
}
