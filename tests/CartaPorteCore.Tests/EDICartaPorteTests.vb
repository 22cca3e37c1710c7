' The tests round-trip a fixed exchange XML with three stops, two goods and one vehicle with an
' operator and an owner through CLS_EDICartaPorte_BAL: InsertCCartaPorteByEDI stores it,
' GetCartaPorteById reads the complement back, and CreateEDICCPByCCartaPorte builds the exchange
' object again, which is serialized and parsed so the checks see what a file would hold. Variants
' of the XML are made with String.Replace on exact fragments of the constant, and Replace returns
' the text unchanged when nothing matches, so editing the constant can quietly turn a variant into
' the plain XML. Each test starts from NewCartaPorteDatabase; one also imports a payment file
' through CLS_FilesGenericDAL.
Imports System.Data.SqlClient
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.EntityObjects
Imports EDICartaPorteCore.EDICartaPorte30
Imports EDICartaPorteCore.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' The exchange XML (EDICartaPorteCore) imported into the Carta Porte entities and books, and exported back from them,
''' against the SQL Server stand-in (127.0.0.1,1433) in a database of its own.
''' </summary>
Public Class EDICartaPorteTests
    ''' <summary>
    ''' Stop sequences 1 to 3 are referenced by the goods' MercanciaUbicacion entries: Cajas picks
    ''' up 2 at stop 1 and delivers 1 at each of stops 2 and 3. The delivery attribute is spelled
    ''' CantiadAEntregar, as the exchange class reads it.
    ''' </summary>
    Private Const Xml As String =
        "<EDICartaPorte Version=""3.0"" S_RFCRemitente=""AAA010101AAA"" S_NombreRemitente=""Remitente SA"" S_TranspInternac=""No"">" &
        "<Ruta>" &
        "<UbicacionParada Secuencia=""1"" S_IDUbicacion=""OR000001"" S_RFCDestinatario=""AAA010101AAA"" S_NombreDestinatario=""Origen SA"" S_FechaHoraSalida=""2024-05-01T08:00:00"" S_FechaHoraLlegada=""2024-05-01T08:00:00"">" &
        "<DatoContacto S_Calle=""Reforma"" S_CodigoPostal=""06600"" S_Estado=""CMX"" S_Pais=""MEX"" /></UbicacionParada>" &
        "<UbicacionParada Secuencia=""2"" S_IDUbicacion=""DE000002"" S_RFCDestinatario=""BBB010101BBB"" S_NombreDestinatario=""Destino SA"" KMDelTramo=""120.5"" S_FechaHoraSalida=""2024-05-02T08:00:00"" S_FechaHoraLlegada=""2024-05-02T08:00:00"">" &
        "<DatoContacto S_Calle=""Juarez"" S_CodigoPostal=""44100"" S_Estado=""JAL"" S_Pais=""MEX"" /></UbicacionParada>" &
        "<UbicacionParada Secuencia=""3"" S_IDUbicacion=""DE000003"" S_RFCDestinatario=""BBB010101BBB"" S_NombreDestinatario=""Destino SA"" KMDelTramo=""30"" S_FechaHoraSalida=""2024-05-02T12:00:00"" S_FechaHoraLlegada=""2024-05-02T12:00:00"">" &
        "<DatoContacto S_Calle=""Hidalgo"" S_CodigoPostal=""45000"" S_Estado=""JAL"" S_Pais=""MEX"" /></UbicacionParada>" &
        "<Mercancia S_BienesTransp=""10101500"" S_Descripcion=""Cajas"" S_ClaveUnidad=""H87"" S_PesoEnKg=""20.5"">" &
        "<MercanciaUbicacion Secuencia=""1"" CantidadARecoger=""2"" /><MercanciaUbicacion Secuencia=""2"" CantiadAEntregar=""1"" /><MercanciaUbicacion Secuencia=""3"" CantiadAEntregar=""1"" /></Mercancia>" &
        "<Mercancia S_BienesTransp=""10121800"" S_Descripcion=""Alimento"" S_ClaveUnidad=""H87"" S_PesoEnKg=""30"">" &
        "<MercanciaUbicacion Secuencia=""1"" CantidadARecoger=""50"" /><MercanciaUbicacion Secuencia=""3"" CantiadAEntregar=""50"" /></Mercancia>" &
        "<TramoUnidadVehiculo><UnidadesVehiculos><UnidadVehiculo Tipo=""00"">" &
        "<AutotransporteFederal S_PermSCT=""TPAF01"" S_NumPermisoSCT=""123"" S_ConfigVehicular=""C2"" S_PlacaVM=""ABC123"" S_AnioModeloVM=""2020"" S_PesoBrutoVehicular=""15.5"" S_ParteTransporte=""PT01"" />" &
        "<Seguros S_AseguraRespCivil=""Seguros SA"" S_PolizaRespCivil=""P-1"" />" &
        "<TipoFigura S_TipoFigura=""01"" S_RFCFigura=""CCC010101CCC"" S_NombreFigura=""Juan"" S_NumLicencia=""LIC-1"" />" &
        "<TipoFigura S_TipoFigura=""02"" S_RFCFigura=""DDD010101DDD"" S_NombreFigura=""Dueño SA"" />" &
        "</UnidadVehiculo></UnidadesVehiculos></TramoUnidadVehiculo>" &
        "</Ruta></EDICartaPorte>"

    <Fact>
    Public Sub InsertCCartaPorteByEDI_ThenCreateEDICCPByCCartaPorte_GivesTheExchangeDataBack()
        ' A database per test keeps stored complement ids from colliding between tests.
        NewCartaPorteDatabase()
        Dim bal As New CLS_EDICartaPorte_BAL

        Dim registro As CLS_EDICartaPorte_Info = bal.InsertCCartaPorteByEDI(XDocument.Parse(Xml), New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo())
        Assert.Equal("AAA010101AAA", registro.S_RFCRemitente)
        Dim complemento = bal.GetCartaPorteById(CInt(registro.CartaPorteId))
        ' Import drops the two-letter prefix of each stop id, OR000001 becoming 000001; the export
        ' checked below restores OR000001, DE000002 and DE000003.
        Assert.Equal({"000001", "000002", "000003"}, complemento.Ubicaciones.Select(Function(u) u.IDUbicacion))
        Assert.Equal({"10101500", "10121800"}, complemento.Mercancias.Select(Function(m) m.BienesTransportados))
        Assert.Equal("ABC123", complemento.Transporte.AutotransporteFederal.PlacaVM)
        ' The figure of type 02 becomes the single owner, and the vehicle's S_ParteTransporte PT01
        ' is stored under that owner.
        Assert.Equal("DDD010101DDD", complemento.FiguraTransporte.Propietarios.Single().RFC)
        Assert.Equal("PT01", complemento.FiguraTransporte.Propietarios.Single().PartesTransporte.Single().ParteTransporte)

        ' Serializing and parsing again makes the checks run on what the serializer writes, so
        ' anything it drops or renames fails here.
        Dim exportado As EDICartaPorte = FuncionesEDICP.Deserialize(XDocument.Parse(FuncionesEDICP.Serialize(bal.CreateEDICCPByCCartaPorte(CInt(registro.CartaPorteId)))))
        Assert.Equal("AAA010101AAA", exportado.S_RFCRemitente)
        Assert.Equal({"OR000001", "DE000002", "DE000003"}, exportado.Ruta.UbicacionParada.Select(Function(u) u.S_IDUbicacion))
        Assert.Equal({"06600", "44100", "45000"}, exportado.Ruta.UbicacionParada.Select(Function(u) u.DatoContacto.S_CodigoPostal))
        Assert.Equal({"Cajas", "Alimento"}, exportado.Ruta.Mercancias.Select(Function(m) m.S_Descripcion))
        ' Alimento: 50 picked up at the origin, all of it delivered at the third stop, none at the second.
        Dim entregas = exportado.Ruta.Mercancias(1).MercanciaUbicacion.Where(Function(m) m.CantiadAEntregarSpecified)
        Assert.Equal({"3"}, entregas.Select(Function(m) m.Secuencia.ToString()))
        ' The one delivery carries the full 50 picked up.
        Assert.Equal(50D, entregas.Sum(Function(m) m.CantiadAEntregar))
        Dim unidad = exportado.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0)
        Assert.Equal("ABC123", unidad.AutotransporteFederal.S_PlacaVM)
        ' The figures come out operator first, then owner, as in the input.
        Assert.Equal({"CCC010101CCC", "DDD010101DDD"}, unidad.TipoFigura.Select(Function(f) f.S_RFCFigura))
    End Sub

    <Fact>
    Public Sub CreateEDICCPByCCartaPorte_WritesEachOperatorWithItsOwnData()
        NewCartaPorteDatabase()
        Dim bal As New CLS_EDICartaPorte_BAL
        ' Inserts a second operator, EEE010101EEE with licence LIC-2, by replacing the opening of
        ' the owner's element, so the owner stays last.
        Dim dosOperadores = Xml.Replace("<TipoFigura S_TipoFigura=""02""", "<TipoFigura S_TipoFigura=""01"" S_RFCFigura=""EEE010101EEE"" S_NombreFigura=""Pedro"" S_NumLicencia=""LIC-2"" /><TipoFigura S_TipoFigura=""02""")

        Dim registro As CLS_EDICartaPorte_Info = bal.InsertCCartaPorteByEDI(XDocument.Parse(dosOperadores), New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo())
        Dim exportado As EDICartaPorte = FuncionesEDICP.Deserialize(XDocument.Parse(FuncionesEDICP.Serialize(bal.CreateEDICCPByCCartaPorte(CInt(registro.CartaPorteId)))))
        Dim figuras = exportado.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TipoFigura
        ' Each operator must keep its own RFC, name and licence in input order; data of one copied
        ' onto the other would show up as repeated values.
        Assert.Equal({"CCC010101CCC", "EEE010101EEE", "DDD010101DDD"}, figuras.Select(Function(f) f.S_RFCFigura))
        Assert.Equal({"Juan", "Pedro", "Dueño SA"}, figuras.Select(Function(f) f.S_NombreFigura))
        ' Only the first two figures are operators; the owner carries no licence.
        Assert.Equal({"LIC-1", "LIC-2"}, figuras.Take(2).Select(Function(f) f.S_NumLicencia))
    End Sub

    <Fact>
    Public Sub SaveComplementoCartaPorte_FailingPartWay_KeepsTheEarlierComplement()
        NewCartaPorteDatabase()
        Dim bal As New CLS_EDICartaPorte_BAL
        Dim operacion As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo()
        ' This first save stores a complete complement, which the failing save below must leave
        ' readable.
        Dim registro As CLS_EDICartaPorte_Info = bal.InsertCCartaPorteByEDI(XDocument.Parse(Xml), operacion)

        ' Exported again, the save fails after the delete and the first children (a Nothing list of notified parties).
        Dim otro = bal.CreateCCPByEDIXMLFile(XDocument.Parse(Xml))
        otro.FiguraTransporte.Notificados = Nothing
        ' ThrowsAny accepts any exception type, since only the failure matters here, not its kind.
        Assert.ThrowsAny(Of Exception)(Function() bal.SaveComplementoCartaPorte(otro, Nothing, operacion))

        Dim complemento = bal.GetCartaPorteById(CInt(registro.CartaPorteId))
        ' The null-conditional chain turns a lost vehicle into a comparison with Nothing instead
        ' of a NullReferenceException, so the assertion reports the missing plate.
        Assert.Equal("ABC123", complemento.Transporte?.AutotransporteFederal?.PlacaVM)
    End Sub

    <Fact>
    Public Sub ImportDocuments_PaymentRefusedAfterItsArchive_IsAnsweredWithItsResponseFile()
        Dim cs = NewCartaPorteDatabase()
        ' Verifies the CartaPorte book structure in this database before any import runs against
        ' it.
        Call New CLS_Book().VerifyBookStruct(New CLS_ConfiguracionBAL().GetBookStructure("CartaPorte"))
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery("create table PagoEncabezado (NoDeControl nvarchar(50), FacturakProcesado int, FacturakError int)", cs)
        ' The trailing backslash lets the folder be used as a prefix, as OutputDirectory = folder
        ' & "out" does.
        Dim folder = Path.Combine(Path.GetTempPath(), "CPPag_" & Guid.NewGuid().ToString("N")) & "\"
        Directory.CreateDirectory(folder)
        ' A payment (49 fields) without related documents: InsertPago refuses it once the file is in the archive folder.
        Dim campos = Enumerable.Repeat("", 49).ToArray()
        ' Field 0 is the record type H, field 2 the control number P001 and field 10 the currency
        ' MXN; the other 46 stay empty and everything is joined with pipes.
        campos(0) = "H" : campos(2) = "P001" : campos(10) = "MXN"
        File.WriteAllText(Path.Combine(folder, "EMP_P_0001.pag"), String.Join("|", campos))
        ' The input and output folders are set on the shared gSystemConfig; the list passed to
        ' ImportDocuments carries only the company RFC.
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSystemConfig = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo With {
            .InputDirectory = folder, .OutputDirectory = folder & "out", .FeedBackProcess = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor}
        ' With no company row, RfcCompany falls back to an empty string through If(compania?.Rfc,
        ' "").
        Dim compania = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = cs}.GetCompaniaInfo()

        Call New CartaPorteCore.DataLayer.CLS_FilesGenericDAL(cs).ImportDocuments(New List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo) From {
            New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo With {.RfcCompany = If(compania?.Rfc, "")}})
        ' The .pag file is gone and a .RES file with the same base name has been written.
        Assert.False(File.Exists(Path.Combine(folder, "EMP_P_0001.pag")))
        Assert.True(File.Exists(Path.Combine(folder, "EMP_P_0001.RES")))
    End Sub

    <Fact>
    Public Sub CreateCCPByEDIXMLFile_KeepsEachLotsPedimento()
        NewCartaPorteDatabase()
        Dim bal As New CLS_EDICartaPorte_BAL
        ' Gives the first pick-up of Cajas two lots, L1 and L2, each with its own pedimento.
        Dim dosLotes = Xml.Replace("<MercanciaUbicacion Secuencia=""1"" CantidadARecoger=""2"" />",
            "<MercanciaUbicacion Secuencia=""1"" CantidadARecoger=""2""><SeriesLotes SerieLote=""L1"" S_Pedimento=""24  47  3807  4000001"" /><SeriesLotes SerieLote=""L2"" S_Pedimento=""24  47  3807  4000002"" /></MercanciaUbicacion>")

        ' The complement is built from the XML alone; nothing here reads it back from the
        ' database.
        Dim complemento = bal.CreateCCPByEDIXMLFile(XDocument.Parse(dosLotes))
        ' Both pedimentos land on the first good, in lot order, with their inner double spaces
        ' kept.
        Assert.Equal({"24  47  3807  4000001", "24  47  3807  4000002"}, complemento.Mercancias(0).Pedimentos.Select(Function(p) p.Pedimento))
    End Sub
End Class
