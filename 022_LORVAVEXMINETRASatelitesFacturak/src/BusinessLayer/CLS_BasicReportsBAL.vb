' Registers the invoicing module's report definitions, their attached report-layout files and a
' set of OLAP cubes through the shared report and attachment services. CreateFacturakReports is
' the entry point for the shared definitions. Each private Save method looks up a report by a
' fixed name, reuses the stored record or starts a new one, and rewrites its SQL and filter
' questions. It then saves the report and its embedded .rpt bytes only when ActualizarPorChk is
' set. The active-invoices report must be saved before the cubes, because its id becomes the
' source of all five cubes. The public instance methods build signature-cycle reports from SQL
' resources whose table placeholders are swapped for real table names, and they create a report
' only when none with that name exists yet.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace BusinessLayer

    Public Class CLS_BasicReportsBAL

        ''' <summary>
        ''' Cube display names, paired by member name with the layout files below. SaveCube passes
        ''' each one to FindBy as the cube Name and stores it as both Name and Description of a
        ''' newly created cube.
        ''' </summary>
        Public Class CubeName
            Public Const InvoicesByClient As String = "FACTURAS X CLIENTE"
            Public Const InvoicesByClientDetail As String = "FACTURAS X CLIENTE DETALLADO"
            Public Const InvoicesBySeriesClient As String = "FACTURAS X SERIE - CLIENTE"
            Public Const InvoicesByClientMonth As String = "FACTURAS X CLIENTE - MES"
            Public Const InvoicesByYearMonth As String = "FACTURAS X ANIO-MES"
        End Class

        ''' <summary>
        ''' Names of embedded XML layout resources. SaveCube loads each one by exactly this name and
        ''' also stores it as the attachment FileName, so a value here must match an embedded
        ''' resource name character for character.
        ''' </summary>
        Public Class CubeLayoutXmlFileName
            Public Const InvoicesByClient As String = "OlapCube_Fctrk_CFDxByClient_1.xml"
            Public Const InvoicesByClientDetail As String = "OlapCube_Fctrk_CFDxByClientDet_2.xml"
            Public Const InvoicesBySeriesClient As String = "OlapCube_Fctrk_CFDxBySerieClient_3.xml"
            Public Const InvoicesByClientMonth As String = "OlapCube_Fctrk_CFDxByClientMonth_4.xml"
            Public Const InvoicesByYearMonth As String = "OlapCube_Fctrk_CFDxByYearMonth_5.xml"
        End Class

        ''' <summary>
        ''' Used only as the Description of the invoice-consecutive report. The lookup key and Name
        ''' of that report is the literal "ConsecutivodeFacturas", so changing this text does not
        ''' affect which record is found.
        ''' </summary>
        Public Shared ReadOnly REPORTNAME_INVOICE_CONSECUTIVE As String = "Consecutivo de facturas"
        ''' <summary>
        ''' Names of the four signature-cycle reports. Each one is both the GetReport lookup key and
        ''' the saved Name in its method, so the "already exists" check there depends on the two
        ''' staying identical.
        ''' </summary>
        Public Const ReporteCicloFirmasRecibidas As String = "FirmasFacturasRecibidas"
        Public Const ReporteCicloFirmasGenerales As String = "FirmasFacturasGenerales"
        Public Const ReporteCicloFirmasFirmadas As String = "FirmasFacturasFirmadas"
        Public Const ReporteCicloFirmasPorFirmar As String = "FirmasFacturasPorFirmar"

        ''' <summary>
        ''' Runs every shared report registration in a fixed order, and any exception stops the
        ''' steps after it. Only the active-invoices report id is kept, because it becomes the
        ''' ReportSourceId of the five cubes created right after it.
        ''' </summary>
        Public Shared Sub CreateFacturakReports()
            Try
                ' Each step creates its own CLS_ReportBAL and attachment objects, so the steps
                ' share no state apart from what they write to the database. Their returned ids
                ' are discarded except the one kept below.
                SaveInvoiceConsecutiveReport()
                SaveBasicReport()
                SaveBasicReportByClient()
                SaveBasicReportByClienteMayor()
                SaveBasicReportProdByClient()
                SaveBasicReportGetResultFile()
                SaveBasicReportGetImportResult()
                Dim idReport = SaveBasicReportCFDsActvs()
                ' idReport is an Integer passed to SaveCube's String parameter, so it is converted
                ' implicitly. For example, 42 travels as "42" and SaveCube turns it back into 42
                ' with CInt.
                SaveCube(CubeName.InvoicesByClient, idReport, CubeLayoutXmlFileName.InvoicesByClient)
                SaveCube(CubeName.InvoicesByClientDetail, idReport, CubeLayoutXmlFileName.InvoicesByClientDetail)
                SaveCube(CubeName.InvoicesBySeriesClient, idReport, CubeLayoutXmlFileName.InvoicesBySeriesClient)
                SaveCube(CubeName.InvoicesByClientMonth, idReport, CubeLayoutXmlFileName.InvoicesByClientMonth)
                SaveCube(CubeName.InvoicesByYearMonth, idReport, CubeLayoutXmlFileName.InvoicesByYearMonth)
            Catch ex As Exception
                ' The original exception is replaced by a plain Exception that carries only its
                ' message with this prefix. A cube failure therefore reads
                ' "CLS_BasicReportsBAL.CreateFacturakReports: CLS_BasicReportsBAL.SaveCube: ..."
                ' because SaveCube wraps the message first.
                Dim eMsg = String.Format("CLS_BasicReportsBAL.CreateFacturakReports: {0}", ex.Message)
                Console.WriteLine(eMsg)
                Throw New Exception(eMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Consecutivo de Factura
        ''' </summary>
        ''' <returns>Id de Reporte</returns>
        Private Shared Function SaveInvoiceConsecutiveReport() As Integer
            ' idReport stays 0 unless a save returns an id or the record ends up with a positive
            ' Id. A caller gets 0 when nothing was saved and no stored report exists.
            Dim idReport As Integer

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport("ConsecutivodeFacturas")

            ' Reuses the stored report when GetReport finds one with a positive Id. A Nothing
            ' result or an Id of 0 or less falls back to a new CLS_ReportInfo. In both cases every
            ' field assigned below overwrites whatever was stored.
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'SQL Parametrizado
            Dim sqlStatement As String = DataLayer.CLS_BasicReportsDAO.GetBasicReportInvoicesConsecutiveScript()

            'Crea nuevo reporte
            With reportInfo
                .Name = "ConsecutivodeFacturas"
                .Description = REPORTNAME_INVOICE_CONSECUTIVE
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)
                ' The filter names must match the parameter names in the SQL returned by
                ' GetBasicReportInvoicesConsecutiveScript. The two FECHA questions bound a date
                ' range with >= and <=.
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@FECHAINICIAL", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = ">="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@FECHAFINAL", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "<="})

                ' The report is saved only when ActualizarPorChk is true. A positive .Id then
                ' takes precedence over Save's return value, so an existing report that is not
                ' re-saved still yields its stored id. For example, a stored Id of 15 with
                ' ActualizarPorChk false returns 15 and writes nothing.
                If .ActualizarPorChk Then idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                If .Id > 0 Then idReport = .Id
            End With

            If reportInfo.ActualizarPorChk Then
                ' The layout is attached under ProgramSec "dbCONF_REPORTES" with IdSec equal to
                ' the report id, which links the .rpt bytes to the report row. The attachment
                ' record is built fresh on each update pass, with no lookup of an earlier one.
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_ConsecutivoFacturas05

                Dim fileAttachBAL As New CLS_FileAttach

                Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = idReport, .AttachDate = Now, .FileName = "Rpt_Fctrk_ConsecutivoFacturas05.rpt", .FileData = fileContent}
                fileAttachBAL.Save(fileAttachInfo)
            End If
            Return idReport
        End Function

        Private Shared Function SaveBasicReport() As Integer
            Dim idReport As Integer

            'SQL Parametrizado
            Dim sqlStatement As String = DataLayer.CLS_BasicReportsDAO.GetBasicReportScript()

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport("GeneraTablaFactura")
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = "GeneraTablaFactura"
                .Description = "Reporte principal de facturas generadas."
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PINITIALDATE", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = ">="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PFINALDATE", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "<="})

                ' Same save rule as the consecutive report. With ActualizarPorChk false nothing is
                ' written, and idReport is the stored Id, or 0 for a report that was never saved.
                If .ActualizarPorChk Then idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            If reportInfo.ActualizarPorChk Then
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_CFDsListado
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = idReport, .AttachDate = Now, .FileName = "Rpt_Fctrk_CFDsListado.rpt", .FileData = fileContent}
                fileAttachBAL.Save(fileAttachInfo)
            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Registers the invoices-by-client report. Besides the date range, it asks for the client
        ''' RFC as a third question.
        ''' </summary>
        Private Shared Function SaveBasicReportByClient() As Integer
            Dim idReport As Integer

            'SQL Parametrizado
            Dim sqlStatement As String = DataLayer.CLS_BasicReportsDAO.GetBasicReportByClientScript()


            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport("GeneraTablaFacturaClientes")
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = "GeneraTablaFacturaClientes"
                .Description = "Reporte de facturas por cliente"
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PINITIALDATE", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = ">="})

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PFINALDATE", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "<="})

                ' The RFC question compares with the "Igual a" operator instead of a symbol. Its
                ' help id comes from DefaultBooks.Client.GetOrCreateRFCHelp, which is called every
                ' time this method runs.
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PRFCCLIENTE", .FilterPrompt = "RFC del Cliente", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp})

                If .ActualizarPorChk Then idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            If reportInfo.ActualizarPorChk Then
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_CFDsByClient_v1_1
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = idReport, .AttachDate = Now, .FileName = "Rpt_Fctrk_CFDsByClient_v1_1.rpt", .FileData = fileContent}
                fileAttachBAL.Save(fileAttachInfo)
            End If
            Return idReport
        End Function

        Private Shared Function SaveBasicReportProdByClient() As Integer

            Dim idReport As Integer

            'SQL Parametrizado
            Dim sqlStatement As String = DataLayer.CLS_BasicReportsDAO.GetBasicReportProdByClientScript()

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport("GENERATABLAPRODUCTOXCLIENTES")
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = "GENERATABLAPRODUCTOXCLIENTES"
                .Description = "Reporte de productos por cliente"
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@FECHA_I", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = ">="})

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@FECHA_F", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "<="})

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@RFC", .FilterPrompt = "RFC del Cliente", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp})

                If .ActualizarPorChk Then idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            If reportInfo.ActualizarPorChk Then
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_ProdByClient_01
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileAttachInfo As CLS_FileAttachInfo
                ' Unlike the other report methods, this one first asks for an attachment already
                ' stored for this report id. It saves the embedded layout only when the lookup
                ' does not give one with a positive Id. An existing attachment is left untouched,
                ' even if its bytes differ from the current resource.
                fileAttachInfo = fileAttachBAL.GetFileAttach("dbCONF_REPORTES", idReport, True)
                If fileAttachInfo Is DBNull.Value Or fileAttachInfo.Id <= 0 Then
                    fileAttachInfo = New CLS_FileAttachInfo
                    fileAttachInfo.ProgramSec = "dbCONF_REPORTES"
                    fileAttachInfo.IdSec = idReport
                    fileAttachInfo.AttachDate = Date.Now
                    fileAttachInfo.FileName = "Rpt_Fctrk_ProdByClient_01.rpt"
                    fileAttachInfo.FileData = fileContent
                    fileAttachBAL.Save(fileAttachInfo)
                End If
            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Registers the report of the clients with the highest billing over a date range, and
        ''' attaches its layout when updating.
        ''' </summary>
        Private Shared Function SaveBasicReportByClienteMayor() As Integer
            Dim idReport As Integer

            'SQL Parametrizado
            Dim sqlStatement As String = DataLayer.CLS_BasicReportsDAO.GetBasicReportByClienteMayorScript()

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport("GeneraTablaFacturaClientesMayor")
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = "GeneraTablaFacturaClientesMayor"
                .Description = "Reporte de facturación de los clientes que más facturarón."
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PINITIALDATE", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = ">="})

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PFINALDATE", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "<="})

                If .ActualizarPorChk Then idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            If reportInfo.ActualizarPorChk Then
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_CFDsByClientMayor_v1_1
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = idReport, .AttachDate = Now, .FileName = "Rpt_Fctrk_CFDsByClientMayor_v1_1.rpt", .FileData = fileContent}
                fileAttachBAL.Save(fileAttachInfo)
            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Registers the active-invoices report with a date range but attaches no .rpt file. Its id
        ''' is the one CreateFacturakReports hands to every cube. When the report is neither saved
        ''' nor already stored, it returns 0, and that 0 becomes the cubes' ReportSourceId.
        ''' </summary>
        Private Shared Function SaveBasicReportCFDsActvs() As Integer
            Dim idReport As Integer
            Dim sqlStatement As String = DataLayer.CLS_BasicReportsDAO.GetBasicReportCFDsActvs()

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport("GetTodasFacturasStatusActivas")
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = "GetTodasFacturasStatusActivas"
                .Description = "Reporte de las facturas activas."
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PINITIALDATE", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = ">="})

                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@PFINALDATE", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "<="})

                If .ActualizarPorChk Then idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            Return idReport
        End Function

        ''' <summary>
        ''' Creates a cube only when FindBy returns no cube for the given name. An existing cube is
        ''' left unchanged, so a different source report id or a new layout file never reaches it.
        ''' SourceId arrives as text and is turned back into an Integer with CInt, which throws on
        ''' text that is not numeric.
        ''' </summary>
        Private Shared Function SaveCube(CubeName As String, SourceId As String, XMLLayoutName As String) As Integer
            Try
                Dim oCubeBI As New CLS_OLAPCubeInfo
                oCubeBI.Name = CubeName
                Dim oCubeBAL As New CLS_OLAPCube
                Dim lCubeBI As List(Of CLS_OLAPCubeInfo) = oCubeBAL.FindBy(oCubeBI)
                If lCubeBI Is Nothing OrElse lCubeBI.Count <= 0 Then
                    Dim cubeId As Integer = 0
                    oCubeBI = New CLS_OLAPCubeInfo
                    With oCubeBI
                        .Name = CubeName
                        .Description = CubeName
                        .ReportSourceId = CInt(SourceId)
                        .AllowExportExcel = True
                        .AllowPrintPreview = True
                        ' The id returned by Save is written back to .Id and kept in cubeId, which
                        ' keys the layout attachment below.
                        cubeId = oCubeBAL.Save(oCubeBI)
                        .Id = cubeId
                    End With
                    ' The layout XML is read from the embedded resource named exactly
                    ' XMLLayoutName. It is stored under ProgramSec "OlapCubeLayout" with IdSec set
                    ' to the cube id, not the report id, so it is keyed separately from the .rpt
                    ' attachments.
                    Dim xmlBuffer As Byte() = CLS_ReflectionDAO.LoadEmbeddedFileResource(XMLLayoutName)
                    Dim oFileAttachBAL As New CLS_FileAttach
                    Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "OlapCubeLayout", .IdSec = cubeId, .AttachDate = Now, .FileName = XMLLayoutName, .FileData = xmlBuffer}
                    oFileAttachBAL.Save(fileAttachInfo)
                End If

            Catch ex As Exception
                ' This is the first wrapping of the message. CreateFacturakReports wraps it again,
                ' so the final message carries both method prefixes.
                Dim eMsg = String.Format("CLS_BasicReportsBAL.SaveCube: {0}", ex.Message)
                Console.WriteLine(eMsg)
                Throw New Exception(eMsg)
            End Try
        End Function

        ''' <summary>
        ''' Reporte de firmas de comprobantes recibidos por ciclo de firmas y fecha
        ''' </summary>
        Public Function ReporteBaseFirmasDeFacturasRecibidas(IdCiclo As Integer) As Integer
            ' Builds the received-invoice signature report for one signature cycle. Placeholders
            ' starting with # in the SQL resource are replaced by the table names that
            ' GetHeaderTableName returns, and the cycle number is written directly into the text.
            ' @ANIO and @MES stay as parameters, answered through the two questions below.
            Dim idReport As Integer
            Dim bDefCol As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim sTablaComprobante As String = bDefCol.GetHeaderTableName("eFact_ReceivedCFD")
            Dim sTablaFirmasDocumento As String = bDefCol.GetHeaderTableName("iFirmaDelDocumento")
            Dim sTablaTipoDeOperacion As String = bDefCol.GetHeaderTableName("eFact_OperType")
            Dim sTablaFirmantes As String = bDefCol.GetHeaderTableName("iGruposFirmantes")
            Dim SQLString As String = My.Resources.FirmasDeFacturasRecibidas
            SQLString = SQLString.Replace("#ComprobantesRecibidos", sTablaComprobante)
            SQLString = SQLString.Replace("#FirmasDelDocumento", sTablaFirmasDocumento)
            SQLString = SQLString.Replace("#TiposDeOperacion", sTablaTipoDeOperacion)
            SQLString = SQLString.Replace("#GruposFirmantes", sTablaFirmantes)
            ' The Integer is converted to text, so IdCiclo 7 turns every "@IdCiclo" into "7".
            ' String.Replace is case-sensitive here, so only that exact spelling is replaced.
            SQLString = SQLString.Replace("@IdCiclo", IdCiclo)

            Dim oBAL As New CLS_ReportBAL
            Dim rinfo As CLS_ReportInfo
            rinfo = oBAL.GetReport(CLS_BasicReportsBAL.ReporteCicloFirmasRecibidas)
            ' The report is created only when none exists under this name. Otherwise its stored id
            ' is returned and the SQL built above is discarded, together with the cycle number
            ' written into it. A later call with a different IdCiclo therefore returns the report
            ' built for an earlier cycle.
            If rinfo Is Nothing OrElse rinfo.Id <= 0 Then
                'Carga el reporte
                rinfo = New CLS_ReportInfo
                With rinfo
                    .Name = CLS_BasicReportsBAL.ReporteCicloFirmasRecibidas
                    .Description = "Reporte básico de firmas de las facturas recibidas."
                    .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                    .SQLStatement = SQLString
                    Dim lQInfo As New List(Of CLS_ReportQuestionInfo)
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@ANIO", .FilterPrompt = "Año", .FieldType = "NUMERO", .CompareOperator = "="})
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@MES", .FilterPrompt = "Numero Mes", .FieldType = "NUMERO", .CompareOperator = "="})
                    ' Save's return value is the id unless .Id is positive after the save, in
                    ' which case .Id is used.
                    idReport = oBAL.Save(rinfo, lQInfo)
                    If .Id > 0 Then
                        idReport = .Id
                    End If
                End With
            Else
                idReport = rinfo.Id
            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Reporte de firmas de comprobantes recibidos por ciclo de firmas 
        ''' </summary>
        Public Function ReporteBaseFirmasDeFacturasRecibidasGenerales(IdCiclo As Integer) As Integer
            ' Same construction as the received-invoice report, but with three table placeholders
            ' and a different SQL resource.
            Dim idReport As Integer
            Dim bDefCol As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim sTablaComprobante As String = bDefCol.GetHeaderTableName("eFact_ReceivedCFD")
            Dim sTablaFirmasDocumento As String = bDefCol.GetHeaderTableName("iFirmaDelDocumento")
            Dim sTablaFirmantes As String = bDefCol.GetHeaderTableName("iGruposFirmantes")
            Dim SQLString As String = My.Resources.FirmasDeFacturasGenerales
            SQLString = SQLString.Replace("#ComprobantesRecibidos", sTablaComprobante)
            SQLString = SQLString.Replace("#FirmasDelDocumento", sTablaFirmasDocumento)
            SQLString = SQLString.Replace("#GruposFirmantes", sTablaFirmantes)
            ' This resource marks the cycle as "@CICLO" rather than "@IdCiclo", and the match is
            ' case-sensitive.
            SQLString = SQLString.Replace("@CICLO", IdCiclo)


            Dim oBAL As New CLS_ReportBAL
            Dim rinfo As CLS_ReportInfo
            rinfo = oBAL.GetReport(CLS_BasicReportsBAL.ReporteCicloFirmasGenerales)
            If rinfo Is Nothing OrElse rinfo.Id <= 0 Then
                'Carga el reporte
                rinfo = New CLS_ReportInfo
                With rinfo
                    .Name = CLS_BasicReportsBAL.ReporteCicloFirmasGenerales
                    .Description = "Reporte básico CFD general de firmas."
                    .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                    .SQLStatement = SQLString
                    Dim lQInfo As New List(Of CLS_ReportQuestionInfo)

                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@ANIO", .FilterPrompt = "Año", .FieldType = "NUMERO", .CompareOperator = "="})
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@MES", .FilterPrompt = "Numero Mes", .FieldType = "NUMERO", .CompareOperator = "="})
                    idReport = oBAL.Save(rinfo, lQInfo)
                    If .Id > 0 Then
                        idReport = .Id
                    End If
                End With
            Else
                idReport = rinfo.Id
            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Reporte de firmas de comprobantes recibidos por ciclo y fecha
        ''' </summary>
        Public Function ReporteBaseFirmasDeFacturasRecibidasFirmadas(IdCiclo As Integer) As Integer
            ' Same construction for the report of signatures already made, which also substitutes
            ' the signing-users table.
            Dim idReport As Integer
            Dim bDefCol As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim sTablaComprobante As String = bDefCol.GetHeaderTableName("eFact_ReceivedCFD")
            Dim sTablaFirmasDocumento As String = bDefCol.GetHeaderTableName("iFirmaDelDocumento")
            Dim sTablaFirmantes As String = bDefCol.GetHeaderTableName("iGruposFirmantes")
            Dim sTablaUsuarios As String = bDefCol.GetHeaderTableName("iUsuariosFirmantes")
            Dim SQLString As String = My.Resources.FirmasDeFacturasFirmadas
            SQLString = SQLString.Replace("#ComprobantesRecibidos", sTablaComprobante)
            SQLString = SQLString.Replace("#FirmasDelDocumento", sTablaFirmasDocumento)
            SQLString = SQLString.Replace("#UsuariosFirmantes", sTablaUsuarios)
            SQLString = SQLString.Replace("@CICLO", IdCiclo)

            Dim oBAL As New CLS_ReportBAL
            Dim rinfo As CLS_ReportInfo
            rinfo = oBAL.GetReport(CLS_BasicReportsBAL.ReporteCicloFirmasFirmadas)
            If rinfo Is Nothing OrElse rinfo.Id <= 0 Then
                'Carga el reporte
                rinfo = New CLS_ReportInfo
                With rinfo
                    .Name = CLS_BasicReportsBAL.ReporteCicloFirmasFirmadas
                    .Description = "Reporte básico CFD de firmas realizadas."
                    .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                    .SQLStatement = SQLString
                    Dim lQInfo As New List(Of CLS_ReportQuestionInfo)
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@ANIO", .FilterPrompt = "Año", .FieldType = "NUMERO", .CompareOperator = "="})
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@MES", .FilterPrompt = "Numero Mes", .FieldType = "NUMERO", .CompareOperator = "="})
                    ' The @INICIALES question is flagged SoloLectura and bound to the NickName
                    ' environment variable. This sets it apart from the user-entered @ANIO and
                    ' @MES questions.
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@INICIALES", .FilterPrompt = "Iniciales", .FieldType = "TEXTO", .CompareOperator = "=", .EnvironmentVariable = CLS_ReportQuestionInfo.EnvironmentVariablesEnum.NickName, .SoloLectura = True})
                    idReport = oBAL.Save(rinfo, lQInfo)
                    If .Id > 0 Then
                        idReport = .Id
                    End If
                End With
            Else
                idReport = rinfo.Id
            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Reporte de firmas de comprobantes recibidos por ciclo y fecha
        ''' </summary>
        ''' <returns>Id de Reporte</returns>
        Public Function ReporteBaseFirmasDeFacturasRecibidasPorRealizar(IdCiclo As Integer) As Integer
            ' Builds the report of signatures still pending for a cycle. Five table placeholders
            ' are replaced, including #Ciclos for the signature-cycle table.
            Dim idReport As Integer
            Dim bDefCol As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim sTablaComprobante As String = bDefCol.GetHeaderTableName("eFact_ReceivedCFD")
            Dim sTablaFirmasDocumento As String = bDefCol.GetHeaderTableName("iFirmaDelDocumento")
            Dim sTablaFirmantes As String = bDefCol.GetHeaderTableName("iGruposFirmantes")
            Dim sTablaUsuarios As String = bDefCol.GetHeaderTableName("iUsuariosFirmantes")
            Dim sTablaCiclos As String = bDefCol.GetHeaderTableName("iCicloDeFirmas")
            Dim sDisponibles As String = My.Resources.FirmasDeFacturasPorFirmar
            sDisponibles = sDisponibles.Replace("#ComprobantesRecibidos", sTablaComprobante)
            sDisponibles = sDisponibles.Replace("#FirmasDelDocumento", sTablaFirmasDocumento)
            sDisponibles = sDisponibles.Replace("#GruposFirmantes", sTablaFirmantes)
            sDisponibles = sDisponibles.Replace("#UsuariosFirmantes", sTablaUsuarios)
            sDisponibles = sDisponibles.Replace("#Ciclos", sTablaCiclos)
            ' The whole SQL is uppercased before the cycle number is inserted, so "@ciclo" or
            ' "@Ciclo" in the resource also match. The table names substituted above are
            ' uppercased as well. For example, "where Ciclo = @Ciclo" with IdCiclo 3 becomes
            ' "WHERE CICLO = 3".
            sDisponibles = sDisponibles.ToUpper.Replace("@CICLO", IdCiclo)
            Dim oBAL As New CLS_ReportBAL
            Dim rinfo As CLS_ReportInfo
            rinfo = oBAL.GetReport(CLS_BasicReportsBAL.ReporteCicloFirmasPorFirmar)
            If rinfo Is Nothing OrElse rinfo.Id <= 0 Then
                'Carga el reporte
                rinfo = New CLS_ReportInfo
                With rinfo
                    .Name = CLS_BasicReportsBAL.ReporteCicloFirmasPorFirmar
                    .Description = "Reporte básico CFD de firmas por realizar."
                    .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                    .SQLStatement = sDisponibles

                    Dim lQInfo As New List(Of CLS_ReportQuestionInfo)
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@ANIO", .FilterPrompt = "Año", .FieldType = "NUMERO", .CompareOperator = "="})
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@MES", .FilterPrompt = "Numero Mes", .FieldType = "NUMERO", .CompareOperator = "="})
                    lQInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@INICIALES", .FilterPrompt = "Iniciales", .FieldType = "TEXTO", .CompareOperator = "=", .EnvironmentVariable = CLS_ReportQuestionInfo.EnvironmentVariablesEnum.NickName, .SoloLectura = True})

                    ' The same existence rule as the other signature reports applies: an already
                    ' stored report keeps its original SQL and only its id is returned.
                    idReport = oBAL.Save(rinfo, lQInfo)
                    If .Id > 0 Then
                        idReport = .Id
                    End If
                End With
            Else
                idReport = rinfo.Id

            End If
            Return idReport
        End Function

        ''' <summary>
        ''' Delegates to a new CLS_BasicReportsDAO instance and returns its answer by assigning to
        ''' the function name.
        ''' </summary>
        Public Function VerifyGetCFDIProcedure() As Boolean
            Dim obj As New CLS_BasicReportsDAO
            VerifyGetCFDIProcedure = obj.VerifyGetCFDIProcedure

        End Function

        ''' <summary>
        ''' Same delegation, for the received-CFDI procedure check.
        ''' </summary>
        Public Function VerifyGetCFDIRecibidoProcedure() As Boolean
            Dim obj As New CLS_BasicReportsDAO
            VerifyGetCFDIRecibidoProcedure = obj.VerifyGetCFDIRecibidoProcedure

        End Function

        Private Shared Function SaveBasicReportGetResultFile() As Integer
            Dim idReport As Integer

            Dim reportName As String = "GetResultFileValidation"
            Dim sqlStatement As String = String.Format("EXEC {0} @RFCEMISOR, @UUID, @CERTIFICADO,@SUBTOTAL,@IVA", "SP_Fctrk_GetResultFile")

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport(reportName)
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = reportName
                .Description = "Reporte de Acuse de Validación"
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@RFCEMISOR", .FilterPrompt = "EMISOR RFC", .FieldType = "TEXTO", .CompareOperator = "="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@UUID", .FilterPrompt = "UUID", .FieldType = "TEXTO", .CompareOperator = "="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@CERTIFICADO", .FilterPrompt = "CERTIFICADO", .FieldType = "TEXTO", .CompareOperator = "="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@SUBTOTAL", .FilterPrompt = "SUBTOTAL", .FieldType = "NUMERO", .CompareOperator = "="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@IVA", .FilterPrompt = "IVA", .FieldType = "NUMERO", .CompareOperator = "="})

                If .ActualizarPorChk Then
                    ' The procedure check runs before the report is saved and only on an update
                    ' pass. If that call throws, the report row is not written and the exception
                    ' reaches CreateFacturakReports.
                    DataLayer.CLS_BasicReportsDAO.VerifiySPGetResultFile()
                    idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                End If
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            If reportInfo.ActualizarPorChk Then
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_GetResultFile_v1_4
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = idReport, .AttachDate = Now, .FileName = "Rpt_Fctrk_GetResultFile_v1_4.rpt", .FileData = fileContent}
                fileAttachBAL.Save(fileAttachInfo)
            End If
            Return idReport
        End Function

        Private Shared Function SaveBasicReportGetImportResult() As Integer
            Dim idReport As Integer

            Dim reportName As String = "GetImportResultCFD"
            Dim sqlStatement As String = String.Format("EXEC {0} @RFCEMISOR, @UUID", "SP_Fctrk_GetImportResult")

            Dim reportBAL As New CLS_ReportBAL
            Dim reportInfo As CLS_ReportInfo
            reportInfo = reportBAL.GetReport(reportName)
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then reportInfo = New CLS_ReportInfo

            'Crea nuevo reporte
            With reportInfo
                .Name = reportName
                .Description = "Reporte de Acuse de CFD Importados"
                .ReportType = CLS_ReportInfo.eReportType.SQLStatement
                .SQLStatement = sqlStatement

                Dim lReportQuestionInfo As New List(Of CLS_ReportQuestionInfo)
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@RFCEMISOR", .FilterPrompt = "EMISOR RFC", .FieldType = "TEXTO", .CompareOperator = "="})
                lReportQuestionInfo.Add(New CLS_ReportQuestionInfo With {.FilterName = "@UUID", .FilterPrompt = "UUID", .FieldType = "TEXTO", .CompareOperator = "="})

                If .ActualizarPorChk Then
                    ' As in the validation report, the procedure check precedes the save, so a
                    ' failure there leaves the report unsaved.
                    DataLayer.CLS_BasicReportsDAO.VerifiySPGetImportResult()
                    idReport = reportBAL.Save(reportInfo, lReportQuestionInfo)
                End If
                If .Id > 0 Then
                    idReport = .Id
                End If
            End With

            ' The attachment is built fresh under the report id, with no lookup of an earlier
            ' attachment, whenever ActualizarPorChk is true.
            If reportInfo.ActualizarPorChk Then
                Dim fileContent As Byte() = My.Resources.Rpt_Fctrk_GetImportResult_v1_0
                Dim fileAttachBAL As New CLS_FileAttach
                Dim fileAttachInfo As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = idReport, .AttachDate = Now, .FileName = "Rpt_Fctrk_GetImportResult_v1_0.rpt", .FileData = fileContent}
                fileAttachBAL.Save(fileAttachInfo)
            End If
            Return idReport
        End Function

    End Class

End Namespace
