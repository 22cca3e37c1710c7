' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ContabilidadElectronicaSINFbal:
' the accounting module's (SINF) link to the Zalrevik project that holds the received CFDI: the project's id (a program variable),
' its eBook connection string (from the project configuration) and the record of a UUID in its master book gMaestra.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ContabilidadElectronicaSINFbal
        Public Property ConnectionString As String = ""

        ''' <summary>The Zalrevik project's id (variable SINF/ContabilidadElectronica/IdProyectoZalrevik), 0 when it is not set.</summary>
        Public Function GetIdZalrevikProject() As Integer
            Dim v = New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}.GetProjectVariable("SINF", "ContabilidadElectronica", "IdProyectoZalrevik")
            Return If(v Is Nothing, 0, CInt(v.NumeroValue))
        End Function

        ''' <summary>The eBook connection string of the project, "" when the configuration does not hold that project.</summary>
        Public Function GetStringConexionZalrevik(projectId As Integer) As String
            If projectId <= 0 Then Return ""
            Dim bal As New Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim project = bal.GetProjectFromSys(projectId)
            Return If(project Is Nothing, "", bal.GetConnectionStringsObject(project).SystemConnectionString)
        End Function

        ''' <summary>NUM_DOC of the live record of the UUID in the Zalrevik project's book gMaestra, 0 when there is none.</summary>
        Public Function IdGudardata(uuid As String, zalrevikConnectionString As String) As Integer
            Dim tbl = New CLS_Book(zalrevikConnectionString).GetBook("gMaestra")?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return 0
            Dim id = Scalar(String.Format("select max(NUM_DOC) from {0} where NUM_DOC > 0 and UUID = @p0", tbl), zalrevikConnectionString, If(uuid, ""))
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function
    End Class
End Namespace
