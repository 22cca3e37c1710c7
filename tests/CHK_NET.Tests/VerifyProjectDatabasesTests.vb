Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA

Public Class VerifyProjectDatabasesTests
    ' The project check that choosing a project runs (xCNC180010.SelectProject) goes through its 14 steps against the
    ' SQL Server stand-in (127.0.0.1,1433; started by .ci/run) for a Lorvavex.sys written as README shows: it lays out the
    ' passwords and Estuder databases and stores the product version row.
    <Fact>
    Public Sub VerifiesTheThreeDatabasesOfAConfiguration()
        Dim suffix = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim names = {"EBOOK_" & suffix, "PASSWORDS_" & suffix, "ESTUDER_" & suffix}
        Using cn As New SqlConnection("Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog=master")
            cn.Open()
            For Each n In names
                Using cmd As New SqlCommand("CREATE DATABASE " & n, cn) : cmd.ExecuteNonQuery() : End Using
            Next
        End Using
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "chknet_" & suffix)).FullName
        IO.File.WriteAllText(IO.Path.Combine(dir, "Lorvavex.sys"), "<Lorvavex><Config><Server>127.0.0.1,1433</Server><Username>sa</Username><Password>sa</Password>" &
            $"<DbSystem>{names(0)}</DbSystem><DbPass>{names(1)}</DbPass><DbEstuder>{names(2)}</DbEstuder></Config></Lorvavex>")
        Dim config As New BusinessLayer.CLS_Config99("Lorvavex", dir)

        Dim project As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
        Assert.True(project.VerifyProjectDatabases(config))
        Assert.Equal(14, project.Step)
        Assert.Equal(0, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from USUARIOS", config.PassConnectionString)))
        Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from PRODUCT_INFO", config.EstuderConnectionString)))
    End Sub
End Class
