' Registers the invoicing reports and OLAP cubes in the eBOOK report catalog.
' CreateFacturakReports calls private Save functions in a fixed order. Each one looks up a report
' by name through CLS_ReportBAL.GetReport and fills a CLS_ReportInfo with SQL and prompt
' questions. When ActualizarPorChk is true it saves the report and attaches an embedded .rpt file
' under "dbCONF_REPORTES", keyed by the report id. The active-invoices report id then feeds
' SaveCube five times, and each cube is created only when no cube of that name exists. The four
' public signature-cycle builders substitute physical table names into resource SQL and create
' their report only if it is missing.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    Public Class CLS_BasicReportsBAL

        ''' <summary>
        ''' Used only as the Description of the invoice-consecutive report. That report is looked up
        ''' and stored under the Name "ConsecutivodeFacturas", so changing this text does not affect
        ''' lookup.
        ''' </summary>
        Public Shared ReadOnly REPORTNAME_INVOICE_CONSECUTIVE As String = "Consecutivo de facturas"
        ''' <summary>
        ''' These four constants are both the GetReport lookup key and the stored Name of the
        ''' signature-cycle reports. Renaming one means the old report is no longer found, and a
        ''' second report is created under the new name.
        ''' </summary>
        Public Const ReporteCicloFirmasRecibidas As String = "FirmasFacturasRecibidas"
        Public Const ReporteCicloFirmasGenerales As String = "FirmasFacturasGenerales"
        Public Const ReporteCicloFirmasFirmadas As String = "FirmasFacturasFirmadas"
        Public Const ReporteCicloFirmasPorFirmar As String = "FirmasFacturasPorFirmar"

        ''' <summary>
        ''' Runs every registration step in sequence. SaveBasicReportCFDsActvs must run before the
        ''' SaveCube calls because its returned id becomes each cube's ReportSourceId. The first
        ''' exception stops all later steps. The rethrown exception carries only the prefixed
        ''' message text.
        ''' </summary>
        Public Shared Sub CreateFacturakReports()
            ' Holds the active-invoices report id that is passed to SaveCube. SaveCube takes a
            ' String there, so the Integer is converted to text and back to a number inside
            ' SaveCube.
            Dim BookId As Integer
            Try
                'Alta/Update Reporte Consecutivo de facturas
                SaveInvoiceConsecutiveReport()

                ' Return values of these calls are discarded. Only the active-invoices id further
                ' down is kept for the cubes.
                SaveBasicReport()
                SaveBasicReportByClient()
                SaveBasicReportByClienteMayor()
                SaveBasicReportProdByClient()

                ' Before saving, these two steps also ask CLS_BasicReportsDAO to verify their
                ' stored procedures, but only when their report's ActualizarPorChk flag is set.
                SaveBasicReportGetResultFile()
                SaveBasicReportGetImportResult()

                'Alta/Update Reporte CFD: TODAS LAS FACTURAS ACTIVAS
                BookId = SaveBasicReportCFDsActvs()

                'Alta/Update CUBO1: CFDs activos por RFC Cliente
                SaveCube(CubeName.InvoicesByClient, BookId, CubeLayoutXmlFileName.InvoicesByClient)

                'Alta/Update CUBO2: CFDs activos por RFC Cliente Detallado
                SaveCube(CubeName.InvoicesByClientDetail, BookId, CubeLayoutXmlFileName.InvoicesByClientDetail)

                'Alta/Update CUBO3: CFDs activos por Serie / Cliente
                SaveCube(CubeName.InvoicesBySeriesClient, BookId, CubeLayoutXmlFileName.InvoicesBySeriesClient)

                'Alta/Update CUBO4: CFDs activos por Cliente / Mes
                SaveCube(CubeName.InvoicesByClientMonth, BookId, CubeLayoutXmlFileName.InvoicesByClientMonth)

                'Alta/Update CUBO5: CFDs activos por Año / Mes
                SaveCube(CubeName.InvoicesByYearMonth, BookId, CubeLayoutXmlFileName.InvoicesByYearMonth)
            Catch ex As Exception
                ' The method-name prefix lets console output show which wrapper caught the
                ' failure, including failures already prefixed by SaveCube.
                Dim msg As String = String.Format("CLS_BasicReportsBAL.CreateFacturakReports: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Upserts the "ConsecutivodeFacturas" report. It has two inclusive date prompts and SQL
        ''' from CLS_BasicReportsDAO. When saving is allowed it also attaches the
        ''' Rpt_Fctrk_ConsecutivoFacturas05 resource. Returns the report id, or 0 when the report
        ''' has no id and was not saved.
        ''' </summary>
        Private Shared Function SaveInvoiceConsecutiveReport() As Integer
            Dim BookId As Integer = 0

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' The lookup name must match the Name assigned below. If they differ, each run fails
            ' to find the stored report and works on a new object instead.
            Dim oReport As CLS_ReportInfo = bl.GetReport("ConsecutivodeFacturas")

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                ' A lookup result with Id 0 or less is treated as absent. The properties below are
                ' then set on a fresh object that has no stored id.
                oReport = New CLS_ReportInfo
            End If

            Dim SQLText As String = CLS_BasicReportsDAO.GetBasicReportInvoicesConsecutiveScript


            ' Name, Description, type and SQL are overwritten on the existing report too, so
            ' stored edits to these fields are replaced whenever it is saved.
            With oReport
                .Name = "ConsecutivodeFacturas"
                .Description = REPORTNAME_INVOICE_CONSECUTIVE
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText
                ' The question list is rebuilt from scratch on every run and handed to Save
                ' together with the report. No stored questions are read back here.
                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                'Primera pregunta
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                ' ">=" on the start date and "<=" on the end date make both ends of the chosen
                ' range inclusive.
                oQuestion.FilterName = "@FECHAINICIAL"
                oQuestion.FilterPrompt = "Fecha Inicial"
                oQuestion.FieldType = "FECHA"
                oQuestion.CompareOperator = ">="
                lstQues.Add(oQuestion)

                'Segunda pregunta
                Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion1.FilterName = "@FECHAFINAL"
                oQuestion1.FilterPrompt = "Fecha Final"
                oQuestion1.FieldType = "FECHA"
                oQuestion1.CompareOperator = "<="
                lstQues.Add(oQuestion1)

                ' Saving happens only when the report object's ActualizarPorChk flag is true.
                ' Otherwise an existing report is left as stored, and BookId stays 0 until the Id
                ' check below.
                If .ActualizarPorChk Then

                    BookId = bl.Save(oReport, lstQues)
                End If

                ' A positive Id on the report object takes precedence over Save's return value.
                ' For example, an existing report with Id 42 yields 42 whether or not Save ran. A
                ' new report that was not saved and has Id 0 yields 0.
                If .Id > 0 Then
                    BookId = .Id
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                ' The .rpt bytes come from the project's embedded resources. The FileName below is
                ' the name stored with the attachment.
                RptDataBin = My.Resources.Rpt_Fctrk_ConsecutivoFacturas05

                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                ' A fresh attachment object with no id is built on every run. This differs from
                ' SaveBasicReportProdByClient, which first checks for an existing attachment.
                Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                With oAttach
                    ' ProgramSec "dbCONF_REPORTES" together with IdSec set to the report id is
                    ' what ties the file to this report.
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = BookId
                    .AttachDate = Now
                    .FileName = "Rpt_Fctrk_ConsecutivoFacturas05.rpt"
                    .FileData = RptDataBin
                End With
                bl1.Save(oAttach)
            End If

            Return BookId
        End Function

        ''' <summary>
        ''' Same upsert pattern for the "GeneraTablaFactura" report. It uses the DAO's basic report
        ''' script, two date prompts and the Rpt_Fctrk_CFDsListado resource. Returns the report id,
        ''' or 0 when nothing has an id.
        ''' </summary>
        Private Shared Function SaveBasicReport() As Integer
            Dim BookId As Integer = 0

            Dim SQLText As String = CLS_BasicReportsDAO.GetBasicReportScript

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' The lookup key must stay equal to the Name set below, or every run would produce a
            ' new report.
            Dim oReport As CLS_ReportInfo = bl.GetReport("GeneraTablaFactura")

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = "GeneraTablaFactura"
                .Description = "Reporte principal de facturas generadas."
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText
                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                'Primera pregunta
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                ' Parameter names differ between reports here: this one uses @PINITIALDATE and
                ' @PFINALDATE rather than @FECHAINICIAL and @FECHAFINAL. Each report pairs with
                ' its own DAO script.
                oQuestion.FilterName = "@PINITIALDATE"
                oQuestion.FilterPrompt = "Fecha Inicial"
                oQuestion.FieldType = "FECHA"
                oQuestion.CompareOperator = ">="
                lstQues.Add(oQuestion)

                'Segunda pregunta
                Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion1.FilterName = "@PFINALDATE"
                oQuestion1.FilterPrompt = "Fecha Final"
                oQuestion1.FieldType = "FECHA"
                oQuestion1.CompareOperator = "<="
                lstQues.Add(oQuestion1)

                ' Without ActualizarPorChk, neither the report nor its questions are written.
                If .ActualizarPorChk Then

                    BookId = bl.Save(oReport, lstQues)
                End If

                ' The stored Id wins over Save's return value. BookId stays as Save returned it
                ' only when the object still has no positive Id.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                ' The embedded Rpt_Fctrk_CFDsListado resource is attached to the report id under
                ' "dbCONF_REPORTES".
                RptDataBin = My.Resources.Rpt_Fctrk_CFDsListado

                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                With oAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = BookId
                    .AttachDate = Now
                    .FileName = "Rpt_Fctrk_CFDsListado.rpt"
                    .FileData = RptDataBin
                End With
                bl1.Save(oAttach)
            End If

            Return BookId
        End Function

        'Reporte GeneraTablaFacturaClientes
        Private Shared Function SaveBasicReportByClient() As Integer
            ' Upserts "GeneraTablaFacturaClientes". It has the two inclusive date prompts plus a
            ' client RFC prompt backed by a help lookup, and attaches the
            ' Rpt_Fctrk_CFDsByClient_v1_1 resource. Returns the report id or 0.
            Dim BookId As Integer = 0

            Dim SQLText As String = CLS_BasicReportsDAO.GetBasicReportByClientScript

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' Lookup key and the Name below must stay identical.
            Dim oReport As CLS_ReportInfo = bl.GetReport("GeneraTablaFacturaClientes")

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = "GeneraTablaFacturaClientes"
                .Description = "Reporte de facturas por cliente"
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText
                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                'Primera pregunta
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@PINITIALDATE"
                oQuestion.FilterPrompt = "Fecha Inicial"
                oQuestion.FieldType = "FECHA"
                oQuestion.CompareOperator = ">="
                lstQues.Add(oQuestion)

                'Segunda pregunta
                Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion1.FilterName = "@PFINALDATE"
                oQuestion1.FilterPrompt = "Fecha Final"
                oQuestion1.FieldType = "FECHA"
                oQuestion1.CompareOperator = "<="
                lstQues.Add(oQuestion1)

                'Tercera pregunta
                Dim oQuestion2 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                ' Third prompt: an exact text match on the client RFC. The operator is written as
                ' "Igual a" here, while other reports in this class use "=".
                oQuestion2.FilterName = "@PRFCCLIENTE"
                oQuestion2.FilterPrompt = "RFC del Cliente"
                oQuestion2.FieldType = "TEXTO"
                oQuestion2.CompareOperator = "Igual a"

                'Se agrega Ayuda para facilitar la captura
                oQuestion2.HelpId = CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.GetOrCreateRFCHelp()
                ' GetOrCreateRFCHelp is evaluated on every run, before the ActualizarPorChk check,
                ' so the help lookup happens even when the report is not saved.
                lstQues.Add(oQuestion2)

                ' Report and its three questions are written only when the flag allows updating.
                If .ActualizarPorChk Then
                    BookId = bl.Save(oReport, lstQues)
                End If

                ' A positive stored Id overrides Save's return value.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                ' The embedded Rpt_Fctrk_CFDsByClient_v1_1 resource becomes the report's Crystal
                ' Reports file.
                RptDataBin = My.Resources.Rpt_Fctrk_CFDsByClient_v1_1

                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                With oAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = BookId
                    .AttachDate = Now
                    .FileName = "Rpt_Fctrk_CFDsByClient_v1_1.rpt"
                    .FileData = RptDataBin
                End With
                bl1.Save(oAttach)
            End If

            Return BookId
        End Function

        'Reporte GENERATABLAPRODUCTOXCLIENTES
        Private Shared Function SaveBasicReportProdByClient() As Integer
            ' Upserts "GENERATABLAPRODUCTOXCLIENTES" with date prompts @FECHA_I and @FECHA_F and
            ' an RFC prompt. Unlike the other report savers, it adds the .rpt attachment only when
            ' none is found for the report.
            Dim BookId As Integer = 0

            Dim SQLText As String = CLS_BasicReportsDAO.GetBasicReportProdByClientScript

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' Lookup key must equal the Name set below.
            Dim oReport As CLS_ReportInfo = bl.GetReport("GENERATABLAPRODUCTOXCLIENTES")

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = "GENERATABLAPRODUCTOXCLIENTES"
                .Description = "Reporte de productos por cliente"
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText
                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                'Primera pregunta
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                ' These reports use the short parameter names @FECHA_I, @FECHA_F and @RFC,
                ' matching this report's own DAO script.
                oQuestion.FilterName = "@FECHA_I"
                oQuestion.FilterPrompt = "Fecha Inicial"
                oQuestion.FieldType = "FECHA"
                oQuestion.CompareOperator = ">="
                lstQues.Add(oQuestion)

                'Segunda pregunta
                Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion1.FilterName = "@FECHA_F"
                oQuestion1.FilterPrompt = "Fecha Final"
                oQuestion1.FieldType = "FECHA"
                oQuestion1.CompareOperator = "<="
                lstQues.Add(oQuestion1)

                'Tercera pregunta
                Dim oQuestion2 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion2.FilterName = "@RFC"
                oQuestion2.FilterPrompt = "RFC del Cliente"
                oQuestion2.FieldType = "TEXTO"
                oQuestion2.CompareOperator = "Igual a"
                'Se agrega Ayuda para facilitar la captura
                oQuestion2.HelpId = CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.GetOrCreateRFCHelp()
                lstQues.Add(oQuestion2)

                ' Questions and report are persisted only with ActualizarPorChk set.
                If .ActualizarPorChk Then
                    BookId = bl.Save(oReport, lstQues)
                End If

                ' A positive stored Id overrides the value returned by Save.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                RptDataBin = My.Resources.Rpt_Fctrk_ProdByClient_01
                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                ' The existing attachment is looked up by ProgramSec and report id. The third
                ' argument is passed as True.
                Dim oAttach As eBOOK.EntityObjects.CLS_FileAttachInfo =
                        bl1.GetFileAttach("dbCONF_REPORTES", BookId, True)
                ' A new attachment is saved only when the lookup finds nothing with a positive Id.
                ' An existing file is kept as is, even if the embedded resource has changed.
                If oAttach Is Nothing OrElse oAttach.Id <= 0 Then
                    oAttach = New eBOOK.EntityObjects.CLS_FileAttachInfo
                    oAttach.ProgramSec = "dbCONF_REPORTES"
                    oAttach.IdSec = BookId
                    oAttach.AttachDate = Now
                    oAttach.FileName = "Rpt_Fctrk_ProdByClient_01.rpt"
                    oAttach.FileData = RptDataBin
                    bl1.Save(oAttach)
                End If
            End If

            Return BookId
        End Function

        ''' <summary>
        ''' Upserts "GeneraTablaFacturaClientesMayor" with the two inclusive date prompts and
        ''' attaches the Rpt_Fctrk_CFDsByClientMayor_v1_1 resource. Returns the report id or 0.
        ''' </summary>
        Private Shared Function SaveBasicReportByClienteMayor() As Integer
            Dim BookId As Integer = 0

            Dim SQLText As String = CLS_BasicReportsDAO.GetBasicReportByClienteMayorScript

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' Lookup key must match the Name assigned below.
            Dim oReport As CLS_ReportInfo = bl.GetReport("GeneraTablaFacturaClientesMayor")

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = "GeneraTablaFacturaClientesMayor"
                .Description = "Reporte de facturación de los clientes que más facturarón."
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText
                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                'Primera pregunta
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@PINITIALDATE"
                oQuestion.FilterPrompt = "Fecha Inicial"
                oQuestion.FieldType = "FECHA"
                oQuestion.CompareOperator = ">="
                lstQues.Add(oQuestion)

                'Segunda pregunta
                Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion1.FilterName = "@PFINALDATE"
                oQuestion1.FilterPrompt = "Fecha Final"
                oQuestion1.FieldType = "FECHA"
                oQuestion1.CompareOperator = "<="
                lstQues.Add(oQuestion1)

                ' Saved only when ActualizarPorChk is true on the report object.
                If .ActualizarPorChk Then
                    BookId = bl.Save(oReport, lstQues)
                End If

                ' The stored Id takes precedence over Save's result.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                ' Embedded Rpt_Fctrk_CFDsByClientMayor_v1_1 resource, attached to the report id.
                RptDataBin = My.Resources.Rpt_Fctrk_CFDsByClientMayor_v1_1

                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                With oAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = BookId
                    .AttachDate = Now
                    .FileName = "Rpt_Fctrk_CFDsByClientMayor_v1_1.rpt"
                    .FileData = RptDataBin
                End With
                bl1.Save(oAttach)
            End If

            Return BookId
        End Function

        ''' <summary>
        ''' Upserts "GetTodasFacturasStatusActivas" with two inclusive date prompts and attaches no
        ''' .rpt file. Its returned id is the data source for all five cubes created afterwards.
        ''' </summary>
        Private Shared Function SaveBasicReportCFDsActvs() As Integer
            Dim BookId As Integer = 0

            Dim SQLText As String = CLS_BasicReportsDAO.GetBasicReportCFDsActvs

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' Lookup key must match the Name set below. A mismatch would give the cubes a newly
            ' created report id on each run.
            Dim oReport As CLS_ReportInfo = bl.GetReport("GetTodasFacturasStatusActivas")

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = "GetTodasFacturasStatusActivas"
                .Description = "Reporte de las facturas activas."
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText
                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                'Primera pregunta
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@PINITIALDATE"
                oQuestion.FilterPrompt = "Fecha Inicial"
                oQuestion.FieldType = "FECHA"
                oQuestion.CompareOperator = ">="
                lstQues.Add(oQuestion)

                'Segunda pregunta
                Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion1.FilterName = "@PFINALDATE"
                oQuestion1.FilterPrompt = "Fecha Final"
                oQuestion1.FieldType = "FECHA"
                oQuestion1.CompareOperator = "<="
                lstQues.Add(oQuestion1)

                ' Skipped when ActualizarPorChk is false. A new, unsaved report then yields 0, and
                ' that 0 reaches SaveCube as the cubes' source id.
                If .ActualizarPorChk Then

                    BookId = bl.Save(oReport, lstQues)
                End If

                ' The stored Id has priority. For example, an existing report with Id 15 returns
                ' 15, and the cubes are then linked to report 15.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            Return BookId
        End Function


        ''' <summary>
        ''' Creates the named OLAP cube with its XML layout only if no cube with that name exists.
        ''' Existing cubes, including their source report and layout, are left untouched. Callers
        ''' ignore the result.
        ''' </summary>
        Private Shared Function SaveCube(ByVal CubeName As String, ByVal SourceId As String, ByVal XMLLayoutName As String) As Integer

            Try

                '*New Cubo:
                Dim nCube As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_OLAPCubeInfo
                ' This object serves only as a query-by-example filter with just Name set, so
                ' FindBy matches on the cube name.
                With nCube
                    .Name = CubeName
                End With

                Dim bl As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks.CLS_OLAPCube
                Dim lst As List(Of CLS_OLAPCubeInfo) = bl.FindBy(nCube)
                ' Creation happens only for a Nothing or empty result. Any match, however many,
                ' means the cube is skipped.
                If lst Is Nothing OrElse lst.Count <= 0 Then

                    Dim bookId As Integer = 0
                    '*Alta Cubo:
                    nCube = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_OLAPCubeInfo
                    With nCube
                        .Name = CubeName
                        .Description = CubeName
                        ' CInt converts the text id back to a number, so "15" becomes 15.
                        ' Non-numeric text throws, and the Catch below wraps it.
                        .ReportSourceId = CInt(SourceId)
                        .AllowExportExcel = True
                        .AllowPrintPreview = True
                        ' Save's return value becomes both the cube's Id and the IdSec of its
                        ' layout attachment.
                        bookId = bl.Save(nCube)
                        .Id = bookId

                    End With

                    '*Create Layout and save
                    Dim RptDataBin As Byte() = CLS_ReflectionDAO.LoadEmbeddedFileResource(XMLLayoutName)
                    ' Layout bytes are read from the embedded resource whose name equals the
                    ' CubeLayoutXmlFileName constant passed in.
                    Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                    Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                    With oAttach
                        ' ProgramSec "OlapCubeLayout" with IdSec set to the cube id links the
                        ' layout to the cube, just as "dbCONF_REPORTES" does for reports.
                        .ProgramSec = "OlapCubeLayout"
                        .IdSec = bookId
                        .AttachDate = Now
                        .FileName = XMLLayoutName
                        .FileData = RptDataBin
                    End With
                    bl1.Save(oAttach)

                End If

            Catch ex As Exception
                ' The prefix marks errors from cube creation. CreateFacturakReports then wraps
                ' this message again with its own prefix.
                Dim msg As String = String.Format("CLS_BasicReportsBAL.SaveCube: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' These names are both the FindBy key and the stored Name and Description of each cube.
        ''' Renaming one makes SaveCube create an additional cube on the next run.
        ''' </summary>
        Public Class CubeName
            Public Const InvoicesByClient As String = "FACTURAS X CLIENTE"
            Public Const InvoicesByClientDetail As String = "FACTURAS X CLIENTE DETALLADO"
            Public Const InvoicesBySeriesClient As String = "FACTURAS X SERIE - CLIENTE"
            Public Const InvoicesByClientMonth As String = "FACTURAS X CLIENTE - MES"
            Public Const InvoicesByYearMonth As String = "FACTURAS X ANIO-MES"
        End Class

        ''' <summary>
        ''' Each value must equal the name of an embedded XML resource, because SaveCube loads the
        ''' layout bytes by this name and stores it as the attachment's FileName.
        ''' </summary>
        Public Class CubeLayoutXmlFileName
            Public Const InvoicesByClient As String = "OlapCube_Fctrk_CFDxByClient_1.xml"
            Public Const InvoicesByClientDetail As String = "OlapCube_Fctrk_CFDxByClientDet_2.xml"
            Public Const InvoicesBySeriesClient As String = "OlapCube_Fctrk_CFDxBySerieClient_3.xml"
            Public Const InvoicesByClientMonth As String = "OlapCube_Fctrk_CFDxByClientMonth_4.xml"
            Public Const InvoicesByYearMonth As String = "OlapCube_Fctrk_CFDxByYearMonth_5.xml"
        End Class

        ''' <summary>
        ''' Builds the "FirmasFacturasRecibidas" report for a signature cycle. It substitutes
        ''' physical table names and the cycle id into resource SQL and creates the report only when
        ''' it is missing. If it exists, its id is returned and the SQL is not updated. For example,
        ''' a first call with IdCiclo 3 stores SQL containing 3, and a later call with 7 returns the
        ''' same id with the SQL still containing 3.
        ''' </summary>
        Public Function ReporteBaseFirmasDeFacturasRecibidas(ByVal IdCiclo As Integer) As Integer

            Dim BookId As Integer = 0

            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA
            ' GetHeaderTableName maps each logical catalog name to the table name that is placed
            ' into the SQL text.
            Dim ComprobantesRecibidos As String = maestra.GetHeaderTableName("eFact_ReceivedCFD")
            Dim FirmasDelDocumento As String = maestra.GetHeaderTableName("iFirmaDelDocumento")
            Dim TiposDeOperacion As String = maestra.GetHeaderTableName("eFact_OperType")
            Dim GruposFirmantes As String = maestra.GetHeaderTableName("iGruposFirmantes")

            Dim SQLText As String = My.Resources.FirmasDeFacturasRecibidas
            ' Replace swaps every occurrence of each literal placeholder in the resource SQL,
            ' matching case exactly.
            SQLText = SQLText.Replace("#ComprobantesRecibidos", ComprobantesRecibidos)
            SQLText = SQLText.Replace("#FirmasDelDocumento", FirmasDelDocumento)
            SQLText = SQLText.Replace("#TiposDeOperacion", TiposDeOperacion)
            SQLText = SQLText.Replace("#GruposFirmantes", GruposFirmantes)
            ' The cycle id is converted to text and written into the SQL. For example, 12 becomes
            ' "12". This resource uses the token "@IdCiclo", while the sibling methods use
            ' "@CICLO".
            SQLText = SQLText.Replace("@IdCiclo", IdCiclo)

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            Dim oReport As CLS_ReportInfo = bl.GetReport(ReporteCicloFirmasRecibidas)

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then

                oReport = New CLS_ReportInfo

                With oReport
                    .Name = ReporteCicloFirmasRecibidas
                    .Description = "Reporte básico de firmas de las facturas recibidas."
                    .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                    .SQLStatement = SQLText
                    Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                    'Primera pregunta
                    Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    ' Year and month stay as runtime prompts compared with "=", while the cycle id
                    ' has already been fixed in the SQL.
                    oQuestion.FilterName = "@ANIO"
                    oQuestion.FilterPrompt = "Año"
                    oQuestion.FieldType = "NUMERO"
                    oQuestion.CompareOperator = "="
                    lstQues.Add(oQuestion)

                    'Segunda pregunta
                    Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion1.FilterName = "@MES"
                    oQuestion1.FilterPrompt = "Numero Mes"
                    oQuestion1.FieldType = "NUMERO"
                    oQuestion1.CompareOperator = "="
                    lstQues.Add(oQuestion1)

                    ' Save runs here without an ActualizarPorChk check, because this branch is
                    ' reached only when no stored report was found.
                    BookId = bl.Save(oReport, lstQues)

                    ' The object's Id, if Save set one, overrides Save's return value.
                    If .Id > 0 Then
                        BookId = .Id
                    End If
                End With
            Else
                ' An existing report's id is returned as is, without comparing its SQL to the text
                ' just built.
                BookId = oReport.Id
            End If

            Return BookId

        End Function

        Public Function ReporteBaseFirmasDeFacturasRecibidasGenerales(ByVal IdCiclo As Integer) As Integer

            Dim BookId As Integer = 0

            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim ComprobantesRecibidos As String = maestra.GetHeaderTableName("eFact_ReceivedCFD")
            Dim FirmasDelDocumento As String = maestra.GetHeaderTableName("iFirmaDelDocumento")
            Dim GruposFirmantes As String = maestra.GetHeaderTableName("iGruposFirmantes")

            ' Literal placeholders in the FirmasDeFacturasGenerales resource are replaced by the
            ' physical table names resolved above.
            Dim SQLText As String = My.Resources.FirmasDeFacturasGenerales
            SQLText = SQLText.Replace("#ComprobantesRecibidos", ComprobantesRecibidos)
            SQLText = SQLText.Replace("#FirmasDelDocumento", FirmasDelDocumento)
            SQLText = SQLText.Replace("#GruposFirmantes", GruposFirmantes)
            ' The cycle id is written into the SQL as text. An existing report keeps the SQL from
            ' its first creation.
            SQLText = SQLText.Replace("@CICLO", IdCiclo)

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            Dim oReport As CLS_ReportInfo = bl.GetReport(ReporteCicloFirmasGenerales)

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then

                oReport = New CLS_ReportInfo

                With oReport
                    .Name = ReporteCicloFirmasGenerales
                    .Description = "Reporte básico CFD general de firmas."
                    .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                    .SQLStatement = SQLText
                    Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                    'Primera pregunta
                    Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion.FilterName = "@ANIO"
                    oQuestion.FilterPrompt = "Año"
                    oQuestion.FieldType = "NUMERO"
                    oQuestion.CompareOperator = "="
                    lstQues.Add(oQuestion)

                    'Segunda pregunta
                    Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion1.FilterName = "@MES"
                    oQuestion1.FilterPrompt = "Numero Mes"
                    oQuestion1.FieldType = "NUMERO"
                    oQuestion1.CompareOperator = "="
                    lstQues.Add(oQuestion1)

                    ' Save is unconditional in this branch, since only a missing report reaches
                    ' it.
                    BookId = bl.Save(oReport, lstQues)

                    If .Id > 0 Then
                        BookId = .Id
                    Else
                        BookId = BookId
                    End If
                End With
            Else
                ' The existing report's id is returned without touching the stored SQL.
                BookId = oReport.Id
            End If

            Return BookId

        End Function

        ''' <summary>
        ''' Create-if-missing builder for "FirmasFacturasFirmadas". It substitutes the
        ''' received-invoice, document-signature and signing-user table names plus the cycle id, and
        ''' adds a third prompt for initials.
        ''' </summary>
        Public Function ReporteBaseFirmasDeFacturasRecibidasFirmadas(ByVal IdCiclo As Integer) As Integer

            Dim BookId As Integer = 0

            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim ComprobantesRecibidos As String = maestra.GetHeaderTableName("eFact_ReceivedCFD")
            Dim FirmasDelDocumento As String = maestra.GetHeaderTableName("iFirmaDelDocumento")
            Dim GruposFirmantes As String = maestra.GetHeaderTableName("iGruposFirmantes")
            Dim UsuariosFirmantes As String = maestra.GetHeaderTableName("iUsuariosFirmantes")

            ' The resource SQL gets its three table placeholders and "@CICLO" replaced literally.
            Dim SQLText As String = My.Resources.FirmasDeFacturasFirmadas
            SQLText = SQLText.Replace("#ComprobantesRecibidos", ComprobantesRecibidos)
            SQLText = SQLText.Replace("#FirmasDelDocumento", FirmasDelDocumento)
            SQLText = SQLText.Replace("#UsuariosFirmantes", UsuariosFirmantes)
            SQLText = SQLText.Replace("@CICLO", IdCiclo)

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            Dim oReport As CLS_ReportInfo = bl.GetReport(ReporteCicloFirmasFirmadas)

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then

                oReport = New CLS_ReportInfo

                With oReport
                    .Name = ReporteCicloFirmasFirmadas
                    .Description = "Reporte básico CFD de firmas realizadas."
                    .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                    .SQLStatement = SQLText
                    Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                    'Primera pregunta
                    Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion.FilterName = "@ANIO"
                    oQuestion.FilterPrompt = "Año"
                    oQuestion.FieldType = "NUMERO"
                    oQuestion.CompareOperator = "="
                    lstQues.Add(oQuestion)

                    'Segunda pregunta
                    Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion1.FilterName = "@MES"
                    oQuestion1.FilterPrompt = "Numero Mes"
                    oQuestion1.FieldType = "NUMERO"
                    oQuestion1.CompareOperator = "="
                    lstQues.Add(oQuestion1)

                    'Tercera pregunta
                    Dim oQuestion2 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    ' Unlike the year and month prompts, the initials prompt is set with
                    ' EnvironmentVariable = 5 and SoloLectura = True.
                    oQuestion2.FilterName = "@INICIALES"
                    oQuestion2.FilterPrompt = "Iniciales"
                    oQuestion2.FieldType = "TEXTO"
                    oQuestion2.CompareOperator = "="
                    oQuestion2.EnvironmentVariable = 5
                    oQuestion2.SoloLectura = True
                    lstQues.Add(oQuestion2)

                    ' Save always runs here, because this branch only handles a report that was
                    ' not found.
                    BookId = bl.Save(oReport, lstQues)

                    If .Id > 0 Then
                        BookId = .Id
                    Else
                        BookId = BookId
                    End If
                End With
            Else
                ' An existing report keeps its original SQL and questions, and only its id is
                ' returned.
                BookId = oReport.Id
            End If

            Return BookId

        End Function

        ''' <summary>
        ''' Create-if-missing builder for "FirmasFacturasPorFirmar". It substitutes five table
        ''' names, including the cycle table, and the cycle id, and adds the same initials prompt as
        ''' the signed-invoices report.
        ''' </summary>
        Public Function ReporteBaseFirmasDeFacturasRecibidasPorRealizar(ByVal IdCiclo As Integer) As Integer

            Dim BookId As Integer = 0

            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim ComprobantesRecibidos As String = maestra.GetHeaderTableName("eFact_ReceivedCFD")
            Dim FirmasDelDocumento As String = maestra.GetHeaderTableName("iFirmaDelDocumento")
            Dim GruposFirmantes As String = maestra.GetHeaderTableName("iGruposFirmantes")
            Dim UsuariosFirmantes As String = maestra.GetHeaderTableName("iUsuariosFirmantes")
            Dim Ciclos As String = maestra.GetHeaderTableName("iCicloDeFirmas")

            ' The table placeholders are replaced before upper-casing, so they must match the
            ' resource text's original case.
            Dim SQLText As String = My.Resources.FirmasDeFacturasPorFirmar
            SQLText = SQLText.Replace("#ComprobantesRecibidos", ComprobantesRecibidos)
            SQLText = SQLText.Replace("#FirmasDelDocumento", FirmasDelDocumento)
            SQLText = SQLText.Replace("#GruposFirmantes", GruposFirmantes)
            SQLText = SQLText.Replace("#UsuariosFirmantes", UsuariosFirmantes)
            SQLText = SQLText.Replace("#Ciclos", Ciclos)
            ' Upper-casing happens before the cycle id is inserted, so "@ciclo" in any case is
            ' matched. The whole SQL text, including the table names just inserted and any quoted
            ' literals, is stored in upper case.
            SQLText = SQLText.ToUpper.Replace("@CICLO", IdCiclo)

            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            Dim oReport As CLS_ReportInfo = bl.GetReport(ReporteCicloFirmasPorFirmar)

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then

                oReport = New CLS_ReportInfo

                With oReport
                    .Name = ReporteCicloFirmasPorFirmar
                    .Description = "Reporte básico CFD de firmas por realizar."
                    .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                    .SQLStatement = SQLText
                    Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                    'Primera pregunta
                    Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion.FilterName = "@ANIO"
                    oQuestion.FilterPrompt = "Año"
                    oQuestion.FieldType = "NUMERO"
                    oQuestion.CompareOperator = "="
                    lstQues.Add(oQuestion)

                    'Segunda pregunta
                    Dim oQuestion1 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    oQuestion1.FilterName = "@MES"
                    oQuestion1.FilterPrompt = "Numero Mes"
                    oQuestion1.FieldType = "NUMERO"
                    oQuestion1.CompareOperator = "="
                    lstQues.Add(oQuestion1)

                    'Tercera pregunta
                    Dim oQuestion2 As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                    ' The initials prompt carries the same EnvironmentVariable and SoloLectura
                    ' settings as in the signed-invoices report.
                    oQuestion2.FilterName = "@INICIALES"
                    oQuestion2.FilterPrompt = "Iniciales"
                    oQuestion2.FieldType = "TEXTO"
                    oQuestion2.CompareOperator = "="
                    oQuestion2.EnvironmentVariable = 5
                    oQuestion2.SoloLectura = True
                    lstQues.Add(oQuestion2)

                    ' Save is unconditional in this branch, since only a report that was not found
                    ' reaches it.
                    BookId = bl.Save(oReport, lstQues)

                    If .Id > 0 Then
                        BookId = .Id
                    Else
                        BookId = BookId
                    End If
                End With
            Else
                ' For an existing report, only its id is returned, regardless of the IdCiclo
                ' passed.
                BookId = oReport.Id
            End If

            Return BookId

        End Function

        ''' <summary>
        ''' Delegates to a new CLS_BasicReportsDAO instance and returns its Boolean check result
        ''' unchanged.
        ''' </summary>
        Public Function VerifyGetCFDIProcedure() As Boolean
            Dim dao As New CLS_BasicReportsDAO
            Return dao.VerifyGetCFDIProcedure
        End Function

        ''' <summary>
        ''' Same delegation for the received-invoice procedure check.
        ''' </summary>
        Public Function VerifyGetCFDIRecibidoProcedure() As Boolean
            Dim dao As New CLS_BasicReportsDAO
            Return dao.VerifyGetCFDIRecibidoProcedure
        End Function


        ''' <summary>
        ''' Upserts "GetResultFileValidation". Its SQL is an inline EXEC of SP_Fctrk_GetResultFile
        ''' whose five parameter tokens match the five question FilterNames one for one. When saving
        ''' is allowed, the procedure is verified first and the Rpt_Fctrk_GetResultFile_v1_4
        ''' resource is attached.
        ''' </summary>
        Private Shared Function SaveBasicReportGetResultFile() As Integer
            Dim BookId As Integer = 0
            Dim reportName As String = "GetResultFileValidation"
            ' String.Format places the procedure name into the EXEC text, giving "EXEC
            ' SP_Fctrk_GetResultFile @RFCEMISOR, @UUID, @CERTIFICADO,@SUBTOTAL,@IVA".
            Dim SQLText As String = String.Format("EXEC {0} @RFCEMISOR, @UUID, @CERTIFICADO,@SUBTOTAL,@IVA", "SP_Fctrk_GetResultFile")


            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            ' The lookup key is the same variable assigned to Name below, so the two cannot drift
            ' apart.
            Dim oReport As CLS_ReportInfo = bl.GetReport(reportName)

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = reportName
                .Description = "Reporte de Acuse de Validación"
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText

                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                ' The oQuestion variable is reused, but each New creates a separate object, so the
                ' list holds five distinct questions. Adding without New would add the same object
                ' several times.
                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@RFCEMISOR"
                oQuestion.FilterPrompt = "EMISOR RFC"
                oQuestion.FieldType = "TEXTO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                oQuestion = New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@UUID"
                oQuestion.FilterPrompt = "UUID"
                oQuestion.FieldType = "TEXTO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                oQuestion = New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@CERTIFICADO"
                oQuestion.FilterPrompt = "CERTIFICADO"
                oQuestion.FieldType = "TEXTO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                oQuestion = New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                ' SUBTOTAL and IVA are numeric prompts, while the RFC, UUID and certificate
                ' prompts are text.
                oQuestion.FilterName = "@SUBTOTAL"
                oQuestion.FilterPrompt = "SUBTOTAL"
                oQuestion.FieldType = "NUMERO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                oQuestion = New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@IVA"
                oQuestion.FilterPrompt = "IVA"
                oQuestion.FieldType = "NUMERO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                ' The stored procedure check and the save happen only when updating is allowed.
                ' The procedure is verified before the report that calls it is saved.
                If .ActualizarPorChk Then
                    '*Primero Vrerificamos el SP y lo creamos si no existe
                    CLS_BasicReportsDAO.VerifiySPGetResultFile()
                    '*Después guardAmos el Reporte
                    BookId = bl.Save(oReport, lstQues)
                End If

                ' A positive stored Id overrides Save's return value.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                ' Embedded Rpt_Fctrk_GetResultFile_v1_4 resource, attached to the report id under
                ' "dbCONF_REPORTES".
                RptDataBin = My.Resources.Rpt_Fctrk_GetResultFile_v1_4

                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                With oAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = BookId
                    .AttachDate = Now
                    .FileName = "Rpt_Fctrk_GetResultFile_v1_4.rpt"
                    .FileData = RptDataBin
                End With
                bl1.Save(oAttach)
            End If

            Return BookId
        End Function

        ''' <summary>
        ''' Upserts "GetImportResultCFD" as an inline EXEC of SP_Fctrk_GetImportResult with RFC and
        ''' UUID text prompts. When saving is allowed, the procedure is verified first and the
        ''' Rpt_Fctrk_GetImportResult_v1_0 resource is attached.
        ''' </summary>
        Private Shared Function SaveBasicReportGetImportResult() As Integer
            Dim BookId As Integer = 0
            Dim reportName As String = "GetImportResultCFD"
            ' Produces "EXEC SP_Fctrk_GetImportResult @RFCEMISOR, @UUID". The two FilterNames
            ' below must keep these exact tokens.
            Dim SQLText As String = String.Format("EXEC {0} @RFCEMISOR, @UUID", "SP_Fctrk_GetImportResult")


            Dim bl As New eBOOK.BusinessLayer.CLS_ReportBAL
            Dim oReport As CLS_ReportInfo = bl.GetReport(reportName)

            '*Actualizar Reporte si existe.
            If oReport Is Nothing OrElse oReport.Id <= 0 Then
                oReport = New CLS_ReportInfo
            End If

            With oReport
                .Name = reportName
                .Description = "Reporte de Acuse de CFD Importados"
                .ReportType = CLS_ReportInfo.eReportType.eRT_QuestionsReport
                .SQLStatement = SQLText

                Dim lstQues As New List(Of CLS_ReportQuestionInfo)

                Dim oQuestion As New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@RFCEMISOR"
                oQuestion.FilterPrompt = "EMISOR RFC"
                oQuestion.FieldType = "TEXTO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                ' A new question object for the UUID, so the list holds two separate entries.
                oQuestion = New CoreFoundation.eBOOK.EntityObjects.CLS_ReportQuestionInfo
                oQuestion.FilterName = "@UUID"
                oQuestion.FilterPrompt = "UUID"
                oQuestion.FieldType = "TEXTO"
                oQuestion.CompareOperator = "="
                lstQues.Add(oQuestion)

                ' Procedure verification precedes the save, and both are skipped when
                ' ActualizarPorChk is false.
                If .ActualizarPorChk Then
                    '*Primero Vrerificamos el SP y lo creamos si no existe
                    CLS_BasicReportsDAO.VerifiySPGetImportResult()
                    '*Después guardAmos el Reporte
                    BookId = bl.Save(oReport, lstQues)
                End If

                ' A positive stored Id overrides Save's return value.
                If .Id > 0 Then
                    BookId = .Id
                Else
                    BookId = BookId
                End If
            End With

            '*Agrgar o modificar el archivo de Cystal Report del reporte 
            If oReport.ActualizarPorChk Then
                Dim RptDataBin As Byte()
                ' Embedded Rpt_Fctrk_GetImportResult_v1_0 resource, linked to the report through
                ' ProgramSec and IdSec.
                RptDataBin = My.Resources.Rpt_Fctrk_GetImportResult_v1_0

                Dim bl1 As New eBOOK.BusinessLayer.CLS_FileAttach
                Dim oAttach As New eBOOK.EntityObjects.CLS_FileAttachInfo
                With oAttach
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = BookId
                    .AttachDate = Now
                    .FileName = "Rpt_Fctrk_GetImportResult_v1_0.rpt"
                    .FileData = RptDataBin
                End With
                bl1.Save(oAttach)
            End If

            Return BookId
        End Function
    End Class


End Namespace
