' Stand-in's SOAP envelope: reads a call (SOAP 1.1 of the ASMX clients, SOAP 1.2 with WS-Addressing of the WCF
' client) and writes its answer or fault in the same version.
Imports System.Net

Public Class Soap
    Private Shared ReadOnly Soap11 As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Soap12 As XNamespace = "http://www.w3.org/2003/05/soap-envelope"
    Private Shared ReadOnly Wsa As XNamespace = "http://www.w3.org/2005/08/addressing"

    Private Env As XNamespace = Soap11
    Private MessageId As String
    Private Action As String
    ''' <summary>The body's element (the operation and its parameters).</summary>
    Public Property Operation As XElement

    Public Shared Function Read(request As HttpListenerRequest) As Soap
        Dim doc As XDocument
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            doc = XDocument.Parse(reader.ReadToEnd())
        End Using
        Dim s As New Soap With {.Env = doc.Root.Name.Namespace}
        Dim header = doc.Root.Element(s.Env + "Header")
        If header IsNot Nothing Then
            s.MessageId = CStr(header.Element(Wsa + "MessageID"))
            s.Action = CStr(header.Element(Wsa + "Action"))
        End If
        s.Operation = doc.Root.Element(s.Env + "Body").Elements().First()
        Return s
    End Function

    Public Sub Reply(response As HttpListenerResponse, content As XElement)
        Dim header As XElement = Nothing
        If Action IsNot Nothing Then
            header = New XElement(Env + "Header", New XElement(Wsa + "Action", New XAttribute(Env + "mustUnderstand", "1"), Action & "Response"),
                                  If(MessageId Is Nothing, Nothing, New XElement(Wsa + "RelatesTo", MessageId)))
        End If
        Write(response, 200, header, content)
    End Sub

    Public Sub Fault(response As HttpListenerResponse, message As String)
        Dim f As XElement
        If Env = Soap12 Then
            f = New XElement(Env + "Fault", New XElement(Env + "Code", New XElement(Env + "Value", "s:Receiver")),
                             New XElement(Env + "Reason", New XElement(Env + "Text", New XAttribute(XNamespace.Xml + "lang", "es-MX"), message)))
        Else
            f = New XElement(Env + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", message))
        End If
        Write(response, 500, Nothing, f)
    End Sub

    Private Sub Write(response As HttpListenerResponse, status As Integer, header As XElement, content As XElement)
        Dim prefix = If(Env = Soap12, "s", "soap")
        Dim doc As New XElement(Env + "Envelope", New XAttribute(XNamespace.Xmlns + prefix, Env.NamespaceName),
                                If(header Is Nothing, Nothing, New XAttribute(XNamespace.Xmlns + "a", Wsa.NamespaceName)), header, New XElement(Env + "Body", content))
        Dim bytes = Encoding.UTF8.GetBytes(doc.ToString(SaveOptions.DisableFormatting))
        response.StatusCode = status
        response.ContentType = If(Env = Soap12, "application/soap+xml; charset=utf-8", "text/xml; charset=utf-8")
        response.ContentLength64 = bytes.Length
        response.OutputStream.Write(bytes, 0, bytes.Length)
        response.Close()
    End Sub
End Class
