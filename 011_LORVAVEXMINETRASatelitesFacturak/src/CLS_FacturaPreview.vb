' Opens previews of comprobantes (invoice documents) and their stored files from the desktop UI.
' ShowPreviewSelector picks a report type: it takes the comprobante type's ReportType, and a print
' template's ReportType replaces it when a template exists. A value of "Rpt" goes to
' ShowPreviewReport, which passes the report dataset and a published RPT path to form xFER110012.
' Any other value goes to ShowPreviewReportEx, which shows a DevExpress report built from a stored
' layout string or from the built-in XtraReportFactura. The shorter overloads look up the series,
' pass a Nothing template and then delegate. ShowPreviewCBB, ShowPreviewPDF and ShowPreviewPDF2
' fetch attached files, write them under MINETRATEMP in the current directory and open them
' through the shell; ShowPreviewPDF first exports a Crystal Reports PDF when none is stored.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EFacturas.Reports.Presentation

Public Class CLS_FacturaPreview

#Region "Funciones Públicas"
    ''' <summary>
    ''' Routes a saved comprobante to one of the two viewers. The comprobante type sets reportType
    ''' first, and a print template, when one exists, overrides it. For example, type "Rpt" with
    ''' template "XtraRep" goes to ShowPreviewReportEx, while type "Xtra" with template "rpt" goes
    ''' to ShowPreviewReport. idPAG reaches only the Rpt viewer.
    ''' </summary>
    Public Shared Sub ShowPreviewSelector(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal idPAG As Integer = 0)
        Try
            Dim comprobanteBal As New BusinessLayer.CLS_ComprobanteBAL

            'Se obtiene la plantilla de impresión (si es que existiera)
            Dim printTemplateInfo As CLS_PrintTemplateInfo = comprobanteBal.GetComprobantePrintRule(ComprobanteInfo)
            Dim serieBal As New BusinessLayer.CLS_SerieBAL
            ' serieinfo is passed on without a Nothing or BookId check, unlike the single-argument
            ' overloads further down.
            Dim serieinfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
            Dim reportType As String = String.Empty

            If tipoComprobanteInfo IsNot Nothing Then
                reportType = tipoComprobanteInfo.ReportType
            End If

            ' Applied after the type's value, so the print template takes precedence whenever
            ' GetComprobantePrintRule returns one.
            If printTemplateInfo IsNot Nothing Then
                reportType = printTemplateInfo.ReportType
            End If

            ' The compare ignores case, so "RPT" and "rpt" both match. An empty reportType, left
            ' when neither source supplies one, does not match and falls to ShowPreviewReportEx.
            If String.Compare(reportType, "Rpt", True) = 0 Then
                ShowPreviewReport(ComprobanteInfo, serieinfo, printTemplateInfo, idPAG)
            Else
                ShowPreviewReportEx(ComprobanteInfo, serieinfo, printTemplateInfo)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewSelector{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Variant for an operation that is not yet a comprobante. It builds a comprobante with
    ''' GetFakeComprobante and uses the series and type the caller supplies instead of looking them
    ''' up. The Rpt branch leaves IdPAG at its default of 0.
    ''' </summary>
    Public Shared Sub ShowPreviewSelector(ByVal OperacionInfo As CLS_OperacionInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal TipoInfo As CLS_TipoComprobanteInfo)
        Try
            Dim operationBal As New CLS_OperacionBAL

            ' The second argument is passed as Nothing; the resulting comprobante is used only to
            ' find the print rule and to feed the viewers.
            Dim ComprobanteInfo As CLS_ComprobanteInfo = operationBal.GetFakeComprobante(OperacionInfo, Nothing)

            Dim comprobanteBal As New BusinessLayer.CLS_ComprobanteBAL

            'Se obtiene la plantilla de impresión (si es que existiera)
            Dim printTemplateInfo As CLS_PrintTemplateInfo = comprobanteBal.GetComprobantePrintRule(ComprobanteInfo)

            Dim reportType As String = String.Empty
            ' The caller's TipoInfo replaces the lookup by OperationType that the other overload
            ' performs; when TipoInfo is Nothing and there is no template, the route falls to
            ' ShowPreviewReportEx.
            If TipoInfo IsNot Nothing Then
                reportType = TipoInfo.ReportType
            End If
            If printTemplateInfo IsNot Nothing Then
                reportType = printTemplateInfo.ReportType
            End If

            If String.Compare(reportType, "Rpt", True) = 0 Then
                ShowPreviewReport(ComprobanteInfo, SerieInfo, printTemplateInfo)
            Else
                ShowPreviewReportEx(ComprobanteInfo, SerieInfo, printTemplateInfo)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewSelector: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the series from FolioSeries and requires it to exist with BookId &gt; 0. Otherwise
    ''' the exception thrown here is caught just below and shown as a message. A Nothing comprobante
    ''' does nothing at all.
    ''' </summary>
    Public Shared Sub ShowPreviewReportEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            Dim serieinfo As CLS_SerieInfo
            If ComprobanteInfo IsNot Nothing Then
                Dim serieBal As New BusinessLayer.CLS_SerieBAL

                serieinfo = serieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                If serieinfo IsNot Nothing AndAlso serieinfo.BookId > 0 Then
                    ShowPreviewReportEx(ComprobanteInfo, serieinfo)
                Else
                    Throw New Exception("No se encuentra el Book para la serie seleccionada.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Passes a Nothing template, so only the comprobante type's Report layout can be chosen
    ''' downstream.
    ''' </summary>
    Public Shared Sub ShowPreviewReportEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo)
        Try
            If ComprobanteInfo IsNot Nothing Then
                ShowPreviewReportEx(ComprobanteInfo, SerieInfo, Nothing)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The dataset from GetReportDataSource is only checked for at least one table; the report
    ''' reads its rows from the XML file at xmlPDFPath through XmlDataPath. ShowPreviewComprobanteEx
    ''' writes to that same path.
    ''' </summary>
    Public Shared Sub ShowPreviewReportEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo)
        Dim xmlPDFPath As String = gSystemConfig.TempDirectory & "\facturaPDF.xml"
        Dim xmlSCHPath As String = gSystemConfig.TempDirectory & "\facturaSCH.xml"
        Try
            If ComprobanteInfo IsNot Nothing Then
                'Identificar el tipo de comprobante
                Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                Dim comprobanteBal As New BusinessLayer.CLS_ComprobanteBAL
                Dim dsReporte As DataSet = comprobanteBal.GetReportDataSource(ComprobanteInfo, SerieInfo)

                If dsReporte IsNot Nothing AndAlso dsReporte.Tables.Count > 0 Then
                    'Si el tipo de comprobante trae un Reporte Diseñado se carga el reporte Diseñado.
                    Dim Report As String = ""
                    ' Layout precedence mirrors the report-type precedence: the type's Report
                    ' first, then the print template's Report when a template is given.
                    If tipoComprobanteInfo IsNot Nothing Then
                        Report = tipoComprobanteInfo.Report
                    End If
                    If PrintTemplateInfo IsNot Nothing Then
                        Report = PrintTemplateInfo.Report
                    End If
                    ' A blank or whitespace layout falls back to the compiled XtraReportFactura.
                    If Not String.IsNullOrWhiteSpace(Report) Then
                        Using m As StreamWriter = New StreamWriter(New MemoryStream())
                            m.Write(Report)
                            ' Flush moves the StreamWriter's buffered text into the MemoryStream.
                            ' Without it the stream could be empty or partial when the layout is
                            ' read.
                            m.Flush()
                            ' Writing leaves the position at the end of the stream, so it is
                            ' rewound to let FromStream read the layout from the start.
                            m.BaseStream.Position = 0
                            Dim xtraReport1 As DevExpress.XtraReports.UI.XtraReport = DevExpress.XtraReports.UI.XtraReport.FromStream(m.BaseStream, True)
                            ' The watermark reads CANCELADO for a cancelled comprobante and is set
                            ' to empty text otherwise.
                            CType(xtraReport1.Watermark, DevExpress.XtraPrinting.Drawing.PageWatermark).Text = CStr(IIf(ComprobanteInfo.IsCancelled, "CANCELADO", ""))
                            xtraReport1.XmlDataPath = xmlPDFPath
                            ' ShowPreview returns without waiting for the window to close, and the
                            ' Using block then disposes the writer and its stream.
                            DevExpress.XtraReports.UI.XtraReportPreviewExtensions.ShowPreview(xtraReport1)
                        End Using
                    Else
                        Dim xtraReportFactura1 As New XtraReportFactura()
                        xtraReportFactura1.XmlDataPath = xmlPDFPath
                        ' The fallback report uses ShowPreviewDialog, which blocks until the user
                        ' closes the preview.
                        DevExpress.XtraReports.UI.XtraReportPreviewExtensions.ShowPreviewDialog(xtraReportFactura1)
                    End If
                Else
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally

        End Try
    End Sub

    ' Información necesaria para desarrollo y pruebas de Plantillas de Impresíón.
    Public Shared Sub ShowPreviewComprobanteEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Dim xmlPDFPath As String = gSystemConfig.TempDirectory & "\facturaPDF.xml"
        Dim xmlSCHPath As String = gSystemConfig.TempDirectory & "\facturaSCH.xml"
        Try
            If ComprobanteInfo IsNot Nothing Then

                Dim comprobanteBal As New BusinessLayer.CLS_ComprobanteBAL
                ' Uses GetComprobanteDataSource with no series, unlike the report paths that call
                ' GetReportDataSource.
                Dim dsComprobante As DataSet = comprobanteBal.GetComprobanteDataSource(ComprobanteInfo)

                If dsComprobante IsNot Nothing AndAlso dsComprobante.Tables.Count > 0 Then
                    ' Writes the dataset to xmlPDFPath, replacing any previous file, so that
                    ' XtraReportFactura can load it through XmlDataPath on the next line.
                    dsComprobante.WriteXml(xmlPDFPath)
                    Dim xtraReportFactura1 As New XtraReportFactura()
                    xtraReportFactura1.XmlDataPath = xmlPDFPath
                    DevExpress.XtraReports.UI.XtraReportPreviewExtensions.ShowPreview(xtraReportFactura1)
                Else
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally

        End Try
    End Sub
#End Region

#Region "Visor de Reportes"

    ''' <summary>
    ''' Same series resolution and BookId &gt; 0 requirement as the single-argument
    ''' ShowPreviewReportEx. A failed lookup surfaces as a message box.
    ''' </summary>
    Public Shared Sub ShowPreviewReport(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim serieinfo As CLS_SerieInfo

                Dim serieBal As New BusinessLayer.CLS_SerieBAL

                serieinfo = serieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                If serieinfo IsNot Nothing AndAlso serieinfo.BookId > 0 Then
                    ShowPreviewReport(ComprobanteInfo, serieinfo)
                Else
                    Throw New Exception("No se encuentra el Book para la serie seleccionada.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Delegates with no template, so the RPT file is resolved from the comprobante alone.
    ''' </summary>
    Public Shared Sub ShowPreviewReport(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo)
        Try
            If ComprobanteInfo IsNot Nothing Then

                ShowPreviewReport(ComprobanteInfo, SerieInfo, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Finds the published RPT file name through the template BAL when a template is given, or
    ''' through the comprobante BAL otherwise. The name is appended to TempDirectory with no
    ''' separator added here. Form xFER110012 receives the dataset, the comprobante, that path and
    ''' IdPAG. The form is shown modally and disposed by Using once it closes.
    ''' </summary>
    Public Shared Sub ShowPreviewReport(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo, Optional ByVal IdPAG As Integer = 0)
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim comprobanteBal As New BusinessLayer.CLS_ComprobanteBAL
                Dim dsReporte As DataSet = comprobanteBal.GetReportDataSource(ComprobanteInfo, SerieInfo)
                If dsReporte IsNot Nothing AndAlso dsReporte.Tables.Count > 0 Then
                    Dim printTemplateBAL As CLS_PrintTemplateBAL
                    Dim MainReportName As String
                    If PrintTemplateInfo IsNot Nothing Then
                        printTemplateBAL = New CLS_PrintTemplateBAL()

                        MainReportName = gSystemConfig.TempDirectory & printTemplateBAL.LookForRPTPublished(PrintTemplateInfo)
                    Else
                        MainReportName = gSystemConfig.TempDirectory & comprobanteBal.LookForRPTPublished(ComprobanteInfo)
                    End If

                    ' Makes sure TempDirectory exists before the viewer form is opened with an
                    ' RPTPath inside it.
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then Directory.CreateDirectory(gSystemConfig.TempDirectory)

                    Using fReport = New xFER110012
                        With fReport
                            .ReportSource = dsReporte
                            .ComprobanteInfo = ComprobanteInfo
                            .RPTPath = MainReportName
                            .WindowState = FormWindowState.Maximized
                            .IdPAG = IdPAG
                            .ShowDialog()
                        End With
                    End Using

                Else
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Opens form xFEC500010 modally with no error handling, so any exception propagates to the
    ''' caller.
    ''' </summary>
    Public Shared Sub ShowPreFacturas()
        Using FEC500010 As New xFEC500010
            FEC500010.ShowDialog()
        End Using
    End Sub

#Region "Funciones Privadas"

    ''' <summary>
    ''' Opens the "SATReport" attachment stored under the book returned by
    ''' CLS_Book.GetId("eFact_ReceivedCFD"), keyed by the comprobante's Id. A Nothing comprobante
    ''' throws on Id, and the outer catch reports it.
    ''' </summary>
    Public Shared Sub ShowPreviewCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            If ComprobanteInfo.Id > 0 Then
                Dim OperationBookID As Integer = ComprobanteInfo.Id

                If OperationBookID > 0 Then

                    Dim banco As New CLS_Book
                    Dim fileFieldBAL As New CLS_FileFieldAttachmentBAL
                    ' GetFileName and GetFileData are called with the same book, "E", key and
                    ' field arguments, so the name and the bytes refer to the same attachment.
                    Dim filename As String = fileFieldBAL.GetFileName(banco.GetId("eFact_ReceivedCFD"), "E", OperationBookID, "SATReport")

                    If Not String.IsNullOrWhiteSpace(filename) Then
                        Dim TempPath As String = System.Environment.CurrentDirectory & "\MINETRATEMP\"
                        Dim myDir As DirectoryInfo = New DirectoryInfo(TempPath)
                        If Not myDir.Exists Then myDir.Create()
                        ' The 14-digit yyyyMMddHHmmss prefix keeps repeated openings from reusing
                        ' one temp file name, unless they happen within the same second.
                        Dim tmpname As String = Format(Now, "yyyyMMddHHmmss")
                        Dim filepath As String = TempPath & tmpname & filename
                        Try
                            Dim data As Byte() = fileFieldBAL.GetFileData(banco.GetId("eFact_ReceivedCFD"), "E", OperationBookID, "SATReport")

                            If data IsNot Nothing Then
                                CLS_FileAccess.WriteFile(filepath, data)
                                ' Starting a process on a document path lets the shell open the
                                ' file in the program associated with its extension.
                                Dim pi As New ProcessStartInfo(filepath) With {.WorkingDirectory = TempPath}
                                Dim p As New Process With {.StartInfo = pi}
                                p.Start()
                            End If
                        Catch ex As Exception
                            ' The inner catch reports fetch, write and launch failures without
                            ' reaching the outer handler.
                            MessageBox.Show(ex.Message)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewCBB: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' The Comprobante flag selects the attachment key. True uses ComprobanteBookId and Id, and
    ''' False uses OperationBookId and OperationId. Both Id &gt; 0 and OperationBookId &gt; 0 are
    ''' required even when the flag is True. A new PDF is generated only when the flag is True and
    ''' no stored name is found.
    ''' </summary>
    Public Shared Sub ShowPreviewPDF(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Comprobante As Boolean = False)
        Try

            If ComprobanteInfo.Id > 0 Then


                Dim OperationBookID As Integer = ComprobanteInfo.OperationBookId

                If OperationBookID > 0 Then

                    Dim banco As New CLS_Book
                    Dim fileFieldBAL As New CLS_FileFieldAttachmentBAL
                    Dim filename As String
                    If Comprobante Then
                        filename = fileFieldBAL.GetFileName(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                    Else
                        filename = fileFieldBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                    End If

                    ' Both operands are plain Booleans, so the non-short-circuit And gives the
                    ' same result as AndAlso here.
                    If Comprobante And String.IsNullOrWhiteSpace(filename) Then

                        Dim cpbBAL As New BusinessLayer.CLS_ComprobanteBAL
                        cpbBAL.ConnectionString = CONFIG.SystemConnectionString
                        ' The print rule decides which published RPT is loaded, in the same way
                        ' ShowPreviewReport does.
                        Dim PrintTemplateInfo As CLS_PrintTemplateInfo = cpbBAL.GetComprobantePrintRule(ComprobanteInfo)


                        Dim configBAL As New CLS_ClientConfiguration
                        Dim ConfigInfo As CLS_EstuderConfigurationInfo = configBAL.GetConfig()
                        Dim ReportName As String

                        Dim myComrpobanteFacturaPDF As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                        Try
                        Dim myDiskFileDestinationOptions As CrystalDecisions.Shared.DiskFileDestinationOptions

                        Dim dsReporte As DataSet = Nothing
                        Dim ExportOption As String = ""

                        Dim serieBal As New BusinessLayer.CLS_SerieBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                        ' serieinfo is dereferenced when the export name is built. A series that
                        ' cannot be found throws there, and the outer catch shows the message.
                        Dim serieinfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                        dsReporte = cpbBAL.GetReportDataSource(ComprobanteInfo, serieinfo)

                        If PrintTemplateInfo IsNot Nothing Then
                            Dim printTemplateBAL As New CLS_PrintTemplateBAL()
                            ReportName = gSystemConfig.TempDirectory & printTemplateBAL.LookForRPTPublished(PrintTemplateInfo)
                        Else
                            ReportName = gSystemConfig.TempDirectory & cpbBAL.LookForRPTPublished(ComprobanteInfo)
                        End If

                        myComrpobanteFacturaPDF.Load(ReportName)
                        myComrpobanteFacturaPDF.SetDataSource(dsReporte)

                        ' QR parameters are loaded after SetDataSource, onto the report document
                        ' that already holds its data.
                        cpbBAL.LoadQRCodeParameters(myComrpobanteFacturaPDF, ComprobanteInfo)

                        ' Builds the export base name as TempDirectory, then the trimmed series,
                        ' the folio and a timestamp. For example, series "A " and folio 125 give
                        ' "A125_" followed by 14 digits, and ".pdf" is added below.
                        ExportOption = String.Format("{0}{1}{2}_{3}", gSystemConfig.TempDirectory, serieinfo.Serie.Trim, ComprobanteInfo.FolioNumber, Format(Now, "yyyyMMddHHmmss"))
                        myDiskFileDestinationOptions = New CrystalDecisions.Shared.DiskFileDestinationOptions()
                        myDiskFileDestinationOptions.DiskFileName = String.Format("{0}.pdf", ExportOption)
                        myComrpobanteFacturaPDF.ExportOptions.ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                        myComrpobanteFacturaPDF.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.WordForWindows
                        myComrpobanteFacturaPDF.ExportOptions.ExportFormatOptions = New CrystalDecisions.[Shared].PdfRtfWordFormatOptions()
                        ' PortableDocFormat is the format in effect when Export runs.
                        myComrpobanteFacturaPDF.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
                        myComrpobanteFacturaPDF.ExportOptions.DestinationOptions = myDiskFileDestinationOptions
                        myComrpobanteFacturaPDF.Export()
                        Dim Facturak_BAL As New BusinessLayer.CLS_GeneralConfigBAL
                        Dim g_config_facturak As CLS_GeneralConfigInfo = Facturak_BAL.LoadGeneralConfiguracion()

                        ' The PDF is uploaded to the comprobante's PDFFile field only when the
                        ' general config enables SavePDFInDB, the comprobante had no PDFFile yet
                        ' and the exported file exists on disk.
                        If g_config_facturak.SavePDFInDB And ComprobanteInfo.PDFFile.Trim = "" Then
                            ComprobanteInfo.PDFFile = String.Format("{0}.pdf", ExportOption)

                            If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso File.Exists(ComprobanteInfo.PDFFile) Then

                                Dim uploadBal As New CLS_FileFieldAttachmentBAL() With {.ConnectionString = CONFIG.SystemConnectionString}
                                uploadBal.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", gUsuario.Iniciales, ComprobanteInfo.PDFFile)

                            End If
                        End If
                        ' PDFFile always ends up as the new export path before SetStatusEnvio
                        ' records it, whether or not the file was uploaded.
                        ComprobanteInfo.PDFFile = String.Format("{0}.pdf", ExportOption)
                        cpbBAL.SetStatusEnvio(ComprobanteInfo)


                        myDiskFileDestinationOptions = Nothing
                        Finally
                            ' Runs even when loading or exporting fails, so the Crystal report
                            ' document is always closed and disposed.
                            myComrpobanteFacturaPDF.Close()
                            myComrpobanteFacturaPDF.Dispose()
                        End Try
                        ' The stored name is queried again so an upload made above becomes visible
                        ' to the open step. Without an upload, filename stays blank and nothing is
                        ' opened.
                        If Comprobante Then
                            filename = fileFieldBAL.GetFileName(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                        Else
                            filename = fileFieldBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                        End If
                    End If

                    ' Opens the stored attachment in the same way as ShowPreviewCBB: timestamped
                    ' temp file, raw bytes written, shell launch.
                    If Not String.IsNullOrWhiteSpace(filename) Then
                        Dim TempPath As String = System.Environment.CurrentDirectory & "\MINETRATEMP\"
                        Dim myDir As DirectoryInfo = New DirectoryInfo(TempPath)
                        If Not myDir.Exists Then myDir.Create()
                        Dim tmpname As String = Format(Now, "yyyyMMddHHmmss")
                        Dim filepath As String = TempPath & tmpname & filename
                        Try
                            Dim data As Byte()
                            If Comprobante Then
                                data = fileFieldBAL.GetFileData(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                            Else
                                data = fileFieldBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                            End If

                            If data IsNot Nothing Then
                                CLS_FileAccess.WriteFile(filepath, data)
                                Dim pi As New ProcessStartInfo(filepath) With {.WorkingDirectory = TempPath}
                                Dim p As New Process With {.StartInfo = pi}
                                p.Start()
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewCBB: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the "PDFFile_ACUSE" attachment using the same flag-based key selection and
    ''' Id/OperationBookId guards as ShowPreviewPDF, but never generates the file. When nothing is
    ''' stored, nothing happens.
    ''' </summary>
    Public Shared Sub ShowPreviewPDF2(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Comprobante As Boolean = False)
        Try

            If ComprobanteInfo.Id > 0 Then

                Dim OperationBookID As Integer = ComprobanteInfo.OperationBookId

                If OperationBookID > 0 Then

                    Dim banco As New CLS_Book
                    Dim fileFieldBAL As New CLS_FileFieldAttachmentBAL
                    Dim filename As String
                    If Comprobante Then
                        filename = fileFieldBAL.GetFileName(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile_ACUSE")
                    Else
                        filename = fileFieldBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile_ACUSE")
                    End If

                    If Not String.IsNullOrWhiteSpace(filename) Then
                        Dim TempPath As String = System.Environment.CurrentDirectory & "\MINETRATEMP\"
                        Dim myDir As DirectoryInfo = New DirectoryInfo(TempPath)
                        If Not myDir.Exists Then myDir.Create()
                        Dim tmpname As String = Format(Now, "yyyyMMddHHmmss")
                        Dim filepath As String = TempPath & tmpname & filename
                        Try
                            Dim data As Byte()
                            If Comprobante Then
                                data = fileFieldBAL.GetFileData(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile_ACUSE")
                            Else
                                data = fileFieldBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile_ACUSE")
                            End If

                            ' Nothing returned from GetFileData leaves the temp folder untouched
                            ' by this call and launches nothing.
                            If data IsNot Nothing Then
                                CLS_FileAccess.WriteFile(filepath, data)
                                Dim pi As New ProcessStartInfo(filepath) With {.WorkingDirectory = TempPath}
                                Dim p As New Process With {.StartInfo = pi}
                                p.Start()
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreview: {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
