Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace BusinessLayer
    ''' <summary>
    ''' Sends an issued Carta Porte voucher to Facturak (general setting "Enviar a Facturak"): the voucher and its operation
    ''' are copied, column by column, into the invoice and operation books of the Facturak project the settings name.
    ''' </summary>
    Public Class CLS_InterfaseFacturak_BAL
        ''' <summary>Returns the imported invoice's result, or 0 when sending to Facturak is off.</summary>
        Public Function ImportInvoiceToFacturak(ComprobanteBookId As Integer, ComprobanteId As Integer) As Integer
            Dim config = New CLS_GeneralConfig_BAL().GetGeneralConfig()
            If config Is Nothing OrElse Not config.EnviarAFacturak Then Return 0
            Dim FacturakConnectionString As String = GetProjectConnectionString(config.FacturakProjectId)
            Dim dal As New CLS_InterfaseFacturak_DAL
            Dim source As DataSet = dal.GetInvoiceFromCartaPorte(ComprobanteBookId, ComprobanteId)
            Dim target As DataSet = dal.GetInvoiceTablesFromFacturak(source, FacturakConnectionString)
            For i = 0 To 2
                For Each row As DataRow In source.Tables(i).Rows
                    Dim copy = target.Tables(i).NewRow()
                    For Each col As DataColumn In target.Tables(i).Columns
                        If source.Tables(i).Columns.Contains(col.ColumnName) Then copy(col.ColumnName) = row(col.ColumnName)
                    Next
                    target.Tables(i).Rows.Add(copy)
                Next
            Next
            Return dal.ImportInvoiceToFacturak(target, FacturakConnectionString)
        End Function

        ''' <summary>The eBook database of the licence's project with that id.</summary>
        Private Shared Function GetProjectConnectionString(ProjectId As Integer) As String
            Dim project As New CLS_Project
            For Each row As DataRow In project.GetProjectsTable(LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial).Rows
                Dim info = project.GetEntityObject(row)
                If info.Id = ProjectId Then Return project.GetConnectionStringsObject(info).SystemConnectionString
            Next
            Throw New Exception(String.Format("No se encontró el proyecto de Facturak {0}.", ProjectId))
        End Function
    End Class
End Namespace
