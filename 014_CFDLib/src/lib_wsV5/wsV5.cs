/*
 * Calls a second web service over HTTPS to check a balance, to get the issuer rfc and uuid of an
 * unstamped document, and to fetch a stamped document by uuid. getCfdiPorXML chains getUUID and
 * then getCfdiPorUUID, which goes through H5.getTodo with tipo "XML". Results come back in out
 * parameters: a codigo where 0 means success, a message and the payload. Fixed codes cover input
 * checks (701, 702, 711, 798, 799), a status other than OK (998), a missing codigo header (991), a
 * non-numeric code (994) and exceptions (3 or "003"). Every request is built on the static
 * wsV5.host base.
 */
using System;
using System.IO;
using System.Net;
using System.Text;

using lib_rest2;
using lib_q;

namespace lib_wsV5
{
	/// <summary>
	/// Sends the getTodo request and reports codigo as text rather than as an int.
	/// </summary>
	public class H5
	{

		/// <summary>
		/// Returns true only when the codigo header converts to 0 through Q.toi and the body is
		/// non-empty.
		/// </summary>
		public static bool getTodo ( string usr , string pwd , string rfc , string uuid , string tipo , out string codigo , out string desc_err , out string acuse )
		{
			codigo = "";
			desc_err = "";
			acuse = "";

			// usr must have 12 or 13 characters and pwd must be non-empty; rfc may be empty but
			// otherwise needs 12 or 13 characters; uuid must have exactly 36, the length of a
			// hyphenated GUID.
			if ( usr.Length<12 || usr.Length>13 || pwd == "" ) {
				codigo = "701";
				desc_err = "usuario/password invalido";
				return (false);
			}

			if ( rfc != "" ) {
				if ( rfc.Length<12 || rfc.Length>13 ) {
					codigo = "799";
					desc_err = "799 RFC invalido";
					return (false);
				}
			}
			if ( uuid.Length != 36 ) {
				codigo = "798";
				desc_err = "798 UUID invalida";
				return (false);
			}

			HttpWebResponse response = null;
			
			string url = wsV5.host + "/x3/getTodo";


			// Credentials go in the body here, not in the query string, so they are not
			// URL-encoded.
			string body = "USRW=" + usr + "\n"
				+ "PWDW=" + pwd + "\n"
				+ "RFCE=" + rfc + "\n"
				+ "UUID=" + uuid + "\n"
				+ "ARCH=" + tipo + "\n";


			try {
				byte[] cfdi = System.Text.Encoding.UTF8.GetBytes ( body );

				HttpWebRequest http = (HttpWebRequest) HttpWebRequest.Create ( url );
				http.Method = "POST";
				http.ContentType = "text/plain";
				http.Timeout = 90000;
				http.ContentLength = (long) cfdi.Length;
				Stream stream = http.GetRequestStream ();
				stream.Write ( cfdi , 0 , cfdi.Length );
				stream.Close ();

				response = (HttpWebResponse) http.GetResponse ();
				HttpStatusCode resultado = response.StatusCode;

				if ( resultado != HttpStatusCode.OK ) {
					codigo = "998";
					desc_err = "Error HTTP " + resultado.ToString ();
					return ( false );
				}

				StreamReader spr2 = new StreamReader ( response.GetResponseStream () );
				acuse = spr2.ReadToEnd ();
				spr2.Close ();


				// A missing header sets 991 but does not stop processing; success is then decided
				// by Q.toi of "991".
				if ( response.GetResponseHeader ( "codigo" ) == null ) {
					codigo = "991";
				} else codigo = response.GetResponseHeader ( "codigo" );

				if ( acuse == "" ) {
					desc_err = "@@Error Respuesta vacia";
					return ( false );
				}

				if ( Q.toi ( codigo ) == 0 )
					return ( true );

				// With a non-zero code the body is the error text, so it moves into desc_err and
				// acuse is cleared.
				desc_err = acuse;
				acuse = "";

				return ( false );
			}

			catch ( Exception e ) {
				// Exceptions, including the ones GetResponse throws for error statuses, become
				// "003"; this URL holds no credentials.
				codigo = "003";
				desc_err = "Error RENRATRO " + url + "   err=" + e.Message;
				return ( false );
			}
		}
//..........................................................................................
	}


	public class wsV5
	{
		/// <summary>
		/// Evaluated once when the class is first used; each call appends an /x3/ path to it.
		/// </summary>
		public static string host = CFDLib.PacEndpoints.Host("ComercioDigital.WsV5.Url", "https://app2.comercio-digital.mx");

		
		public static void getCfdiPorUUID(
			string usr_ws, string pwd_ws, string rfcEmisor, string uuid, 
			out int     codigo,
			out string  mensaje,
			out byte[]  cfdi_timbrado )
		{
			codigo = 999;
			mensaje = "";
			cfdi_timbrado = null;

			string s1 = "";
			string s2 = "";

			bool b = H5.getTodo ( usr_ws, pwd_ws, rfcEmisor, uuid, "XML", out s1, out mensaje, out s2 );
			
			if ( b ) {
				codigo = 0;
				mensaje = "OK";
				// The stamped XML text is handed back as UTF-8 bytes.
				cfdi_timbrado = System.Text.Encoding.UTF8.GetBytes ( s2 );
				return;
			}

			// On failure mensaje already holds getTodo's desc_err, and only the text code needs
			// converting.
			codigo = Q.toi ( s1 );
		}


//.................................................................................
		public static void getSaldo( string usr_ws, string pwd_ws, 
		                        out int codigo, out string mensaje, out int saldo )
		{
			codigo = 999;
			mensaje = "";
			saldo = 0;

			// A usr rejected by Q.checkForSQLInjection gets the same 701 as a wrong length.
			if (usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection ( usr_ws ) ) {
				codigo = 701;
				mensaje = "701  Error Usuario/Password Invalido";
				return;
			}

			if ( pwd_ws == "" ) {
				codigo = 702;
				mensaje = "702  Error usuario/password invalido";
				return;
			}


			HttpWebResponse response = null;
			HttpStatusCode resultado;
			string url = host + "/x3/saldo";

			// Here the credentials go in the query string, so they are URL-encoded; usr is
			// upper-cased after encoding.
			usr_ws = System.Web.HttpUtility.UrlEncode ( usr_ws ).ToUpper ();
			pwd_ws = System.Web.HttpUtility.UrlEncode ( pwd_ws );
			url = url + "?usr=" + usr_ws + "&pwd=" + pwd_ws;

			try { 
				HttpWebRequest http = (HttpWebRequest) HttpWebRequest.Create ( url );

				http.Method = "GET";
				http.ContentType = "text/plain";
				// 9000 ms is a tenth of getTodo's timeout.
				http.Timeout = 9000;
				http.ContentLength = 0;
				response = (HttpWebResponse) http.GetResponse ();
				resultado = response.StatusCode;

				if ( resultado != HttpStatusCode.OK ) {
					codigo = 998;
					mensaje = "Error HTTP " + resultado.ToString ();
					return;
				}

				StreamReader spr2 = new StreamReader ( response.GetResponseStream () );

				mensaje = spr2.ReadToEnd ();
				spr2.Close ();

				if ( response.GetResponseHeader ( "codigo" ) == null ) {
					codigo = 991;
					mensaje = "No viene codigo error" ;
					return;
				}

				// The body is the balance; it is converted before the code is checked, so saldo is
				// set even when codigo ends non-zero.
				saldo = Q.toi ( mensaje );

				string s1 = response.GetResponseHeader ( "codigo" );

				// Only the exact text "000" means success; other numeric text becomes the code,
				// and non-numeric text becomes 994.
				if ( s1 == "000" ) {
					codigo = 0;
					return;
				}

				if ( !Q.es_num ( s1 ) ) {
					codigo = 994;
					return;
				}

				codigo = Q.toi ( s1 );
			} 

			catch ( Exception e ) {
				codigo = 3;
				// The query string is cut off so the credentials are not echoed in the message.
				mensaje = "Error CANC RENRATRO " + url.Split ( '?' )[0] + "   err=" + e.Message;
			}
		}


//................................................................................
		public static void getUUID( string usr_ws, string pwd_ws, byte[] cfdi_sin_timbrar,
		                          out int codigo, out string mensaje, out string rfcEmisor, out string uuid )
		{
			codigo = 999;
			mensaje = "";
			rfcEmisor = "";
			uuid = "";

			if ( usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection ( usr_ws ) ) {
				codigo = 701;
				mensaje = "701  Error Usuario/Password Invalido";
				return;
			}

			if ( pwd_ws == "" ) {
				codigo = 702;
				mensaje = "702  Error usuario/password invalido";
				return;
			}

			// Payloads under 200 bytes are rejected before any request is made.
			if ( cfdi_sin_timbrar == null || cfdi_sin_timbrar.Length < 200 ) {
				codigo = 711; 
				mensaje = "Contenido XML vacio";
				return;
			}

			HttpWebResponse response = null;
			HttpStatusCode resultado;
			string url = host + "/x3/getUuid";

			usr_ws = System.Web.HttpUtility.UrlEncode ( usr_ws ).ToUpper ();
			pwd_ws = System.Web.HttpUtility.UrlEncode ( pwd_ws );

			url = url + "?usr=" + usr_ws + "&pwd=" + pwd_ws;

			try { 
				HttpWebRequest http = (HttpWebRequest) HttpWebRequest.Create ( url );

				http.Method = "POST";
				http.ContentType = "text/plain";
				http.Timeout = 9000;
				http.ContentLength = cfdi_sin_timbrar.Length;
				Stream stream = http.GetRequestStream ();
				stream.Write ( cfdi_sin_timbrar, 0, cfdi_sin_timbrar.Length );
				stream.Close ();


				response = (HttpWebResponse) http.GetResponse ();
				resultado = response.StatusCode;

				if ( resultado != HttpStatusCode.OK ) {
					codigo = 998;
					mensaje = "Error HTTP " + resultado.ToString ();
					return;
				}

				StreamReader spr2 = new StreamReader ( response.GetResponseStream () );

				mensaje = spr2.ReadToEnd ();
				spr2.Close ();
				

				if ( response.GetResponseHeader ( "codigo" ) == null ) {
					codigo = 991;
					mensaje = "No viene codigo error" ;
					return;
				}

				string s1 = response.GetResponseHeader ( "codigo" );

				if ( s1 == "000" ) {

					// The rfc and uuid headers are read only on success; an absent header leaves
					// the empty default.
					if ( response.GetResponseHeader ( "rfc" ) != null )
						rfcEmisor = response.GetResponseHeader ( "rfc" );

					if ( response.GetResponseHeader ( "uuid" ) != null )
						uuid = response.GetResponseHeader ( "uuid" );

					codigo = 0;
					return;
				}

				if ( ! Q.es_num ( s1 ) ) {
					codigo = 994;
					return;
				}

				codigo = Q.toi ( s1 );
			} 

			catch ( Exception e ) {
				codigo = 3;
				mensaje = "Error CANC RENRATRO " + url.Split ( '?' )[0] + "   err=" + e.Message;
			}
		}


//.................................................................................		
		public static void getCfdiPorXML(
		                       string             usr_ws, 
		                       string             pwd_ws, 
		                       byte[]             cfdi_sin_timbrar,                
		                       out int            codigo,
		                       out string         mensaje, 
		                       out byte[]         cfdi_timbrado )
		{
			codigo = 999;
			mensaje = "";
			cfdi_timbrado = null;

			// These checks repeat getUUID's and return before the first request is sent.
			if ( usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection ( usr_ws ) ) {
				codigo = 701;
				mensaje = "701  Error Usuario/Password Invalido";
				return;
			}

			if ( pwd_ws == "" ) {
				codigo = 702;
				mensaje = "702  Error usuario/password invalido";
				return;
			}


			string rfcEmisor;
			string uuid;

			//Obtengo el UUID y el RFC
			getUUID ( usr_ws, pwd_ws, cfdi_sin_timbrar, out codigo, out mensaje, out rfcEmisor, out uuid );

			// Any failure from getUUID, such as 711 for a short payload, is passed back unchanged
			// and the second request is skipped.
			if ( codigo != 0 )
				return;

			
			//Obtengo el CFDI timbrado
			getCfdiPorUUID ( usr_ws, pwd_ws, rfcEmisor, uuid, out codigo, out mensaje, out cfdi_timbrado );
		}

	}
}
