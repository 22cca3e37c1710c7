' Finds invoices whose cancellation state in the system differs from the state returned by the SAT
' status lookup, and records them in the FalsosCancelados table for an eBook records report.
' RunProcess drives the run: it creates the table, which also loads the configured years, and the
' report definition, then validates input and asks for confirmation. It then walks all years, one
' year or one month. VerifyAll and VerifyByYear fan out to VerifyByMonth, which checks each
' voucher and upserts mismatches by UUID. The splash form, counter and totalComprobantes are
' shared across these calls, so progress covers the whole run.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraScheduler
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Security
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.BarElements
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.Tools
Imports LORVAVEX.PROCNASA.BusinessLogic
Imports LORVAVEX.PROCNASA.CoreFoundation
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Framework
Imports LORVAVEX.PROCNASA.GLOBAL
Public Class CLS_FalsosCancelados
    ''' <summary>
    ''' One wait form serves the whole run; VerifyByMonth shows it and FinishSplash or RunProcess
    ''' closes and disposes it.
    ''' </summary>
    Dim splash As DevExpress.XtraSplashScreen.SplashScreenManager = New DevExpress.XtraSplashScreen.SplashScreenManager(CType(Nothing, Form), GetType(WinForms.WaitForm1), False, False)
    Public processAllCfdis As Boolean = False
    Dim dtComprobantes As DataTable
    Dim discremanciaSistema As ArrayList
    Dim yearsConfigured As ArrayList
    ''' <summary>
    ''' Id of the eBook report opened at the end of RunProcess; set only by GetOrCreateReport.
    ''' </summary>
    Dim reportId As Integer
    ''' <summary>
    ''' Denominator for the progress percentage, computed before verification starts, so the
    ''' percentage spans every month of the run.
    ''' </summary>
    Dim totalComprobantes As Integer
    ''' <summary>
    ''' Never reset between months, so it counts rows across the whole run rather than per month.
    ''' </summary>
    Dim counter As Integer = 0

    ''' <summary>
    ''' Integer arguments compared to Nothing are compared to 0. Year 0 with month 0 processes every
    ''' configured year, month 1-12 processes one month, and month 0 with a nonzero year processes a
    ''' whole year.
    ''' </summary>
    Public Sub RunProcess(year As Integer, month As Integer)
        Try
            ' Must run before the year check, because it is what fills yearsConfigured.
            CreateTableIfNoTExist()
            GetOrCreateReport()
            '!Validamos el mes que ingreso el usuario
            If month < 0 OrElse month > 12 Then
                MessageBox.Show("Mes incorrecto", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            '!Validamos el año que ingreso el usuario
            If yearsConfigured Is Nothing OrElse yearsConfigured.Count = 0 Then
                MessageBox.Show("No hay años configurados", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' A nonzero year must fall between 2018 and the highest configured year; e.g. with
            ' years up to 2024, 2025 is rejected and the message says less than 2025.
            If (year <> Nothing AndAlso year < 2018) OrElse year > CInt(yearsConfigured(yearsConfigured.Count - 1)) Then
                MessageBox.Show($"El año debe ser mayor a 2017 y menor a {CInt(yearsConfigured(yearsConfigured.Count - 1)) + 1}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If (year = Nothing AndAlso month = Nothing) Then
                '!Procesar todos los comprobantes de cada año y mes, a partir del 2018
                If MessageBox.Show("Se procesara todos los comprobantes apartir del año 2018. ¿Confirma que desea ejecutar el proceso?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    VerifyAll()
                    FinishSplash()
                    MessageBox.Show("Termino proceso correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Return
                End If
            ElseIf month > 0 Then
                '!Procesar todos comprobantes por mes
                If MessageBox.Show($"Se procesara todos los comprobantes del Mes: {month} del Año: {year}. ¿Confirma que desea ejecutar el proceso?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    totalComprobantes = GetNumCfdis(year, month)
                    VerifyByMonth(year, month)
                    FinishSplash()
                    MessageBox.Show($"Termino proceso de Mes: {month} de Año: {year} correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Return
                End If
            Else
                '!Procesar todos los comprobantes por año y mes
                If MessageBox.Show($"Se procesara todos los comprobantes del año {year}. ¿Confirma que desea ejecutar el proceso?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    totalComprobantes = GetNumCfdis(year)
                    VerifyByYear(year)
                    FinishSplash()
                    MessageBox.Show($"Termino proceso de Año: {year} correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Return
                End If
            End If
            ' Reached only after a confirmed run; each No answer returns before the report is
            ' opened.
            Dim eBookBo As WinForms.eBook.CLS_Report = New WinForms.eBook.CLS_Report()
            eBookBo.PerformReport(reportId, New ArrayList, 0)
        Catch ex As Exception
            If splash.IsSplashFormVisible Then
                splash.CloseWaitForm()
            End If
            splash.Dispose()
            MessageBox.Show($"RunProcess: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If splash.IsSplashFormVisible Then
                splash.CloseWaitForm()
            End If
            splash.Dispose()
        End Try
    End Sub

    Private Sub FinishSplash()
        splash.SetWaitFormDescription("Progreso: 100%")
        If splash.IsSplashFormVisible Then
            splash.CloseWaitForm()
        End If
        splash.Dispose()
    End Sub

    ''' <summary>
    ''' Loads yearsConfigured before issuing the conditional CREATE TABLE, so the years are
    ''' available even if the table already exists.
    ''' </summary>
    Private Sub CreateTableIfNoTExist()
        Try
            Dim SbSQL As System.Text.StringBuilder = New System.Text.StringBuilder
            SbSQL.AppendLine("If Not exists(select * from sysobjects where name='FalsosCancelados' and xtype='U')")
            SbSQL.AppendLine("begin")
            SbSQL.AppendLine("    create table FalsosCancelados (")
            SbSQL.AppendLine("    id int IDENTITY(1,1),")
            SbSQL.AppendLine("    Anio nvarchar(64) Not null,")
            SbSQL.AppendLine("    Mes nvarchar(64) Not null,")
            SbSQL.AppendLine("    Procesado bit Not null,")
            SbSQL.AppendLine("    ReceptorRFC nvarchar(100) null,")
            SbSQL.AppendLine("    ReceptorRazonSocial nvarchar(500) null,")
            SbSQL.AppendLine("    FolioSeries nvarchar(100) not null,")
            SbSQL.AppendLine("    FolioNumbers nvarchar(100) not null,")
            SbSQL.AppendLine("    UUID nvarchar(100) not null,")
            SbSQL.AppendLine("    EstatusSistema nvarchar(100) not null,")
            SbSQL.AppendLine("    EstatusSAT nvarchar(100) not null,")
            SbSQL.AppendLine("    Mensaje nvarchar(500) not null")
            SbSQL.AppendLine("    )")
            SbSQL.AppendLine("END")
            yearsConfigured = GetYearsConfigured()
            SqlHelper.ExecuteNonQuery(SbSQL.ToString, CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw New Exception($"CreateTableIfNoTExist: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' The report's name, description, type and query are rewritten every time, but they are saved
    ''' only when ActualizarPorChk is set; reportId is then the saved id, or the stored Id when it
    ''' is positive, and otherwise keeps its previous value.
    ''' </summary>
    Public Sub GetOrCreateReport()
        Try
            Dim eBookBO As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim NAME_REPORT = "FalsosCanceladosCfdis"
            Dim eBookReport As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = eBookBO.GetReport(NAME_REPORT)

            '! Siempre creamos o actualizamos el reporte de acuerdo a los cambios
            If eBookReport Is Nothing OrElse eBookReport.Id <= 0 Then
                eBookReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            eBookReport.Name = NAME_REPORT
            eBookReport.Description = "Reporte que muestra los comprobantes que en el sistema estan cancelados y el SAT los tiene vigente."
            eBookReport.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Records
            eBookReport.SQLStatement = "SELECT * FROM FalsosCancelados"
            If eBookReport.ActualizarPorChk Then
                reportId = eBookBO.Save(eBookReport, Nothing)
            End If
            If eBookReport.Id > 0 Then
                reportId = eBookReport.Id
            End If
        Catch ex As Exception
            Throw New Exception($"GetOrCreateReport: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Parses the stored CFDI XML into a DataSet and reads the total from the first row of the
    ''' first inferred table. It passes that total with both RFCs and the UUID to the status lookup.
    ''' Any parse or lookup error is rethrown with this method's name.
    ''' </summary>
    Private Function ValidateEstatusOnSAT(m_ComprobanteInfo As CLS_ComprobanteInfo) As EntityObjects.CLS_CfdiStatusInfo
        Dim result As EntityObjects.CLS_CfdiStatusInfo = Nothing
        Try
            Dim xml As New Xml.XmlDocument
            Dim ds As DataSet = New DataSet
            Dim comNodeReader As Xml.XmlNodeReader
            xml.LoadXml(m_ComprobanteInfo.CFDXML)

            comNodeReader = New Xml.XmlNodeReader(xml)
            ds.ReadXml(comNodeReader)

            Dim dtConceptos As New DataTable
            Dim Total As Decimal = CDec(ds.Tables(0).Rows(0)("total").ToString)


            result = BusinessLayer.CLS_ComprobanteBAL.GetCfdiStatus(m_ComprobanteInfo.EmisorRFC, m_ComprobanteInfo.ReceptorRfc, Total, m_ComprobanteInfo.UUID)
        Catch ex As Exception
            Throw New Exception($"ValidateEstatusOnSAT: {ex.Message}")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, e.g. a'b becomes a''b;
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.ToString().Replace("'", "''")
    End Function

    '*Verificar por mes y año
    Public Sub VerifyByMonth(year As Integer, month As Integer)
        ' Reset on every month.
        discremanciaSistema = New ArrayList
        Try
            If Not splash.IsSplashFormVisible Then
                splash.ShowWaitForm()
            End If
            splash.SetWaitFormCaption($"Mes: {month} de Año: {year}")
            splash.SetWaitFormDescription("Obteniendo comprobantes")
            ' The loop below reads dtComprobantes, which this call is expected to fill for the
            ' given month.
            GetComprobantesPorMes(year, month)
            If dtComprobantes IsNot Nothing AndAlso dtComprobantes.Rows.Count > 0 Then
                For i As Integer = 0 To dtComprobantes.Rows.Count - 1
                    counter += 1
                    ' The book key and document number identify the voucher to load; rows without
                    ' a stored voucher (Nothing or Id 0) are skipped but still counted for
                    ' progress.
                    Dim CVE_BLOQ = CStr(dtComprobantes.Rows(i)("CVE_BLOQ"))
                    Dim num_doc = CStr(dtComprobantes.Rows(i)("num_doc"))
                    Dim comprobanteBo As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL
                    Dim m_ComprobanteInfo As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
                    m_ComprobanteInfo = comprobanteBo.GetComprobanteByBookIdNum_Doc(num_doc, CVE_BLOQ)
                    If m_ComprobanteInfo IsNot Nothing AndAlso m_ComprobanteInfo.Id > 0 Then
                        Dim result As EntityObjects.CLS_CfdiStatusInfo = ValidateEstatusOnSAT(m_ComprobanteInfo)
                        If result IsNot Nothing Then
                            Dim SbSQL As System.Text.StringBuilder = New System.Text.StringBuilder
                            Dim msg As String = String.Empty
                            ' The two checks exclude each other through IsCancelled, so at most
                            ' one message is set; when both states agree the message stays empty
                            ' and nothing is written.
                            If m_ComprobanteInfo.IsCancelled AndAlso result.Estado = "Vigente" Then
                                msg = "Cancelado en el sistema pero Vigente en el SAT"
                            End If
                            If Not m_ComprobanteInfo.IsCancelled AndAlso result.Estado = "Cancelado" Then
                                msg = "Vigente en el sistema pero Cancelado en el SAT"
                            End If
                            If Not String.IsNullOrEmpty(msg) Then
                                ' Upsert keyed by UUID: the first mismatch inserts a row with
                                ' year, month and Procesado = 1; later runs update only the status
                                ' columns and message, keeping the original year and month.
                                SbSQL.AppendLine($"If Not exists(select * from FalsosCancelados where UUID ='{SqlText(m_ComprobanteInfo.UUID)}')")
                                SbSQL.AppendLine($"BEGIN INSERT INTO FalsosCancelados VALUES ('{year}', '{month}', 1, '{SqlText(m_ComprobanteInfo.ReceptorRfc)}', '{SqlText(m_ComprobanteInfo.ReceptorName)}', '{SqlText(m_ComprobanteInfo.FolioSeries)}', '{SqlText(m_ComprobanteInfo.FolioNumber)}', '{SqlText(m_ComprobanteInfo.UUID)}', '{If(m_ComprobanteInfo.IsCancelled, "Cancelado", "Vigente")}', '{SqlText(result.Estado)}', '{msg}')")
                                SbSQL.AppendLine($"END ELSE BEGIN UPDATE FalsosCancelados SET EstatusSistema = '{If(m_ComprobanteInfo.IsCancelled, "Cancelado", "Vigente")}', EstatusSAT = '{SqlText(result.Estado)}', Mensaje = '{msg}' WHERE UUID = '{SqlText(m_ComprobanteInfo.UUID)}' END")
                                SqlHelper.ExecuteNonQuery(SbSQL.ToString, CONFIG.SystemConnectionString)
                            End If
                        End If

                    End If

                    ' Example: 30 rows done of 120 gives 25%.
                    Dim percent As Integer = CInt((counter * 100) / totalComprobantes)
                    splash.SetWaitFormDescription($"Progreso [{percent}%] : {counter} de {totalComprobantes}")
                Next
            End If
        Catch ex As Exception
            Throw New Exception($"VerifyByMonth: {ex.Message}")
        End Try
    End Sub
    '*Verificar solo por año
    Public Sub VerifyByYear(year As Integer)
        Try
            ' Only recalculated when the caller did not already set the total, as RunProcess and
            ' VerifyAll do.
            If totalComprobantes <= 0 Then
                totalComprobantes = GetNumCfdis(year)
            End If
            For i As Integer = 1 To 12
                VerifyByMonth(year, i)
            Next
        Catch ex As Exception
            Throw New Exception($"VerifyByYear: {ex.Message}")
        End Try
    End Sub
    '*Verificar todos los años registrados en la tabla de años de eBook
    Public Sub VerifyAll()
        Try
            ' Sums counts for every configured year first, so the progress total covers the whole
            ' multi-year run before any year is processed.
            For Each year As String In yearsConfigured
                totalComprobantes += GetNumCfdis(year)
            Next
            For Each year As String In yearsConfigured
                ' Each year string is converted implicitly to the Integer parameter.
                VerifyByYear(year)
            Next
        Catch ex As Exception
            Throw New Exception($"VerifyAll: {ex.Message}")
        End Try
    End Sub
    Private Function GetYearsConfigured() As ArrayList
        Dim result As ArrayList = Nothing
        Try
            Dim SbSQL As System.Text.StringBuilder = New System.Text.StringBuilder
            SbSQL.AppendLine("DECLARE @AllYears TABLE([year] INT)")
            ' REPLACE removes the prefix and SUBSTRING from position 0 with length 5 keeps the
            ' first four characters, e.g. eFact_Cfds202103 becomes 202103, then 2021. DISTINCT
            ' collapses the monthly books into one row per year.
            SbSQL.AppendLine("INSERT INTO @AllYears SELECT DISTINCT CAST(SUBSTRING( REPLACE( des_bloq,'eFact_Cfds',''), 0,5) AS INT) AS YEARS")
            SbSQL.AppendLine("FROM dbconf_bloq")
            ' Excludes the base book, which has no year suffix, and inactive books.
            SbSQL.AppendLine("WHERE des_bloq LIKE 'eFact_Cfds%' AND estatus = 'A' AND des_bloq <> 'eFact_Cfds'")
            ' Ordered by year, so the "last configured year" used as the upper bound is the
            ' highest one.
            SbSQL.AppendLine("SELECT * FROM @AllYears WHERE [year] > 2017 ORDER BY [year]")
            Dim dtYears As DataTable = SqlHelper.ExecuteDatatable(SbSQL.ToString, CONFIG.SystemConnectionString)
            If dtYears IsNot Nothing AndAlso dtYears.Rows.Count > 0 Then
                result = New ArrayList
                For Each row As DataRow In dtYears.Rows
                    result.Add(row("year"))
                Next
            End If
        Catch ex As Exception
            Throw New Exception($"GetYearsConfigured: {ex.Message}")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds dynamic SQL of the form SELECT (SELECT COUNT(*) FROM DBENCn) + ... AS TOTAL and
    ''' executes it. The name of each book is BookName plus the year plus a two-digit month, e.g.
    ''' 2021 and 3 give BookName &amp; "202103". The book key n comes from its active dbCONF_BLOQ
    ''' entry and must match a DBMAESTRA table.
    ''' </summary>
    Private Function GetNumCfdis(year As Integer, Optional month As Integer = 0) As Integer
        Dim result As Integer
        Try
            Dim SbSQL As System.Text.StringBuilder = New System.Text.StringBuilder
            Dim book As String
            SbSQL.AppendLine("DECLARE @SQL AS NVARCHAR(MAX)")
            SbSQL.AppendLine("SET @SQL = 'SELECT' +")
            If month <> 0 Then
                book = $"{CLS_ComprobanteDAO.BookName}{year}{IIf(month < 10, "0" + month.ToString, month.ToString)}"
                ' If the book has no active entry, the lookup is NULL and that term counts as 0.
                SbSQL.AppendLine($"ISNULL('(SELECT COUNT(*) FROM '+(SELECT TAB_ENC FROM DBMAESTRA WHERE TAB_ENC = 'DBENC' + CAST((select CVE_BLOQ from dbCONF_BLOQ where (des_bloq='{book}')and(estatus='A')) AS NVARCHAR (50)))+')', ' 0 ') + ")
            Else
                ' Without a month, all twelve monthly counts are joined with + inside the
                ' generated SELECT, and no + follows the twelfth term.
                For i As Integer = 1 To 12
                    book = $"{CLS_ComprobanteDAO.BookName}{year}{IIf(i < 10, "0" + i.ToString, i.ToString)}"
                    SbSQL.AppendLine($"ISNULL('(SELECT COUNT(*) FROM '+(SELECT TAB_ENC FROM DBMAESTRA WHERE TAB_ENC = 'DBENC' + CAST((select CVE_BLOQ from dbCONF_BLOQ where (des_bloq='{book}')and(estatus='A')) AS NVARCHAR (50)))+')', ' 0 ') + ' {IIf(i < 12, "+", "")} ' + ")
                Next
            End If
            SbSQL.AppendLine("'AS TOTAL'")
            SbSQL.AppendLine("EXEC (@SQL)")
            ' The scalar result is converted implicitly to Integer.
            result = SqlHelper.ExecuteScalar(SbSQL.ToString, CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw New Exception($"GetNumCfdis: {ex.Message}")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Runs CheckFields on the main book, the received book and every month book of each year in
    ''' yearsConfigured, which must already be loaded by CreateTableIfNoTExist. Only the last result
    ''' is returned, and 0 is returned after an error.
    ''' </summary>
    Public Function CheckFieldsAllYears() As Integer
        Try
            If Not splash.IsSplashFormVisible Then
                splash.ShowWaitForm()
            End If
            splash.SetWaitFormCaption("Verificación de tablas")
            Dim month As String
            Dim book As String
            Dim eBookReport As New CLS_ComprobanteDAO
            Dim result As Integer
            splash.SetWaitFormDescription("Verificando book de comprobantes principal")
            book = $"{CLS_ComprobanteDAO.BookName}"
            result = eBookReport.CheckFields(book)
            splash.SetWaitFormDescription("Verificando book de comprobantes recibidos")
            book = "eFact_ReceivedCFD"
            result = eBookReport.CheckFields(book)

            For Each year As String In yearsConfigured
                For i As Integer = 1 To 12
                    month = IIf(i < 10, "0" + i.ToString, i.ToString)
                    book = $"{CLS_ComprobanteDAO.BookName}{year}{month}"
                    splash.SetWaitFormDescription($"Verificando book: {book}")
                    result = eBookReport.CheckFields(book)
                Next
            Next
            Return result
        Catch ex As Exception
            If splash.IsSplashFormVisible Then
                splash.CloseWaitForm()
            End If
            splash.Dispose()
            MessageBox.Show($"CheckFieldsAllYears: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If splash.IsSplashFormVisible Then
                splash.CloseWaitForm()
            End If
            splash.Dispose()
        End Try
    End Function
End Class
