Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.PROCNASA

''' <summary>
''' The lib's jobs against the SQL Server stand-in (127.0.0.1,1433; started by .ci/run), each in a
''' database of its own.
''' </summary>
Public Class InvoiceControlTests
    Private Shared Function NewDatabase() As String
        Dim name As String = "FacturakLib_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master")
            cn.Open()
            Using cmd As New SqlCommand("CREATE DATABASE " & name, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return Server & name
    End Function

    ''' <summary>
    ''' Invoice control (the guard of the automatic XML/PDF sending): the table comes from the lib's
    ''' install script, a serie/folio is registered once per issuer, and marking it processed sticks.
    ''' </summary>
    <Fact>
    Public Sub RegistersAnInvoiceOnceAndMarksItProcessed()
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = NewDatabase()}
        CLS_InvoiceControlBAL.CreateInvoiceControlTable()
        Dim control As New CLS_InvoiceControlBAL

        Assert.True(control.Insert("A", "100", "AAA010101AAA"))
        Assert.False(control.Insert("A", "100", "AAA010101AAA"))
        Assert.True(control.Insert("A", "100", "BBB010101BBB"))
        control.SetAsProcessed("A", "100", "AAA010101AAA")

        Dim rows As DataTable = DataAccess.SqlHelper.ExecuteDatatable("select RFCEmisor, IsProcessed from dbInvoiceControl order by RFCEmisor", [GLOBAL].CONFIG.SystemConnectionString)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal("AAA010101AAA", rows.Rows(0)("RFCEmisor").ToString())
        Assert.True(Convert.ToBoolean(rows.Rows(0)("IsProcessed")))
    End Sub

    ''' <summary>A received invoice's row added to the import table and saved without reloading (UpdateOnly) takes its new key.</summary>
    <Fact>
    Public Sub ImportTable_RowSavedWithUpdateOnly_TakesItsKey()
        NewFacturakDatabase()
        Dim import As New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, IO.Path.GetTempPath(), eImportStatusCFD.Pendientes)
        Dim row = import.ImportCFDXMLTable.NewRow()
        row("CFDFileName") = "a.xml" : row("FileName") = "a.xml"
        import.ImportCFDXMLTable.Rows.Add(row)

        Assert.Equal(1, import.UpdateOnly())
        Assert.False(IsDBNull(row("NUM_DOC")))
    End Sub

    ''' <summary>
    ''' The generic SQL interface finds a related invoice that is stored (dbENC194, by UUID with a document number).
    ''' </summary>
    <Fact>
    Public Sub GenericSQLInterfase_FindsAStoredRelatedInvoiceByUUID()
        Dim cs As String = NewDatabase()
        DataAccess.SqlHelper.ExecuteNonQuery("create table dbENC194 (FolioNumber int, UUID nvarchar(40), Num_Doc int); insert into dbENC194 (FolioNumber, UUID, Num_Doc) values (7, 'uuid-rel-7', 1);", cs)
        Dim dao As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(cs)

        Assert.True(dao.GetFolioNumberFactRel("uuid-rel-7"))
        Assert.False(dao.GetFolioNumberFactRel("uuid-otra"))
    End Sub

    ''' <summary>
    ''' MS Dynamics GP feedback to a target server that cannot be reached fails, and the shared connection settings are
    ''' back on the system's database for what runs next.
    ''' </summary>
    <Fact>
    Public Sub MsDynamicsGP_TargetServerDown_PutsBackTheSystemConnection()
        Dim cs As String = NewDatabase()
        DataAccess.SqlHelper.ExecuteNonQuery("create table dbCONF_BLOQ (CVE_BLOQ int, DES_BLOQ nvarchar(200)); create table dbMAESTRA (CVE_BLOQ int, TAB_ENC nvarchar(100), TAB_DET nvarchar(100));" &
            " insert into dbCONF_BLOQ values (1, 'Conexion Servidor'); insert into dbMAESTRA values (1, 'dbENC901', 'dbDET901');" &
            " create table dbENC901 (num_doc int, Servidorsql nvarchar(100), BasedeDatos nvarchar(100), UsuarioSql nvarchar(100), Contrasea nvarchar(100));" &
            " insert into dbENC901 values (1, '127.0.0.1,1', 'GP', 'gp', 'gp');", cs)
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs, .Server = "127.0.0.1,1433", .Username = "sa", .PassConnectionString = cs, .DbSystem = "Facturak"}
        Dim dao As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_InterfazMsDynamicsGPDAO()

        Assert.Throws(Of Exception)(Function() dao.Guardar_MsDynamicsGP_CLT(Nothing, Nothing))

        Assert.Equal("127.0.0.1,1433", [GLOBAL].CONFIG.Server)
        Assert.Equal("sa", [GLOBAL].CONFIG.Username)
        Assert.Equal(cs, [GLOBAL].CONFIG.PassConnectionString)
        Assert.Equal("Facturak", [GLOBAL].CONFIG.DbSystem)
    End Sub

    ''' <summary>
    ''' A TordeLix file set whose second serial line names no line of the invoice: the first serial line's customs entry and
    ''' note stay on the line it names, and the second's are not added to that line.
    ''' </summary>
    <Fact>
    Public Sub TordeLix_SerialLineOfNoInvoiceLine_IsNotAddedToThePreviousOnesLine()
        Call FacturakDatabase()
        Dim interfase As String = NewDatabase()
        Assert.True(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO.CreateDatabaseTables(interfase))
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "tordelix-" & Guid.NewGuid().ToString("N"))).FullName
        Dim line = Function(n As Integer, values As Dictionary(Of Integer, String)) String.Join(",", Enumerable.Range(0, n).Select(Function(i) If(values.ContainsKey(i), values(i), "")))
        IO.File.WriteAllText(IO.Path.Combine(folder, "Header1.csv"), line(44, New Dictionary(Of Integer, String) From {{1, "R1"}, {2, "7"}, {4, "100"}, {6, "0.16"}, {7, "16"}, {20, "116"}, {21, "XAXX010101000"}, {22, "CLIENTE"}, {33, "MXN"}, {43, "1"}}))
        IO.File.WriteAllLines(IO.Path.Combine(folder, "Detail1.csv"), {"10", "20"}.Select(Function(key) line(17, New Dictionary(Of Integer, String) From {{1, "7"}, {3, key}, {4, "1"}, {5, "H87"}, {7, "P" & key}, {8, "Pieza"}, {10, "50"}, {11, "50"}, {12, "7"}, {14, "01010101"}, {15, "0.16"}, {16, "8"}})))
        IO.File.WriteAllLines(IO.Path.Combine(folder, "SerialNumbers1.csv"), {line(7, New Dictionary(Of Integer, String) From {{2, "7"}, {4, "20"}, {5, "S1"}, {6, "24  47  3807  4000001"}}),
                                                                             line(7, New Dictionary(Of Integer, String) From {{2, "7"}, {4, "99"}, {5, "S2"}, {6, "24  47  3807  4000002"}})})
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gSystemConfig = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo With {.InputDirectory = folder}

        Call New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_TordeLixDAO(interfase).ImportDocuments()

        Dim rows As DataTable = DataAccess.SqlHelper.ExecuteDatatable("select Observacion, Pedimento from FacturaDetalle order by NoPartida", interfase)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal(New Object() {"S1", "24  47  3807  4000001"}, New Object() {rows.Rows(1)("Observacion"), rows.Rows(1)("Pedimento")})
    End Sub
End Class
