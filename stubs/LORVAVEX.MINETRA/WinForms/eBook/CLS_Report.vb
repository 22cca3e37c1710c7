' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.eBook.CLS_Report: runs a registered report (dbReport) with
' its parameter values, given in the order of its questions (dbReportQuestion), and shows it or exports it to PDF. A Crystal
' report opens its stored .rpt with the values and its SQL statement's rows as data; any other report shows its SQL rows.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CrystalDecisions.CrystalReports.Engine

Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class CLS_Report
        Public Property ConnectionString As String = ""

        ''' <summary>Opens the .rpt file with the given parameter values (name -> value).</summary>
        Public Shared Function LoadRPT(filePath As String, parameters As Hashtable, Optional connectionString As String = "") As ReportDocument
            Return CLS_ReportBAL.LoadRPT(filePath, parameters, connectionString)
        End Function

        ''' <summary>Runs report reportId with the values (one a question, in order; the user answers the questions left over) and
        ''' shows it. documentId is the book document the report is run from (0: none).</summary>
        Public Sub PerformReport(reportId As Integer, values As ArrayList, documentId As Integer)
            Dim report = New CLS_ReportBAL With {.ConnectionString = ConnectionString}.GetReport(reportId)
            If report Is Nothing Then Throw New Exception(String.Format("No existe el reporte {0}.", reportId))
            Dim parameters = Answer(report, values, True)
            If parameters Is Nothing Then Return
            Using f As New Form With {.Text = If(report.Description <> "", report.Description, report.Name), .Size = New Size(900, 600), .StartPosition = FormStartPosition.CenterScreen}
                If IsCrystal(report) Then
                    f.Controls.Add(New CrystalDecisions.Windows.Forms.CrystalReportViewer With {.Dock = DockStyle.Fill, .ReportSource = Build(report, parameters)})
                Else
                    f.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .DataSource = Rows(report, parameters)})
                End If
                f.ShowDialog()
            End Using
        End Sub

        ''' <summary>Runs the report of this name with the values and writes it as a PDF into the folder (its name and the values
        ''' make the file's name).</summary>
        Public Sub ExportReportToPDF(reportName As String, values As ArrayList, folder As String)
            Dim report = New CLS_ReportBAL With {.ConnectionString = ConnectionString}.GetReport(reportName)
            If report Is Nothing Then Throw New Exception(String.Format("No existe el reporte {0}.", reportName))
            Dim parameters = Answer(report, values, False)
            Dim doc = If(IsCrystal(report), Build(report, parameters), New ReportDocument())
            If Not IsCrystal(report) Then doc.SetDataSource(Rows(report, parameters))
            Dim name = String.Join("_", {report.Name}.Concat(If(values, New ArrayList).Cast(Of Object)().Select(Function(v) Convert.ToString(v))))
            For Each c In IO.Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            doc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, IO.Path.Combine(folder, name & ".pdf"))
        End Sub

        Private Shared Function IsCrystal(report As CLS_ReportInfo) As Boolean
            Return {CLS_ReportInfo.eReportType.CrystalReport, CLS_ReportInfo.eReportType.CRYSTAL_REPORT, CLS_ReportInfo.eReportType.ReporteCristal}.Contains(report.ReportType) OrElse report.fileData <> ""
        End Function

        ' The questions' names with the values in order; the questions left without a value are asked (when ask) or keep their
        ' default. Nothing when the user cancels.
        Private Function Answer(report As CLS_ReportInfo, values As ArrayList, ask As Boolean) As Hashtable
            Dim questions = QuestionsOf(report.Id)
            Dim result As New Hashtable(StringComparer.OrdinalIgnoreCase)
            Dim open As New List(Of CLS_ReportQuestionInfo)
            For i = 0 To questions.Count - 1
                If values IsNot Nothing AndAlso i < values.Count Then
                    result(questions(i).FilterName) = values(i)
                Else
                    open.Add(questions(i))
                End If
            Next
            If open.Count = 0 Then Return result
            If ask Then
                Using dlg As New Forms.xEBR230013 With {.Text = "Ingresar los datos solicitados", .ReportQuestions = open}
                    If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
                    For Each kv As DictionaryEntry In dlg.GetAnswers()
                        result(kv.Key) = kv.Value
                    Next
                End Using
            Else
                open.ForEach(Sub(q) result(q.FilterName) = q.DefaultValue)
            End If
            Return result
        End Function

        Private Function QuestionsOf(reportId As Integer) As List(Of CLS_ReportQuestionInfo)
            If Not TableExists("dbReportQuestion", ConnectionString) Then Return New List(Of CLS_ReportQuestionInfo)
            Return Load(Of CLS_ReportQuestionInfo)("dbReportQuestion", "ReportId = @p0", ConnectionString, reportId).OrderBy(Function(q) q.Id).ToList()
        End Function

        Private Function Build(report As CLS_ReportInfo, parameters As Hashtable) As ReportDocument
            Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "MinetraReports")
            IO.Directory.CreateDirectory(dir)
            Dim path = New CLS_ReportBAL With {.ConnectionString = ConnectionString}.GetRPTFilePath(dir, report.Id)
            If path = "" Then Throw New Exception(String.Format("El reporte {0} no tiene archivo.", report.Name))
            Dim doc = LoadRPT(path, parameters, ConnectionString)
            Dim data = Rows(report, parameters)
            If data IsNot Nothing Then doc.SetDataSource(data)
            Return doc
        End Function

        ' The report's rows: its SQL statement with the parameters bound by name, or its stored procedure when the statement is
        ' one name. Nothing when the report has no statement.
        Private Function Rows(report As CLS_ReportInfo, parameters As Hashtable) As DataTable
            Dim sql = If(report.SQLStatement, "").Trim()
            If sql = "" Then Return Nothing
            If Not sql.Contains(" ") Then Return New CLS_ReportBAL With {.ConnectionString = ConnectionString}.GetReportTableFromStoredProcedure(report, parameters)
            Dim dt As New DataTable(report.Name)
            Using cn As New SqlConnection(Cs(ConnectionString)), cmd As New SqlCommand(sql, cn)
                For Each k As String In parameters.Keys
                    Dim n = If(k.StartsWith("@"), k, "@" & k)
                    If sql.IndexOf(n, StringComparison.OrdinalIgnoreCase) >= 0 Then cmd.Parameters.AddWithValue(n, If(parameters(k), DBNull.Value))
                Next
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>The answers of the report's questions (variables): each question's name with the value at its position in
        ''' values, or its default value when values has none. canContinue turns False when a mandatory question is left without
        ''' a value (the report can't run); owner is the window that would ask the user, unused when every value is given.</summary>
        Public Function LoadReportAnswers(owner As Object, variables As List(Of CLS_ReportQuestionInfo), values As ArrayList, ByRef canContinue As Boolean) As Hashtable
            Dim result As New Hashtable(StringComparer.OrdinalIgnoreCase)
            canContinue = True
            If variables Is Nothing Then Return result
            For i = 0 To variables.Count - 1
                Dim q = variables(i)
                Dim value As Object = If(values IsNot Nothing AndAlso i < values.Count, values(i), q.DefaultValue)
                If (value Is Nothing OrElse Convert.ToString(value) = "") AndAlso String.Equals(q.Obligatorio, "S", StringComparison.OrdinalIgnoreCase) Then canContinue = False
                result(q.FilterName) = value
            Next
            Return result
        End Function
    End Class
End Namespace
