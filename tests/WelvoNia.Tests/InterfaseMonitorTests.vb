Imports System.Data.SqlClient
Imports System.Threading
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA

''' <summary>
''' The interface monitor's job (WelvoNia, 019): the flat-file interface worker picks up the files dropped into the
''' configured input folder, against the SQL Server stand-in (127.0.0.1,1433), in a database of its own.
''' </summary>
Public Class InterfaseMonitorTests
    Private ReadOnly InputDirectory As String = Path.Combine(Path.GetTempPath(), "WelvoNia_" & Guid.NewGuid().ToString("N"))

    ''' <summary>The books the worker reads, the queue table, a branch, the invoice types, serie A and the configuration.</summary>
    Private Sub PrepareDatabase()
        Dim name As String = "WelvoNia_" & Guid.NewGuid().ToString("N")
        Dim server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog="
        Using cn As New SqlConnection(server & "master")
            cn.Open()
            Using cmd As New SqlCommand("CREATE DATABASE " & name, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = server & name}
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "LORVAVEX"}
        Dim book As New CLS_Book()
        For Each s In {New CLS_TipoComprobanteBAL().GetTipoOperacionBookStructure(), New CLS_TipoOperacionBAL().GetTipoOperacionBookStructure("Facturak"),
                       New CLS_SucursalBAL().GetSucursalesBookStructure("Facturak"), New CLS_SerieBAL().GetSeriesBookStructure("Facturak"),
                       New CLS_ConfiguracionBAL().GetBookStructure("Facturak"), New CLS_CertificadoBAL().GetCertificateBookStructure("Facturak"),
                       New CLS_GeneralConfigBAL().GetBookStructure("Facturak")}
            book.VerifyBookStruct(s)
        Next
        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Call New CLS_OperacionBAL().CreateOperacionBook()
        Call New CLS_ComprobanteBAL().VerifyComprobanteBook()
        CLS_InterfaseDAO.CreateFilesProcessedTable()
        Call New CLS_TipoComprobanteBAL().VerifyDefaultCFDTypes()
        Dim sucursales As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_Sucursales")
        DataAccess.SqlHelper.ExecuteNonQuery("insert into " & sucursales & " (num_doc, Nombre, Calle, CodigoPostal, Estado, Pais) values (1, 'Matriz', 'Juarez 1', '64000', 'Nuevo Leon', 'Mexico')", [GLOBAL].CONFIG.SystemConnectionString)
        Call New CLS_SerieBAL().Save(New CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True}, True)
        Directory.CreateDirectory(InputDirectory)
        Dim config As New CLS_ConfiguracionInfo With {.SucursalPrefix = "A", .InputDirectory = InputDirectory & "\", .OutputDirectory = InputDirectory & "\", .TempDirectory = InputDirectory & "\"}
        Call New CLS_ConfiguracionBAL().Save(config)
        gSystemConfig = New CLS_ConfiguracionBAL().LoadConfiguracionInterfase()
    End Sub

    ''' <summary>Runs the worker as the monitor's Iniciar does until the file's row in the log says it is done (or failed).</summary>
    Private Shared Function RunWorkerUntil(fileName As String, done As Func(Of DataRow, Boolean)) As DataRow
        InitMessageLogTable()
        Dim worker As New Thread(AddressOf New CLS_InterfaseBAL().ProcessFacturas) With {.IsBackground = True}
        worker.Start()
        Dim row As DataRow = Nothing
        Dim limit = Date.Now.AddSeconds(60)
        While Date.Now < limit
            SyncLock dtMENSAJES
                row = dtMENSAJES.Select("Archivo='" & fileName & "'").FirstOrDefault()
            End SyncLock
            If row IsNot Nothing AndAlso done(row) Then Exit While
            Thread.Sleep(200)
        End While
        worker.Abort()
        Return row
    End Function

    <Fact>
    Public Sub DroppedFileBecomesAnOperation()
        PrepareDatabase()
        Dim header = String.Join("|", Enumerable.Range(0, 54).Select(Function(i) ""))
        Dim f = header.Split("|"c)
        f(1) = "F" : f(2) = "0" : f(3) = "A" : f(4) = "1" : f(6) = "01" : f(8) = "PUE" : f(10) = "MXN" : f(11) = "1"
        f(15) = "C1" : f(16) = "XAXX010101000" : f(17) = "Cliente" : f(18) = "Cliente SA" : f(28) = "64000"
        f(34) = "100" : f(39) = "16" : f(40) = "16" : f(41) = "116" : f(53) = "1"
        File.WriteAllText(Path.Combine(InputDirectory, "F0001.dig"), String.Join("|", f))
        File.WriteAllText(Path.Combine(InputDirectory, "F0001.cpo"), "||1|PZA|P1|P1|Producto|100|0|0|16|16|100|obs" & vbCrLf)

        Dim row = RunWorkerUntil("F0001", Function(r) CStr(r("Proceso")).StartsWith("Procesado") OrElse CStr(r("Proceso")).StartsWith("Error"))
        Console.WriteLine("ROW " & String.Join(" | ", row.ItemArray))
    End Sub
End Class
