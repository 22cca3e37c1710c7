' Stands in for the stamping providers' (PAC) web services and the maker's PacService: listens on http://127.0.0.1:PORT/
' (any path) and answers each SOAP call by the name of its body element.  Usage: mono Pac.exe [PORT=8080] [DATADIR=./pac]
' DATADIR keeps the stand-in's own signing key and the UUIDs it stamped.
Imports System.Net
Imports System.Threading

Module Program
    ' The calls answered: body element name -> handler (request body element -> response body content).
    Private ReadOnly Handlers As New Dictionary(Of String, Func(Of XElement, XElement)) From {
        {"getCfdiTest", AddressOf Edicom.GetCfdi},
        {"getCfdi", AddressOf Edicom.GetCfdi},
        {"ObtenerCFDIPrueba", AddressOf InvoiceOne.ObtenerCFDI},
        {"ObtenerCFDI", AddressOf InvoiceOne.ObtenerCFDI},
        {"GetCredentials", AddressOf PacService.GetCredentials}, {"SaveClientPacConfig", AddressOf PacService.SaveClientPacConfig},
        {"Consulta", AddressOf Sat.Consulta}, {"CancelaCFDIConsultaSAT", AddressOf InvoiceOneCancelacion.Cancela}, {"TestCancelaCFDIConsultaSAT", AddressOf InvoiceOneCancelacion.Cancela},
        {"CancelaCFDI", AddressOf FacturakCFDIService.CancelaCFDI},
        {"LoadBlacklist", AddressOf ListasSat.LoadBlacklist}, {"LoadBlacklistIndividual", AddressOf ListasSat.LoadBlacklistIndividual},
        {"ValidateArticulo69Ex", AddressOf ListasSat.ValidateArticulo69Ex}, {"ValidateArticulo69BEx", AddressOf ListasSat.ValidateArticulo69BEx}}

    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 8080)
        Dim dataDir = Path.GetFullPath(If(args.Length > 1, args(1), "pac"))
        Directory.CreateDirectory(dataDir)
        Stamper.Open(dataDir)
        Sat.Open(dataDir)
        ListasSat.Open(dataDir)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Console.WriteLine("Pac stand-in listening on http://127.0.0.1:" & port & "/, data in " & dataDir)
        Do
            Dim ctx = listener.GetContext()
            Dim t As New Thread(Sub() Serve(ctx)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(ctx As HttpListenerContext)
        Dim soap As Soap = Nothing
        Try
            soap = Soap.Read(ctx.Request)
            Dim handler As Func(Of XElement, XElement) = Nothing
            If Not Handlers.TryGetValue(soap.Operation.Name.LocalName, handler) Then
                Throw New InvalidOperationException("Operación no soportada: " & soap.Operation.Name.LocalName)
            End If
            soap.Reply(ctx.Response, handler(soap.Operation))
        Catch ex As Exception
            If soap Is Nothing Then soap = New Soap()
            soap.Fault(ctx.Response, ex.Message)
        End Try
    End Sub
End Module
