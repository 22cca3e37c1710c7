' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL: the reports a part
' registers (name, type, SQL) with their questions (filters), kept as rows of dbReport and dbReportQuestion.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_ReportBAL
        Private Const Reports As String = "dbReport"
        Private Const Questions As String = "dbReportQuestion"
        Public Property ConnectionString As String = ""

        Private Sub EnsureTables()
            Ensure(Reports, GetType(CLS_ReportInfo), "Id int not null primary key", ConnectionString)
            Ensure(Questions, GetType(CLS_ReportQuestionInfo), "ReportId int not null, Id int not null", ConnectionString)
        End Sub

        ''' <summary>The report of this name, Nothing when none is registered.</summary>
        Public Function GetReport(reportName As String) As CLS_ReportInfo
            EnsureTables()
            Return Load(Of CLS_ReportInfo)(Reports, "Name = @p0", ConnectionString, reportName).FirstOrDefault()
        End Function

        ''' <summary>The id of the report of this name, 0 when none is registered.</summary>
        Public Function GetId(reportName As String) As Integer
            Dim r = GetReport(reportName)
            Return If(r Is Nothing, 0, r.Id)
        End Function

        ''' <summary>Registers the report (replacing the one of the same name) with its questions; returns its id.</summary>
        Public Function Save(report As CLS_ReportInfo, filters As List(Of CLS_ReportQuestionInfo)) As Integer
            EnsureTables()
            If report.Id <= 0 Then report.Id = GetId(report.Name)
            Dim id = EntityRows.Save(Reports, report, ConnectionString)
            Exec(String.Format("delete from {0} where ReportId = @p0", Questions), ConnectionString, id)
            For i = 0 To If(filters Is Nothing, 0, filters.Count) - 1
                filters(i).Id = i + 1
                Insert(Questions, "ReportId, Id", {CObj(id), i + 1}, filters(i), ConnectionString)
            Next
            Return id
        End Function

        Public Function GetReport(reportId As Integer) As CLS_ReportInfo
            EnsureTables()
            Return Load(Of CLS_ReportInfo)(Reports, "Id = @p0", ConnectionString, reportId).FirstOrDefault()
        End Function

        ''' <summary>True when the report is a Crystal report.</summary>
        Public Function IsCrystalReport(reportId As Integer) As Boolean
            Dim r = GetReport(reportId)
            Return r IsNot Nothing AndAlso {CLS_ReportInfo.eReportType.CrystalReport, CLS_ReportInfo.eReportType.CRYSTAL_REPORT, CLS_ReportInfo.eReportType.ReporteCristal}.Contains(r.ReportType)
        End Function

        ''' <summary>Writes the report's stored .rpt file (fileData, Base64) into the directory; its path, "" when the report holds none.</summary>
        Public Function GetRPTFilePath(directory As String, reportId As Integer) As String
            Dim r = GetReport(reportId)
            If r Is Nothing OrElse String.IsNullOrEmpty(r.fileData) Then Return ""
            Dim path = IO.Path.Combine(directory, If(r.fileName <> "", IO.Path.GetFileName(r.fileName), r.Name & ".rpt"))
            IO.File.WriteAllBytes(path, Convert.FromBase64String(r.fileData))
            Return path
        End Function

        ''' <summary>Opens the .rpt file with the given parameter values (name -> value).</summary>
        Public Shared Function LoadRPT(filePath As String, parameters As Hashtable, Optional connectionString As String = "") As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim doc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            doc.Load(filePath)
            If parameters IsNot Nothing Then
                For Each k In parameters.Keys
                    doc.SetParameterValue(CStr(k), parameters(k))
                Next
            End If
            Return doc
        End Function

        ''' <summary>The rows the report's stored procedure (its SQLStatement) returns for these parameters (name -> value); Nothing
        ''' when there is no report.</summary>
        Public Function GetReportTableFromStoredProcedure(report As CLS_ReportInfo, parameters As Hashtable) As DataTable
            If report Is Nothing OrElse String.IsNullOrWhiteSpace(report.SQLStatement) Then Return Nothing
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(report.SQLStatement.Trim(), If(parameters, New Hashtable), BookDb.Cs(ConnectionString))
        End Function

        ''' <summary>The registered reports with the name of the filter (all of them when it has none).</summary>
        Public Function FindBy(filter As CLS_ReportInfo) As List(Of CLS_ReportInfo)
            EnsureTables()
            If filter Is Nothing OrElse String.IsNullOrEmpty(filter.Name) Then Return Load(Of CLS_ReportInfo)(Reports, "1 = 1", ConnectionString)
            Return Load(Of CLS_ReportInfo)(Reports, "Name = @p0", ConnectionString, filter.Name)
        End Function

        ''' <summary>The report's questions (its variables), in the order their values are given.</summary>
        Public Function GetReportVariables(reportId As Integer) As List(Of CLS_ReportQuestionInfo)
            EnsureTables()
            Return Load(Of CLS_ReportQuestionInfo)(Questions, "ReportId = @p0", ConnectionString, reportId).OrderBy(Function(q) q.Id).ToList()
        End Function
    End Class
End Namespace
