/*
 * Client calls to a web service that fetch a stamped document by UUID, read the account balance,
 * and ask for the issuer RFC and UUID of an unstamped document. getCfdiPorXML chains the last call
 * with the first to fetch a stamped document from an unstamped one. Each call reports an int code,
 * where 0 means success, plus a message. getSaldo and getUUID use 701 and 702 for rejected
 * credentials, 998 for a status other than 200, 991 for a missing codigo header, 994 for a
 * non-numeric one and 3 for exceptions. Every URL starts from the static host field, which
 * H5.getTodo reads too.
 */
using lib_q;
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace lib_wsV5
{
    public class wsV5
    {
        /// <summary>
        /// Includes the scheme. Changing it moves every call here and H5.getTodo to another server.
        /// </summary>
        public static string host = "https://app2.timbrado.example";

        /// <summary>
        /// Delegates to H5.getTodo with file type XML. On success the code is 0, the message is OK
        /// and the body is returned as UTF-8 bytes. Otherwise the code is Q.toi of getTodo's code
        /// text, mensaje holds its desc_err and cfdi_timbrado stays null.
        /// </summary>
        public static void getCfdiPorUUID(string usr_ws, string pwd_ws, String rfcEmisor, string uuid
                , out int codigo, out string mensaje , out byte[] cfdi_timbrado)
        {
            codigo = 999;
            mensaje = "";
            cfdi_timbrado = null;
            
            string codigox = "";
            string acuse_xml = "";
            bool r = H5.getTodo(usr_ws, pwd_ws, rfcEmisor, uuid, "XML", out codigox, out mensaje, out acuse_xml);
            if (r) {
                codigo = 0;
                mensaje = "OK";
                cfdi_timbrado = Encoding.UTF8.GetBytes(acuse_xml);
                return;
            }
            codigo = Q.toi(codigox);
                
        }
        public static void getSaldo(string usr_ws, string pwd_ws, out int codigo, out string mensaje, out int saldo)
        {
            codigo = 999;
            mensaje = "";
            saldo = 0;

            // A user name that isn't 12 or 13 characters, or that Q.checkForSQLInjection flags, is
            // rejected before any request. A null user throws here.
            if (usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection(usr_ws))
            {
                codigo = 701;
                mensaje = "701  Error Usuario/Password Invalido";
                return;
            }
            if (pwd_ws == "")
            {
                codigo = 702;
                mensaje = "702  Error usuario/password invalido";
                return;
            }

            //---------- setup ambiente -------------
            HttpWebRequest web_request = null;
            HttpWebResponse web_response = null;
            string url = host + "/x3/saldo"; 
            // Credentials travel in the query string. The encoded user name is uppercased, while
            // the password keeps its case.
            url += "?usr=" + HttpUtility.UrlEncode(usr_ws).ToUpper();
            url += "&pwd=" + HttpUtility.UrlEncode(pwd_ws);
            
            try
            {
                web_request = (HttpWebRequest)WebRequest.Create(url);
                web_request.Method = "GET";
                web_request.ContentType = "text/plain";
                // 9000 ms, that is 9 seconds, a tenth of the 90 seconds used for the document
                // calls.
                web_request.Timeout = 9000;
                web_request.ContentLength = 0;
                
                web_response = (HttpWebResponse)web_request.GetResponse();
                var http_status = web_response.StatusCode;

                if (http_status != HttpStatusCode.OK)
                {
                    codigo = 998;
                    mensaje = "Error HTTP " + http_status.ToString();
                    return;
                }

                StreamReader sr = new StreamReader(web_response.GetResponseStream());
                mensaje = sr.ReadToEnd();
                sr.Close();
                // The body has already been read, but the fixed text set here replaces it in
                // mensaje.
                if (web_response.GetResponseHeader("codigo") == null)
                {
                    codigo = 991;
                    mensaje = "No viene codigo error";
                    return;
                }
                // saldo is set from the body before the code is examined. In every branch below,
                // mensaje keeps the raw body.
                saldo = Q.toi(mensaje);

                string codigo1 = web_response.GetResponseHeader("codigo");
                // Only the exact text 000 counts as success. Other numeric codes are passed
                // through as their int value.
                if (codigo1 == "000")
                {
                    codigo = 0;
                    return;
                }
                if (!Q.es_num(codigo1))
                {
                    codigo = 994;
                    return;
                }
                codigo = Q.toi(codigo1);
                return;
            }
            catch (Exception e)
            {
                // Code 3 is the int form of H5's "003". The URL is cut at '?' so the credentials
                // stay out of the message.
                codigo = 3;
                mensaje = "Error CANC TXM " + url.Split('?')[0] + "   err=" + e.Message;
                return;
            }
        }// ()
        /// <summary>
        /// Posts the unstamped document's raw bytes and, on code 000, reads the issuer RFC and UUID
        /// from the rfc and uuid response headers.
        /// </summary>
        public static void getUUID(string usr_ws, string pwd_ws, byte[] cfdi_sin_timbrar, out int codigo, out string mensaje, out string rfcEmisor, out string uuid)
        {
            codigo = 999;
            mensaje = "";
            rfcEmisor = "";
            uuid = "";
            
            if( usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection(usr_ws) )
            {
                codigo = 701;
                mensaje = "701  Error Usuario/Password Invalido";
                return;
            }
            if (pwd_ws == "")
            {
                codigo = 702;
                mensaje = "702  Error usuario/password invalido";
                return;
            }            
            // A null document, or one under 200 bytes, is rejected before any network call.
            if(cfdi_sin_timbrar == null || cfdi_sin_timbrar.Length < 200)
            {
                codigo = 711;
                mensaje = "Contenido XML vacio";
                return;
            }

            //---------- setup ambiente -------------
            HttpWebRequest web_request = null;
            HttpWebResponse web_response = null;
            string url = host + "/x3/getUuid";
            url += "?usr=" + HttpUtility.UrlEncode(usr_ws).ToUpper();
            url += "&pwd=" + HttpUtility.UrlEncode(pwd_ws);
                        
            try
            {
                web_request = (HttpWebRequest)WebRequest.Create(url);
                web_request.Method = "POST";
                web_request.ContentType = "text/plain";
                web_request.Timeout = 9000;                
                // The bytes are sent as given, without re-encoding, so ContentLength matches them
                // exactly.
                web_request.ContentLength = cfdi_sin_timbrar.Length;

                var stream = web_request.GetRequestStream();
                stream.Write(cfdi_sin_timbrar, 0, cfdi_sin_timbrar.Length);
                stream.Close();

                web_response = (HttpWebResponse)web_request.GetResponse();
                var http_status = web_response.StatusCode;

                if (http_status != HttpStatusCode.OK)
                {
                    codigo = 998;
                    mensaje = "Error HTTP " + http_status.ToString();
                    return;
                }

                StreamReader sr = new StreamReader(web_response.GetResponseStream());
                mensaje = sr.ReadToEnd();
                sr.Close();
                if (web_response.GetResponseHeader("codigo") == null)
                {
                    codigo = 991;
                    mensaje = "No viene codigo error";
                    return;
                }

                string codigo1 = web_response.GetResponseHeader("codigo");
                if (codigo1 == "000")
                {
                    // rfcEmisor and uuid stay empty unless those headers are present, even though
                    // the code is 0.
                    if (web_response.GetResponseHeader("rfc") != null) rfcEmisor = web_response.GetResponseHeader("rfc");
                    if (web_response.GetResponseHeader("uuid") != null) uuid = web_response.GetResponseHeader("uuid");
                    codigo = 0;
                    return;
                }
                if (!Q.es_num(codigo1))
                {
                    codigo = 994;
                    return;
                }
                codigo = Q.toi(codigo1);
                return;
            }
            catch (Exception e)
            {
                codigo = 3;
                mensaje = "Error CANC TXM " + url.Split('?')[0] + "   err=" + e.Message;                
                return;
            }
        }// ()

        /// <summary>
        /// Makes two round trips: getUUID reads the issuer and UUID from the unstamped document,
        /// then getCfdiPorUUID fetches the stamped version. The checks here repeat those inside
        /// getUUID.
        /// </summary>
        public static void getCfdiPorXML(string usr_ws, string pwd_ws, byte[] cfdi_sin_timbrar, out int codigo, out string mensaje, out byte[] cfdi_timbrado)
        {
            codigo = 999;
            mensaje = "";
            cfdi_timbrado = null;

            if (usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection(usr_ws))
            {
                codigo = 701;
                mensaje = "701  Error Usuario/Password Invalido";
                return;
            }
            if (pwd_ws == "")
            {
                codigo = 702;
                mensaje = "702  Error usuario/password invalido";
                return;
            }

            //---------- obtenemos UUID emisor --------------
            string rfcEmisor = "";
            string uuid = "";
            getUUID(usr_ws, pwd_ws, cfdi_sin_timbrar, out codigo, out mensaje, out rfcEmisor, out uuid);
            // getUUID's code and message pass straight through, and cfdi_timbrado stays null.
            if (codigo != 0) return;            
            // getCfdiPorUUID goes through H5.getTodo, which checks the returned values again. A
            // uuid that isn't 36 characters gives code 798, and an empty one gives 798 as well.
            getCfdiPorUUID(usr_ws, pwd_ws, rfcEmisor, uuid, out codigo, out mensaje, out cfdi_timbrado);

        }// ()


    }// class wsV5


}
