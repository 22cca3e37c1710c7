' Runs the monitor's generic SQL interface for the Carta Porte module against freshly created
' databases. PrepareDatabases must run first in each test. It sets the shared globals
' ([GLOBAL].CONFIG, gGeneralConfig, gSystemConfig, MOD_General.InterfaseModule), builds the
' Facturak and Carta Porte books, and returns the interface database's connection string. The
' first test writes header, detail and EDI rows, starts the monitor's worker through reflection
' and polls the processed flag. It then checks the operation and its linked waybill. The second
' test runs the multi-company worker on its own thread and waits for a response file. Dispose puts
' the module global back after each test.
Imports System.Data.SqlClient
Imports System.Threading
Imports CP = CartaPorteCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA

' The monitor's tests share the framework's one configuration (GLOBAL.CONFIG) and the lib's globals: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The monitor's generic SQL interface (WelvoNia, 019) in the Carta Porte module: a row the other system writes in the
''' interface database (FacturaEncabezado, FacturaDetalle and the waybill's exchange XML in EDICARTAPORTE) becomes an
''' operation, and WelvoNiaCore's CLS_InterfaseCartaPorte_BAL stores its waybill in the Carta Porte books, linked to it.
''' Against the SQL Server stand-in (127.0.0.1,1433), in databases of its own.
''' </summary>
Public Class CartaPorteInterfaseTests
    Implements IDisposable

    ''' <summary>
    ''' The waybill has two stops, sequences 1 and 2, with IDs OR000001 and DE000002, which are read
    ''' back later as "000001" and "000002". Two boxes are picked up at stop 1 and delivered at stop
    ''' 2. The plate ABC123 is asserted after the waybill is reloaded.
    ''' </summary>
    Private Const Edi As String =
        "<EDICartaPorte Version=""3.0"" S_RFCRemitente=""AAA010101AAA"" S_NombreRemitente=""Remitente SA"" S_TranspInternac=""No""><Ruta>" &
        "<UbicacionParada Secuencia=""1"" S_IDUbicacion=""OR000001"" S_RFCDestinatario=""AAA010101AAA"" S_NombreDestinatario=""Origen SA"" S_FechaHoraSalida=""2024-05-01T08:00:00"" S_FechaHoraLlegada=""2024-05-01T08:00:00"">" &
        "<DatoContacto S_Calle=""Reforma"" S_CodigoPostal=""06600"" S_Estado=""CMX"" S_Pais=""MEX"" /></UbicacionParada>" &
        "<UbicacionParada Secuencia=""2"" S_IDUbicacion=""DE000002"" S_RFCDestinatario=""XAXX010101000"" S_NombreDestinatario=""Cliente SA"" KMDelTramo=""120"" S_FechaHoraSalida=""2024-05-02T08:00:00"" S_FechaHoraLlegada=""2024-05-02T08:00:00"">" &
        "<DatoContacto S_Calle=""Juarez"" S_CodigoPostal=""64000"" S_Estado=""NLE"" S_Pais=""MEX"" /></UbicacionParada>" &
        "<Mercancia S_BienesTransp=""10101500"" S_Descripcion=""Cajas"" S_ClaveUnidad=""H87"" S_PesoEnKg=""20"">" &
        "<MercanciaUbicacion Secuencia=""1"" CantidadARecoger=""2"" /><MercanciaUbicacion Secuencia=""2"" CantiadAEntregar=""2"" /></Mercancia>" &
        "<TramoUnidadVehiculo><UnidadesVehiculos><UnidadVehiculo Tipo=""00"">" &
        "<AutotransporteFederal S_PermSCT=""TPAF01"" S_NumPermisoSCT=""123"" S_ConfigVehicular=""C2"" S_PlacaVM=""ABC123"" S_AnioModeloVM=""2020"" S_PesoBrutoVehicular=""15"" />" &
        "<Seguros S_AseguraRespCivil=""Seguros SA"" S_PolizaRespCivil=""P-1"" />" &
        "<TipoFigura S_TipoFigura=""01"" S_RFCFigura=""CCC010101CCC"" S_NombreFigura=""Juan"" S_NumLicencia=""LIC-1"" />" &
        "</UnidadVehiculo></UnidadesVehiculos></TramoUnidadVehiculo></Ruta></EDICartaPorte>"

    ''' <summary>
    ''' A "N"-format GUID has only letters and digits, so the name can go into CREATE DATABASE
    ''' unquoted. Only the name is returned, and callers prepend the server prefix themselves.
    ''' </summary>
    Private Shared Function NewDatabase() As String
        Dim name As String = "WelvoNiaCP_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Return name
    End Function

    ''' <summary>Facturak's books with serie A, the Carta Porte books, the interface database and the configuration.</summary>
    Private Shared Function PrepareDatabases() As String
        ' The explicit queries below take their connection string from [GLOBAL].CONFIG, so it is
        ' set before anything else.
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = Server & NewDatabase(), .ProjectCode = "WELVONIA"}
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "LORVAVEX"}
        ' The Carta Porte module of the interface (nothing in the program sets it yet; see README).
        MOD_General.InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE
        ' One CLS_Book verifies every structure: the nine Facturak books first, then the sixteen
        ' Carta Porte books.
        Dim book As New CLS_Book()
        For Each s In {New CLS_TipoComprobanteBAL().GetTipoOperacionBookStructure(), New CLS_TipoOperacionBAL().GetTipoOperacionBookStructure("Facturak"),
                       New CLS_SucursalBAL().GetSucursalesBookStructure("Facturak"), New CLS_SerieBAL().GetSeriesBookStructure("Facturak"),
                       New CLS_ConfiguracionBAL().GetBookStructure("Facturak"), New CLS_CertificadoBAL().GetCertificateBookStructure("Facturak"),
                       New CLS_GeneralConfigBAL().GetBookStructure("Facturak"), New DefaultBooks.Client().GetClientsBookStructure("Facturak"),
                       New DefaultBooks.CLS_ProductBAL().GetBookStructure("Facturak")}
            book.VerifyBookStruct(s)
        Next
        For Each s In {New CP.CLS_ComplementoCartaPorte_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPorteUbicacion_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_CartaPorteMercancia_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPorteAutoTransporteFederal_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_CartaPorteTransporteMaritimo_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPorteTransporteAereo_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_CartaPorteTransporteFerroviario_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPorteTransporteFerroviarioCarro_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_CartaPorteOperador_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPortePropietario_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_CartaPorteArrendatario_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPorteNotificado_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_CartaPorteGuiaIdentificacion_BAL().GetBookStructure("CartaPorte"), New CP.CLS_CartaPortePedimento_BAL().GetBookStructure("CartaPorte"),
                       New CP.CLS_EDICartaPorte_BAL().GetBookStructure("CartaPorte"), New CP.Catalogos.CLS_ClaveProdServCP_BAL().GetBookStructure("CartaPorte")}
            book.VerifyBookStruct(s)
        Next
        ' GetCartaPorteById is the procedure the first test calls to reload the waybill. Both
        ' procedures are created only after the Carta Porte tables exist.
        Call New CP.CLS_EDICartaPorte_BAL().CreateProcedure_SetCartaPorteOperacionId()
        Call New CP.CLS_EDICartaPorte_BAL().CreateProcedure_GetCartaPorteById()
        ' The CFDI 4.0 general configuration is inserted first, so that loading it into
        ' gGeneralConfig on the next line finds it.
        Call New DataLayer.CLS_GeneralConfigDAO().Insert(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo With {.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40})
        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        MOD_Funciones.VerifyDataBase()
        Call New CLS_TipoComprobanteBAL().VerifyDefaultCFDTypes()
        ' The branches book's real table name comes from the master catalog. Branch num_doc 1 is
        ' the ClaveSucursal the first test's header row refers to.
        Dim sucursales As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_Sucursales")
        DataAccess.SqlHelper.ExecuteNonQuery("insert into " & sucursales & " (num_doc, Nombre, Calle, CodigoPostal, Estado, Pais) values (1, 'Matriz', 'Juarez 1', '64000', 'Nuevo Leon', 'Mexico')", [GLOBAL].CONFIG.SystemConnectionString)
        ' Serie A runs from folio 1 to 1000 for the issuer AAA010101AAA, which is the RFC of the
        ' first test's header row.
        Call New CLS_SerieBAL().Save(New CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True}, True)

        ' The interface database, as Facturak's interface screen (xFEC640010) records and creates it.
        Dim conexion As New CLS_DatabaseConnectionInfo With {.ProgramName = CLS_InterfaseGenericSQLBAL.ProgramName, .ProgramSectionName = CLS_InterfaseGenericSQLBAL.SectionName,
                                                            .Server = "127.0.0.1,1433", .UserName = "sa", .Password = "sa", .Database = NewDatabase()}
        ' The connection is saved under the interface's program and section names. The same info
        ' then gives the connection string, and CreateDatabaseTables must report success.
        Call New CLS_DatabaseConnection().Save(conexion)
        Dim interfase As String = CLS_DatabaseConnection.GetConnectionString(conexion)
        Assert.True(CLS_InterfaseGenericSQLBAL.CreateDatabaseTables(interfase))

        ' This one folder, ending in a backslash, serves as the input, output and temp directory.
        ' The second test adds an "out" subfolder under it.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "WelvoNiaCP_" & Guid.NewGuid().ToString("N")) & "\"
        Call New CLS_ConfiguracionBAL().Save(New CLS_ConfiguracionInfo With {.SucursalPrefix = "A", .InputDirectory = folder, .OutputDirectory = folder, .TempDirectory = folder,
                                                                            .InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL})
        ' gSystemConfig is reloaded after the save so it holds the GenericSQL type and the folder.
        gSystemConfig = New CLS_ConfiguracionBAL().LoadConfiguracionInterfase()
        Return interfase
    End Function

    ''' <summary>
    ''' The other system writes an invoice with its waybill; the monitor's worker saves the operation in serie A's book and
    ''' 018's SaveCartaPorte stores the waybill in the Carta Porte books, linked to the operation (issuing then stops at the
    ''' addenda book, which only the full setup makes; the row shows it as its error).
    ''' </summary>
    <Fact>
    Public Sub CartaPorteRowBecomesAnOperationWithItsWaybill()
        Dim interfase = PrepareDatabases()
        ' "select @@IDENTITY" makes ExecuteScalar return the new header's id, which becomes
        ' IdEncabezado and EncabezadoID below. The amounts match the single detail line: 100 plus
        ' 16% IVA (16) gives 116.
        Dim id = DataAccess.SqlHelper.ExecuteScalar(
            "insert into FacturaEncabezado (RFC, TipoDocumento, Serie, ClaveSucursal, Fecha, FormaDePago, MetodoDePago, Moneda, TipoDeCambio, NoDeControl, " &
            "ReceptorClave, ReceptorRFC, ReceptorRazonSocial, ReceptorCodigoPostal, SubTotal, IvaPorcentaje, IvaImporte, TotalFactura, Version, UsoCFDI, " &
            "RegimenFiscalReceptor, Exportacion, esEditable) values ('AAA010101AAA', 'F', 'A', 1, '2024-05-01', '01', 'PUE', 'MXN', 1, 'CP001', " &
            "'C1', 'XAXX010101000', 'Cliente SA', '64000', 100, 16, 16, 116, '4.0', 'S01', '616', '01', 0); select @@IDENTITY", interfase)
        ' A single command inserts both the detail and the EDI row, and both use @id. The EDI row
        ' repeats the header's control number, CP001.
        Using cn As New SqlConnection(interfase), cmd As New SqlCommand("insert into FacturaDetalle (IdEncabezado, NoPartida, Cantidad, Unidad, Codigo, Descripcion, ValorUnitario, IvaPorcentaje, " &
            "IvaImporte, Importe, ClaveProdServ, ClaveUnidad, ObjectoImpuesto) values (@id, 1, 1, 'SER', 'FLETE', 'Flete', 100, 16, 16, 100, '78101800', 'E48', '02'); " &
            "insert into EDICARTAPORTE (EncabezadoID, NoDeControl, EDICPXML) values (@id, 'CP001', @edi)", cn)
            cmd.Parameters.AddWithValue("@id", CInt(id)) : cmd.Parameters.AddWithValue("@edi", Edi)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using

        Dim row As DataRow = Nothing
        ' The form is shown so that its bar items exist. The member lambda uses Single, so it
        ' throws if the non-public name is missing or overloaded.
        Using monitor As New xFEC900010()
            monitor.Show()
            Dim member = Function(name As String) GetType(xFEC900010).GetMember(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Single()
            CType(CType(member("bbtnIniciar"), Reflection.PropertyInfo).GetValue(monitor), DevExpress.XtraBars.BarItem).PerformClick()
            Dim worker = CType(CType(member("m_ThreadFacturak"), Reflection.FieldInfo).GetValue(monitor), Thread)
            ' Done when the worker has written its feedback to the row (FacturakProcesado), after the grid's row. The grid's
            ' table is read once the worker has ended: a Select made by this thread while the worker writes it may lose the row.
            Dim limit = Date.Now.AddSeconds(60)
            ' The interface database is polled every 100 ms for up to 60 seconds. DoEvents keeps
            ' the form's message loop running while the test waits.
            While CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from FacturaEncabezado where FacturakProcesado = 1", interfase)) = 0 AndAlso Date.Now < limit
                Application.DoEvents()
                Thread.Sleep(100)
            End While
            ' On a timeout the test still continues, and it fails at the asserts below.
            worker.Abort()
            worker.Join(5000)
        End Using
        ' The message key joins the serie and the control number: "A" and "CP001" give "A -
        ' CP001".
        row = dtMENSAJES.Select("Archivo='A - CP001'").FirstOrDefault()

        Assert.NotNull(row)
        Assert.True(CBool(row("Guardado")))
        Dim maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
        Dim serie = New CLS_SerieBAL().GetSeriesBySerie("A")
        ' Single requires exactly one operation in serie A's header table.
        Dim operacion = DataAccess.SqlHelper.ExecuteDatatable("select * from " & maestra.GetHeaderTableName(serie.BookId), [GLOBAL].CONFIG.SystemConnectionString).Rows.Cast(Of DataRow).Single()
        ' The NUM_DOC > 0 filter leaves exactly one waybill header, which Single enforces.
        Dim cartaPorte = DataAccess.SqlHelper.ExecuteDatatable("select * from " & maestra.GetHeaderTableName("ComplementoCartaPorte") & " where NUM_DOC > 0", [GLOBAL].CONFIG.SystemConnectionString).Rows.Cast(Of DataRow).Single()
        ' These two checks link the waybill to the operation, by the operation's NUM_DOC and by
        ' serie A's book id.
        Assert.Equal(CInt(operacion("NUM_DOC")), CInt(cartaPorte("OperacionId")))
        Assert.Equal(serie.BookId, CInt(cartaPorte("OperacionBookId")))
        ' The waybill is reloaded through the GetCartaPorteById procedure. The stop IDs OR000001
        ' and DE000002 come back as 000001 and 000002.
        Dim waybill = New CP.CLS_EDICartaPorte_BAL().GetCartaPorteById(CInt(cartaPorte("NUM_DOC")))
        Assert.Equal({"000001", "000002"}, waybill.Ubicaciones.Select(Function(u) u.IDUbicacion))
        Assert.Equal("ABC123", waybill.Transporte.AutotransporteFederal.PlacaVM)
    End Sub

    ''' <summary>The multi-company worker of the Carta Porte module with Welrolor feedback: a row whose issuer RFC is no
    ''' configured company's (CompanyInfo.xml names only another) is answered with the 007 response file.</summary>
    <Fact>
    Public Sub MultiEmpresa_UnknownIssuerIsAnsweredWith007()
        Dim interfase = PrepareDatabases()
        ' These change only the gSystemConfig held in memory after PrepareDatabases loaded it. The
        ' saved configuration keeps its earlier values.
        gSystemConfig.ImportProcess = CType(30, CLS_ConfiguracionInfo.eImportProcess)
        gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor
        gSystemConfig.OutputDirectory = Path.Combine(gSystemConfig.InputDirectory, "out")
        Directory.CreateDirectory(gSystemConfig.OutputDirectory)
        ' The issuer RFC ZZZ010101ZZZ does not appear in CompanyInfo.xml. The response is expected
        ' under the .dig file's base name with the .RES extension, in the input directory.
        DataAccess.SqlHelper.ExecuteNonQuery("insert into FacturaEncabezado (RFC, TipoDocumento, Serie, NoDeControl, FacturakFileNameTXT, NoFacturaFolio) " &
                                             "values ('ZZZ010101ZZZ', 'F', 'A', 'CP002', 'EMP_F_0001.dig', 7)", interfase)
        Dim respuesta = Path.Combine(gSystemConfig.InputDirectory, "EMP_F_0001.RES")
        Dim companias = Path.Combine(Application.StartupPath, "CompanyInfo.xml")
        ' The file lists only AAA010101AAA, pointing at the current system database. It is deleted
        ' once the worker has been stopped.
        File.WriteAllText(companias, "<CompanyInfo><Company><Rfc>AAA010101AAA</Rfc><FacturakDb>" & [GLOBAL].CONFIG.DbSystem & "</FacturakDb></Company></CompanyInfo>")

        ' The worker runs on a new Carta Porte BAL instance on its own thread. The test polls
        ' every 100 ms, for up to 30 seconds, for the response file to appear.
        Dim worker As New Thread(AddressOf New CP.CLS_InterfaseGenericSQLBAL().ProcessFacturasMultiEmpresa)
        worker.Start()
        Dim limit = Date.Now.AddSeconds(30)
        While Not File.Exists(respuesta) AndAlso Date.Now < limit
            Thread.Sleep(100)
        End While
        worker.Abort()
        worker.Join(5000)
        File.Delete(companias)

        Assert.True(File.Exists(respuesta))
        ' The code 007 is matched as a whole pipe-delimited field.
        Assert.Contains("|007|", File.ReadAllText(respuesta))
    End Sub

    ''' <summary>
    ''' xUnit disposes each test's instance, so the shared module global is back at DEFAULT before
    ''' the next test runs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        MOD_General.InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.DEFAULT
    End Sub
End Class
