' Stands in for the maker's invoice-control service (FacturakCFDIService): CancelaCFDI, the notice that an issuer
' cancelled one of its UUIDs, is taken (True) for a UUID this stand-in stamped for that RFC (DATADIR/timbrados.txt),
' refused (False) for any other.
Public Module FacturakCFDIService
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"

    Public Function CancelaCFDI(call_ As XElement) As XElement
        Dim record = Sat.Stamped(CStr(call_.Element(Ns + "UUID")))
        Dim taken = record IsNot Nothing AndAlso record(1) = CStr(call_.Element(Ns + "RFC"))
        Return New XElement(Ns + "CancelaCFDIResponse", New XElement(Ns + "CancelaCFDIResult", taken))
    End Function
End Module
