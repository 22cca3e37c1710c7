/*
 * SOAP client for a CFDI registry with four calls. RegisterCFDI uploads a CLS_CFDIInfo record.
 * PuedeTimbrar sends the issuer RFC, series and folio and gets a string back. CancelaCFDI sends an
 * RFC and a UUID and gets a bool. GetPACByCFDI sends an RFC and gets a string. Each call is a
 * blocking Invoke whose first returned element is cast to the declared return type.
 */
using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

// The maker's CFDI registry (ASMX), shaped as the VB copy 022 FacturakCFDIService/Reference.vb; address from PacEndpoints.
namespace CFDLib.DalvatixCFDIService
{
    [WebServiceBinding(Name = "ServiceSoap", Namespace = "http://tempuri.org/")]
    public class Service : SoapHttpClientProtocol
    {
        /// <summary>
        /// This key selects this client's own address setting, separate from the one read by the
        /// near-identical FacturakCFDIService client.
        /// </summary>
        public Service() { Url = CFDLib.PacEndpoints.Url("DalvatixCFDIService.Service"); }

        /// <summary>
        /// Invoke blocks until the response arrives and throws a SoapException when the service
        /// returns a fault. If the first element is not a bool, the cast throws.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/RegisterCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool RegisterCFDI(CLS_CFDIInfo CFDIInfo) { object[] r = Invoke("RegisterCFDI", new object[] { CFDIInfo }); return (bool)r[0]; }
        /// <summary>
        /// Folio is sent as a string here, while CLS_CFDIInfo holds it as an int.
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/PuedeTimbrar", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string PuedeTimbrar(string EmisorRFC, string Serie, string Folio) { object[] r = Invoke("PuedeTimbrar", new object[] { EmisorRFC, Serie, Folio }); return (string)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/CancelaCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool CancelaCFDI(string RFC, string UUID) { object[] r = Invoke("CancelaCFDI", new object[] { RFC, UUID }); return (bool)r[0]; }
        [SoapDocumentMethod("http://tempuri.org/GetPACByCFDI", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetPACByCFDI(string RFC) { object[] r = Invoke("GetPACByCFDI", new object[] { RFC }); return (string)r[0]; }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class CLS_CFDIInfo
    {
        public string EmisorRfc { get; set; }
        public string EmisorRazonSocial { get; set; }
        public string ReceptorRfc { get; set; }
        public string ReceptorRazonSocial { get; set; }
        public string Serie { get; set; }
        /// <summary>
        /// Value-type members such as this int, the DateTime and the decimals are always
        /// serialized, so an unset one is sent as its default: 0 or DateTime.MinValue.
        /// </summary>
        public int Folio { get; set; }
        public string TipoComprobante { get; set; }
        public DateTime FechaTimbrado { get; set; }
        public string UUID { get; set; }
        public decimal Subtotal { get; set; }
        public decimal Iva { get; set; }
        public decimal Total { get; set; }
        /// <summary>
        /// The whole document XML is carried as text inside the record, and the serializer escapes
        /// it.
        /// </summary>
        public string CFDXML { get; set; }
        public long IdLicencia { get; set; }
        public long IdProyecto { get; set; }
        public string ReceptorEmail { get; set; }
        public string PAC { get; set; }
    }
}
