/*
 * SOAP client for the production retention service with one blocking call.
 * EmitirTimbrarRetenciones sends credentials, a numeric service id and the XML as bytes, and
 * returns a wsResponseBO.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// ASMX client written from the calls in CFDLib; its address comes from the setting named in PacEndpoints.
namespace CFDLib.FactureHoyRetencionesProduccion
{
    [WebServiceBinding(Name = "WsTimbradoRetencionesSoap", Namespace = "http://retenciones.ws.facturehoy.certus.com/")]
    public class WsTimbradoRetenciones : SoapHttpClientProtocol
    {
        /// <summary>
        /// This key names the production setting; the Prueba client reads a key of its own.
        /// </summary>
        public WsTimbradoRetenciones() { Url = CFDLib.PacEndpoints.Url("FactureHoyRetencionesProduccion.WsTimbradoRetenciones"); }

        /// <summary>
        /// The xml argument is sent as base64. isError and message in the result are status fields
        /// the caller has to check, while transport errors and SOAP faults throw from Invoke
        /// instead.
        /// </summary>
        [SoapDocumentMethod("http://retenciones.ws.facturehoy.certus.com/EmitirTimbrarRetenciones", RequestNamespace = "http://retenciones.ws.facturehoy.certus.com/", ResponseNamespace = "http://retenciones.ws.facturehoy.certus.com/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public wsResponseBO EmitirTimbrarRetenciones(string usuario, string contrasena, int idServicio, byte[] xml) { object[] r = Invoke("EmitirTimbrarRetenciones", new object[] { usuario, contrasena, idServicio, xml }); return (wsResponseBO)r[0]; }
    }

    [XmlType(Namespace = "http://retenciones.ws.facturehoy.certus.com/")]
    public class wsResponseBO
    {
        public byte[] XML { get; set; }
        public bool isError { get; set; }
        public string message { get; set; }
    }
}
