/*
 * Sends XML invoices to a remote stamping web service and cancellation requests to a cancellation
 * service, reporting each outcome through out parameters and a numeric code where 0 means success.
 * Stamping goes from T5.timbrarV5 to the static timbrarV5Xml, which retries timbrarV5XmlS on
 * timeout; timbrarV5XmlS validates the input, builds the URL, zips large payloads and posts the
 * raw bytes. Credentials and options travel as request headers, and the code, balance, UUID and
 * error text come back in response headers. Cancellation builds a newline-separated KEY=value text
 * body and posts it through H5.ws2.
 */
using System;
using System.Web;
using System.Net;
using System.IO;
using System.Text;
using System.Data;
using System.Threading;
using lib_r;
using lib_q;

using Ionic.Zip;
using Ionic.Zlib;


namespace cte_tim5
{
  /// <summary>
  /// The constructor picks the host, credentials and endpoint, but the stamping methods take host
  /// and credentials as parameters; only Tversion and Tendpoint are read from the instance.
  /// </summary>
  public class T5
  {
    public String Thost = "";
    public String Tusr = "";
    public String Tpass = "";
    public String Tendpoint = "";
    public String Tversion = "";

    // TIMBRE DE PRUEBAS
    // USUARIO:  AAA010101AAA
    // PASSWORD: PWD

    public T5(bool EnProduccion, String username, String password, string version)
    {

      // Outside production, the given username and password are ignored and a fixed test host and
      // test account are used instead.
      if (EnProduccion == false)
        {
        Thost = "pruebas.comercio-digital.mx";
        Tusr = "AAA010101AAA";
        Tpass = "PWD";
        }
      else
       {
        Thost = "ws.comercio-digital.mx";
        Tusr = username;
        Tpass = password;
       }

      Tversion = version;

      // Only "3.3" and "4.0" set Tendpoint; any other version leaves it empty, so the instance
      // timbrarV5Xml would post to the bare host.
      switch (version)
        {
        case "3.3": Tendpoint = "/timbre/timbrarV5.aspx"; break;
        case "4.0": Tendpoint = "/timbre4/timbrarV5.aspx"; break;
        }
    }
    

    /// <summary>
    /// Encodes xml1 as UTF-8 and stamps it through the static overload with no observations. On
    /// success it reads the stamp fields from the returned XML and builds the stamp's original
    /// string from them.
    /// </summary>
    public void timbrarV5(String host, String usr_ws, String pwd_ws, String tipo2,
      String xml1, String email, out int codigo, out String errMsg, out String xml_tim,
      out String cadena,out int saldo, out String uuid, out DateTime fecha_timbre, 
      out String sello_sat, out String serie_sat, out String errEmail
      )
    {
      String uuid1, selloCFD;

      xml_tim = "";
      cadena = "";
      saldo = 0;
      // A date of 1900-01-01 is what callers see when the stamp was never parsed.
      uuid = ""; fecha_timbre = new DateTime(1900, 1, 1);
      sello_sat = "";
      serie_sat = "";
      // Every out value is set before any early return; codigo starts at 999 so a path that never
      // sets it still reports failure.
      codigo = 999; errMsg = "";
      errEmail = "";

      uuid1 = "";

      // Esta funcion llama al timbrado Con Entrada como XML viejita y firmando Cadena
            
      timbrarV5Xml(Tversion,host, usr_ws, pwd_ws, tipo2, Encoding.UTF8.GetBytes(xml1),
         email, "", out codigo, out errMsg, out xml_tim, out uuid1,
         out saldo, out errEmail);

      // On any non-zero code the stamp fields keep their defaults, and only the values set by the
      // stamping call are returned.
      if (codigo != 0) { return; }

      uuid = uuid1;
      // R.get_xml pulls each value from the stamped XML by attribute name; the stamp date string
      // is converted with R.str_dt.
      fecha_timbre = R.str_dt(R.get_xml(xml_tim, "FechaTimbrado"));
      sello_sat = R.get_xml(xml_tim, "selloSAT");
      serie_sat = R.get_xml(xml_tim, "noCertificadoSAT");

      // The seal comes from the XML that was sent, not from the response, so the 767 check
      // compares the seal sent with the one echoed back in the stamp.
      selloCFD = R.get_xml(xml1, "sello");
      // The stamp's original string is derived from the UUID, the stamp date, the sender's seal
      // and the SAT certificate number, in that order.
      cadena = R.gen_cadena_tim(uuid, fecha_timbre, selloCFD, serie_sat);


      if (uuid != uuid1)
        {
        codigo = 766;
        errMsg = "766 UUID recibida es distina a " + uuid1;
        return;
        }

      // The seal comparison runs only for type "TIMBRE"; other types skip it.
      if (tipo2 == "TIMBRE")
        {
        if (R.get_xml(xml_tim, "selloCFD") != selloCFD)
          {
          codigo = 767;
          errMsg = "767 Sello Original en CFDI es distinto al Sello Original del Timbre";
          return;
          }
        }
    }
    

    // RUTINA ALTERNATIVA
    // Entrada = XML a sellar, y regresa XML 
    // esta rutina genera/saca:
    // xml_tim = regresa XML timbrado o error
    // uuid = regresa UUID

    public void timbrarV5Xml(String host, String usr_ws, String pwd_ws, String tipo2, 
      Byte[] cfdi_sin_timbrar, string email, 
      out int codigo, out String errMsg, out String xml_tim, out String uuid, 
      out Int32 saldo, out string errEmail)
     {
      codigo = 999; errMsg = "";
      xml_tim = "";
      uuid = "";
      saldo = 0;
      errEmail = "";

      // The checks run in order and return on the first failure without any network call: a user
      // of 12 or 13 characters, a non-empty password, a body of at least 200 bytes and a valid
      // email when one is given.
      if (usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection(usr_ws))
        { codigo = 701; errMsg = "701  Error Usuario/Password Invalido"; return; }
      if (pwd_ws == "")
        { codigo = 702; errMsg = "702  Error usuario/password invalido"; return; }

      // A body under 200 bytes counts as empty; for example, a 150-byte payload returns 711.
      if (cfdi_sin_timbrar == null || cfdi_sin_timbrar.Length < 200)
        { codigo = 711; errMsg = "711 Contenido XML vacio"; return; }

      if (email != "") {
        if (! R.valida_email(email) || Q.checkForSQLInjection(email))
          { codigo = 771; errMsg = "771  Error email Invalido"; return; }
        }


      // An empty host falls back to the test host.
      if (host == "")
        { host = "pruebas.comercio-digital.mx"; }
            HttpWebRequest wrq = null;
            HttpWebResponse wrp = null;
            HttpStatusCode sc;
            string res, url;


            // A host containing "10.1.1." uses plain http. Any other host without the provider's
            // domain gets that domain appended and uses https, so "ws" becomes "ws" plus the
            // domain suffix.
            url = "https://";
            if (host.Contains("10.1.1."))
                { url = "http://"; }
            else if (!host.Contains("comercio-digital.mx"))
                { host = host + ".comercio-digital.mx"; }
            
            url = url + host + Tendpoint;

            try
                {                
                wrq = (HttpWebRequest)WebRequest.Create(url);
                wrq.Method = "POST";
                wrq.ContentType = "text/plain";
                // This single-call path allows 15 seconds, while the static path allows 30.
                wrq.Timeout = 15000;
                
                wrq.ContentLength = cfdi_sin_timbrar.Length;
                // The body is the raw XML bytes; the user, password and request type go in custom
                // headers.
                wrq.Headers.Add("usrws", usr_ws);
                wrq.Headers.Add("pwdws", pwd_ws);
                wrq.Headers.Add("tipo", tipo2);
              if (email != "")
                {
                email = email.ToLower();
                wrq.Headers.Add("email", email);
                }
                Stream dataStream = wrq.GetRequestStream();
                dataStream.Write(cfdi_sin_timbrar, 0, cfdi_sin_timbrar.Length);
                dataStream.Close();

                wrp =      (HttpWebResponse) wrq.GetResponse();
                sc =            wrp.StatusCode;
                

                // GetResponse throws for error statuses, and those land in the catch as 833, so
                // 998 covers only non-200 responses that do not throw.
                if (sc != HttpStatusCode.OK)
                    { codigo=998;  errMsg = "998 Error HTTP " + sc.ToString();   return; }


                StreamReader stream = new StreamReader(wrp.GetResponseStream());
                xml_tim = stream.ReadToEnd();
                stream.Close();

                // Every response header is optional; a missing one leaves its default, and saldo
                // is parsed with Q.toi.
                res = "";
                if (wrp.GetResponseHeader("saldo") != null)
                    { res = wrp.GetResponseHeader("saldo"); saldo = Q.toi(res); }

                if (wrp.GetResponseHeader("uuid") != null)
                    { uuid = wrp.GetResponseHeader("uuid"); }

                if (wrp.GetResponseHeader("errmsg") != null)
                    { errMsg = wrp.GetResponseHeader("errmsg");}

                if (wrp.GetResponseHeader("erremail") != null)
                    { errEmail = wrp.GetResponseHeader("erremail"); }

                // A missing codigo header gives 991 even when a body was read, so a 0 can only
                // come from the server's own code.
                if (wrp.GetResponseHeader("codigo") == null)
                    codigo = 991;
                else
                    { res = wrp.GetResponseHeader("codigo"); codigo = Q.toi(res); }
	    }
	    catch (Exception ex)
		{
		// Any failure, including a timeout, is folded into 833 together with the URL and the
		// exception message.
		codigo=833; errMsg = "833 Error TXM " +url+"   err="+ex.Message; 
		}
    }

    /// <summary>
    /// Calls timbrarV5XmlS up to four times, retrying only while the result is 831 (timeout). If
    /// the caller sent type "XML" but compression switched the request to "TIMBRE", it merges the
    /// returned stamp into the original XML.
    /// </summary>
    public static void timbrarV5Xml(String version, String host, String usr_ws, String pwd_ws, String tipo2, 
      Byte[] cfdi_sin_timbrar, string email, string obs1,
      out int codigo, out String errMsg, out String xml_tim, out String uuid, 
      out Int32 saldo, out string errEmail)
     {
    int i;
    String tipo3 = tipo2;

      codigo = 999; errMsg = "";
      xml_tim = "";
      uuid = "";
      saldo = 0;
      errEmail = "";

      // For example, three timeouts followed by a success end with code 0 on the fourth call; four
      // timeouts leave 831.
      for (i=0; i<=3; ++i)
        {
        timbrarV5XmlS(version, host, usr_ws, pwd_ws, tipo2, 
           cfdi_sin_timbrar, email, obs1, out codigo, out errMsg, out xml_tim, out uuid, 
           out saldo, out errEmail, out tipo3);
        if (codigo != 831)
            { break; }
        }

      if (codigo != 0) { return; }

      // tipo3 becomes "TIMBRE" only on the zip path, where the server returns just the stamp.
      // R.add_timbre_cfdi inserts it into the original XML, and a result longer than 5 characters
      // that starts with '@' is treated as error 923.
      if (tipo2== "XML" && tipo3== "TIMBRE")
        {
        String S;
        S = System.Text.Encoding.UTF8.GetString(cfdi_sin_timbrar);
        S = R.add_timbre_cfdi(S, xml_tim);
        if (S.Length > 5 && S[0] == '@')
          { codigo = 923; errMsg = "923 Error poner timbre en XML"; return; }
        xml_tim = S;
        }
      }


    /// <summary>
    /// Makes a single stamping attempt. Timeouts are reported as 831 so the wrapper can retry them.
    /// </summary>
    public static void timbrarV5XmlS(String version, String host, String usr_ws, String pwd_ws, String tipo2, 
      Byte[] cfdi_sin_timbrar, string email, string obs1,
      out int codigo, out String errMsg, out String xml_tim, out String uuid, 
      out Int32 saldo, out string errEmail, out string tipo3)
    {
    String S = "";
      
      codigo = 999; errMsg = "";
      xml_tim = "";
      uuid = "";
      saldo = 0;
      errEmail = "";
      // tipo3 echoes tipo2 unless the payload is zipped.
      tipo3 = tipo2;

      if (usr_ws.Length < 12 || usr_ws.Length > 13 || Q.checkForSQLInjection(usr_ws))
        { codigo = 701; errMsg = "701  Error Usuario/Password Invalido"; return; }
      if (pwd_ws == "")
        { codigo = 702; errMsg = "702  Error usuario/password invalido"; return; }

      if (cfdi_sin_timbrar == null || cfdi_sin_timbrar.Length < 200)
        { codigo = 711; errMsg = "711 Contenido XML vacio"; return; }

      // email may be a single address or a semicolon-separated list; each part is validated and
      // the first invalid one is named in the message.
      if (email != "")
        {
        if (! email.Contains(";"))
          { 
          if (! R.valida_email(email))
                { codigo = 771; errMsg = "771  Error email Invalido "+email; return; }
          }
        else
          {
          foreach (String email2 in email.Split(';'))
            {
            if (! R.valida_email(email2))
                { codigo = 771; errMsg = "771  Error email Invalido "+email2; return; }
            }
          }
        }

      // obs1 is checked only with Q.checkForSQLInjection, and it is sent only when email is
      // non-empty.
      if (obs1 != "")
        {
        if (Q.checkForSQLInjection(obs1))
          { codigo = 772; errMsg = "772  Error Observaciones Invalidas"; return; }
        }

      if (host == "")
        { host = "pruebas.comercio-digital.mx"; }
      

      HttpWebRequest wrq = null;
      HttpWebResponse wrp = null;
      HttpStatusCode sc;
      string url;


      url = "https://";
      // Plain http is used for hosts containing "10.1.1" or "10.2.1", or exactly "localhost" or
      // "pruebas6"; every other host uses https and gets the domain suffix if it lacks it.
      if (host.Contains("10.1.1"))
        { url = "http://"; }
      else if (host.Contains("10.2.1"))
        { url = "http://"; }
            else if (host=="localhost")  
                { url = "http://"; }
      else if (host=="pruebas6")
        { url = "http://"; }
      else if (!host.Contains("comercio-digital.mx"))
        { host = host + ".comercio-digital.mx"; }

      // Any version other than "3.3" or "4.0" leaves url as just the scheme, with no host or path.
      switch(version)
          {
          case "3.3": url = url + host + "/timbre/timbrarV5.aspx"; break;
          case "4.0": url = url + host + "/timbre4/timbrarV5"; break;
          }
      

      bool ZIP1 = false;
      Byte[] cfdi_orig = cfdi_sin_timbrar;

      // Payloads over 2,000,000 bytes are zipped into one entry named "cfdi" with best compression
      // and Zip64. The zip bytes are posted with a zip header and the type forced to "TIMBRE". A
      // 2,500,000-byte XML therefore gets only the stamp back, which the wrapper merges.
      if (cfdi_sin_timbrar.Length > 2000000)
          {
          ZipFile zip = new ZipFile("cfdi");
          zip.CompressionLevel = CompressionLevel.BestCompression;
          zip.UseZip64WhenSaving = Zip64Option.Always;
          // If adding the entry fails, 927 is returned before any request is made.
          try {zip.AddEntry("cfdi", cfdi_sin_timbrar); }
          catch (Exception)
            {
            codigo = 927; errMsg = "927 error al generar ZIP";
            return;
            }

          MemoryStream stream = new MemoryStream();
          zip.Save(stream);
          cfdi_orig = stream.ToArray();
          zip.Dispose();
          stream = null;
          ZIP1 = true;
          tipo3 = "TIMBRE";
          }


            try
      {
                wrq = (HttpWebRequest)WebRequest.Create(url);
                wrq.Method = "POST";
                wrq.ContentType = "text/plain";
                wrq.Timeout = 30000;
                
                wrq.ContentLength = cfdi_orig.Length;
                wrq.Headers.Add("usrws", usr_ws);
                wrq.Headers.Add("pwdws", pwd_ws);
                wrq.Headers.Add("tipo", tipo3);
        
        if (ZIP1)
            { wrq.Headers.Add("zip", "ZIP"); }

                // The email is lowercased, and the obs1 header is added only inside this branch.
                if (email != "")
          {
          email = email.ToLower();
          wrq.Headers.Add("email", email);
                    if (obs1 != "")
            wrq.Headers.Add("obs1", obs1);
                    }
                Stream dataStream = wrq.GetRequestStream();
                dataStream.Write(cfdi_orig, 0, cfdi_orig.Length);
                dataStream.Close();

                wrp =      (HttpWebResponse) wrq.GetResponse();
                sc =            wrp.StatusCode;
                

                if (sc != HttpStatusCode.OK)
                    { codigo=998;  errMsg = "998 Error HTTP " + sc.ToString();   return; }


                StreamReader stream = new StreamReader(wrp.GetResponseStream());
                xml_tim = stream.ReadToEnd();
                stream.Close();

                S = "";
                if (wrp.GetResponseHeader("saldo") != null)
                    { S = wrp.GetResponseHeader("saldo"); saldo = Q.toi(S); }

                if (wrp.GetResponseHeader("uuid") != null)
                    { uuid = wrp.GetResponseHeader("uuid"); }

                if (wrp.GetResponseHeader("errmsg") != null)
                    { errMsg = wrp.GetResponseHeader("errmsg");}

                if (wrp.GetResponseHeader("erremail") != null)
                    { errEmail = wrp.GetResponseHeader("erremail"); }

                // As in the instance method, a missing codigo header gives 991; otherwise the
                // server's code is used.
                if (wrp.GetResponseHeader("codigo") == null)
                    codigo = 991;
                else
                    { S = wrp.GetResponseHeader("codigo"); codigo = Q.toi(S); }
      }
      catch (WebException ex)
      	{
      	// Only a timeout gives 831, which the wrapper retries; other web errors give 832 and any
      	// other exception gives 833, and neither is retried.
      	if(ex.Status == WebExceptionStatus.Timeout)
          { codigo = 831; errMsg = "831 TimeOut"; }
        else
  	      { codigo=832;  errMsg = "832 Error TXM "+url+"   err="+ex.Message; }
        return;
        }
      catch (Exception ex)
      	{
  	    codigo=833;  errMsg = "833 Error TXM "+url+"   err="+ex.Message; 
        return;
        }
        }
    }
}

namespace cte_cancNS
{
/// <summary>
/// Sends cancellation requests; Thost includes the scheme, while credentials are passed to each
/// call.
/// </summary>
public class cte_canc
    {
    public String Thost = "";
    public String Tusr = "";
    public String Tpass = "";

    // TIMBRE DE PRUEBAS
    // USUARIO:  AAA010101AAA
    // PASSWORD: PWD

    public cte_canc(bool EnProduccion, String username, String password)
    {

      // Outside production, the given credentials are ignored in favour of the test account.
      if (EnProduccion == false)
      {
        Thost = "https://pruebas6.comercio-digital.mx";
        Tusr = "AAA010101AAA";
        Tpass = "PWD";
      }
      else
      {
        Thost = "https://cancela.comercio-digital.mx";
        Tusr = username;
        Tpass = password;
      }
    }

    // TIPO = cfdi3.2 o cfdi3.3
    // EMAILE = Email Emisor
    // EMAILR = Email Receptor

public void cancelarPorUUIDconCSD(
      String tipo2, 
      String usr_ws, String pwd_ws, 
      String rfcEmisor, String uuid, String pve, 
      String b64Key, String b64Cert, String emailE, String emailR,
      out int codigo, out String mensaje,
      out String acuse)
    {
    // Validation returns 801, 802 or 803 before any request; tipo2 must be cfdi3.2, cfdi3.3 or
    // reten1.0.
    codigo = 999; mensaje = "";
    acuse = "";

    if (usr_ws.Length < 12  ||  usr_ws.Length > 13 || lib_q.Q.checkForSQLInjection(usr_ws))
	    { codigo=801;  mensaje = "801  Error Usuario/Password Invalido"; return; }
    if (pwd_ws == "")
	    { codigo=802;  mensaje = "802  Error usuario/password invalido"; return; }
    if (!(tipo2 == "cfdi3.2") && !(tipo2 == "cfdi3.3") && ! (tipo2 == "reten1.0"))
       { codigo = 803; mensaje = "803  Error usuario/password invalido"; return; }

    String S, fnc;
     String msg = "\n";
     // The body is KEY=value lines ending in "\n", e.g. "USER=...\nPWDW=...\n". ACUS=SI is always
     // included, and the EMAILE and EMAILR lines only when those values are non-empty.
     S = "USER=" + usr_ws + msg;
     S = S + "PWDW=" + pwd_ws + msg;

     S = S + "RFC =" + rfcEmisor + msg;
     S = S + "UUID=" + uuid + msg;
     S = S + "PWDK=" + pve + msg;
     S = S + "KEYF=" + b64Key + msg;
     S = S + "CERT=" + b64Cert + msg;
     S = S + "TIPO=" + tipo2 + msg;
     S = S + "ACUS=SI" + msg;
     
     if (emailE != "")
        S = S + "EMAILE="+emailE + msg;

     if (emailR != "")
        S = S + "EMAILR="+emailR + msg;

    H5 h = new H5();
    String cod1;

    fnc = Thost + "/cancela3/cancelarUuid";
    // On failure the string code from ws2 is converted with Q.toi; mensaje and acuse are filled by
    // ws2 in both cases.
    if (h.ws2(fnc, S, out cod1, out mensaje, out acuse) == false)
        { codigo = lib_q.Q.toi(cod1);  return; }
    codigo = 0;
    }

/// <summary>
/// This overload uses the key RFCE instead of RFC and adds optional RFCR, TOTAL and TIPOC lines. It
/// returns 701, 702 or 4, skips the injection check on the user, and accepts only cfdi3.3 and
/// reten1.0.
/// </summary>
public void cancelarPorUUIDconCSD(String tipo2, String usr_ws, String pwd_ws, 
  String rfcEmisor, String uuid, String pve, String b64Key, String b64Cert, 
  String emailE, String emailR, String rfcR, String total, String tipoC,
  out int codigo, out String mensaje, out String acuse)
    {
    codigo = 999; mensaje = "";
    acuse = "";

    if (usr_ws.Length < 12 || usr_ws.Length > 13 )
	{ codigo=701;  mensaje = "701  Error Usuario/Password Invalido"; return; }
    if (pwd_ws == "")
	{ codigo=702;  mensaje = "702  Error usuario/password invalido"; return; }
    if (! (tipo2 == "cfdi3.3") && !(tipo2 == "reten1.0"))
          { codigo =4;  mensaje = "004  tipo no es cfdi3.3 o reten1.0"; return; }

    String S, fnc;
     String msg = "\n";
     S = "USER=" + usr_ws + msg;
     S = S + "PWDW=" + pwd_ws + msg;

     S = S + "RFCE=" + rfcEmisor + msg;
     S = S + "UUID=" + uuid + msg;
     S = S + "PWDK=" + pve + msg;
     S = S + "KEYF=" + b64Key + msg;
     S = S + "CERT=" + b64Cert + msg;
     S = S + "TIPO=" + tipo2 + msg;
     S = S + "ACUS=SI"+msg;
     
     if (emailE != "")
      S = S + "EMAILE="+emailE + msg;

     if (emailR != "")
        S = S + "EMAILR="+emailR + msg;

        if (rfcR != "")
        S = S + "RFCR="+rfcR + msg;

        if (total != "")
        S = S + "TOTAL="+total + msg;

        if (tipoC != "")
        S = S + "TIPOC="+tipoC + msg;


    H5 h = new H5();
    String cod1;

    fnc = Thost + "/cancela3/cancelarUuid";

    if (h.ws2(fnc, S, out cod1, out mensaje, out acuse) == false)
            { codigo = lib_q.Q.toi(cod1); return; }
    codigo = 0;
    }
}

/// <summary>
/// Posts a text body as UTF-8 with a 60-second timeout. It returns true only when the codigo
/// response header parses to 0, with the response body given back as acuse.
/// </summary>
public class H5
    {    
    public bool ws2(String url1, String txt, out String codigo, out String errMsg, out String acuse)
      {
        codigo = "999"; errMsg = "";
        acuse = "";

        HttpWebResponse wresponse = null;
        // Writes the target URL to the console before each request.
        Console.WriteLine(url1);

        try
        {
        
        byte[] encodedBytes = System.Text.Encoding.UTF8.GetBytes(txt);
        

        HttpWebRequest wrequest = (HttpWebRequest)WebRequest.Create(url1);
        wrequest.Method = "POST";
        wrequest.ContentType = "text/plain";
        wrequest.Timeout = 60000;
        wrequest.ContentLength = encodedBytes.Length;
        Stream dataStream = wrequest.GetRequestStream();
        dataStream.Write(encodedBytes, 0, encodedBytes.Length);
        dataStream.Close();

        wresponse = (HttpWebResponse) wrequest.GetResponse();
        HttpStatusCode sc = wresponse.StatusCode;

        // As in stamping, error statuses usually throw and end in the catch, so this branch covers
        // non-200 responses that do not throw.
        if (sc != HttpStatusCode.OK)
          { codigo="998";  errMsg = "Error HTTP " + sc.ToString(); return false; }


        StreamReader stream = new StreamReader(wresponse.GetResponseStream());
        acuse = stream.ReadToEnd();
        stream.Close();

        // A missing codigo header gives "991", which counts as failure.
        if (wresponse.GetResponseHeader("codigo") == null)
         codigo = "991";
        else
          codigo = wresponse.GetResponseHeader("codigo");
        

        if (wresponse.GetResponseHeader("errmsg") != null)
          errMsg = wresponse.GetResponseHeader("errmsg");
        
        // Success is decided by Q.toi of the code, and an empty error message becomes "OK".
        if (lib_q.Q.toi(codigo) == 0)
          {
          if (String.IsNullOrEmpty(errMsg)) { errMsg = "OK"; }
          return true;
          }
        return false;
        }
        catch (Exception ex)
        {
          // Any exception gives "003" and clears acuse.
          codigo="003";  errMsg = "Error CANC TXM "+url1+"   err="+ex.Message;
          acuse = "";
          return false;
        }
      }
    }
}
