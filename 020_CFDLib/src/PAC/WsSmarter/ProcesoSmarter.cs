/*
 * A client for the SW Smarter PAC REST service. It obtains a token, stamps XML, cancels CFDI by
 * UUID, CSD or PFX, queries related CFDI, accepts or rejects cancellations and lists pending ones.
 * Each public method chooses the test or production host from the request's ISproduction flag and
 * calls SendRequest. GetResponse reads the reply body, and CLS_Json turns it into a nested
 * Response type. Every call except GetToken sends the token as a Bearer header, so GetToken must
 * run first. Failures are rethrown with a method-name prefix, so the message shows which layer
 * failed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace CFDLib.PAC.WsSmarter
{
    public class ProcesoSmarter
    {
        /// <summary>
        /// Static readonly fields, so both hosts are resolved once, when the type is first used.
        /// PacEndpoints.Host receives a setting name and a fallback address.
        /// </summary>
        private static readonly string URLTest = PacEndpoints.Host("SwSmarter.Test.Url", "https://services.test.sw.com.mx");
        private static readonly string URLProduccion = PacEndpoints.Host("SwSmarter.Url", "https://services.sw.com.mx");
        /// <summary>
        /// Created in the constructor. Only the three cancellation methods and StampXml use it; the
        /// relation, accept/reject and pending queries send their input unchecked.
        /// </summary>
        private Validation Validate;

        public ProcesoSmarter()
        {
            Validate = new Validation();
        }

        /// <summary>
        /// The returned token sits in data.token. Callers copy it into the Token field of later
        /// request DTOs, which every other method sends as a Bearer header.
        /// </summary>
        public Response.AuthResponse GetToken(bool EnProduccion, string User, string Password)
        {
            try
            {
                string URL = EnProduccion ? URLProduccion : URLTest;
                var Headers = new WebHeaderCollection();
                Headers.Add("user", User);
                Headers.Add("password", Password);
                HttpWebResponse Response = SendRequest(URL + "/security/authenticate", eMethod.POST, Headers: Headers);
                // Any failure, including a validation or HTTP error from SendRequest, is rewrapped
                // with a GetToken prefix.
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.AuthResponse)) as Response.AuthResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetToken: {ex.Message}");
            }
        }


        /// <summary>
        /// SendRequest uses the member's name as the HTTP method string, so each name must match an
        /// HTTP verb exactly.
        /// </summary>
        public enum eMethod
        {
            POST,
            GET
        }

        /// <summary>
        /// Returns the raw response on success. An HTTP error whose body can be read becomes an
        /// Exception built from the service's message and messageDetail, without the SendRequest
        /// prefix. A WebException without a response body falls through and returns null.
        /// </summary>
        private HttpWebResponse SendRequest(string Url, eMethod Method, object Content = null, WebHeaderCollection Headers = null)
        {
            try
            {
                HttpWebRequest Request = (HttpWebRequest)WebRequest.Create(Url);
                Request.Accept = "*/*";
                Request.UserAgent = "Thunder Client (https://www.thunderclient.com)";
                Request.Method = Enum.GetName(typeof(eMethod), Method);
                if (Headers != null)
                {
                    Request.Headers = Headers;
                }

                // ContentType is set before the body is written, while the headers can still change.
                Request.ContentType = "application/json";
                if (Content != null)
                {
                    using (StreamWriter stream = new StreamWriter(Request.GetRequestStream()))
                    {
                        // StreamWriter.Write(object) writes the argument's ToString() text, so
                        // callers pass JSON text that has already been serialised.
                        stream.Write(Content);
                    }
                }
                else
                {
                    // A body-less request declares a zero length, so the POST goes out with no
                    // request stream.
                    Request.ContentLength = 0;
                }

                return Request.GetResponse() as HttpWebResponse;
            }
            catch (WebException WEx)
            {
                // The error body is read as a generic Response, because every typed reply shares
                // the status, message and messageDetail fields.
                using (Stream data = WEx?.Response?.GetResponseStream())
                {
                    if (data != null)
                    {
                        using(StreamReader reader = new StreamReader(data))
                        {
                            Response deserializedResponse = CLS_Json.DeserializeObject(reader.ReadToEnd(), typeof(Response)) as Response;
                            // This is thrown from inside a catch clause, so the catch (Exception)
                            // below does not rewrap it.
                            throw new Exception(deserializedResponse.message + Environment.NewLine + deserializedResponse.messageDetail);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"SendRequest: {ex.Message}");
            }
            return null;
        }

        /// <summary>
        /// Reads the whole body as UTF-8 and disposes the stream. A null response, as SendRequest
        /// returns after a WebException with no body, gives a null string.
        /// </summary>
        private string GetResponse(HttpWebResponse Response)
        {
            try
            {
                if(Response != null)
                {
                    using (Stream stream = Response.GetResponseStream())
                    {
                        return new StreamReader(stream, Encoding.UTF8).ReadToEnd();
                    }
                }
            }
            catch(Exception ex)
            {
                throw new Exception($"GetResponse: {ex.Message}");
            }
            return null;
        }

        /// <summary>
        /// Validation with EType.UUID runs only the common checks: token, RfcEmisor, UUID, Motivo
        /// and Password. No certificate is needed here.
        /// </summary>
        public Response.CancelationResponse CancellatioByUUID(Dto.CancelationRequest Cancelation)
        {
            try
            {
                Validate.Cancelation(Cancelation, Validation.EType.UUID);
                string URL = Cancelation.ISproduction ? URLProduccion : URLTest;
                // The substitution folio becomes a fourth path segment only when it is not blank.
                // For example, Motivo 02 with no folio yields /cfdi33/cancel/{rfc}/{uuid}/02. The
                // values are inserted without URL encoding.
                URL = string.IsNullOrWhiteSpace(Cancelation.FolioSustitucion)
                ? $"{URL}/cfdi33/cancel/{Cancelation.RfcEmisor}/{Cancelation.UUID}/{Cancelation.Motivo}"
                : $"{URL}/cfdi33/cancel/{Cancelation.RfcEmisor}/{Cancelation.UUID}/{Cancelation.Motivo}/{Cancelation.FolioSustitucion}";
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Cancelation.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Headers: Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.CancelationResponse)) as Response.CancelationResponse;
            }
            catch (Exception ex)
            {
                // All three cancellation methods use the same prefix. A validation failure
                // therefore surfaces as, for example, CancellatioCFDI: Cancelation: No se ha
                // definido el Motivo.
                throw new Exception($"CancellatioCFDI: {ex.Message}");
            }
        }

        /// <summary>
        /// Sends the certificate and key as Base64 strings in a JSON body; the URL carries no
        /// identifiers.
        /// </summary>
        public Response.CancelationResponse CancellatioByCSD(Dto.CancelationRequest Cancelation)
        {
            try
            {
                Validate.Cancelation(Cancelation, Validation.EType.CSD);
                string URL = Cancelation.ISproduction ? URLProduccion : URLTest;
                URL += "/cfdi33/cancel/csd";
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Cancelation.Token}");
                // Each null value is replaced with an empty string, so the JSON always contains
                // all six keys.
                Dictionary<string, string> RequestContent = new Dictionary<string, string>
                {
                    { "uuid" , $"{Cancelation.UUID}" },
                    { "password", Cancelation.Password ?? "" },
                    { "rfc" , Cancelation.RfcEmisor ?? "" },
                    { "motivo" , Cancelation.Motivo ?? "" },
                    { "b64Cer" , Cancelation.B64Cert ?? "" },
                    { "b64Key" , Cancelation.B64Key ?? "" }
                    
                };
                // folioSustitucion is added only when Motivo is exactly 01 and a folio is given.
                // With Motivo 02, any folio is left out of the body.
                if (!string.IsNullOrWhiteSpace(Cancelation.Motivo) && Cancelation.Motivo == "01" && !string.IsNullOrWhiteSpace(Cancelation.FolioSustitucion))
                {
                    RequestContent.Add("folioSustitucion", Cancelation.FolioSustitucion);
                }

                string Content = CLS_Json.SerializeObject(RequestContent).ToString();
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Content, Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.CancelationResponse)) as Response.CancelationResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"CancellatioCFDI: {ex.Message}");
            }
        }

        /// <summary>
        /// Posts to the same endpoint as CancellatioByCSD but sends b64Pfx instead of b64Cer and
        /// b64Key. This method never sends a substitution folio, even for Motivo 01.
        /// </summary>
        public Response.CancelationResponse CancellatioByPFX(Dto.CancelationRequest Cancelation)
        {
            try
            {
                Validate.Cancelation(Cancelation, Validation.EType.PFX);
                string URL = Cancelation.ISproduction ? URLProduccion : URLTest;
                URL += "/cfdi33/cancel/csd";
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Cancelation.Token}");
                string Content = CLS_Json.SerializeObject(new Dictionary<string, string>
                {
                    { "uuid" , $"{Cancelation.UUID}" },
                    { "password", Cancelation.Password ?? "" },
                    { "rfc" , Cancelation.RfcEmisor ?? "" },
                    { "motivo" , Cancelation.Motivo ?? "" },
                    { "b64Pfx" , Cancelation.b64Pfx ?? "" }
                }).ToString();
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Content, Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.CancelationResponse)) as Response.CancelationResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"CancellatioCFDI: {ex.Message}");
            }
        }

        /// <summary>
        /// No Validation step runs here. The RFC and UUID go straight into the path, so null values
        /// leave empty segments.
        /// </summary>
        public Response.RelationsResponse ConsultCFDIRelacionadosUUID(Dto.RelationsRequest Relation)
        {
            try
            {
                string URL = Relation.ISproduction ? URLProduccion : URLTest;
                URL = $"{URL}/relations/{Relation.RfcEmisor}/{Relation.UUID}";
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Relation.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Headers: Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.RelationsResponse)) as Response.RelationsResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"ConsultaCFDIRelacionadosUUID: {ex.Message}");
            }
        }

        /// <summary>
        /// Uses the same JSON shape as the CSD cancellation minus motivo, against /relations/csd.
        /// </summary>
        public Response.RelationsResponse ConsultCFDIRelacionadosCSD(Dto.RelationsRequest Relation)
        {
            try
            {
                string URL = Relation.ISproduction ? URLProduccion : URLTest;
                URL += "/relations/csd";
                string Content = CLS_Json.SerializeObject(new Dictionary<string, string>
                {
                    { "uuid", Relation.UUID ?? "" },
                    { "password", Relation.Password ?? "" },
                    { "rfc", Relation.RfcEmisor ?? "" },
                    { "b64Cer", Relation.B64Cert ?? "" },
                    { "b64Key", Relation.B64Key ?? "" }
                }).ToString();
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Relation.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Content, Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.RelationsResponse)) as Response.RelationsResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"ConsultaCFDIRelacionadosCSD: {ex.Message}");
            }
        }

        /// <summary>
        /// Uses the same /relations/csd endpoint as the CSD query; the body differs only in
        /// carrying b64Pfx in place of b64Cer and b64Key.
        /// </summary>
        public Response.RelationsResponse ConsultCFDIRelacionadosPFX(Dto.RelationsRequest Relation)
        {
            try
            {
                string URL = Relation.ISproduction ? URLProduccion : URLTest;
                URL += "/relations/csd";
                string Content = CLS_Json.SerializeObject(new Dictionary<string, string>
                {
                    { "uuid", Relation.UUID ?? "" },
                    { "password", Relation.Password ?? "" },
                    { "rfc", Relation.RfcEmisor ?? "" },
                    { "b64Pfx", Relation.b64Pfx ?? "" },
                }).ToString();
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Relation.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Content, Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.RelationsResponse)) as Response.RelationsResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"ConsultaCFDIRelacionadosCSD: {ex.Message}");
            }
        }

        /// <summary>
        /// Handles only the first entry of UUIDs, and any further entries are ignored. An empty
        /// list throws an index exception, which arrives here with this method's prefix.
        /// </summary>
        public Response.AcceptRejectResponse AcceptRejectCancellationReceptor(Dto.AcceptRejectRequest AcceptRejectCanc)
        {
            try
            {
                string URL = AcceptRejectCanc.ISproduction ? URLProduccion : URLTest;
                // The last path segment is the eAcceptReject member's name, not its numeric value.
                URL = $"{URL}/acceptreject/{AcceptRejectCanc.RfcReceptor}/{AcceptRejectCanc.UUIDs[0].uuid}/{Enum.GetName(typeof(Dto.eAcceptReject), AcceptRejectCanc.UUIDs[0].action)}";
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {AcceptRejectCanc.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Headers: Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.AcceptRejectResponse)) as Response.AcceptRejectResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"AcceptRejectCancellationReceptor: {ex.Message}");
            }
        }

        /// <summary>
        /// Unlike the path-based variant, this sends every entry of UUIDs, each as an object
        /// holding uuid and action.
        /// </summary>
        public Response.AcceptRejectResponse AcceptRejectCancellationReceptorCSD(Dto.AcceptRejectRequest AcceptRejectCanc)
        {
            try
            {
                string URL = AcceptRejectCanc.ISproduction ? URLProduccion : URLTest;
                URL += $"/acceptreject/csd";
                var List = new List<Dictionary<string, string>>();
                foreach (var UUID in AcceptRejectCanc.UUIDs)
                {
                    var Dictionary = new Dictionary<string, string>();
                    Dictionary.Add("uuid", UUID.uuid);
                    Dictionary.Add("action", Enum.GetName(typeof(Dto.eAcceptReject), UUID.action));
                    List.Add(Dictionary);
                }
                // The dictionary's values are typed as object so that the uuids array is
                // serialised as a JSON array next to the string fields.
                string Content = CLS_Json.SerializeObject(new Dictionary<string, object>
                {
                    { "uuids", List.ToArray() },
                    { "password", AcceptRejectCanc.Password ?? "" },
                    { "rfc", AcceptRejectCanc.RfcReceptor ?? "" },
                    { "b64Cer", AcceptRejectCanc.B64Cert ?? "" },
                    { "b64Key", AcceptRejectCanc.B64Key ?? "" }
                });
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {AcceptRejectCanc.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Content, Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.AcceptRejectResponse)) as Response.AcceptRejectResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"AcceptRejectCancellationReceptorCSD: {ex.Message}");
            }
        }

        /// <summary>
        /// The only GET call. PendingsResponse does not derive from Response, so status, message
        /// and messageDetail are not read from this reply.
        /// </summary>
        public Response.PendingsResponse ConsultPendingCancellation(Dto.PendingsRequest Pending)
        {
            try
            {
                string URL = Pending.ISproduction ? URLProduccion : URLTest;
                URL = $"{URL}/pendings/{Pending.RfcReceptor}";
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {Pending.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.GET, Headers: Headers);
                return CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.PendingsResponse)) as Response.PendingsResponse;
            }
            catch (Exception ex)
            {
                throw new Exception($"ConsultPendingCancellation: {ex.Message}");
            }
        }

        public Response.StampResponse StampXml(Dto.StampRequest StampDto)
        {
            try
            {
                string URL = StampDto.ISproduction ? URLProduccion : URLTest;

                // Checks only that XML is not blank. A blank document fails as StampXml: Stamp:
                // XML esta vacio before any request is sent.
                Validate.Stamp(StampDto);

                // The Version enum's member name becomes a path segment, and the b64 suffix
                // matches the Base64 body sent below.
                URL = $"{URL}/cfdi33/issue/json/{Enum.GetName(typeof(Dto.eStampTypes), StampDto.Version)}/b64";
                // Despite its name, this variable holds the UTF-8 bytes of the XML encoded as
                // Base64, not a hash. It is sent as the data field.
                string HashB64Xml = Convert.ToBase64String(Encoding.UTF8.GetBytes(StampDto.XML));
                string Content = CLS_Json.SerializeObject(new Dictionary<string, string>
                {
                    { "data", HashB64Xml ?? "" }
                }).ToString();
                var Headers = new WebHeaderCollection();
                Headers.Add("Authorization", $"Bearer {StampDto.Token}");
                HttpWebResponse Response = SendRequest(URL, eMethod.POST, Content, Headers);
                Response.StampResponse Response_Dto = CLS_Json.DeserializeObject(GetResponse(Response), typeof(Response.StampResponse)) as Response.StampResponse;
                // Replaces the Base64 cfdi with the decoded UTF-8 XML text, so the caller receives
                // the stamped document as plain XML. A reply without data or cfdi fails here and
                // is reported with the StampXml prefix.
                Response_Dto.data.cfdi = Encoding.UTF8.GetString(Convert.FromBase64String(Response_Dto.data.cfdi));
                return Response_Dto;
            }
            catch (Exception ex)
            {
                throw new Exception($"StampXml: {ex.Message}");
            }
        }
    }

    /// <summary>
    /// The base fields hold the service's status and messages. SendRequest also uses this class to
    /// read error bodies. The nested types mirror the JSON replies of each endpoint.
    /// </summary>
    public class Response
    {
        public string status { get; set; }
        public string message { get; set; }
        public string messageDetail { get; set; }

        public class AuthResponse : Response
        {
            public Data data { get; set; }
        }

        public class Data
        {
            public string token { get; set; }
        }

        public class CancelationResponse : Response
        {
            public CancelationData data { get; set; }
        }

        public class CancelationData
        {
            public string acuse { get; set; }
            /// <summary>
            /// Maps each cancelled UUID to a string value taken from the reply's uuid object.
            /// </summary>
            public Dictionary<string, string> uuid { get; set; }
        }

        public class RelationsResponse : Response
        {
            public RelationsData data { get; set; }
            public string codStatus { get; set; }
        }

        public class RelationsData
        {
            /// <summary>
            /// Typed as Guid, so the reply must hold a valid GUID string here for deserialisation
            /// to succeed.
            /// </summary>
            public Guid uuidConsultado { get; set; }
            public string resultado { get; set; }
            public List<invoicesStatus> uuidsRelacionadosPadres { get; set; }
            public List<invoicesStatus> uuidsRelacionadosHijos { get; set; }
        }

        public class invoicesStatus
        {
            public Guid uuid { get; set; }
            public string rfcEmisor { get; set; }
            public string rfcReceptor { get; set; }
        }

        public class AcceptRejectResponse : Response
        {
            public AcceptRejectData data { get; set; }
            public string codStatus { get; set; }
        }

        public class AcceptRejectData
        {
            public string acuse { get; set; }
            public List<AcceptRejectinvoicesStatus> folios { get; set; }
        }

        public class AcceptRejectinvoicesStatus
        {
            public Guid uuid { get; set; }
            public string estatusUUID { get; set; }
            public string respuesta { get; set; }
        }

        /// <summary>
        /// This class does not derive from Response, unlike the other reply types.
        /// </summary>
        public class PendingsResponse
        {
            public PendingsData data { get; set; }
            public string codStatus { get; set; }
        }

        public class PendingsData
        {
            public string codEstatus { get; set; }
            public List<string> uuid { get; set; }
        }

        public class StampResponse:Response
        {
            public DataComplete data { get; set; }
        }

        public class DataComplete
        {
            public string cadenaOriginalSAT { get; set; }
            public string noCertificadoSAT { get; set; }
            public string noCertificadoCFDI { get; set; }
            public string uuid { get; set; }
            public string selloSAT { get; set; }
            public string selloCFDI { get; set; }
            public string fechaTimbrado { get; set; }
            public string qrCode { get; set; }
            public string cfdi { get; set; }
        }
    }

    /// <summary>
    /// Checks DTO fields before any request is sent. Each check throws on the first failure, and
    /// the error is rewrapped with a Cancelation or Stamp prefix.
    /// </summary>
    public class Validation
    {
        public enum EType
        {
            UUID,
            CSD,
            PFX,
            XML
        }

        /// <summary>
        /// Checks run in a fixed order: Token, RfcEmisor, UUID, the fields specific to the
        /// operation, Motivo, then Password. So a request missing both Token and Motivo reports
        /// only the Token error. Password is required for every type, including UUID.
        /// </summary>
        public void Cancelation(Dto.CancelationRequest Cancelation, EType OperationType)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(Cancelation.Token))
                {
                    throw new Exception("Token vacio para la conexión con el PAC.");
                }

                if (string.IsNullOrWhiteSpace(Cancelation.RfcEmisor))
                {
                    throw new Exception("No se ha definido el RFC del emisor.");
                }

                if (Cancelation.UUID == null)
                {
                    throw new Exception("No se ha definido el UUID");
                }

                // Only CSD and PFX have extra checks. UUID and XML fall through with nothing
                // added.
                switch (OperationType)
                {
                    case EType.CSD:
                        // The key is checked before the certificate, so when both are blank only
                        // the key message is reported.
                        if(string.IsNullOrWhiteSpace(Cancelation.B64Key))
                        {
                            throw new Exception("Key del receptor vacio.");
                        }
                        if (string.IsNullOrWhiteSpace(Cancelation.B64Cert))
                        {
                            throw new Exception("Certificado del receptor vacio.");
                        }
                        break;
                    case EType.PFX:
                        if(string.IsNullOrWhiteSpace(Cancelation.b64Pfx))
                        {
                            throw new Exception("Archivo Pfx vacio.");
                        }
                        break;
                }

                if (string.IsNullOrWhiteSpace(Cancelation.Motivo))
                {
                    throw new Exception("No se ha definido el Motivo");
                }
                if(string.IsNullOrWhiteSpace(Cancelation.Password))
                {
                    throw new Exception("Contraseña del certificado vacio.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"Cancelation: {ex.Message}");
            }
        }

        public void Stamp(Dto.StampRequest Stamp)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(Stamp.XML))
                {
                    throw new Exception("XML esta vacio");
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"Stamp: {ex.Message}");
            }
        }
    }
}
