/*
 * Sends XML documents to a remote stamping web service over HTTPS POST and turns the replies into
 * strings. It also has helpers that read attribute values from the returned stamp and splice the
 * stamp into the original document. The seven-output ws_rest wraps the three-output ws_rest, reads
 * UUID, FechaTimbrado, selloSAT and noCertificadoSAT from the returned fragment with get_xml and
 * str_dt, and merges the fragment into the document with add_timbre. For the stamping and
 * ws_cancela calls, an empty return string means success and any other text is the error; both
 * cancela_uuid overloads return the response body instead. The static host and config fields are
 * shared by every caller, so changing them affects all later requests.
 */
using System;
using System.IO;
using System.Net;
using CFDLib.Entities;
        
namespace lib_rest2
{
    public class H
    {
        public static string hostTest = "pruebas.timbrado.example";
        public static string hostProd = "ws.timbrado.example";
        public static string host = hostTest;
        
        /// <summary>
        /// When set, only ws_rest uses it, to route its request through the proxy it describes with
        /// its user and password. While it is null, ws_rest leaves the request's default proxy in
        /// place.
        /// </summary>
        public static ConfiguracionEntity config = null;

        /// <summary>
        /// Stamps xml1 and returns the parsed stamp fields plus the merged document. The extra
        /// outputs get defaults first (empty strings, 1900-01-01), so they keep those values
        /// whenever the inner call fails.
        /// </summary>
        public static string ws_rest(string rfc, string pwd, string xml1, out string xml_tim , out string cadena,out int saldo,
                                    out string xml_timbrado,out string uuid,out DateTime fecha_timbre,out string sello_sat,out string serie_sat)
        {
            uuid = "";
            fecha_timbre = new DateTime(1900, 1, 1);
            sello_sat = "";
            serie_sat = "";
            xml_timbrado = "";

            string err = "";
            
            // On any non-empty error the parsing below is skipped, so uuid, fecha_timbre,
            // sello_sat, serie_sat and xml_timbrado keep their defaults while xml_tim, cadena and
            // saldo hold what the inner call set.
            err = ws_rest(rfc, pwd, xml1, out xml_tim, out cadena, out saldo);
            if (err != "") return err;
            // get_xml takes the first quoted value after the first occurrence of the name. For a
            // fragment containing UUID="A1-B2", it returns A1-B2.
            uuid = get_xml(xml_tim, "UUID");
            // str_dt yields 1900-01-01 when the attribute is missing or can't be parsed.
            fecha_timbre = str_dt(get_xml(xml_tim, "FechaTimbrado"));
            sello_sat = get_xml(xml_tim, "selloSAT");
            serie_sat = get_xml(xml_tim, "noCertificadoSAT");
            // add_timbre's failure results, an empty string or text beginning with @@@, land in
            // xml_timbrado, while this method still returns an empty string.
            xml_timbrado = add_timbre(xml1, xml_tim);
            return "";
        }
        /// <summary>
        /// Posts xml1 as UTF-8 text/xml to the stamping endpoint, with rfc and pwd in the query
        /// string. On success it returns "", with the response body in xml_tim, the cadena header
        /// in cadena and the saldo header converted into saldo.
        /// </summary>
        public static string ws_rest(string rfc, string pwd, string xml1, out string xml_tim, out string cadena,out int saldo)
        {
            xml_tim = "";
            cadena = "";
            saldo = 0;

            //--------- var -----------
            System.Net.HttpWebRequest web_request = null;
            System.Net.HttpWebResponse web_response = null;
            //----- Request Post PostHttpRequest ----
            string err = "";
            // The whole encoded string is uppercased, so the letters of any percent escapes in rfc
            // change case too. pwd is encoded but keeps its case.
            rfc = System.Web.HttpUtility.UrlEncode(rfc).ToUpper();
            pwd = System.Web.HttpUtility.UrlEncode(pwd);

            System.Net.HttpStatusCode http_status;
            string url = "https://" + host + "/timbre/timbrar.aspx?rfc=" + rfc + "&pwd=" + pwd;
            try
            {
                Byte[] bodybuf = System.Text.Encoding.UTF8.GetBytes(xml1);

                web_request = (HttpWebRequest)WebRequest.Create(url);
                web_request.Method = "POST";
                web_request.ContentType = "text/xml";
                // 90000 ms, that is 90 seconds, for the whole request.
                web_request.Timeout = 90000;
                // Set from the UTF-8 byte count, not the string length, because the two differ for
                // non-ASCII text. For example, "ñ" is one char but two bytes.
                web_request.ContentLength = bodybuf.Length;

                if (config != null)
                {

                    System.Net.NetworkCredential myProxyCredentials;
                    System.Net.WebProxy myProxy;

                    myProxyCredentials = new System.Net.NetworkCredential(config.ProxyUser, config.ProxyPassword);
                    // Convert.ToInt16 throws for a port outside -32768..32767 or for non-numeric
                    // text. The outer catch turns that into the transmit-error message.
                    myProxy = new System.Net.WebProxy(config.ProxyServer, Convert.ToInt16(config.ProxyPort));
                    myProxy.Credentials = myProxyCredentials;
                    web_request.Proxy = myProxy;
                }

                var stream = web_request.GetRequestStream() ;
                stream.Write(bodybuf, 0, bodybuf.Length);
                stream.Close();
                // GetResponse throws WebException for error statuses. The filter keeps the
                // server's error response so its body can be read below. A timeout or connection
                // failure carries no Response and goes to the outer catch.
                try { web_response = (HttpWebResponse)web_request.GetResponse(); }
                catch (WebException we) when (we.Response != null) { web_response = (HttpWebResponse)we.Response; }

                cadena = web_response.GetResponseHeader("cadena");
                
                string saldo_str = web_response.GetResponseHeader("saldo");
                // char_to_num gives 0 when the header is absent or not a whole number.
                saldo = char_to_num(saldo_str);
                
                http_status = web_response.StatusCode;

                StreamReader sr = new StreamReader(web_response.GetResponseStream());
                xml_tim = sr.ReadToEnd();
                sr.Close();
                // An empty body is an error whatever the status code.
                if (xml_tim == "") return "Error Timbre viene vacio";
                // Any status other than 200, including other 2xx codes, turns the body into the
                // returned error text, and xml_tim is cleared.
                if (http_status != HttpStatusCode.OK)
                {
                    err = xml_tim;
                    xml_tim = "";
                    return err;
                }

                //error2 llego
                if(xml_tim[0] == ' ') xml_tim = xml_tim.Substring(1);
                // After one leading space is dropped, a 200 body that does not start with '<' is
                // still an error text. A leading "@@" marker is stripped only when the text is
                // longer than two characters, so "@@RFC invalido" becomes "RFC invalido" but "@@"
                // alone stays as is.
                if (xml_tim[0] != '<')
                {
                    err = xml_tim;
                    xml_tim = "";
                    if (err.Length > 2)
                    {
                        if (err[0] == '@' && err[1] == '@') err = err.Substring(2);
                    }
                    return err;
                }
            }
            catch (Exception e)
            {
                // Splitting at '?' keeps the query string, and with it rfc and pwd, out of the
                // console line and the returned message. The returned text still includes all of
                // xml1 and the exception details.
                System.Console.WriteLine("Error CFDI TXM " + url.Split('?')[0] + "   err=" + e.ToString() + "\n\n");
                return "Error Transmitir Timbre Proveedor Timbrado "+ url.Split('?')[0] + "\n"+ xml1 + "\n"+ e.ToString();
            }
            return "";
        }
        /// <summary>
        /// Posts a cancellation document to a fixed host, using neither the static host field nor
        /// config. The reply rules match ws_rest: "" means success with the body in xml_acuse, and
        /// anything else is the error text.
        /// </summary>
        public static string ws_cancela(string rfc, string pwd, string xml1, out string xml_acuse )
        {
            xml_acuse = "";

            //--------- var -----------
            HttpWebRequest web_request = null;
            HttpWebResponse web_response = null;
            //----- Request Post PostHttpRequest ----
            string err = "";
            rfc = System.Web.HttpUtility.UrlEncode(rfc).ToUpper();
            pwd = System.Web.HttpUtility.UrlEncode(pwd);

            System.Net.HttpStatusCode http_status;
            // This local variable hides the static host field for the rest of the method.
            string host = "cancela.timbrado.example";
            string url = "https://" + host + "/cancela/cancelar.aspx?rfc=" + rfc + "&pwd=" + pwd;

            try
            {
                Byte[] bodybuf = System.Text.Encoding.UTF8.GetBytes(xml1);

                web_request = (HttpWebRequest)WebRequest.Create(url);
                web_request.Method = "POST";
                web_request.ContentType = "text/xml";
                web_request.Timeout = 90000;
                web_request.ContentLength = bodybuf.Length;

                var stream = web_request.GetRequestStream();
                stream.Write(bodybuf, 0, bodybuf.Length);
                stream.Close();

                // Same filter as in ws_rest, so a server error body is read and returned as the
                // error message.
                try { web_response = (HttpWebResponse)web_request.GetResponse(); }
                catch (WebException we) when (we.Response != null) { web_response = (HttpWebResponse)we.Response; }
                http_status = web_response.StatusCode;

                StreamReader sr = new StreamReader(web_response.GetResponseStream());
                xml_acuse = sr.ReadToEnd();
                sr.Close();
                if (xml_acuse == "") return "Error Timbre viene vacio";

                if (http_status != HttpStatusCode.OK)
                {
                    err = xml_acuse;
                    xml_acuse = "";
                    return err;
                }

                //error2 llego
                if (xml_acuse[0] == ' ') xml_acuse = xml_acuse.Substring(1);
                if (xml_acuse[0] != '<')
                {
                    err = xml_acuse;
                    xml_acuse = "";
                    if (err.Length > 2)
                    {
                        if (err[0] == '@' && err[1] == '@') err = err.Substring(2);
                    }
                    return err;
                }

            }
            catch (Exception e)
            {
                System.Console.WriteLine("lib_rest " + "Error CANC TXM " + url.Split('?')[0] + "   err=" + e.ToString() + "\n\n");
                // Unlike ws_rest, the returned message is fixed text. The exception details only
                // reach the console.
                return "Error Transmitir Cancealcion Proveedor Timbrado";
            }
            return "";
        }

        /// <summary>
        /// Cancela Uuid, el metodo legacy era key= DER en bytes[] y cert=DER bytes[] 
        /// </summary>
        public static string cancela_uuid(string rfc, string pwd, string uuid,  string pve, byte[] key, byte[] cert)
        {

            // Uses the shared static host, so this call goes to whichever environment host
            // currently names.
            string url = "https://" + host + "/cancela/UUID.aspx";
            // These conversions run before the try block. A null key or cert therefore throws
            // ArgumentNullException out to the caller instead of becoming an @@ message.
            string key_base64 = Convert.ToBase64String(key);
            string cert_base64 = Convert.ToBase64String(cert);
            //-------- cuerpo del request ------------
            string body1 = "RFC =" + rfc + "\nUUID=" + uuid +  "\nPWDW=" + pwd + "\nPWDK=" + pve + 
                            "\nKEYF=" + key_base64 + "\nCERT=" + cert_base64 + "\n";

            //--------- var -----------
            HttpWebRequest web_request = null;
            HttpWebResponse web_response = null;
            string xml_acuse = "";
            // The body is newline-separated NAME=value lines posted as text/plain, with the key
            // and certificate as Base64 text.
            try
            {
                Byte[] bodybuf = System.Text.Encoding.UTF8.GetBytes(body1);

                web_request = (HttpWebRequest)WebRequest.Create(url);
                web_request.Method = "POST";
                web_request.ContentType = "text/plain";
                web_request.Timeout = 90000;
                web_request.ContentLength = bodybuf.Length;

                var stream = web_request.GetRequestStream();
                stream.Write(bodybuf, 0, bodybuf.Length);
                stream.Close();

                // There is no WebException filter here, so any error status falls into the catch
                // and returns the generic @@ message.
                web_response = (HttpWebResponse)web_request.GetResponse();
                var http_status = web_response.StatusCode;

                StreamReader sr = new StreamReader(web_response.GetResponseStream());
                xml_acuse = sr.ReadToEnd();
                sr.Close();
                // Errors from this method start with "@@". A non-empty body is returned unchanged
                // as the result.
                if (xml_acuse == "") return "@@Error Timbre viene vacio";

                return xml_acuse;
            }
            catch (Exception e)
            {
                System.Console.WriteLine("lib_rest " + "Error CANC TXM " + url + "   err=" + e.ToString() + "\n\n");
                return "@@Error Transmitir Cancelacion Proveedor Timbrado";
            }
        }//()
        
        /// <summary>
        /// V4.0.0.5 Metodo mas reciente de cancelacion por UUID , llave y certificado se envian en base 64
        /// </summary>
        public static string cancela_uuid(string user, string password, string rfc, string uuid, 
                                            byte[] public_cert, byte[] private_key, string key_password, bool test, bool ack)
        {

            // Unlike the static fields, these values already include the https scheme. The test
            // flag alone picks the environment.
            string host = test? "https://pruebas.timbrado.example" : "https://cancela.timbrado.example";
            // Like the other overload, a null certificate or key throws here. This overload has no
            // try/catch at all.
            string cert_base64 = Convert.ToBase64String(public_cert);
            string key_base64 = Convert.ToBase64String(private_key);
            
            string url = host + "/cancela/uuid.aspx";
            //-------- cuerpo del request ------------
            string body1 = $"RFC = {rfc}\nUUID={uuid}\nPWDW={password}\nPWDK={key_password}\nKEYF={key_base64}\nCERT={cert_base64}\nUSER={user}";
            // ACUS=SI is added only when ack is true. Without it, the body ends at the USER line
            // with no trailing newline.
            body1 += ack? "\nACUS=SI":""; 
            // executePost catches nothing, so network failures, timeouts and error statuses reach
            // the caller as exceptions, not as @@ strings.
            return executePost(body1, url);
        }

        /// <summary>
        /// Posts body as UTF-8 and returns the whole response body. It sets no timeout, so the
        /// WebRequest default of 100 seconds applies. It closes the reader, stream and response
        /// before returning.
        /// </summary>
        private static string executePost(string body, string address)
        {
            System.Net.WebRequest requestObjPost = null;
            requestObjPost = (System.Net.WebRequest)System.Net.WebRequest.Create(address);
            requestObjPost.Method = "POST";
            Byte[] bodybuf = System.Text.Encoding.UTF8.GetBytes(body);
            requestObjPost.ContentType = "text/xml";
            requestObjPost.ContentLength = bodybuf.Length;
            Stream myWriter = null;
            myWriter = requestObjPost.GetRequestStream();
            myWriter.Write(bodybuf, 0, bodybuf.Length);
            myWriter.Close();
            System.Net.WebResponse responseObjPost = requestObjPost.GetResponse();
            // The cast assumes an http or https address. The status description is only printed to
            // the console.
            System.Console.WriteLine(((System.Net.HttpWebResponse)responseObjPost).StatusDescription);
            Stream dataStream = responseObjPost.GetResponseStream();
            StreamReader sr = new StreamReader(dataStream);
            string txt = sr.ReadToEnd();
            sr.Close();
            dataStream.Close();
            responseObjPost.Close();
            return txt;
        }

        /// <summary>
        /// Returns the text between the first pair of double quotes after the first occurrence of
        /// nodo, or "" when nodo is absent. Trace for xml1 = &lt;t UUID="A1" x="y"&gt; and nodo
        /// UUID: p starts at U, the first loop stops just past the opening quote, and the second
        /// loop collects A1 up to the closing quote. The match is a plain substring, so a longer
        /// name containing nodo also matches. With no quote after nodo the result is "". With no
        /// closing quote the rest of the string is returned.
        /// </summary>
        public static string get_xml(string xml1, string nodo)
        {
            string extrai = "";
            int p = 0;
            p = xml1.IndexOf(nodo);
            if (p < 0) return "";

            for (; p < xml1.Length; p++)
            {
                if (xml1[p] == '"')
                {
                    p++;
                    break;
                }
            }
            for (; p < xml1.Length; p++)
            {
                if (xml1[p] == '"') break;
                extrai += xml1[p];
            }

            return extrai;
        }

        /// <summary>
        /// Puts tim_xml inside the Complemento element of xml1. If a stamp element is already
        /// there, xml1 is returned unchanged. If a Complemento exists, the stamp goes just before
        /// its closing tag; otherwise a new Complemento is wrapped around the stamp and placed just
        /// before &lt;/cfdi:Comprobante&gt;. It returns "" when the needed closing tag is missing,
        /// and "@@@" plus the exception text when an exception is thrown, for example for a null
        /// xml1.
        /// </summary>
        public static string add_timbre(string xml1, string tim_xml)
        {
            try
            {
                // Keeps a document that is already stamped from getting a second stamp.
                if (xml1.Contains("<tfd:TimbreFiscalDigital")) return xml1;
                int p = 0;
                string xml3;

                // Only the exact text <cfdi:Complemento>, with no attributes, picks this branch.
                // The stamp goes before the first closing Complemento tag, with a newline on each
                // side.
                if (xml1.Contains("<cfdi:Complemento>") )
                {
                    p = xml1.IndexOf("</cfdi:Complemento>");
                    if (p < 0) return "";
                    xml3 = xml1.Substring(0, p) + "\n" + tim_xml + "\n" + xml1.Substring(p);
                    return xml3;
                }

                string com = "<cfdi:Complemento>" + tim_xml + "</cfdi:Complemento>";

                // Uses the first closing Comprobante tag found.
                p = xml1.IndexOf("</cfdi:Comprobante>");
                if (p < 0) return "";

                xml3 = xml1.Substring(0, p) + "\n" + com + "\n" + xml1.Substring(p);
                return xml3;
            }
            catch (Exception e)
            {
                return "@@@" + e.ToString();
            }
        }//()
        /// <summary>
        /// Any exception from int.Parse, for null, empty or non-numeric text or a value beyond the
        /// Int32 range, gives 0. So "12a" gives 0, while " 42 " gives 42 because surrounding
        /// whitespace is accepted.
        /// </summary>
        public static int char_to_num(string s)
        {
            try
            {
                return int.Parse(s);
            }
            catch (Exception) { }
            return 0;
        }//()
        /// <summary>
        /// Parses text of the form year-month-dayThh:mm:ss by fixed offsets. 1900-01-01 00:00:00 is
        /// returned for every rejected input.
        /// </summary>
        public static DateTime str_dt(string s)
        {
            // The full form is 19 characters, so anything under 18 can't hold all six fields and
            // is rejected before any Substring call.
            if (s == "" || s.Length < 18)
            {
                return new DateTime(1900, 1, 1, 0, 0, 0);
            }

            // These offsets give the start of each field: year at 0, month at 5 and day at 8 in
            // the date part; hour at 0, minute at 3 and second at 6 in the time part.
            int dd = 0, mm = 5, aa = 8, h = 0, m = 3, sec = 6;
            string[] s1 = s.Split('T');
            if (s1.Length < 2) return new DateTime(1900, 1, 1, 0, 0, 0);//error

            // A single-digit leading field gets a zero in front so the fixed offsets still line
            // up. For example, the time part 9:05:07 becomes 09:05:07.
            if (s1[0][1] == '/') s1[0] = "0" + s1[0];
            if (s1[1][1] == ':') s1[1] = "0" + s1[1];
            // char_to_num turns an unreadable field into 0, and the range checks below then reject
            // it.
            int i_aa = char_to_num(s1[0].Substring(dd, 4));
            int i_mm = char_to_num(s1[0].Substring(mm, 2));
            int i_dd = char_to_num(s1[0].Substring(aa, 2));
            int hh = char_to_num(s1[1].Substring(h, 2));
            int mi = char_to_num(s1[1].Substring(m, 2));
            int ss = char_to_num(s1[1].Substring(sec, 2));

            // These checks bound each field on its own. The DateTime constructor still throws for
            // combinations it rejects, such as day 31 in a 30-day month.
            if (i_aa < 1900) return new DateTime(1900, 1, 1, 0, 0, 0);
            if (i_mm<1 || i_mm>12) return new DateTime(1900, 1, 1, 0, 0, 0);
            if(i_dd < 1 || i_dd > 31) return new DateTime(1900, 1, 1, 0, 0, 0);

            if (hh < 0 || hh > 24) return new DateTime(1900, 1, 1, 0, 0, 0);
            if (mi < 0 || mi > 60) return new DateTime(1900, 1, 1, 0, 0, 0);
            if (ss < 0 || ss > 60) return new DateTime(1900, 1, 1, 0, 0, 0);

            DateTime dt = new DateTime(i_aa, i_mm, i_dd, hh, mi, ss);
            return dt;
        }//()



    }// H(rest)


}
