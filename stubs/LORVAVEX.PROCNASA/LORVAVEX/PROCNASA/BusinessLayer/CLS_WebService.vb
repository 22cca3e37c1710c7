' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_WebService.SOAP: a SOAP 1.1 call over HTTP POST
' built from the method name, its parameters and an optional SOAP header.
Imports System.Net
Imports System.Xml.Linq

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_WebService
        Public Class SOAP
            Public Property Url As String

            Public Sub New(Url As String)
                Me.Url = Url
            End Sub

            Public Class WsRequestInfo
                Public Property SoapAction As String
                Public Property MethodName As String
                Public Property Params As Dictionary(Of String, String)
                Public Property HeaderName As String
                Public Property HeaderParams As Dictionary(Of String, String)
            End Class

            Public Class WsExceptionInfo
                Public Property Status As String
                Public Property Message As String
            End Class

            Public Class WsResponseInfo
                ''' <summary>The XML of the method's response element (inside the SOAP body).</summary>
                Public Property ResponseString As String
                Public Property StatusCode As HttpStatusCode
                Public Property ResponseExceptionInfo As WsExceptionInfo
            End Class

            ''' <summary>Posts the envelope; the service namespace is the SOAP action without the method name.</summary>
            Public Function Invoke(Request As WsRequestInfo) As WsResponseInfo
                Dim soapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
                Dim ns As XNamespace = Request.SoapAction.Substring(0, Request.SoapAction.Length - Request.MethodName.Length)
                Dim Elements = Function(d As Dictionary(Of String, String)) If(d, New Dictionary(Of String, String)).Select(Function(p) New XElement(ns + p.Key, p.Value))
                Dim envelope = New XElement(soapNs + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", soapNs.NamespaceName),
                    If(String.IsNullOrEmpty(Request.HeaderName), Nothing, New XElement(soapNs + "Header", New XElement(ns + Request.HeaderName, Elements(Request.HeaderParams)))),
                    New XElement(soapNs + "Body", New XElement(ns + Request.MethodName, Elements(Request.Params))))
                Dim result As New WsResponseInfo()
                Try
                    Dim http = CType(WebRequest.Create(Url), HttpWebRequest)
                    http.Method = "POST"
                    http.ContentType = "text/xml; charset=utf-8"
                    http.Headers.Add("SOAPAction", """" & Request.SoapAction & """")
                    Dim body = Text.Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
                    Using s = http.GetRequestStream()
                        s.Write(body, 0, body.Length)
                    End Using
                    Using resp = CType(http.GetResponse(), HttpWebResponse), r As New IO.StreamReader(resp.GetResponseStream())
                        result.StatusCode = resp.StatusCode
                        Dim doc = XDocument.Parse(r.ReadToEnd())
                        Dim content = doc.Root.Element(soapNs + "Body")?.Elements().FirstOrDefault()
                        result.ResponseString = If(content Is Nothing, "", content.ToString())
                    End Using
                Catch ex As WebException
                    Dim resp = TryCast(ex.Response, HttpWebResponse)
                    If resp IsNot Nothing Then result.StatusCode = resp.StatusCode
                    result.ResponseExceptionInfo = New WsExceptionInfo With {.Status = ex.Status.ToString(), .Message = ex.Message}
                End Try
                Return result
            End Function
        End Class
    End Class
End Namespace
