Imports System.Data.SqlClient
Imports System.Threading
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA

''' <summary>
''' The interface monitor's job (WelvoNia, 019): the flat-file interface worker picks up the files dropped into the
''' configured input folder, against the SQL Server stand-in (127.0.0.1,1433), in a database of its own.
''' </summary>
Public Class InterfaseMonitorTests
    Private Shared ReadOnly InputDirectory As String = Path.Combine(Path.GetTempPath(), "WelvoNia_" & Guid.NewGuid().ToString("N"))

    ''' <summary>What the monitor's user sets up on Facturak's books (made by its setup, FacturakSetup): branch 1, serie A and the
    ''' interface configuration with the input folder; once for the tests.</summary>
    Private Shared ReadOnly Prepared As New Lazy(Of Boolean)(Function()
                                                                  Dim sucursales As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_Sucursales")
                                                                  DataAccess.SqlHelper.ExecuteNonQuery("insert into " & sucursales & " (num_doc, Nombre, Calle, CodigoPostal, Estado, Pais) values (1, 'Matriz', 'Juarez 1', '64000', 'Nuevo Leon', 'Mexico')", [GLOBAL].CONFIG.SystemConnectionString)
                                                                  Call New CLS_SerieBAL().Save(New CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True}, True)
                                                                  Directory.CreateDirectory(InputDirectory)
                                                                  ' The input folder ends in this system's separator: Mono's file watcher follows no folder named with "\".
                                                                  Dim config As New CLS_ConfiguracionInfo With {.SucursalPrefix = "A", .InputDirectory = InputDirectory & Path.DirectorySeparatorChar, .OutputDirectory = InputDirectory & "\", .TempDirectory = InputDirectory & "\"}
                                                                  Call New CLS_ConfiguracionBAL().Save(config)
                                                                  Return True
                                                              End Function)

    ''' <summary>The project database with Facturak's books, as the monitor logs in to it (user LORVAVEX, project WELVONIA).</summary>
    Private Sub PrepareDatabase()
        FacturakDatabase()
        [GLOBAL].CONFIG.ProjectCode = "WELVONIA"
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "LORVAVEX"}
        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim ready = Prepared.Value
        gSystemConfig = New CLS_ConfiguracionBAL().LoadConfiguracionInterfase()
    End Sub

    ''' <summary>Opens the monitor (xFEC900010), clicks Iniciar, waits until the worker has recorded the file in the queue and
    ''' gives the file's row in the message grid.</summary>
    Private Shared Function RunMonitorUntilDone(fileName As String) As DataRow
        Using monitor As New LORVAVEX.MINETRA.Satelites.Facturak.xFEC900010()
            monitor.Show()
            Dim member = Function(name As String) GetType(LORVAVEX.MINETRA.Satelites.Facturak.xFEC900010).GetMember(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Single()
            CType(CType(member("bbtnIniciar"), Reflection.PropertyInfo).GetValue(monitor), DevExpress.XtraBars.BarItem).PerformClick()
            Dim worker = CType(CType(member("m_ThreadFacturak"), Reflection.FieldInfo).GetValue(monitor), Thread)
            ' Done when the worker has recorded the file's end in the queue, its last step for the file (the grid's row is
            ' written before). The grid's table is read only once the worker has ended: the worker writes it from its own
            ' thread, and a DataTable.Select made meanwhile by this thread may make the worker's own Select fail, which
            ' SetNewMensaje swallows, so the file's row would never be added.
            Dim limit = Date.Now.AddSeconds(60)
            While Not Recorded(QueueRow(fileName)) AndAlso Date.Now < limit
                Application.DoEvents()
                Thread.Sleep(100)
            End While
            ' The worker is stopped before the next test drops its file: a worker still running would take that file before
            ' the next monitor opens, and the new monitor's message grid would never show it. The worker writes to this
            ' form's grid, so this thread keeps pumping while it waits for the worker to end.
            worker.Abort()
            Dim ended = Date.Now.AddSeconds(60)
            While worker.IsAlive AndAlso Date.Now < ended
                Application.DoEvents()
                Thread.Sleep(50)
            End While
        End Using
        Return dtMENSAJES.Select("Archivo='" & fileName & "'").FirstOrDefault()
    End Function

    Private Shared Function Recorded(queued As DataRow) As Boolean
        Dim flag = Function(v As Object) Not IsDBNull(v) AndAlso CBool(v)
        Return queued IsNot Nothing AndAlso (flag(queued("isProcessed")) OrElse flag(queued("error")))
    End Function

    Private Shared Function QueueRow(fileName As String) As DataRow
        Using da As New SqlDataAdapter("select * from dbFilesProcessed where fileName=@fileName", [GLOBAL].CONFIG.SystemConnectionString)
            da.SelectCommand.Parameters.AddWithValue("@fileName", fileName)
            Dim rows As New DataTable()
            da.Fill(rows)
            Return rows.Rows.Cast(Of DataRow)().FirstOrDefault()
        End Using
    End Function

    ''' <summary>
    ''' Opens the watcher screen that Facturak's ribbon opens (xFEC650010, eFacturasWatcherBarButtonItem), clicks Iniciar
    ''' (its message boxes closed as a user would) and drops the pair into the input folder: the screen queues it. Then
    ''' Detener: closing the screen does not stop its watching, and two watchers on the folder may queue a file twice.
    ''' </summary>
    Private Sub DropThroughWatcher(fileName As String, header As String, detail As String)
        Using watcher As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC650010()
            watcher.Show()
            Dim closer As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot watcher).ToList().ForEach(Sub(f) f.Close())
            Dim click = Sub(button As String)
                            closer.Start()
                            CType(watcher.GetType().GetProperty(button, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(watcher), DevExpress.XtraBars.BarItem).PerformClick()
                            closer.Stop()
                        End Sub
            click("bbtnIniciar")
            File.WriteAllText(Path.Combine(InputDirectory, fileName & ".cpo"), detail)
            Thread.Sleep(1000)
            File.WriteAllText(Path.Combine(InputDirectory, fileName & ".dig"), header)
            Dim limit = Date.Now.AddSeconds(60)
            While QueueRow(fileName) Is Nothing AndAlso Date.Now < limit
                Application.DoEvents()
                Thread.Sleep(100)
            End While
            click("bbtnDetener")
        End Using
    End Sub

    ''' <summary>
    ''' A header/detail pair of the flat-file layout ("|"-separated: header field 1 the voucher type, 3 the serie, 4 the
    ''' branch, 15-29 the customer, 34-41 the amounts, 53 = 1 a pre-invoice) dropped into the input folder: the watcher
    ''' screen queues it, the worker reads it and saves the operation in serie A's book; each step goes to the message grid.
    ''' </summary>
    <Fact>
    Public Sub DroppedFileBecomesAnOperation()
        PrepareDatabase()
        Dim f(53) As String
        f(1) = "F" : f(2) = "0" : f(3) = "A" : f(4) = "1" : f(6) = "01" : f(8) = "PUE" : f(10) = "MXN" : f(11) = "1"
        f(15) = "C1" : f(16) = "XAXX010101000" : f(17) = "Cliente" : f(18) = "Cliente SA" : f(28) = "64000"
        f(34) = "100" : f(39) = "16" : f(40) = "16" : f(41) = "116" : f(53) = "1"
        DropThroughWatcher("F0001", String.Join("|", f), "||1|PZA|P1|P1|Producto|100|0|0|16|16|100|obs" & vbCrLf)

        Dim row = RunMonitorUntilDone("F0001")

        Assert.NotNull(row)
        Assert.True(CBool(row("Guardado")), CStr(row("Proceso")))
        Dim serie = New CLS_SerieBAL().GetSeriesBySerie("A")
        Dim operation = DataAccess.SqlHelper.ExecuteDatatable("select * from " & New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(serie.BookId), [GLOBAL].CONFIG.SystemConnectionString)
        Assert.Equal(1, operation.Rows.Count)
        Assert.Equal("XAXX010101000", operation.Rows(0)("RFC").ToString())
        Assert.Equal(116.0, CDbl(operation.Rows(0)("TotalaPagar")))
        Assert.Equal("A", QueueRow("F0001")("FolioSerie").ToString())
    End Sub

    ''' <summary>
    ''' A header of 46 fields, as few as the check asks for (no remarks 4-5, extra numbers nor field 53), in a serie of its
    ''' own (B): the worker reads it and saves the operation in serie B's book before sealing it.
    ''' </summary>
    <Fact>
    Public Sub HeaderOfFortySixFieldsBecomesAnOperation()
        PrepareDatabase()
        Call New CLS_SerieBAL().Save(New CLS_SerieInfo With {.Serie = "B", .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True}, True)
        Dim f(45) As String
        f(1) = "F" : f(2) = "0" : f(3) = "B" : f(4) = "1" : f(6) = "01" : f(8) = "PUE" : f(10) = "MXN" : f(11) = "1"
        f(15) = "C2" : f(16) = "XAXX010101000" : f(17) = "Cliente" : f(18) = "Cliente SA" : f(28) = "64000"
        f(34) = "100" : f(39) = "16" : f(40) = "16" : f(41) = "116"
        DropThroughWatcher("F0046", String.Join("|", f), "||1|PZA|P1|P1|Producto|100|0|0|16|16|100|obs" & vbCrLf)

        Dim row = RunMonitorUntilDone("F0046")

        Assert.NotNull(row)
        Assert.True(CBool(row("Guardado")), CStr(row("Proceso")))
        Dim serie = New CLS_SerieBAL().GetSeriesBySerie("B")
        Dim operation = DataAccess.SqlHelper.ExecuteDatatable("select * from " & New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(serie.BookId), [GLOBAL].CONFIG.SystemConnectionString)
        Assert.Equal(1, operation.Rows.Count)
        Assert.Equal(116.0, CDbl(operation.Rows(0)("TotalaPagar")))
    End Sub

    ''' <summary>A header with too few fields: logged as an error, queued as failed and moved to the input folder's error\.</summary>
    <Fact>
    Public Sub MalformedFileIsLoggedAndMovedToTheErrorFolder()
        PrepareDatabase()
        DropThroughWatcher("BAD01", "|F|0|A", "||1|PZA")

        Dim row = RunMonitorUntilDone("BAD01")

        Assert.NotNull(row)
        Assert.True(CBool(row("Error")))
        Assert.Equal("Error: Encabezado contiene 4 col, se requiere 46 col.", CStr(row("Proceso")))
        Assert.True(CBool(QueueRow("BAD01")("Error")))
        Assert.False(File.Exists(Path.Combine(InputDirectory, "BAD01.dig")))
        Assert.True(File.Exists(Path.Combine(InputDirectory, "error", "BAD01.dig")))
        Assert.True(File.Exists(Path.Combine(InputDirectory, "error", "BAD01.cpo")))
    End Sub

    ''' <summary>The monitor closed after Iniciar, its worker asleep between rounds: closing it stops the worker.</summary>
    <Fact>
    Public Sub ClosingTheMonitorStopsItsWorker()
        PrepareDatabase()
        Dim worker As Thread
        Using monitor As New LORVAVEX.MINETRA.Satelites.Facturak.xFEC900010()
            monitor.Show()
            Dim member = Function(name As String) GetType(LORVAVEX.MINETRA.Satelites.Facturak.xFEC900010).GetMember(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Single()
            CType(CType(member("bbtnIniciar"), Reflection.PropertyInfo).GetValue(monitor), DevExpress.XtraBars.BarItem).PerformClick()
            worker = CType(CType(member("m_ThreadFacturak"), Reflection.FieldInfo).GetValue(monitor), Thread)
            Thread.Sleep(1000)
        End Using
        Dim ended = Date.Now.AddSeconds(20)
        While worker.IsAlive AndAlso Date.Now < ended
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Dim alive = worker.IsAlive
        worker.Abort()
        Assert.False(alive)
    End Sub

    ''' <summary>The interface settings saved and saved again as the configuration screen saves them (CLS_ConfiguracionBAL.Save): the
    ''' monitor loads back the administrator's error address and the second printer it was given.</summary>
    <Fact>
    Public Sub SavedSettingsKeepTheErrorAddressAndTheSecondPrinter()
        NewFacturakDatabase()
        Dim bal As New CLS_ConfiguracionBAL()
        Dim config As New CLS_ConfiguracionInfo With {.SucursalPrefix = "A", .ErrorMailAdmon = "admin@example.com", .PrinterNameFacturasAux = "Especiales"}
        config.Id = bal.Save(config)
        Dim back = bal.LoadConfiguracionInterfase()
        Assert.Equal("admin@example.com", back.ErrorMailAdmon)
        Assert.Equal("Especiales", back.PrinterNameFacturasAux)

        back.ErrorMailAdmon = "soporte@example.com"
        bal.Save(back)
        Assert.Equal("soporte@example.com", bal.LoadConfiguracionInterfase().ErrorMailAdmon)
    End Sub
End Class
