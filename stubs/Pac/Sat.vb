' Stands in for the SAT's CFDI status service (ConsultaCFDIService, Consulta): the printed expression ?re=&rr=&tt=&id=
' is looked up among the UUIDs this stand-in stamped (DATADIR/timbrados.txt); those cancelled through it are kept in
' DATADIR/cancelados.txt (UUID|FechaCancelacion).
Imports System.Globalization

Public Module Sat
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"
    Private ReadOnly Acuse As XNamespace = "http://schemas.datacontract.org/2004/07/Sat.Cfdi.Negocio.ConsultaCfdi.Servicio"
    Private ReadOnly Lock As New Object
    Private DataDir As String

    Public Sub Open(dataDir_ As String)
        DataDir = dataDir_
    End Sub

    ''' <summary>The stamp record (UUID, RfcEmisor, RfcReceptor, Total, FechaTimbrado) of the UUID, or Nothing.</summary>
    Public Function Stamped(uuid As String) As String()
        Dim file_ = Path.Combine(DataDir, "timbrados.txt")
        If Not File.Exists(file_) Then Return Nothing
        Return File.ReadAllLines(file_).Select(Function(l) l.Split("|"c)).FirstOrDefault(Function(f) String.Equals(f(0), uuid, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function IsCancelled(uuid As String) As Boolean
        Dim file_ = Path.Combine(DataDir, "cancelados.txt")
        SyncLock Lock
            Return File.Exists(file_) AndAlso File.ReadAllLines(file_).Any(Function(l) String.Equals(l.Split("|"c)(0), uuid, StringComparison.OrdinalIgnoreCase))
        End SyncLock
    End Function

    Public Sub Cancel(uuid As String)
        SyncLock Lock
            File.AppendAllText(Path.Combine(DataDir, "cancelados.txt"), uuid.ToUpperInvariant() & "|" & Date.Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
        End SyncLock
    End Sub

    Public Function Consulta(call_ As XElement) As XElement
        Dim expresion = CStr(call_.Elements().First(Function(e) e.Name.LocalName = "expresionImpresa")).Trim()
        If expresion.StartsWith("<![CDATA[") Then expresion = expresion.Substring(9, expresion.Length - 12)
        Dim params = expresion.TrimStart("?"c).Split("&"c).Select(Function(p) p.Split({"="c}, 2)).Where(Function(p) p.Length = 2).
            ToDictionary(Function(p) p(0), Function(p) Uri.UnescapeDataString(p(1)).Trim())
        Dim value = Function(key As String) If(params.ContainsKey(key), params(key), "")
        Dim record = Stamped(value("id"))
        Dim total, stampedTotal As Decimal
        Dim found = record IsNot Nothing AndAlso record(1) = value("re") AndAlso record(2) = value("rr") AndAlso
            Decimal.TryParse(value("tt"), NumberStyles.Number, CultureInfo.InvariantCulture, total) AndAlso
            Decimal.TryParse(record(3), NumberStyles.Number, CultureInfo.InvariantCulture, stampedTotal) AndAlso total = stampedTotal
        Dim codigo, estado, cancelable, estatus As String
        If Not found Then
            codigo = "N - 602: Comprobante no encontrado."
            estado = "No Encontrado"
            cancelable = ""
            estatus = ""
        ElseIf IsCancelled(record(0)) Then
            codigo = "S - Comprobante obtenido satisfactoriamente."
            estado = "Cancelado"
            ' This is a fixed value here. The real service answers by the CFDI's type and amount,
            ' and can also say Cancelable con aceptación or No cancelable.
            cancelable = "Cancelable sin aceptación"
            estatus = "Cancelado sin aceptación"
        Else
            codigo = "S - Comprobante obtenido satisfactoriamente."
            estado = "Vigente"
            cancelable = "Cancelable sin aceptación"
            estatus = ""
        End If
        ' The real acuse also carries ValidacionEFOS, which this stub leaves out.
        Return New XElement(Ns + "ConsultaResponse", New XElement(Ns + "ConsultaResult", New XAttribute(XNamespace.Xmlns + "a", Acuse.NamespaceName),
            New XElement(Acuse + "CodigoEstatus", codigo), New XElement(Acuse + "EsCancelable", cancelable),
            New XElement(Acuse + "Estado", estado), New XElement(Acuse + "EstatusCancelacion", estatus)))
    End Function
End Module
