/*
 * Asks the web service for a stored document by UUID, posting NAME=value lines, and reports the
 * result as a code, an error text and the response body. getTodo first checks argument lengths
 * locally and gives each failure its own code. It then reads the body and the codigo response
 * header and treats a code of 0 from Q.toi as success. The URL is built from wsV5.host, so this
 * class follows that class's host setting.
 */
using lib_rest2;
using lib_q;
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Web;


namespace lib_wsV5
{
    public class H5
    {
        /// <summary>
        /// Returns true only when the body is non-empty and Q.toi of the codigo header is 0. Then
        /// acuse holds the body. On any failure acuse ends empty, codigo holds the code text and
        /// desc_err the reason.
        /// </summary>
        public static bool getTodo(string usr,string pwd, string rfc, string uuid, string tipo, out string codigo, out string desc_err, out string acuse)
        {
            codigo = "";
            desc_err = "";
            acuse = "";

            // usr must be 12 or 13 characters and pwd non-empty. rfc may be empty but otherwise
            // must also be 12 or 13 characters, and uuid must be exactly 36. A null usr or uuid
            // throws here, before the try block.
            if (usr.Length < 12 || usr.Length > 13 || pwd == "")
            {
                codigo = "701";
                desc_err = "usuario/password invalido";
                return false;
            }
            if (rfc != "" && (rfc.Length < 12 || rfc.Length > 13))
            {
                codigo = "799";
                desc_err = "799 RFC invalido";
                return false;
            }
            if (uuid.Length != 36)
            {
                codigo = "798";
                desc_err = "798 UUID invalida";
                return false;
            }

            //---------- setup ambiente -------------
            HttpWebRequest web_request = null;
            HttpWebResponse web_response = null;
            string url = wsV5.host + "/x3/getTodo";
            string bodystr = "USRW=" + usr + "\nPWDW=" + pwd + "\nRFCE=" + rfc + "\nUUID=" + uuid + "\nARCH=" + tipo + "\n";

            try
            {
                Byte[] bodybuf = System.Text.Encoding.UTF8.GetBytes(bodystr);

                web_request = (HttpWebRequest)WebRequest.Create(url);                
                web_request.Method = "POST";
                web_request.ContentType = "text/plain";
                web_request.Timeout = 90000;
                web_request.ContentLength = bodybuf.Length;

                var stream = web_request.GetRequestStream();
                stream.Write(bodybuf, 0, bodybuf.Length);
                stream.Close();
                
                // Error statuses make GetResponse throw and end up as code 003 below. The 998
                // branch therefore sees only non-error statuses other than 200.
                web_response = (HttpWebResponse)web_request.GetResponse();
                var http_status = web_response.StatusCode;

                if (http_status != HttpStatusCode.OK)
                {
                    codigo = "998";
                    desc_err = "Error HTTP " + http_status.ToString();
                    return false;
                }


                //--------- nueva version de los respuesta del WS , en un campo header adicional se regresa el error
                StreamReader sr = new StreamReader(web_response.GetResponseStream());
                acuse = sr.ReadToEnd();
                sr.Close();

                //--------------- lo importante de esta version es que traga errores sin problemas ------------------
                if (web_response.GetResponseHeader("codigo") == null) codigo = "991"; else codigo = web_response.GetResponseHeader("codigo");

                // An empty body fails even when the header code is 0. codigo keeps the header
                // value in that case.
                if (acuse == "")
                {
                    desc_err = "@@Error Respuesta vacia";
                    return false;
                }
                if (Q.toi(codigo) == 0)
                {
                    return true;
                }

                // With a non-zero code the body is the service's error text, so it moves to
                // desc_err.
                desc_err = acuse;
                acuse = "";
                return false;
            }
            catch (Exception e)
            {
                // Network failures, timeouts and error statuses all map to "003", with the full
                // URL and the exception message.
                codigo = "003";
                desc_err = "Error TXM " + url + "   err=" + e.Message;
                return false;
            }
        }// ()

    }// class H5
}
