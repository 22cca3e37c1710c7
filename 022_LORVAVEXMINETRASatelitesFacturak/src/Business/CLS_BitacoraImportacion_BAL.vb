' Describes the import-log book and builds the stored report that lists its runs. GetBookStructure
' combines the book info with a template whose fields come from GetTemplateFields.
' GetOrCreateReporteBitacora takes the data layer's query, points it at the book's header table
' and saves it as a report with two mandatory date filters. Both paths rely on BookName being the
' name the data layer uses, so the report reads the same table the log is written to.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Business
''' <summary>
''' Business layer for the log of Zalrevik import runs (book BitacoraImportacion, written by
''' CLS_BitacoraImportacion_DAL): the book layout and the date-range report over it.
''' </summary>
Public Class CLS_BitacoraImportacion_BAL
#Region "Const"
    ''' <summary>
    ''' Taken from the data layer so the template and the report's table lookup use one name.
    ''' </summary>
    Public Const BookName As String = CLS_BitacoraImportacion_DAL.BookName
    Public Const TemplateVersion As String = "1.0.0.0"
    ''' <summary>Lookup key of the stored report.</summary>
    Public Const ReporteBitacora As String = "BitacoraImportacionZalrevik"
#End Region

#Region "Funciones para el Libro"
    ''' <summary>
    ''' Describes the book and its template for registration: one header field per column the data
    ''' layer writes.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Try
            Dim newBook As New CLS_BookInfo
            With newBook
                .Name = BookName
                .Description = "Bitacora de Importacion Zalrevik"
                .Status = CLS_BookInfo.eStatus.Active
            End With

            Dim NewTemplate As New CLS_Template
            With NewTemplate
                .Version = TemplateVersion
                .Description = BookName
                .Fields = GetTemplateFields()
            End With

            Return New CLS_BookStructure(AssemblyName, newBook, $"Book: {BookName}", NewTemplate)
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message is prefixed with the
            ' method name.
            Throw New Exception($"GetBookStructure: {ex.Message}")
        End Try
    End Function

    Public Shared Function GetTemplateFields() As CLS_Template_Field_Collection
        Dim Fields As New CLS_Template_Field_Collection
        ' Each row is name, caption, type and length; the length is text parsed by CInt, so it
        ' must stay a valid integer.
        Dim defs As String()() = {
            New String() {"FechaEjecucion", "Fecha Ejecucion", "FECHA", "50"},
            New String() {"FechaTerminacion", "Fecha Terminacion", "FECHA", "50"},
            New String() {"FechaInicio", "Fecha Inicio", "FECHA", "50"},
            New String() {"FechaFin", "Fecha Fin", "FECHA", "50"},
            New String() {"FechaCreacion", "Fecha Creación", "FECHA", "50"},
            New String() {"Archivo", "Archivo", "TEXTO", "800"},
            New String() {"RFCEmpresa", "RFCEmpresa", "TEXTO", "13"},
            New String() {"Status", "Estatus", "TEXTO", "50"},
            New String() {"Mensaje", "Mensaje", "TEXTO", "800"}}
        For i As Integer = 0 To defs.Length - 1
            ' Layout follows the row index: i=8 (Mensaje) gives TabIndex 32 and Coord_Y
            ' 5+26*8=213, so inserting a row shifts every field after it.
            Fields.Add(New CLS_Template_Fields With {
                .FieldName = defs(i)(0), .Description = defs(i)(1), .FieldType = defs(i)(2), .Length = CInt(defs(i)(3)),
                .SectionType = "E"c, .ActualizaChecka = True, .isMandatory = False,
                .TabIndex = 4 * i, .Coord_X = 5, .Coord_Y = 5 + 26 * i, .Width = 112})
        Next
        Return Fields
    End Function
#End Region

#Region "Generar Reportes"
    ''' <summary>
    ''' Finds the report by name, or builds a new one, with the runs executed between two dates.
    ''' </summary>
    Public Function GetOrCreateReporteBitacora() As Integer
        Dim ReportId As Integer = 0

        Dim maestra As New CLS_MAESTRA
        Dim SQLStatement As String = CLS_BitacoraImportacion_DAL.GetQueryBitacoraByExecute
        ' The query carries a "<Bitacora>" placeholder; replacing it with the book's physical
        ' header table name ties the report to where the runs are stored.
        SQLStatement = SQLStatement.Replace("<Bitacora>", maestra.GetHeaderTableName(BookName))

        Dim BalReport As New CLS_ReportBAL
        Dim ReportInfo As CLS_ReportInfo = BalReport.GetReport(ReporteBitacora)
        ' A report that is not found, or has an Id of 0 or less, is replaced by a fresh object; a
        ' found report is reused under the same name.
        If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
            ReportInfo = New CLS_ReportInfo
        End If

        ' Name, description, type and SQL are overwritten on every call, so an existing report
        ' picks up any change to the query.
        With ReportInfo
            .Name = ReporteBitacora
            .Description = "Bitacora de importaciones Zalrevik"
            .ReportType = CLS_ReportInfo.eReportType.Reporte
            .SQLStatement = SQLStatement
        End With

        Dim Lista As New List(Of CLS_ReportQuestionInfo)
        ' Both filters are mandatory and use "=", so the report cannot run without a start and an
        ' end date.
        Lista.Add(New CLS_ReportQuestionInfo With {.FilterName = "@FechaInicio", .FilterPrompt = "Fecha Inicio", .FieldType = "FECHA", .CompareOperator = "=", .Obligatorio = True})
        Lista.Add(New CLS_ReportQuestionInfo With {.FilterName = "@FechaFin", .FilterPrompt = "Fecha Fin", .FieldType = "FECHA", .CompareOperator = "=", .Obligatorio = True})

        ' Save runs only when ActualizarPorChk is set on the report object; otherwise nothing is
        ' written.
        If ReportInfo.ActualizarPorChk Then
            ReportId = BalReport.Save(ReportInfo, Lista)
        End If

        ' An existing report's Id takes precedence over Save's return. A new report with
        ' ActualizarPorChk off keeps Id 0, and the method returns 0.
        If ReportInfo.Id > 0 Then
            ReportId = ReportInfo.Id
        End If

        Return ReportId
    End Function
#End Region

End Class

End Namespace
