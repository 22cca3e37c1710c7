Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

''' <summary>
''' xCNC180010's Respaldo and xCNC260010's restore, through the calls they make, against the SQL Server stand-in
''' (127.0.0.1,1433; started by .ci/run), on three databases of its own.
''' </summary>
Public Class ProjectBackupTests
    ' Respaldo backs up the project's databases into the server's backup folder as <database>_<yyyyMMddHHmmss>.bak; the
    ' restore control brings them back from those files, and a table's rows changed in between are back, also for the
    ' connection the program still holds open on the database.
    <Fact>
    Public Sub ARestoredBackupBringsBackTheChangedRows()
        Dim Names = CLS_ProjectTests.NewDatabases()
        Dim Server = "127.0.0.1,1433"
        Dim Project As New CLS_ProjectInfo With {.Name = "Prueba", .EbookServer = Server, .EbookUser = "sa", .EbookPassword = "sa", .EbookDatabase = Names(0),
            .PasswordServer = Server, .PasswordUser = "sa", .PasswordPassword = "sa", .PasswordDatabase = Names(1),
            .EstuderServer = Server, .EstuderUser = "sa", .EstuderPassword = "sa", .EstuderDatabase = Names(2)}
        Dim ProjectBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        Dim Config = ProjectBAL.GetConnectionStringsObject(Project)
        SqlHelper.ExecuteNonQuery("create table CLIENTES (ID int, NOMBRE varchar(50)); insert into CLIENTES values (1, 'Uno')", Config.SystemConnectionString)

        Assert.True(ProjectBAL.BackupCanBeDone(Server, "sa", "sa", Names(0), Names(1), Names(2)))
        ' The files are named by the second the backup runs in: it starts early in a second.
        Do While Now.Millisecond > 200 : Threading.Thread.Sleep(10) : Loop
        Dim Stamp = Now.ToString("yyyyMMddHHmmss")
        ProjectBAL.BackupProject(Config)
        SqlHelper.ExecuteNonQuery("delete from CLIENTES; insert into CLIENTES values (2, 'Dos')", Config.SystemConnectionString)

        Using Restore As New LORVAVEX.MINETRA.WinForms.Common.Controls.RestoreProjectDatabaseXtraUserControl
            Restore.ServerTextEdit.Text = Server : Restore.UserNameTextEdit.Text = "sa" : Restore.PasswordTextEdit.Text = "sa"
            Restore.eBookDatabaseNameTextEdit.Text = Names(0) : Restore.eBookBackupTextEdit.Text = Names(0) & "_" & Stamp & ".bak"
            Restore.PassDatabaseNameTextEdit.Text = Names(1) : Restore.PassBackupTextEdit.Text = Names(1) & "_" & Stamp & ".bak"
            Restore.EstuderDatabaseNameTextEdit.Text = Names(2) : Restore.EstuderBackupTextEdit.Text = Names(2) & "_" & Stamp & ".bak"
            Assert.True(Restore.RestoreProjectDatabases())
        End Using
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("select count(*) from CLIENTES", Config.SystemConnectionString)))
        Assert.Equal("Uno", CStr(SqlHelper.ExecuteScalar("select NOMBRE from CLIENTES", Config.SystemConnectionString)))
    End Sub
End Class
