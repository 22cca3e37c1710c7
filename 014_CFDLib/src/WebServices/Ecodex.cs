/*
 * WCF message and data contracts, plus a client, for a stamping service. They are declared twice,
 * once under Real and once under Test, with identical shapes in separate namespaces so each side
 * has its own types. Every request carries a TransaccionID and every response returns one; the
 * convenience overloads on TimbradoClient copy the returned id back into the caller's variable.
 * Calls go through ClientBase.Channel, built from the endpoint the constructor selects.
 */
using System;
using System.Runtime.Serialization;
using System.ServiceModel;

// WCF client of the Ecodex stamping service (contract in 026 Ecodex/*/Timbrado/Timbrado.cs), written from
// its calls; the address is the app.config endpoint the callers name (PuertoTimbradoReal/PuertoTimbradoTest).

namespace CFDLib.Ecodex.Real.Timbrado
{
    /// <summary>
    /// Detail type with a text Descripcion and an int Numero. The three Falla classes share this
    /// shape and are told apart only by their type name in the serialized XML.
    /// </summary>
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class FallaServicio
    {
        [DataMember] public string Descripcion { get; set; }
        [DataMember] public int Numero { get; set; }
    }
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class FallaSesion
    {
        [DataMember] public string Descripcion { get; set; }
        [DataMember] public int Numero { get; set; }
    }
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class FallaValidacion
    {
        [DataMember] public string Descripcion { get; set; }
        [DataMember] public int Numero { get; set; }
    }
    /// <summary>
    /// Carries the document as one XML string in DatosXML, so the document is nested as escaped
    /// text rather than as child elements.
    /// </summary>
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class ComprobanteXML
    {
        [DataMember] public string DatosXML { get; set; }
    }
    /// <summary>
    /// IsWrapped puts the body members inside a single SolicitudTimbraXML element, and Order fixes
    /// their sequence on the wire. Changing an Order value or a member name changes the message the
    /// service receives.
    /// </summary>
    [MessageContract(WrapperName = "SolicitudTimbraXML", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudTimbraXML
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public ComprobanteXML ComprobanteXML;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 2)] public string Token;
        /// <summary>
        /// The caller's transaction id goes out here, and the reply returns a TransaccionID that
        /// the ref overload copies back to the caller.
        /// </summary>
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 3)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "RespuestaTimbraXML", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaTimbraXML
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public ComprobanteXML ComprobanteXML;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "SolicitudCancelaTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudCancelaTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public string Token;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 2)] public long TransaccionID;
        /// <summary>
        /// UUIDs are Guid values, so text identifiers have to be parsed before this request is
        /// built; the array lets one request name several.
        /// </summary>
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 3)] public Guid[] UUIDs;
    }
    [MessageContract(WrapperName = "RespuestaCancelaTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaCancelaTimbrado
    {
        /// <summary>
        /// One flag for the whole request, not one per UUID.
        /// </summary>
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public bool Cancelada;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    /// <summary>
    /// Requests a stamped document by a single UUID; the reply returns it in ComprobanteXML.
    /// </summary>
    [MessageContract(WrapperName = "SolicitudObtenerTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudObtenerTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public string Token;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 2)] public long TransaccionID;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 3)] public Guid UUID;
    }
    [MessageContract(WrapperName = "RespuestaObtenerTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaObtenerTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public ComprobanteXML ComprobanteXML;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    /// <summary>
    /// Server clock query, which sends only the RFC and the transaction id, without a Token.
    /// </summary>
    [MessageContract(WrapperName = "SolicitudHora", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudHora
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "RespuestaHoraSistema", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaHoraSistema
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public DateTime Hora;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    /// <summary>
    /// Implements the Timbrado contract by forwarding each message-contract call to Channel; the
    /// overloads below unpack the message types into plain arguments.
    /// </summary>
    public class TimbradoClient : ClientBase<global::CFDLib.Ecodex.Real.Timbrado.Timbrado>, global::CFDLib.Ecodex.Real.Timbrado.Timbrado
    {
        /// <summary>
        /// Takes the endpoint from configuration without a name, which works only when the contract
        /// has exactly one configured endpoint.
        /// </summary>
        public TimbradoClient() { }
        /// <summary>
        /// Selects the endpoint element whose name matches; if no element has that name,
        /// construction throws.
        /// </summary>
        public TimbradoClient(string endpointConfigurationName) : base(endpointConfigurationName) { }
        /// <summary>
        /// Each of these four calls blocks until the reply arrives, and a fault from the service is
        /// thrown here as an exception.
        /// </summary>
        public RespuestaTimbraXML TimbraXML(SolicitudTimbraXML request) { return Channel.TimbraXML(request); }
        public RespuestaCancelaTimbrado CancelaTimbrado(SolicitudCancelaTimbrado request) { return Channel.CancelaTimbrado(request); }
        public RespuestaObtenerTimbrado ObtenerTimbrado(SolicitudObtenerTimbrado request) { return Channel.ObtenerTimbrado(request); }
        public RespuestaHoraSistema ObtenerHoraServidor(SolicitudHora request) { return Channel.ObtenerHoraServidor(request); }

        /// <summary>
        /// Builds the request from the current values, sends it, then overwrites ComprobanteXML and
        /// TransaccionID with the reply. For example, a call made with TransaccionID 7 leaves the
        /// variable holding whatever id the service returned, and ComprobanteXML holds the returned
        /// document.
        /// </summary>
        public void TimbraXML(string Token, ref ComprobanteXML ComprobanteXML, string RFC, ref long TransaccionID)
        {
            RespuestaTimbraXML r = TimbraXML(new SolicitudTimbraXML { ComprobanteXML = ComprobanteXML, RFC = RFC, Token = Token, TransaccionID = TransaccionID });
            // These assignments run only after the call returns, so if the call throws, the
            // caller's variables keep their input values.
            ComprobanteXML = r.ComprobanteXML;
            TransaccionID = r.TransaccionID;
        }

        /// <summary>
        /// Same ref pattern for cancellation: the UUIDs array is sent as given, the caller's
        /// TransaccionID is replaced by the reply's, and the bool answer is returned.
        /// </summary>
        public bool CancelaTimbrado(string Token, Guid[] UUIDs, string RFC, ref long TransaccionID)
        {
            RespuestaCancelaTimbrado r = CancelaTimbrado(new SolicitudCancelaTimbrado { RFC = RFC, Token = Token, TransaccionID = TransaccionID, UUIDs = UUIDs });
            TransaccionID = r.TransaccionID;
            return r.Cancelada;
        }
    }
}

namespace CFDLib.Ecodex.Test.Timbrado
{
    /// <summary>
    /// Test-side copy of the Falla detail type. It is a separate CLR type from its Real twin even
    /// though the XML name and namespace are the same.
    /// </summary>
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class FallaServicio
    {
        [DataMember] public string Descripcion { get; set; }
        [DataMember] public int Numero { get; set; }
    }
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class FallaSesion
    {
        [DataMember] public string Descripcion { get; set; }
        [DataMember] public int Numero { get; set; }
    }
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class FallaValidacion
    {
        [DataMember] public string Descripcion { get; set; }
        [DataMember] public int Numero { get; set; }
    }
    /// <summary>
    /// A Real.ComprobanteXML cannot be passed here, so moving a document between the two sides
    /// means copying DatosXML.
    /// </summary>
    [DataContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class ComprobanteXML
    {
        [DataMember] public string DatosXML { get; set; }
    }
    /// <summary>
    /// Same wrapper and member order as the Real request: Order 0 to 3 puts ComprobanteXML, RFC,
    /// Token and TransaccionID on the wire in that sequence.
    /// </summary>
    [MessageContract(WrapperName = "SolicitudTimbraXML", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudTimbraXML
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public ComprobanteXML ComprobanteXML;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 2)] public string Token;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 3)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "RespuestaTimbraXML", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaTimbraXML
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public ComprobanteXML ComprobanteXML;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "SolicitudCancelaTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudCancelaTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public string Token;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 2)] public long TransaccionID;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 3)] public Guid[] UUIDs;
    }
    [MessageContract(WrapperName = "RespuestaCancelaTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaCancelaTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public bool Cancelada;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "SolicitudObtenerTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudObtenerTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public string Token;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 2)] public long TransaccionID;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 3)] public Guid UUID;
    }
    [MessageContract(WrapperName = "RespuestaObtenerTimbrado", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaObtenerTimbrado
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public ComprobanteXML ComprobanteXML;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "SolicitudHora", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class SolicitudHora
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public string RFC;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    [MessageContract(WrapperName = "RespuestaHoraSistema", WrapperNamespace = "http://Ecodex.WS.Model/2011/CFDI", IsWrapped = true)]
    public class RespuestaHoraSistema
    {
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 0)] public DateTime Hora;
        [MessageBodyMember(Namespace = "http://Ecodex.WS.Model/2011/CFDI", Order = 1)] public long TransaccionID;
    }
    /// <summary>
    /// Test-side client with the same members as the Real one; which service it reaches depends
    /// only on the endpoint configuration it is built with.
    /// </summary>
    public class TimbradoClient : ClientBase<global::CFDLib.Ecodex.Test.Timbrado.Timbrado>, global::CFDLib.Ecodex.Test.Timbrado.Timbrado
    {
        /// <summary>
        /// The channel is created on first use of Channel, so constructing the client does not by
        /// itself contact the service.
        /// </summary>
        public TimbradoClient() { }
        public TimbradoClient(string endpointConfigurationName) : base(endpointConfigurationName) { }
        public RespuestaTimbraXML TimbraXML(SolicitudTimbraXML request) { return Channel.TimbraXML(request); }
        public RespuestaCancelaTimbrado CancelaTimbrado(SolicitudCancelaTimbrado request) { return Channel.CancelaTimbrado(request); }
        public RespuestaObtenerTimbrado ObtenerTimbrado(SolicitudObtenerTimbrado request) { return Channel.ObtenerTimbrado(request); }
        public RespuestaHoraSistema ObtenerHoraServidor(SolicitudHora request) { return Channel.ObtenerHoraServidor(request); }

        /// <summary>
        /// The request is built before the call, so the object passed in is sent as is. The
        /// caller's variable is then replaced by the reply's ComprobanteXML, which may be a
        /// different instance.
        /// </summary>
        public void TimbraXML(string Token, ref ComprobanteXML ComprobanteXML, string RFC, ref long TransaccionID)
        {
            RespuestaTimbraXML r = TimbraXML(new SolicitudTimbraXML { ComprobanteXML = ComprobanteXML, RFC = RFC, Token = Token, TransaccionID = TransaccionID });
            ComprobanteXML = r.ComprobanteXML;
            // The caller's variable now holds the reply's id, so a later request built from it
            // carries that id.
            TransaccionID = r.TransaccionID;
        }

        /// <summary>
        /// Returns the reply's Cancelada flag. If the call throws, the flag is never read and
        /// TransaccionID keeps its input value.
        /// </summary>
        public bool CancelaTimbrado(string Token, Guid[] UUIDs, string RFC, ref long TransaccionID)
        {
            RespuestaCancelaTimbrado r = CancelaTimbrado(new SolicitudCancelaTimbrado { RFC = RFC, Token = Token, TransaccionID = TransaccionID, UUIDs = UUIDs });
            TransaccionID = r.TransaccionID;
            return r.Cancelada;
        }
    }
}
