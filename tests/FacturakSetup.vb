Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA

' Facturak's books as its own setup makes them (option DC: AssemblyStructures.CLS_eFacturacion.ExecuteAssemblyBookStructure),
' made once per test project in a new project database on the SQL Server stand-in (127.0.0.1,1433) that holds only the users
' table (user ana), then a CFDI 4.0 configuration stored as the configuration screen stores it, and kept as a backup that a
' test wanting a database of its own restores under a new name. Shared by the test projects that need Facturak's books.
Friend Module FacturakSetup
    Friend Const Server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog="
    Private ReadOnly Setup As New Lazy(Of String)(AddressOf RunSetup)

    ''' <summary>The name of the database the setup ran on; the framework's configuration and user point at it.</summary>
    Friend Function FacturakDatabase() As String
        Use(Setup.Value)
        Return Setup.Value
    End Function

    ''' <summary>A copy of the database the setup ran on, of the test's own (restored from its backup); the framework's
    ''' configuration and user point at it and the lib's configuration is loaded from it.</summary>
    Friend Function NewFacturakDatabase() As String
        Dim name = "Facturak_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("RESTORE DATABASE " & name & " FROM DISK = '" & Setup.Value & ".bak'", cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Use(name)
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Return name
    End Function

    ''' <summary>A new project database holding only USUARIOS (ana / secreta), as a project's password database does.</summary>
    Friend Function NewProjectDatabase(prefix As String) As String
        Dim name = prefix & "_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Using cn As New SqlConnection(Server & name), cmd As New SqlCommand("CREATE TABLE USUARIOS (CVE_ENC int, LOGIN varchar(50), PASSWORD varchar(50), NOMBRE varchar(100), INICPW varchar(10), EMAIL varchar(100), GROUPID int, CVEPUESS int, PERMISOS varchar(200)); INSERT INTO USUARIOS VALUES (1, 'ana', 'secreta', 'Ana', 'AN', '', 1, 1, '11111111111111111111')", cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Return name
    End Function

    Friend Sub Use(name As String)
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = Server & name, .PassConnectionString = Server & name, .EstuderConnectionString = Server & name}
        [GLOBAL].gUsuario = New LORVAVEX.PROCNASA.Classes.CLS_USUARIO With {.Login = "ana"}
    End Sub

    Private Function RunSetup() As String
        Dim name = NewProjectDatabase("Facturak")
        Use(name)
        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion().ExecuteAssemblyBookStructure()
        Call New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_GeneralConfigDAO().Insert(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo With {.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40})
        LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("BACKUP DATABASE " & name & " TO DISK = '" & name & ".bak'", cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
        Return name
    End Function
End Module
