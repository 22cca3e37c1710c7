Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Public Class ProductsDLLTests
    ' The program folder's files are recorded for the updater each with its own file version, not the main program's.
    <Fact>
    Public Sub CurrentFilesAreRecordedWithTheirOwnVersion()
        Dim Exe = Windows.Forms.Application.ExecutablePath
        Try
            CLS_ProductsDLL.SaveCurrentDLLs()
            Dim Entry = CLS_ProductsDLL.LoadXML().Single(Function(x) x.NameSatelite = "Minetra" AndAlso x.NameDll = IO.Path.GetFileName(Exe))
            Assert.Equal(Diagnostics.FileVersionInfo.GetVersionInfo(Exe).FileVersion, Entry.VersionDll)
        Finally
            IO.File.Delete(CLS_ProductsDLL.filename)
        End Try
    End Sub
End Class
