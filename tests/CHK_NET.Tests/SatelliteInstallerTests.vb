Imports LORVAVEX.MINETRA.WinForms.Chk_Net
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore

<Collection("CONFIG")>
Public Class SatelliteInstallerTests
    ' An installed add-on is recorded for the updater under this folder's installation of the licence; installing it
    ' again replaces its version and files. SATProcess is kept as its process and its service.
    <Fact>
    Public Sub InstalledAddOnIsRecordedForTheUpdater()
        Dim License = Guid.NewGuid().ToString("N")
        LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("Lorvavex") With {.LicenseSerial = License, .ProjectName = "Mi Proyecto", .ProjectCode = "7"}
        Dim Info = Function(v As String) New ProductsService.CLS_InstalacionInfo With {.Version = v, .Archivos = {New ProductsService.CLS_ArchivoInfo With {.Nombre = "SATProcess.exe", .Version = v}}}
        Dim p As New Classes.CLS_SatelliteInstaller.CLS_Processes
        p.GenerateMinetraUpdaterXml("SATProcess", Info("1.0"))
        p.GenerateMinetraUpdaterXml("SATProcess", Info("1.1"))
        Dim Instance = New Business.Persistence.Instances(License).Deserialize().Single()
        Assert.Equal("Mi-Proyecto_7", Instance.NameInstallation)
        Dim M = Instance.Modules.Single()
        Assert.Equal({"1.1", "1.1"}, {M.Version, M.Files.Single().Version})
        Assert.Equal(New Enums.ExecutableType() {Enums.ExecutableType.Process, Enums.ExecutableType.Service}, M.Executables.Select(Function(x) x.ExecutableType).ToArray())
    End Sub
End Class
