' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ContabilidadElectronicaSINFbal:
' what the electronic accounting (SINF) reads of the document archive (Zalrevik): its project, its database and a document's id there.
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ContabilidadElectronicaSINFbal
        Public Property ConnectionString As String = ""

        ''' <summary>The archive's project id of the invoicing module's general settings, 0 when none is set.</summary>
        Public Function GetIdZalrevikProject() As Integer
            Dim conf = New Facturak.CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}.LoadGeneralConfiguracion()
            If conf Is Nothing OrElse Not IsNumeric(conf.IdZalrevikProject) Then Return 0
            Return CInt(conf.IdZalrevikProject)
        End Function

        ''' <summary>The connection string of the archive project's database, read from the licence service; "" when the project
        ''' can't be had.</summary>
        Public Function GetStringConexionZalrevik(idProject As Integer) As String
            If idProject <= 0 Then Return ""
            Dim license As New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            license.LicenseServiceActive()
            Dim project = license.GetProject(idProject)
            If project Is Nothing Then Return ""
            Return SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
        End Function

        ''' <summary>The id (NUM_DOC) in the archive's master book gMaestra of the document with this UUID, 0 when it is not there.</summary>
        Public Function IdGudardata(uuid As String, connectionString As String) As Integer
            Dim tbl = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = connectionString}.GetHeaderTableName("gMaestra")
            If String.IsNullOrEmpty(tbl) Then Return 0
            Dim id = Scalar(String.Format("select top 1 NUM_DOC from {0} where NUM_DOC > 0 and UUID = @p0", tbl), connectionString, If(uuid, "").Trim())
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function
    End Class
End Namespace
