' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL (the members Carta Porte
' calls: finding a registered report, its questions).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Partial Public Class CLS_ReportBAL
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
