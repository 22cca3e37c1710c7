' Stands in for InvoiceOne's TimbreCFDI service (ObtenerCFDIPrueba, ObtenerCFDI): the sealed CFDI comes in as text,
' the acknowledgement's Xml holds the stamped CFDI.
Public Module InvoiceOne
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"

    Public Function ObtenerCFDI(call_ As XElement) As XElement
        Account.Check(CStr(call_.Element(Ns + "usuario")), CStr(call_.Element(Ns + "contrasena")))
        Dim stamped = Stamper.Stamp(CStr(call_.Element(Ns + "xml")))
        Return New XElement(Ns + (call_.Name.LocalName & "Response"), New XElement(Ns + (call_.Name.LocalName & "Result"), New XElement(Ns + "Xml", stamped)))
    End Function
End Module
