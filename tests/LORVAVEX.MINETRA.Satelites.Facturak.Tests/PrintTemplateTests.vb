Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA

''' <summary>The print templates' book as the setup makes it, against the SQL Server stand-in (a database per test).</summary>
Public Class PrintTemplateTests
    ''' <summary>
    ''' A template saved as the templates' designer saves it (xFEC710011: description, type, file name, layout) is
    ''' found by its description with its layout, and saving it again by its id changes the same one.
    ''' </summary>
    <Fact>
    Public Sub TemplateIsSavedAndFoundByItsDescription()
        Dim name As String = "FacturakLib_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Dim cs As String = Server & name
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "test"}
        Dim bal As New CLS_PrintTemplateBAL With {.ConnectionString = cs}
        Call New CLS_Book(cs).CreateBook(bal.GetPrintTemplatesBookStructure("Facturak"))
        bal.AlterTableFieldTemplate()

        Dim template As New CLS_PrintTemplateInfo With {.Descripcion = "Plantilla1", .ReportType = "Rptx", .ReportName = "Report1.repx", .Report = "<XtraReportsLayout />"}
        Dim id = bal.Save(template)
        Assert.True(id > 0)
        Dim found = bal.FindBy(New CLS_PrintTemplateInfo With {.Descripcion = "Plantilla1"})
        Assert.Single(found)
        Assert.Equal(id, found(0).Id)
        Assert.Equal("Rptx", found(0).ReportType)
        Assert.Equal("<XtraReportsLayout />", found(0).Report)

        template.ReportName = "Report2.repx"
        Assert.Equal(id, bal.Save(template))
        Assert.Equal("Report2.repx", bal.GetPrintTemplatesTable().Rows.Cast(Of DataRow).Single()("ReportName"))
    End Sub

    ''' <summary>
    ''' The payroll receipts' report as the Zalrevik setup makes it on every start (CLS_ReciboBAL.GetOrCreateDefaultFormatPrint):
    ''' a run after its .rpt file is attached keeps that file.
    ''' </summary>
    <Fact>
    Public Sub ReceiptsReportKeepsItsAttachedFileWhenTheSetupRunsAgain()
        Dim name As String = "FacturakLib_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        [GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = Server & name}
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "test"}
        Dim recibos As New Satelites.Facturak.Business.CLS_ReciboBAL
        Dim id As Integer = recibos.GetOrCreateDefaultFormatPrint()
        Dim files As New CLS_FileAttach
        Dim rpt = files.GetFileAttach("dbCONF_REPORTES", id, True)
        rpt.FileData = New Byte() {1, 2, 3}
        files.Save(rpt)

        Assert.Equal(id, recibos.GetOrCreateDefaultFormatPrint())
        Assert.Equal(New Byte() {1, 2, 3}, files.GetFileData(rpt.Id))
    End Sub
End Class
