Imports System.Data.SqlClient

' The Carta Porte books as its setup makes them (CLS_CHK_BAL.ExecuteAssemblyBookStructure, the structure Chk_Net's project
' check runs for the add-on) on the database Facturak's setup made (FacturakSetup), once for the test project and kept as a
' backup that each test restores under a name of its own.
Friend Module CartaPorteSetup
    Private ReadOnly Setup As New Lazy(Of String)(Function()
                                                       Dim name = FacturakDatabase()
                                                       Call New CartaPorteCore.BusinessLayer.CLS_CHK_BAL().ExecuteAssemblyBookStructure()
                                                       Master("BACKUP DATABASE " & name & " TO DISK = '" & name & "_cp.bak'")
                                                       Return name
                                                   End Function)

    ''' <summary>A copy of the database both setups ran on, of the test's own; the framework's configuration and user point at
    ''' it. Returns its connection string.</summary>
    Friend Function NewCartaPorteDatabase() As String
        Dim backup = Setup.Value & "_cp.bak"
        Dim name = "CartaPorte_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Master("RESTORE DATABASE " & name & " FROM DISK = '" & backup & "'")
        Use(name)
        Return Server & name
    End Function

    Private Sub Master(sql As String)
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand(sql, cn)
            cn.Open() : cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
