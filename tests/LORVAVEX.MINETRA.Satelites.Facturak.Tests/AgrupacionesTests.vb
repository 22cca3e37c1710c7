Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.PROCNASA

''' <summary>The Zalrevik groupings against the SQL Server stand-in (a database per test).</summary>
Public Class AgrupacionesTests
    ''' <summary>
    ''' Every origin and voucher type gets one "Sin clasificar" group, found again by origin and type (as
    ''' CLS_IoXMLBAL files an imported CFDI), and filling the defaults again adds none.
    ''' </summary>
    <Fact>
    Public Sub DefaultGroupsAreMadeOnceAndFoundByOriginAndType()
        Dim name As String = "FacturakLib_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Dim cs As String = Server & name
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "test"}
        Dim bal As New CLS_AgrupacionesBAL With {.ConnectionString = cs}
        Call New CLS_Book(cs).CreateBook(bal.GetBookStructure("Facturak"))

        bal.FillDefaulDataBase()
        bal.FillDefaulDataBase()

        Assert.Equal(8, bal.GetAgreupacionesDefault().Count)
        Dim grupo = bal.GetAgrupacionSinClasificar("Proveedores", "egreso")
        Assert.Equal("Proveedores", grupo.Origen)
        Assert.Equal("egreso", grupo.TipoComprobante)
        Assert.NotEqual(grupo.Id, bal.GetAgrupacionSinClasificar("Clientes", "egreso").Id)
        Assert.Null(bal.GetAgrupacionSinClasificar("Proveedores", "nomina"))
    End Sub
End Class
