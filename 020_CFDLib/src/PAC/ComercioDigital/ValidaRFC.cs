/*
 * Asks a remote validator whether an RFC exists by sending a POST with an empty body and all
 * parameters in the query string. The result is true only when the HTTP status is OK, the body is
 * not empty, the codigo response header yields 0 and the body contains SI EXISTE in any letter
 * case. Every other outcome, including any exception, returns false.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using DevExpress.XtraPrinting.HtmlExport.Native;

namespace CFDLib.PAC.ComercioDigital
{
    public class ValidaRFC
    {
        /// <summary>
        /// These account values are appended to the query string of every request.
        /// </summary>
        static string usr = "AAA010101AAA";
        static string pass = "PWD";

        public bool ValidaRFCenLCO(string rfc)
        {
            string codigo = "999";
            string mensaje = "";
            HttpWebResponse response = null;
            // Encodes the RFC before it is joined into the query string.
            rfc = DXHttpUtility.UrlEncodeToUnicodeCompatible(rfc);

            string url = PacEndpoints.Host("ComercioDigital.ValidaRFC.Url", "https://acciones.comercio-digital.mx/validador/rfcValido") + "?usr=" + usr + "&pwd=" + pass + "&rfc=" + rfc;

            try
            {
                // This setting applies to the whole process, so it also affects later connections
                // made elsewhere in the program.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);

                request.Method = "POST";
                request.ContentType = "text/plain";
                // Timeout is in milliseconds, so this allows nine seconds.
                request.Timeout = 9000;

                // Closing the request stream without writing to it sends the POST with an empty
                // body.
                request.GetRequestStream().Close();

                response = (HttpWebResponse)request.GetResponse();

                System.Net.HttpStatusCode status = response.StatusCode;

                if (status != System.Net.HttpStatusCode.OK)
                {
                    codigo = "998";
                    mensaje = "Error HTTP " + status.ToString();
                    return false;
                }

                StreamReader reader = new StreamReader(response.GetResponseStream());
                mensaje = reader.ReadToEnd();

                reader.Close();

                // A missing codigo header is treated as code 991, which makes the check below
                // return false.
                if (response.GetResponseHeader("codigo") == null)
                    codigo = "991";
                else
                    codigo = response.GetResponseHeader("codigo");


                // Respuesta vacía?
                if (mensaje == "")
                {
                    codigo = "991";
                    mensaje = "@@Error Respuesta vacia";
                    return false;
                }

                // if OK...
                if (lib_q.Q.toi(codigo) == 0)
                {
                    if (mensaje.ToUpper().Contains("SI EXISTE"))
                        return true;
                    else
                        return false;
                }
                else
                { return false; }
            }
            catch (Exception ex)
            {
                codigo = "003";
                mensaje = "Error  TXM " + url + "   err=" + ex.Message;
                return false;
            }

        }

    }
}
