Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.PROCNASA

''' <summary>
''' The lib's jobs against the SQL Server stand-in (127.0.0.1,1433; started by .ci/run), each in a
''' database of its own.
''' </summary>
Public Class InvoiceControlTests
    Private Shared Function NewDatabase() As String
        Dim name As String = "FacturakLib_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master")
            cn.Open()
            Using cmd As New SqlCommand("CREATE DATABASE " & name, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return Server & name
    End Function

    ''' <summary>
    ''' Invoice control (the guard of the automatic XML/PDF sending): the table comes from the lib's
    ''' install script, a serie/folio is registered once per issuer, and marking it processed sticks.
    ''' </summary>
    <Fact>
    Public Sub RegistersAnInvoiceOnceAndMarksItProcessed()
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = NewDatabase()}
        CLS_InvoiceControlBAL.CreateInvoiceControlTable()
        Dim control As New CLS_InvoiceControlBAL

        Assert.True(control.Insert("A", "100", "AAA010101AAA"))
        Assert.False(control.Insert("A", "100", "AAA010101AAA"))
        Assert.True(control.Insert("A", "100", "BBB010101BBB"))
        control.SetAsProcessed("A", "100", "AAA010101AAA")

        Dim rows As DataTable = DataAccess.SqlHelper.ExecuteDatatable("select RFCEmisor, IsProcessed from dbInvoiceControl order by RFCEmisor", [GLOBAL].CONFIG.SystemConnectionString)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal("AAA010101AAA", rows.Rows(0)("RFCEmisor").ToString())
        Assert.True(Convert.ToBoolean(rows.Rows(0)("IsProcessed")))
    End Sub
End Class
