' Parses a stamped CFDI with LINQ to XML and maps attributes of the root, Emisor, Receptor,
' Impuestos and TimbreFiscalDigital onto a CLS_gMaestraInfo, which CLS_gMaestraBAL saves. A later
' call flags that same record as cancelled, finding it by UUID. The UUID links the two paths:
' SendXML rejects documents without one and skips those already stored. Both public methods first
' resolve the target database through ProjectConnectionString, so ConnectionString or
' gGeneralConfig must be set before either is called.
Imports System.Xml.Linq
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace BusinessLayer
    ''' <summary>
    ''' Sends issued CFDI to the Zalrevik project (gGeneralConfig.IdZalrevikProject): the record goes
    ''' into the project's gMaestra book (origin Clientes) unless its UUID is there, and its
    ''' cancellation is marked on it. ConnectionString, when set, is the project's database.
    ''' </summary>
    Public Class SendXMLtoZalrevik
        Public Property ConnectionString As String = String.Empty
        Public Property gGeneralConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

        ''' <summary>
        ''' An explicit ConnectionString wins. Otherwise the project number comes from
        ''' IdZalrevikProject through Val, so "12abc" gives 12, and a missing config or non-numeric
        ''' value gives project 0.
        ''' </summary>
        Private Function ProjectConnectionString() As String
            If Not String.IsNullOrEmpty(ConnectionString) Then Return ConnectionString
            Dim project As Integer = If(gGeneralConfig Is Nothing, 0, CInt(Val(gGeneralConfig.IdZalrevikProject)))
            Return MOD_Funciones.GetProjectConnectionString(project)
        End Function

        ''' <summary>
        ''' Matches on local name, ignoring namespace and case, so "rfc" finds Rfc. A missing
        ''' element or attribute yields an empty string, never Nothing, so callers can chain lookups
        ''' without null checks.
        ''' </summary>
        Private Shared Function Attr(e As XElement, Name As String) As String
            If e Is Nothing Then Return String.Empty
            Dim a = e.Attributes().FirstOrDefault(Function(x) x.Name.LocalName.Equals(Name, StringComparison.OrdinalIgnoreCase))
            Return If(a Is Nothing, String.Empty, a.Value)
        End Function

        ''' <summary>
        ''' Uses the invariant culture, so "1234.50" reads as 1234.5 on any locale. An empty or
        ''' unparsable value becomes 0.
        ''' </summary>
        Private Shared Function Number(v As String) As Decimal
            Dim d As Decimal
            Return If(Decimal.TryParse(v, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d), d, 0D)
        End Function

        Private Shared ReadOnly Meses As String() = {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"}

        ''' <summary>Stores the stamped CFDI XML in the project's gMaestra. True when it is stored (or already was).</summary>
        Public Function SendXML(XML As String) As Boolean
            If String.IsNullOrWhiteSpace(XML) Then Return False
            ' Malformed XML is not caught here; XDocument.Parse throws to the caller.
            Dim doc = XDocument.Parse(XML)
            Dim root = doc.Root
            ' The stamp can sit below Complemento rather than directly under the root, hence
            ' Descendants; without it the UUID is empty and nothing is saved.
            Dim tfd = doc.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "TimbreFiscalDigital")
            Dim uuid = Attr(tfd, "UUID")
            If String.IsNullOrEmpty(uuid) Then Return False
            Dim bal As New Business.CLS_gMaestraBAL With {.ConnectionString = ProjectConnectionString()}
            ' A UUID already stored counts as success, so resending the same CFDI adds no second
            ' record.
            If bal.ExistComprobante(uuid) Then Return True
            Dim emisor = root.Elements().FirstOrDefault(Function(x) x.Name.LocalName = "Emisor")
            Dim receptor = root.Elements().FirstOrDefault(Function(x) x.Name.LocalName = "Receptor")
            Dim impuestos = root.Elements().FirstOrDefault(Function(x) x.Name.LocalName = "Impuestos")
            Dim fecha As Date
            ' A failed parse leaves fecha at Date.MinValue. Año then becomes 1, and the MinValue
            ' check below leaves Mes empty.
            Date.TryParse(Attr(root, "Fecha"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, fecha)
            Dim timbrado As Date
            Date.TryParse(Attr(tfd, "FechaTimbrado"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, timbrado)
            ' Sums Importe over every Traslado with Impuesto "002" below Impuestos. For example,
            ' 16.00 and 8.00 give 24.00; Retencion elements and other codes are ignored.
            Dim iva = If(impuestos Is Nothing, 0D, impuestos.Descendants().Where(Function(x) x.Name.LocalName = "Traslado" AndAlso Attr(x, "Impuesto") = "002").Sum(Function(x) Number(Attr(x, "Importe"))))
            ' TipoDeCambio falls back to 1 when TipoCambio is missing or 0. TipoComprobante is
            ' lower-cased, so "I" is stored as "i".
            Dim info As New CLS_gMaestraInfo With {
                .uuid = uuid, .Origen = CLS_gMaestraInfo.OrigenDatos.Facturak, .Version = Attr(root, "Version"),
                .Serie = Attr(root, "Serie"), .Folio = Attr(root, "Folio"), .FechaFacturacion = fecha, .FechaTimbrado = timbrado,
                .Año = fecha.Year, .Mes = If(fecha = Date.MinValue, "", Meses(fecha.Month - 1)),
                .RFCEmisor = Attr(emisor, "Rfc"), .RazonSocialEmisor = Attr(emisor, "Nombre"), .RFCReceptor = Attr(receptor, "Rfc"), .RazonSocialReceptor = Attr(receptor, "Nombre"),
                .Subtotal = Number(Attr(root, "SubTotal")), .Descuento = Number(Attr(root, "Descuento")), .Iva = iva, .Total = Number(Attr(root, "Total")),
                .Moneda = Attr(root, "Moneda"), .TipoDeCambio = If(Number(Attr(root, "TipoCambio")) = 0D, 1D, Number(Attr(root, "TipoCambio"))),
                .TipoComprobante = Attr(root, "TipoDeComprobante").ToLowerInvariant(), .FormaDePago = Attr(root, "FormaPago"), .MetodoDePago = Attr(root, "MetodoPago"),
                .LugarExpedicion = Attr(root, "LugarExpedicion"), .XML = XML, .IsValid = True}
            Return bal.Save(info, String.Empty, Nothing) > 0
        End Function

        ''' <summary>Marks the project's record of UUID cancelled (with its acknowledgement) when IsCancelled. True when it was marked.</summary>
        Public Function SendIsEstatusCancelacion(UUID As String, AcuseCancelado As String, IsCancelled As Boolean) As Boolean
            ' Only a confirmed cancellation with a UUID reaches the database; anything else
            ' returns False at once.
            If Not IsCancelled OrElse String.IsNullOrEmpty(UUID) Then Return False
            Dim bal As New Business.CLS_gMaestraBAL With {.ConnectionString = ProjectConnectionString()}
            Dim info = bal.GetEntityObjectsByUUID(UUID)
            ' A UUID that SendXML never stored has no record, so nothing is marked.
            If info Is Nothing OrElse info.ID <= 0 Then Return False
            info.Cancelado = True
            info.Informacion = "Cancelado"
            info.AcuseCancelado = AcuseCancelado
            info.FechaCancelacion = Date.Now
            info.FechaCambioEstatus = Date.Now
            Return bal.Save(info, String.Empty, Nothing) > 0
        End Function
    End Class
End Namespace
