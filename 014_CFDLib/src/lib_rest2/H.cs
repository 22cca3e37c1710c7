/*
 * Posts XML documents and cancellation requests to a remote stamping web service over HTTPS and
 * interprets the replies. The six-output ws_rest sends the XML and reads the body plus two
 * response headers. The eleven-output overload calls it, then pulls values out of the returned
 * stamp with get_xml and str_dt and merges the stamp into the caller's XML with add_timbre.
 * ws_rest and ws_cancela return an empty string on success and a message on failure, while both
 * cancela_uuid overloads return the server's body text. The static host and config fields are
 * shared state read by ws_rest, and host is also read by the six-argument cancela_uuid.
 */
using System;
using System.IO;
using System.Net;
using System.Text;

using lib_q;
using CFDLib.Entities;



namespace lib_rest2
{
	public class H
	{


		//----------------------------------------------------------------------------------
		public static string hostTest = "pruebas.comercio-digital.mx";
		public static string hostProd = "ws.comercio-digital.mx"; 
		/// <summary>
		/// Read by ws_rest and the six-argument cancela_uuid on every call; it starts as hostTest,
		/// so a caller must assign hostProd to reach the other server.
		/// </summary>
		public static string host = hostTest; 

		/// <summary>
		/// When non-null, ws_rest sends its request through the proxy and credentials described
		/// here; when null, no proxy is set on the request.
		/// </summary>
		public static ConfiguracionEntity config = null;
//..................................................................................
		public static String ws_rest ( string rfc , string pwd , string xml1 , 
		                              out string xml_tim , out string cadena , out int saldo )
		{
			// Outputs are cleared first so every early return and the catch leave them empty or
			// zero.
			xml_tim = "";
			cadena = "";
			saldo = 0;

			HttpWebRequest http = null;
			HttpWebResponse response = null;
			string s1 = "";

			// rfc and pwd travel in the query string, so they are URL-encoded; rfc is upper-cased
			// after encoding, so its percent escapes end up in upper-case hex as well.
			rfc = System.Web.HttpUtility.UrlEncode ( rfc ).ToUpper ();
			pwd = System.Web.HttpUtility.UrlEncode ( pwd );

			HttpStatusCode resultado;
			string url = "https://" + host + "/timbre/timbrar.aspx?rfc=" + rfc +
				"&pwd=" + pwd ;

			
			try { 
				// ContentLength must be the UTF-8 byte count, which is larger than xml1.Length
				// whenever the text has accented characters.
				byte[] cfdi = System.Text.Encoding.UTF8.GetBytes ( xml1 );

				http = (HttpWebRequest) HttpWebRequest.Create ( url );
				http.Method = "POST";
				http.ContentType = "text/xml";
				// Milliseconds: 90000 is 90 seconds.
				http.Timeout = 90000;
				http.ContentLength = (long) cfdi.Length;


				if(config != null) {

					System.Net.NetworkCredential myNetworkCredential = new NetworkCredential(config.ProxyUser, config.ProxyPassword);                   
					
					// ProxyPort must convert to a 16-bit integer; otherwise Convert throws and the
					// catch returns the transmission error.
					System.Net.WebProxy myProxy = new WebProxy( config.ProxyServer, Convert.ToInt16(config.ProxyPort));
					
					myProxy.Credentials = myNetworkCredential;
					http.Proxy = myProxy;

				}


				Stream stream = http.GetRequestStream ();
				
				stream.Write ( cfdi , 0 , cfdi.Length );
				stream.Close ();
				

				response = (HttpWebResponse) http.GetResponse ();
				// The chain string and the balance come back in headers, not in the body; a
				// missing or non-numeric saldo header yields 0 through char_to_num.
				cadena = response.GetResponseHeader("cadena");
				s1 = response.GetResponseHeader("saldo");
				saldo = char_to_num ( s1 );

				resultado = response.StatusCode;

				StreamReader spr2 = new StreamReader ( response.GetResponseStream () );

				xml_tim = spr2.ReadToEnd ();
				spr2.Close ();


				// An empty body counts as failure even with status OK.
				if ( xml_tim == "" )
					return ( "Error Timbre viene vacio" );


				// With a status other than OK the body is the error text, so it becomes the return
				// value and xml_tim is cleared.
				if ( resultado != HttpStatusCode.OK ) {
					s1 = xml_tim;
					xml_tim = "";
					return ( s1 );
				}


				// One leading space is dropped before the first-character test; xml_tim is
				// non-empty here, so index 0 exists.
				if ( xml_tim[0] == ' ' )
					xml_tim = xml_tim.Substring ( 1 );

				// A body not starting with '<' is an error message; a leading "@@" is stripped
				// when the text is longer than two characters, so "@@abc" returns "abc".
				if ( xml_tim[0] != '<' ) {
					s1 = xml_tim;
					xml_tim = "";

					if ( s1.Length > 2 )
						if ( s1[0] == '@' && s1[1] == '@' )
							s1 = s1.Substring ( 2 ) ;

					return ( s1 );
				}
			} 

			catch ( Exception e ) {
				// Only the part of the URL before '?' is written out, which keeps rfc and pwd out
				// of the logged address and the returned message.
				Console.WriteLine ( "Error CFDI RENRATRO " + url.Split ( '?' )[0] + "   err=" + e.ToString() + "\n\n" );
				return ( "Error Transmitir Timbre Comercio Digital " + url.Split ( '?' )[0] + "\n" + xml1 + "\n" + e.ToString() );
			}

			// Only a body starting with '<' gets here; it stays in xml_tim as the stamp XML.
			return ( "" );
		}

//.............................................................................
		public static String ws_rest ( string rfc , string pwd , string xml1 ,
		                               out string xml_tim , out string cadena , out int saldo ,
		                               out string xml_timbrado , out string uuid , out DateTime fecha_timbre ,
		                               out string sello_sat , out string serie_sat )
		{
			uuid = "";
			// These are the values callers see when the first call fails; the date is the same
			// fallback that str_dt returns.
			fecha_timbre = new DateTime ( 1900 , 1 , 1 );
			sello_sat = "";
			serie_sat = "";
			xml_timbrado = "";


			string e = "";

			e = ws_rest ( rfc , pwd , xml1 , out xml_tim , out cadena , out saldo );

			if (e != "")
				return ( e );


			// Each value is the first quoted text after the first occurrence of the name in the
			// stamp; a missing name gives "", which str_dt turns into its fallback date.
			uuid = get_xml ( xml_tim , "UUID" );
			fecha_timbre = str_dt ( get_xml ( xml_tim , "FechaTimbrado" ) );
			sello_sat = get_xml ( xml_tim , "selloSAT" );
			serie_sat = get_xml ( xml_tim , "noCertificadoSAT" );
			// The merged document is built from the caller's xml1, not from a server copy.
			xml_timbrado = add_timbre ( xml1 , xml_tim );

			return ( "" );
		}

//...................................................................................
		public static String ws_cancela ( string rfc , string pwd , string xml1 , out string xml_acuse )
		{
			xml_acuse = "";

			string s1 = "";

			rfc = System.Web.HttpUtility.UrlEncode ( rfc ).ToUpper ();
			pwd = System.Web.HttpUtility.UrlEncode ( pwd );

			HttpStatusCode resultado;

			// This local host hides the shared field, and config is not consulted, so no proxy is
			// set on this request.
			string host = "cancela.comercio-digital.mx" ;
			string url = "https://" + host + "/cancela/cancelar.aspx?rfc=" + rfc + "&pwd=" + pwd ;


			try { 

				byte[] cfdi = System.Text.Encoding.UTF8.GetBytes ( xml1 );

				HttpWebRequest http = (HttpWebRequest) HttpWebRequest.Create ( url );
				http.Method = "POST";
				http.ContentType = "text/xml";
				http.Timeout = 90000;
				http.ContentLength = (long) cfdi.Length;
				Stream stream = http.GetRequestStream ();
				stream.Write ( cfdi , 0 , cfdi.Length );
				stream.Close ();


				HttpWebResponse response = (HttpWebResponse) http.GetResponse ();
				resultado = response.StatusCode;

				StreamReader spr2 = new StreamReader ( response.GetResponseStream () );

				xml_acuse = spr2.ReadToEnd ();
				spr2.Close ();


				// The reply is handled as in ws_rest: an empty body, a status other than OK, or
				// text not starting with '<' is an error, with a leading "@@" removed.
				if ( xml_acuse == "" )
					return "Error Timbre viene vacio";


				if ( resultado != HttpStatusCode.OK ) {
					s1 = xml_acuse;
					xml_acuse = "";
					return ( s1 );
				}

				if ( xml_acuse[0] == ' ' )
					xml_acuse = xml_acuse.Substring ( 1 );

				if ( xml_acuse[0] != '<' ) {
					s1 = xml_acuse;
					xml_acuse = "";

					if ( s1.Length > 2 )
						if ( s1[0] == '@' && s1[1] == '@' )
							s1 = s1.Substring ( 2 ) ;

					return ( s1 );
				}

			}

			catch ( Exception e ) {
				Console.WriteLine ( "lib_rest" , "Error CANC RENRATRO " + url.Split ( '?' )[0] + "   err=" + e.ToString() + "\n\n" );
				// The returned message is fixed and carries no exception detail.
				return ( "Error Transmitir Cancealcion Comercio Digital" );
			}

			return ( "" );
		}


//...............................................................................
		public static String cancela_uuid ( string rfc , string pwd , string uuid , string pve ,
		                                   byte[] key , byte[] cert )
		{
			// Uses the shared host field, so it follows whatever host ws_rest callers have set.
			string url = "https://" + host + "/cancela/UUID.aspx";

			// Key and certificate bytes are base64-encoded so they fit on single lines of the text
			// body.
			string kee = Convert.ToBase64String ( key );
			string cer = Convert.ToBase64String ( cert );


			// The body is newline-separated NAME=value lines; the passwords travel here, not in
			// the URL, and are not URL-encoded.
			string body = "RFC =" + rfc + "\n" +
			              "UUID=" + uuid + "\n" +
			              "PWDW=" + pwd + "\n" +
			              "PWDK=" + pve + "\n" +
			              "KEYF=" + kee + "\n" +
			              "CERT=" + cer + "\n" ;

			string response_str = "";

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


				HttpWebResponse response = (HttpWebResponse) http.GetResponse ();
				HttpStatusCode resultado = response.StatusCode;


				StreamReader spr2 = new StreamReader ( response.GetResponseStream () );

				response_str = spr2.ReadToEnd ();
				spr2.Close ();




				// The body is returned whole whether it reports success or an error; there is no
				// status check, and only an empty body is replaced with a "@@" error.
				if ( response_str == "" )
					return ( "@@Error Timbre viene vacio" );

				return ( response_str );
			}


			catch ( Exception e ) {
				Console.WriteLine ( "lib_rest" , "Error CANC RENRATRO " + url + "   err=" + e.ToString() + "\n\n" );
				return ( "Error Transmitir Cancelacion Comercio Digital" );
			}
		}


//...............................................................................
		public static String cancela_uuid ( string user , string password ,
		                                   string rfc , string uuid ,
		                                   byte[] public_cert,
		                                   byte[] private_key ,
		                                   string key_password ,
		                                   bool test,
		                                   bool ack )
		{

			// The test flag picks which setting name and which default base URL PacEndpoints.Host
			// is given.
			string server = "";
			if ( test )
				server = CFDLib.PacEndpoints.Host("ComercioDigital.Cancela.Test.Url", "https://pruebas.comercio-digital.mx");
			else
				server = CFDLib.PacEndpoints.Host("ComercioDigital.Cancela.Url", "https://cancela.comercio-digital.mx");


			string cer = Convert.ToBase64String ( public_cert );
			string kee = Convert.ToBase64String ( private_key );

			string address = server + "/cancela/uuid.aspx";

			// Same line format as the other overload plus USER; USER has no trailing newline,
			// which is why ACUS=SI is appended with a leading one.
			string body = "RFC = " + rfc + "\n" +
			              "UUID=" + uuid + "\n" +
			              "PWDW=" + password + "\n" +
			              "PWDK=" + key_password + "\n" +
			              "KEYF=" + kee + "\n" +
			              "CERT=" + cer + "\n" +
			              "USER=" + user ;

			if ( ack )
				body = body + "\nACUS=SI" ;



			// executePost has no try block, so unlike the other overload this one lets transport
			// and HTTP errors escape as exceptions.
			return executePost ( body , address );
		}


//...............................................................................
		private static string executePost ( string body , string address )
		{
			// The later cast to HttpWebResponse needs an http or https address.
			WebRequest request = WebRequest.Create ( address );
			request.Method = "POST";


			byte[] byteArray = Encoding.UTF8.GetBytes ( body );
			request.ContentType = "text/xml";
			request.ContentLength = byteArray.Length;

			Stream dataStream = request.GetRequestStream ();
			dataStream.Write ( byteArray, 0, byteArray.Length );
			dataStream.Close ();


			WebResponse response = request.GetResponse ();

			Console.WriteLine ( ( ( HttpWebResponse ) response ).StatusDescription );


			// The reader, the stream and the response are all closed before returning, which
			// releases the connection.
			dataStream = response.GetResponseStream ();
			StreamReader reader = new StreamReader ( dataStream );
			string responseFromServer = reader.ReadToEnd ();
			
			reader.Close ();
			dataStream.Close ();
			response.Close ();

			return responseFromServer;
		}


//...................................................................................
		public static string get_xml ( string xml1 , string nodo )
		{
			string s1 = "";

			// Example: xml1 = UUID="A1" x="2", nodo = "UUID"; IndexOf gives 0, the first loop
			// stops at the quote at 5, and the second copies A1 up to the next quote. The match is
			// a plain substring, so the name also matches inside a longer word. With no quote
			// after the name, both loops run off the end and "" is returned.
			int i1 = xml1.IndexOf ( nodo );

			if ( i1 < 0 )
				return ( "" );

			for ( ; i1 < xml1.Length ; i1++ )
				if ( xml1[i1] == '"' )
					break;

			i1 = i1 + 1;

			for ( ; i1 < xml1.Length ; i1++ ) {
				if ( xml1[i1] == '"' )
					break;

				s1 = s1 + xml1[i1];
			}

			return ( s1 );
		}


//..........................................................................................
		public static string add_timbre ( string xml1 , string tim_xml )
		{
			string s1 = "";

			try {
				// A document that already holds the stamp element is returned unchanged, so
				// merging twice adds nothing.
				if ( xml1.Contains ( "<tfd:TimbreFiscalDigital" ) ) {
					s1 = xml1;
					return ( s1 );
				}


				int ind;

				// With an existing Complemento, the stamp is inserted just before its closing tag;
				// an opening tag without a closing one gives "".
				if ( xml1.Contains ( "<cfdi:Complemento>" ) ) {
					ind = xml1.IndexOf ( "</cfdi:Complemento>" );

					if ( ind < 0 )
						return "";

					
					s1 = xml1.Substring ( 0 , ind )  + "\n" +
					     tim_xml + "\n" +
					     xml1.Substring ( ind )  ;

					return ( s1 );
				}



				// Otherwise a new Complemento wrapping the stamp goes just before the closing
				// Comprobante tag, or "" is returned if that tag is absent.
				string cmp = "<cfdi:Complemento>" + tim_xml + "</cfdi:Complemento>";
				
				ind = xml1.IndexOf ( "</cfdi:Comprobante>" );
				if ( ind < 0 )
					return "";
				

				s1 = xml1.Substring ( 0 , ind ) + "\n" +
				     cmp + "\n" +
				     xml1.Substring ( ind );
			} 

			catch ( Exception e ) {
				// Failures, including a null xml1, come back as "@@@" plus the exception text
				// instead of throwing.
				s1 = "@@@" + e.ToString ();
			}

			

			return ( s1 );
		}

//...................................................................................
		public static int char_to_num ( string s )
		{
			try {
				// Any parse failure, including null, empty text or a value beyond int range,
				// yields 0, so 0 cannot be told apart from bad input.
				return ( int.Parse ( s ) );
			} catch ( Exception ) {
				return (0);
			}
		}

//...................................................................................
		public static DateTime str_dt ( string s )
		{
			// Expects date and time joined by 'T'; inputs shorter than 18 characters go straight
			// to the fallback.
			if (s != "" && s.Length >= 18) {

				int xan0 = 0 , xan5 = 5 , xan8 = 8 ; 

				int dt0 = 0 , dt3 = 3 , dt6 = 6 ;


				string [] ss = s.Split ( 'T' );

				if ( ss.Length >= 2 ) {

					if ( ss[0][1] == '/' )
						ss[0] = "0" + ss[0] ;

					if ( ss[1][1] == ':' )
						ss[1] = "0" + ss[1] ;


					// Fixed offsets for yyyy-MM-ddTHH:mm:ss: year at 0 (4 digits), month at 5 and
					// day at 8; then hour at 0, minute at 3 and second at 6 of the time part.
					int an = char_to_num ( ss[0].Substring ( xan0 , 4 ) );
					int me = char_to_num ( ss[0].Substring ( xan5 , 2 ) );
					int di = char_to_num ( ss[0].Substring ( xan8 , 2 ) );

					int ho = char_to_num ( ss[1].Substring ( dt0 , 2 ) );
					int mi = char_to_num ( ss[1].Substring ( dt3 , 2 ) );
					int se = char_to_num ( ss[1].Substring ( dt6 , 2 ) );
					

					// Parts outside these bounds fall through to the fallback DateTime.
					if ( an >= 1900 && me >= 1 && me <= 12 && di >= 1 && di <= 31 &&
					    ho >= 0 && ho <= 24 && mi >= 0 && mi <= 60 && se >= 0 && se <= 60 ) 
						return ( new DateTime ( an , me , di , ho , mi , se ) );
				}

			}

			return ( new DateTime ( 1900 , 1 , 1 , 0 , 0 , 0 ) );
		}

	}
}
