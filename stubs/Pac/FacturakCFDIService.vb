' Stands in for the maker's invoice-control service (FacturakCFDIService): CancelaCFDI, the notice that an issuer
' cancelled one of its UUIDs, is taken (True) when it names both.
Public Module FacturakCFDIService
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"

    Public Function CancelaCFDI(call_ As XElement) As XElement
        Dim taken = Not String.IsNullOrWhiteSpace(CStr(call_.Element(Ns + "RFC"))) AndAlso Not String.IsNullOrWhiteSpace(CStr(call_.Element(Ns + "UUID")))
        Return New XElement(Ns + "CancelaCFDIResponse", New XElement(Ns + "CancelaCFDIResult", taken))
    End Function
End Module
