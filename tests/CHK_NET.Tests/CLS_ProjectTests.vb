Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

''' <summary>
''' The project jobs of the business layer (023) against the SQL Server stand-in (127.0.0.1,1433; started by .ci/run),
''' each on three databases of its own. One class: both set the global CONFIG.
''' </summary>
<Collection("CONFIG")>
Public Class CLS_ProjectTests
    Friend Shared Function NewDatabases() As String()
        Dim suffix = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim names = {"EBOOK_" & suffix, "PASSWORDS_" & suffix, "ESTUDER_" & suffix}
        Using cn As New SqlConnection("Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog=master")
            cn.Open()
            For Each n In names
                Using cmd As New SqlCommand("CREATE DATABASE " & n, cn) : cmd.ExecuteNonQuery() : End Using
            Next
        End Using
        Return names
    End Function

    ' The project check that choosing a project runs (xCNC180010.SelectProject) goes through its 14 steps for a
    ' Lorvavex.sys written as README shows: it lays out the passwords and Estuder databases and stores the product version row.
    <Fact>
    Public Sub VerifiesTheThreeDatabasesOfAConfiguration()
        Dim names = NewDatabases()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "chknet_" & names(0))).FullName
        IO.File.WriteAllText(IO.Path.Combine(dir, "Lorvavex.sys"), "<Lorvavex><Config><Server>127.0.0.1,1433</Server><Username>sa</Username><Password>sa</Password>" &
            $"<DbSystem>{names(0)}</DbSystem><DbPass>{names(1)}</DbPass><DbEstuder>{names(2)}</DbEstuder></Config></Lorvavex>")
        Dim config As New BusinessLayer.CLS_Config99("Lorvavex", dir)

        Dim project As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
        Assert.True(project.VerifyProjectDatabases(config))
        Assert.Equal(14, project.Step)
        Assert.Equal(0, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from USUARIOS", config.PassConnectionString)))
        Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from PRODUCT_INFO", config.EstuderConnectionString)))
    End Sub

    ' Creating a project lays out its databases, then asks the licence service for the project's Id; the licence
    ' stand-in refuses, so creation fails there and the product version is never written.
    <Fact>
    Public Sub ProjectCreationStopsWhenTheLicenceServiceRefuses()
        Dim names = NewDatabases()
        Dim info As New CLS_ProjectInfo With {.Name = "Prueba", .EbookServer = "127.0.0.1,1433", .EbookUser = "sa", .EbookPassword = "sa", .EbookDatabase = names(0),
            .PasswordServer = "127.0.0.1,1433", .PasswordUser = "sa", .PasswordPassword = "sa", .PasswordDatabase = names(1),
            .EstuderServer = "127.0.0.1,1433", .EstuderUser = "sa", .EstuderPassword = "sa", .EstuderDatabase = names(2)}
        Dim pass = DataAccess.SqlHelper.BuildSQLConnectionString("127.0.0.1,1433", "sa", "sa", names(1))
        Call New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().PassDatabaseVerification(pass)
        DataAccess.SqlHelper.ExecuteNonQuery("insert into USUARIOS (CVE_ENC, LOGIN, PASSWORD) values (1, 'LORVAVEX', 'x')", pass)

        Dim project As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() project.CreateProject(Nothing, info, False, False, False,
            New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy, False))
        Assert.StartsWith("CLS_Project.CreateProject: El servicio de licencias", ex.Message)
        Assert.Equal(0, info.Id)
        Assert.Equal(0, CInt(DataAccess.SqlHelper.ExecuteScalar("select count(*) from PRODUCT_INFO", [GLOBAL].CONFIG.EstuderConnectionString)))
    End Sub
End Class
