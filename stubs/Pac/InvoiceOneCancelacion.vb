' Stands in for InvoiceOne's cancellation service (CancelaCFDIConsultaSAT, TestCancelaCFDIConsultaSAT): with the
' account and the issuer's CSD (PFX and its password), a UUID this stand-in stamped for that issuer is cancelled
' (Sat.Cancel), one cancelled before answers PreviamenteCancelado, any other NoEncontrado.
Imports Org.BouncyCastle.Pkcs

Public Module InvoiceOneCancelacion
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"

    Public Function Cancela(call_ As XElement) As XElement
        Dim param = Function(name As String) CStr(call_.Element(Ns + name))
        Account.Check(param("usuario"), param("contrasena"))
        Try
            Dim csd As New Pkcs12Store(New MemoryStream(Convert.FromBase64String(param("pfxBase64"))), param("pfxPassword").ToCharArray())
        Catch ex As Exception
            Throw New InvalidOperationException("El certificado (PFX) no se puede abrir con la contraseña dada.")
        End Try
        ' Motive 01 passes here without a replacement UUID, though the SAT requires one for that
        ' motive.
        If Not {"01", "02", "03", "04"}.Contains(param("motivo")) Then Throw New InvalidOperationException("Motivo de cancelación no válido: " & param("motivo"))
        Dim uuid = param("uuid").ToUpperInvariant()
        Dim record = Sat.Stamped(uuid)
        Dim estado As String
        If record Is Nothing OrElse record(1) <> param("rfcEmisor") Then
            estado = "NoEncontrado"
        ElseIf Sat.IsCancelled(uuid) Then
            estado = "PreviamenteCancelado"
        Else
            Sat.Cancel(uuid)
            estado = "Cancelado"
        End If
        Dim acuse As New XElement("Acuse", New XAttribute("Fecha", Date.Now.ToString("yyyy-MM-ddTHH:mm:ss")), New XAttribute("RfcEmisor", param("rfcEmisor")),
            New XElement("Folios", New XElement("UUID", uuid), New XElement("EstatusUUID", If(estado = "Cancelado", "201", If(estado = "PreviamenteCancelado", "202", "205"))),
                                   New XElement("Motivo", param("motivo"))))
        Return New XElement(Ns + (call_.Name.LocalName & "Response"), New XElement(Ns + (call_.Name.LocalName & "Result"),
            New XElement(Ns + "AcuseXML", acuse.ToString(SaveOptions.DisableFormatting)),
            New XElement(Ns + "Folios", New XElement(Ns + "RespuestaCancelaCFDIFolio", New XElement(Ns + "UUID", uuid.ToLowerInvariant()), New XElement(Ns + "Estado", estado)))))
    End Function
End Module
