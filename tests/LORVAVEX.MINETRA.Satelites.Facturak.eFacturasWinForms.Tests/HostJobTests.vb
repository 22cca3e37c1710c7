Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

' The outside host's job through CLS_Execute (003): "login password option" and the configuration folder, against the
' SQL Server stand-in (127.0.0.1,1433).
Public Class HostJobTests
    Private Shared Function NewFolder() As String
        Dim server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog="
        Dim name = "efw_host_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Using cn As New SqlConnection(server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Using cn As New SqlConnection(server & name), cmd As New SqlCommand("CREATE TABLE USUARIOS (CVE_ENC int, LOGIN varchar(50), PASSWORD varchar(50), NOMBRE varchar(100), INICPW varchar(10), EMAIL varchar(100), GROUPID int, CVEPUESS int, PERMISOS varchar(200)); INSERT INTO USUARIOS VALUES (1, 'ana', 'secreta', 'Ana', 'AN', '', 1, 1, '11111111111111111111')", cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Dim folder = Path.Combine(Path.GetTempPath(), name)
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "Lorvavex.sys"), String.Format("<Lorvavex><Config><Server>127.0.0.1,1433</Server><Username>sa</Username><Password>sa</Password><DbSystem>{0}</DbSystem><DbPass>{0}</DbPass><DbEstuder>{0}</DbEstuder></Config></Lorvavex>", name))
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        Return folder
    End Function

    ' A wrong password gets the login's refusal, and no screen opens.
    <Fact>
    Public Sub WrongPassword_IsRefused()
        Dim folder = NewFolder()
        Dim r = CType(New CLS_Execute().ExecuteOption("", "ana mala AD", folder), CLS_ServerZeroClient.Response)
        Assert.False(r.OK)
        Assert.Contains("El usuario especificado no existe", r.Description)
    End Sub

    ' Option AD (certificates) opens xFEC230011 for the user who logged in; the response is OK once it closes.
    <Fact>
    Public Sub OptionAD_OpensTheCertificatesScreen()
        Dim folder = NewFolder()
        Dim opened As String = Nothing
        ' The screen opens modally: every form this thread shows is closed at the next idle; the first one is recorded.
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f.Visible AndAlso Not f.InvokeRequired Then
                                                 If opened Is Nothing Then opened = f.GetType().Name
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Dim r = CType(New CLS_Execute().ExecuteOption("", "ana secreta AD", folder), CLS_ServerZeroClient.Response)
            Assert.True(r.OK, r.Description)
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        Assert.Equal("xFEC230011", opened)
        Assert.Equal("ana", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login)
    End Sub
End Class
