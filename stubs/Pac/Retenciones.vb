' Stand-in's reading of a CFDI of retentions and payments 2.0 (retenciones:Retenciones), which a provider's stamping call
' (InvoiceOne's ObtenerCFDIPrueba/ObtenerCFDI) takes as it takes a CFDI: its original string, built from the XML as the
' SAT's transformation for retentions 2.0 builds it (OriginalString's walk, with each node's attributes in the SAT's
' retentions order), and the issuer, receiver and total that the record of stamps keeps.
Public Module Retenciones
    Private ReadOnly Ns As XNamespace = "http://www.sat.gob.mx/esquemas/retencionpago/2"
    Private ReadOnly AttributeOrder As New Dictionary(Of String, String()) From {
        {"Retenciones", {"Version", "NoCertificado", "FolioInt", "FechaExp", "LugarExpRetenc", "CveRetenc", "DescRetenc"}},
        {"CfdiRetenRelacionados", {"TipoRelacion", "UUID"}},
        {"Emisor", {"RfcE", "NomDenRazSocE", "RegimenFiscalE"}},
        {"Receptor", {"NacionalidadR"}},
        {"Nacional", {"RfcR", "NomDenRazSocR", "CurpR", "DomicilioFiscalR"}},
        {"Extranjero", {"NumRegIdTribR", "NomDenRazSocR"}},
        {"Periodo", {"MesIni", "MesFin", "Ejercicio"}},
        {"Totales", {"MontoTotOperacion", "MontoTotGrav", "MontoTotExent", "MontoTotRet", "UtilidadBimestral", "ISRCorrespondiente"}},
        {"ImpRetenidos", {"BaseRet", "ImpuestoRet", "MontoRet", "TipoPagoRet"}}}

    Public Function Is20(doc As XElement) As Boolean
        Return doc.Name = Ns + "Retenciones" AndAlso CStr(doc.Attribute("Version")) = "2.0"
    End Function

    Public Function Build(retenciones As XElement) As String
        Return OriginalString.Build(retenciones, AttributeOrder)
    End Function

    ' RfcE, the receiver's RFC (a foreign one's tax id) and MontoTotOperacion.
    Public Function Parties(retenciones As XElement) As String()
        Dim receptor = retenciones.Element(Ns + "Receptor")
        Dim nacional = receptor.Element(Ns + "Nacional")
        Return {CStr(retenciones.Element(Ns + "Emisor").Attribute("RfcE")),
                If(nacional IsNot Nothing, CStr(nacional.Attribute("RfcR")), CStr(receptor.Element(Ns + "Extranjero")?.Attribute("NumRegIdTribR"))),
                CStr(retenciones.Element(Ns + "Totales").Attribute("MontoTotOperacion"))}
    End Function
End Module
