Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports eFactDataAccessLayer = LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports DevExpress.XtraPrinting.Drawing

''' <summary>
''' All entry points are shared and catch their own exceptions, showing them in a MessageBox, so
''' callers never see a failure.
''' </summary>
Public Class CLS_FacturaPreview


    ''' <summary>
    ''' Picks Crystal Reports or XtraReports for a stored comprobante. idPAG reaches only the
    ''' Crystal Reports path.
    ''' </summary>
    Public Shared Sub ShowPreviewSelector(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal idPAG As Integer = 0)
        Dim SerieInfo As CLS_SerieInfo
        Dim TipoInfo As CLS_TipoComprobanteInfo
        Dim ComprobantePrintTemplate As CLS_PrintTemplateInfo

        Dim ReportType As String

        Try
            With ComprobanteInfo
                ' The rule may be Nothing; the called methods then fall back to the comprobante
                ' type's report.
                ComprobantePrintTemplate = New CLS_ComprobanteBAL().GetComprobantePrintRule(ComprobanteInfo)
                SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                'Aquí me llega la serie y la información del Comprobante, pero debo revisar a que TipoComprobante pertenece.
                TipoInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(ComprobanteInfo.OperationType)
                ReportType = ""

                'Luego debo revisar el tipo de reporte que voy a generar (rpt ó rdl)
                If TipoInfo IsNot Nothing Then
                    ReportType = TipoInfo.ReportType
                End If

                'Si el Comprobante tiene una plantilla de impresión asignada, se usa su tipo de reporte
                If ComprobantePrintTemplate Is Nothing = False Then
                    ReportType = ComprobantePrintTemplate.ReportType
                End If

                ' The comparison ignores case, so "RPT" and "rpt" both choose Crystal Reports. Any
                ' other value, including empty or Nothing, goes to the XtraReports path.
                If String.Compare(ReportType, "Rpt", True) = 0 Then
                    ShowPreviewReport(ComprobanteInfo, SerieInfo, ComprobantePrintTemplate, idPAG)
                Else
                    ShowPreviewReportEx(ComprobanteInfo, SerieInfo, ComprobantePrintTemplate)
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewSelector{0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Overload for an operation that is not yet a comprobante: a comprobante is built from it.
    ''' Series and type come from the caller, and IdPAG stays 0.
    ''' </summary>
    Public Shared Sub ShowPreviewSelector(ByVal OperacionInfo As CLS_OperacionInfo, ByVal SerieInfo As CLS_SerieInfo, _
                                          ByVal TipoInfo As CLS_TipoComprobanteInfo)
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim ComprobantePrintTemplate As CLS_PrintTemplateInfo

        Dim ReportType As String

        Try
            ComprobanteInfo = New CLS_OperacionBAL().GetFakeComprobante(OperacionInfo, Nothing)
            ComprobantePrintTemplate = New CLS_ComprobanteBAL().GetComprobantePrintRule(ComprobanteInfo)
            ReportType = ""

            'Luego debo revisar el tipo de reporte que voy a generar (rpt ó rdl)
            If TipoInfo IsNot Nothing Then
                ReportType = TipoInfo.ReportType
            End If

            'Si el Comprobante tiene una plantilla de impresión asignada, se usa su tipo de reporte
            If ComprobantePrintTemplate Is Nothing = False Then
                ReportType = ComprobantePrintTemplate.ReportType
            End If

            If String.Compare(ReportType, "Rpt", True) = 0 Then
                ShowPreviewReport(ComprobanteInfo, SerieInfo, ComprobantePrintTemplate)
            Else
                ShowPreviewReportEx(ComprobanteInfo, SerieInfo, ComprobantePrintTemplate)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewSelector: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Requires a series with a positive BookId, otherwise an error message is shown. A Nothing
    ''' comprobante does nothing.
    ''' </summary>
    Public Shared Sub ShowPreviewReportEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Dim SerieInfo As CLS_SerieInfo

        Try
            If ComprobanteInfo IsNot Nothing Then
                SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                If SerieInfo IsNot Nothing AndAlso SerieInfo.BookId > 0 Then
                    'Me llego a pasar al resto de funciones dado que tengo el BOOK ID en las variables
                    Call ShowPreviewReportEx(ComprobanteInfo, SerieInfo)
                Else
                    Throw New Exception("No se encuentra el Book para la serie seleccionada.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    Public Shared Sub ShowPreviewReportEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo)

        Try
            If ComprobanteInfo IsNot Nothing Then
                ' Passing Nothing as the template makes the comprobante type decide the layout.
                Call ShowPreviewReportEx(ComprobanteInfo, SerieInfo, Nothing)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' XtraReports path. Returns silently when ComprobanteInfo is Nothing. When the data source has
    ''' no tables, a message is shown and nothing is previewed.
    ''' </summary>
    Public Shared Sub ShowPreviewReportEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo)
        Dim ds As DataSet
        Dim TipoinfoComp As CLS_TipoComprobanteInfo
        Dim ReportToUse As String
        Dim FilePathSchemaComp As String
        Dim xmlPath As String

        xmlPath = gSystemConfig.TempDirectory & "\facturaPDF.xml"

        FilePathSchemaComp = String.Concat(gSystemConfig.TempDirectory, "\facturaSCH.xml")

        Try
            'Modalidad Previa, Visualizará antes de timbrar
            If ComprobanteInfo IsNot Nothing Then

                TipoinfoComp = New CLS_TipoComprobanteBAL().GetTipoComprobante(ComprobanteInfo.OperationType)
                ds = New CLS_ComprobanteBAL().GetReportDataSource(ComprobanteInfo, SerieInfo)

                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    ReportToUse = ""

                    '22-11-2014 Debo permitir ahora que antes de que revise el Tipo o el Comprobante, se fíje si se definió en Impresiones
                    'Control Interno le pide que desde Impresiones se puedan definir plantillas a utilizar para Refacturar y Cancelar
                    'Así que preguntaremos primero si hay algún reporte definido en las reglas

                    If TipoinfoComp IsNot Nothing Then
                        ReportToUse = TipoinfoComp.Report
                    End If

                    ' The print template's report overrides the type's report. This assignment
                    ' must come after the type's.
                    If PrintTemplateInfo IsNot Nothing Then
                        ReportToUse = PrintTemplateInfo.Report
                    End If


                    ' An empty or whitespace layout falls back to the built-in XtraReportFactura.
                    If Not String.IsNullOrWhiteSpace(ReportToUse) Then
                        'Continua si se encontro un reporte a utilizar
                        Using writer = New StreamWriter(New MemoryStream())
                            ' The Report field holds the layout itself, not a path. It is written
                            ' into a memory stream so XtraReport can load it.
                            writer.Write(ReportToUse)
                            ' StreamWriter buffers its output, so without Flush the stream may not
                            ' yet hold the whole layout when FromStream reads it.
                            writer.Flush()
                            writer.BaseStream.Position = 0
                            Dim rptBase As XtraReport = XtraReport.FromStream(writer.BaseStream, True)
                            ' The watermark reads "CANCELADO" only for cancelled comprobantes and
                            ' is empty otherwise.
                            rptBase.Watermark.Text = IIf(ComprobanteInfo.IsCancelled, "CANCELADO", "")
                            ' This is the same fixed file that ShowPreviewComprobanteEx writes, so
                            ' every preview in the session shares it.
                            rptBase.XmlDataPath = xmlPath
                            rptBase.ShowPreview()
                        End Using
                    Else
                        'De otra manera, utiliza el Default
                        Dim xrepoFactura As New XtraReportFactura
                        xrepoFactura.XmlDataPath = xmlPath
                        xrepoFactura.ShowPreviewDialog()
                    End If
                Else
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ShowPreviewReportEx, this takes its data from GetComprobanteDataSource and always
    ''' uses the default XtraReportFactura layout.
    ''' </summary>
    Public Shared Sub ShowPreviewComprobanteEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Dim ds As DataSet
        Dim FilePathSchemaComp As String

        Dim xmlPath As String

        xmlPath = gSystemConfig.TempDirectory & "\facturaPDF.xml"

        FilePathSchemaComp = String.Concat(gSystemConfig.TempDirectory, "\facturaSCH.xml")

        Try

            If ComprobanteInfo IsNot Nothing Then
                '1. Localizar el Print Template (Plantilla de Impresion)
                '2. Obtener la información del XML Facturado
                '3. Generar el PDF

                ds = New CLS_ComprobanteBAL().GetComprobanteDataSource(ComprobanteInfo)

                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    ' WriteXml replaces any earlier file. The report reads its data from this
                    ' file, so the write must come before binding.
                    ds.WriteXml(xmlPath)
                    Dim XrepoFactura As New XtraReportFactura
                    XrepoFactura.XmlDataPath = xmlPath
                    XrepoFactura.ShowPreview()
                Else
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte.")
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same series and book check as the XtraReports overload, but leading to the Crystal Reports
    ''' viewer.
    ''' </summary>
    Public Shared Sub ShowPreviewReport(ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Dim SerieInfo As CLS_SerieInfo

        Try
            If ComprobanteInfo IsNot Nothing Then
                SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                If SerieInfo IsNot Nothing AndAlso SerieInfo.BookId > 0 Then
                    Call ShowPreviewReport(ComprobanteInfo, SerieInfo)
                Else
                    Throw New Exception("No se encuentra el Book para la serie seleccionada.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Public Shared Sub ShowPreviewReport(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo)

        Try
            If ComprobanteInfo IsNot Nothing Then
                Call ShowPreviewReport(ComprobanteInfo, SerieInfo, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' 05/Ene/2016 - Para efectos de mejorar la velocidad en que se muestra un reporte
    ''' agrego el parámetro de IdPAG, para que al solicitar el Template de PAG, sea la 
    ''' inicial para verificar si existe algún enlace entre Serie y Plantilla.
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <param name="SerieInfo"></param>
    ''' <param name="PrintTemplateInfo"></param>
    ''' <remarks></remarks>
    Public Shared Sub ShowPreviewReport(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, _
            ByVal PrintTemplateInfo As CLS_PrintTemplateInfo, Optional ByVal IdPAG As Integer = 0)
        ' Crystal Reports path: the data comes from GetReportDataSource, and the layout comes from
        ' the print template, or from the comprobante's type when no template is given. IdPAG is
        ' handed to the viewer unchanged, 0 when omitted.
        Dim ds As DataSet
        Dim pdfPath As String

        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim BALComprobante As CLS_ComprobanteBAL

                'Aquí me llega la información del comprobante que necesito mostrar.
                'De la serie y la plantilla obtenemos el reporte que vamos a utilizar
                'y lo mostramos en la ventana de vista previa

                BALComprobante = New CLS_ComprobanteBAL()
                ds = BALComprobante.GetReportDataSource(ComprobanteInfo, SerieInfo)

                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    If PrintTemplateInfo Is Nothing = False Then
                        'Tomará el reporte de la plantilla de impresión
                        With New CLS_PrintTemplateBAL()
                            ' Despite the name, pdfPath holds the published report file, not a
                            ' PDF. The looked-up name is appended directly to TempDirectory, so
                            ' one of the two must supply the path separator.
                            pdfPath = gSystemConfig.TempDirectory & .LookForRPTPublished(PrintTemplateInfo)
                        End With
                    Else 'Tomará el reporte del tipo de Comprobante
                        ' Without a print template, the report published for the comprobante's
                        ' type is used.
                        pdfPath = gSystemConfig.TempDirectory & BALComprobante.LookForRPTPublished(ComprobanteInfo)
                    End If

                    ' The folder is created if missing before the viewer opens the report from it.
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    ' ShowDialog is modal, so the form is disposed only after the user closes it.
                    Using rptReport As New xFER110012
                        rptReport.ReportSource = ds
                        rptReport.ComprobanteInfo = ComprobanteInfo
                        rptReport.RPTPath = pdfPath
                        rptReport.WindowState = FormWindowState.Maximized
                        rptReport.IdPAG = IdPAG
                        rptReport.ShowDialog()
                    End Using
                Else
                    MessageBox.Show("No fue posible obtener el origen de datos del reporte.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' There is no Try here, so errors from the form reach the caller. Every other method shows its
    ''' own message instead.
    ''' </summary>
    Public Shared Sub ShowPreFacturas()
        Using frmPreFacturas As New xFEC500010()
            frmPreFacturas.ShowDialog()
        End Using
    End Sub


    ''' <summary>
    ''' Busca el PDF ya timbrado dentro del BOOK
    ''' y lo abre para mostrarlo desde ahí
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>
    ''' <remarks></remarks>
    Public Shared Sub ShowPreviewCBB(ComprobanteInfo As CLS_ComprobanteInfo)
        Dim BookBAL As CLS_Book
        Dim DMSBAL As CLS_FileFieldAttachmentBAL
        Dim FileToFind As String
        Dim FileToSave As String
        Dim TempDir As String
        Dim TempSubDir As String

        Try
            If ComprobanteInfo.Id > 0 Then
                'DOCUMENTOS - PASO 1: Agarrar Book
                'Si el Comprobante ya se ha timbrado entonces desplegamos el XML o el PDF

                If ComprobanteInfo.Id > 0 Then
                    BookBAL = New CLS_Book
                    DMSBAL = New CLS_FileFieldAttachmentBAL
                    FileToFind = DMSBAL.GetFileName(BookBAL.GetId("eFact_ReceivedCFD"), "E", ComprobanteInfo.Id, "SATReport")

                    If Not String.IsNullOrWhiteSpace(FileToFind) Then
                        'Antes de desplegar el PDF, debo confirmar que carpeta temporal
                        'voy a utilizar en la instalación
                        TempDir = Environment.CurrentDirectory & "\MINETRATEMP\"
                        Dim dirInfoBase As New DirectoryInfo(TempDir)

                        If dirInfoBase.Exists = False Then
                            dirInfoBase.Create()
                        End If

                        'La ruta del PDF que voy a visualizar
                        TempSubDir = Format(Now, "yyyyMMddHHmmss")
                        FileToSave = TempDir & TempSubDir & FileToFind


                        Try

                            'Antes de poder visualizar el PDF, voy a recuperarlo del BOOK
                            'para que el usuario no tenga que hacerlo

                            '   Localizar en la BD el documento que se requiere
                            Dim DMSData As Byte()

                            DMSData = DMSBAL.GetFileData(BookBAL.GetId("eFact_ReceivedCFD"), "E", ComprobanteInfo.Id, "SATReport")

                            If DMSData IsNot Nothing Then
                                ' The bytes must be on disk before the process starts.
                                ' Process.Start on a file path opens it with the application
                                ' associated with its extension.
                                CLS_FileAccess.WriteFile(FileToSave, DMSData)
                                Dim p2 As New ProcessStartInfo(FileToSave) With
                                 {
                                     .WorkingDirectory = TempDir
                                 }
                                Dim newProcess As New Process With
                                {
                                    .StartInfo = p2
                                }
                                newProcess.Start()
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

    Public Shared Sub ShowPreviewPDF(ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Comprobante As Boolean = False)
        Dim BookBAL As CLS_Book
        Dim DMSBAL As CLS_FileFieldAttachmentBAL
        Dim FileToFind As String
        Dim FileToSave As String
        Dim TempDir As String
        Dim TempSubDir As String

        Try
            'En validad hay que buscar en BOOK (para operaciones) o en la tabla en la BD para el Comprobante
            If ComprobanteInfo.Id > 0 AndAlso ComprobanteInfo.OperationBookId > 0 Then
                BookBAL = New CLS_Book

                DMSBAL = New CLS_FileFieldAttachmentBAL

                If Comprobante Then
                    'ver el del PAC
                    FileToFind = DMSBAL.GetFileName(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                Else
                    FileToFind = DMSBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                End If

                ' A PDF is generated only for the comprobante itself, and only when the book holds
                ' no "PDFFile" for it. Operation PDFs are only read, never created here.
                If Comprobante And String.IsNullOrWhiteSpace(FileToFind) Then
                    'Permitirle imprimir a pesar de que no tenga BOOK, pero usar Filas

                    Dim Data As CLS_ComprobanteBAL
                    Dim DataTemplate As CLS_PrintTemplateInfo
                    Data = New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                    DataTemplate = Data.GetComprobantePrintRule(ComprobanteInfo)
                    Dim RptCRXPath As String, aver As New CLS_ClientConfiguration
                    aver.GetConfig()
                    Dim rptCRX As New ReportDocument
                    Try
                    Dim ds2 As DataSet = Nothing
                    Dim dRP As DiskFileDestinationOptions
                    Dim SerieInfo As CLS_SerieInfo
                    Dim sFileFla As String = ""
                    ' If the series is not found, reading SerieInfo.Serie for the file name
                    ' throws, and the outer handler shows the message without exporting.
                    SerieInfo = New CLS_SerieBAL With {.ConnectionString = CONFIG.SystemConnectionString}.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                    ds2 = Data.GetReportDataSource(ComprobanteInfo, SerieInfo)
                    If DataTemplate IsNot Nothing Then
                        Dim dataAs As New CLS_PrintTemplateBAL
                        RptCRXPath = gSystemConfig.TempDirectory & dataAs.LookForRPTPublished(DataTemplate)
                    Else
                        RptCRXPath = gSystemConfig.TempDirectory & Data.LookForRPTPublished(ComprobanteInfo)
                    End If
                    rptCRX.Load(RptCRXPath)
                    rptCRX.SetDataSource(ds2)
                    Data.LoadQRCodeParameters(rptCRX, ComprobanteInfo)
                    '****************
                    'Se parametriza si se requiere almacenar el PDF dentro del BOOK
                    sFileFla = String.Format("{0}{1}{2}_{3}", _
                                                gSystemConfig.TempDirectory, SerieInfo.Serie.Trim, ComprobanteInfo.FolioNumber,
                                                Format(Now, "yyyyMMddHHmmss")
                                                )
                    dRP = New DiskFileDestinationOptions
                    dRP.DiskFileName = String.Format("{0}.pdf", sFileFla)

                    rptCRX.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    rptCRX.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                    rptCRX.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                    ' The last ExportFormatType assignment decides the format, so the exported
                    ' file is a PDF.
                    rptCRX.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                    rptCRX.ExportOptions.DestinationOptions = dRP
                    rptCRX.Export()
                    Dim BALConfig = New CLS_GeneralConfigBAL
                    Dim EOConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = BALConfig.LoadGeneralConfiguracion()
                    ' The PDF is uploaded to the book only when the general configuration asks for
                    ' it and the comprobante has no PDF recorded yet. The upload uses the file
                    ' just exported.
                    If EOConfig.SavePDFInDB And ComprobanteInfo.PDFFile.Trim = "" Then
                        ComprobanteInfo.PDFFile = String.Format("{0}.pdf", sFileFla)
                        If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) Then
                            If File.Exists(ComprobanteInfo.PDFFile) Then
                                Dim str As New CLS_FileFieldAttachmentBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                str.UploadFile(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile", gUsuario.Iniciales, ComprobanteInfo.PDFFile)
                            End If
                        End If
                    End If
                    ' PDFFile is set to the local export path whether or not it was uploaded, and
                    ' SetStatusEnvio receives that path.
                    ComprobanteInfo.PDFFile = String.Format("{0}.pdf", sFileFla)
                    Data.SetStatusEnvio(ComprobanteInfo)
                    dRP = Nothing
                    Finally
                        rptCRX.Close()
                        rptCRX.Dispose()
                    End Try

                    ' Inside this block Comprobante is always True, so the Else branch never runs.
                    ' The name is read again so that a PDF uploaded just above is found and opened
                    ' below. When nothing was uploaded, FileToFind stays empty and no file opens,
                    ' even though the export exists on disk.
                    If Comprobante Then
                        FileToFind = DMSBAL.GetFileName(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                    Else
                        FileToFind = DMSBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                    End If
                End If

                'DOCUMENTOS - PASO 1: Agarrar Book
                'Si el Comprobante ya se ha timbrado entonces desplegamos el XML o el PDF

                If (String.IsNullOrWhiteSpace(FileToFind) = False) Then

                    'Antes de desplegar el PDF, debo confirmar que carpeta temporal
                    'voy a utilizar en la instalación
                    TempDir = Environment.CurrentDirectory & "\MINETRATEMP\"
                    Dim dirInfoBase As New DirectoryInfo(TempDir)

                    If dirInfoBase.Exists = False Then
                        dirInfoBase.Create()
                    End If

                    'La ruta del PDF que voy a visualizar
                    TempSubDir = Format(Now, "yyyyMMddHHmmss")
                    FileToSave = TempDir & TempSubDir & FileToFind


                    Try

                        ' Localizar en la BD el documento que se requiere
                        Dim DMSData As Byte()

                        If Comprobante Then
                            DMSData = DMSBAL.GetFileData(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile")
                        Else
                            DMSData = DMSBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                        End If

                        ' A missing attachment opens nothing and shows no message.
                        If DMSData IsNot Nothing Then
                            CLS_FileAccess.WriteFile(FileToSave, DMSData)

                            Dim p2 As New ProcessStartInfo(FileToSave) With
                                {
                                    .WorkingDirectory = TempDir
                                }
                            Dim newProcess As New Process With
                                {
                                    .StartInfo = p2
                                }
                            newProcess.Start()
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreviewCBB: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as ShowPreviewPDF but for the "PDFFile_ACUSE" attachment. Nothing is generated
    ''' when it is missing.
    ''' </summary>
    Public Shared Sub ShowPreviewPDF2(ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Comprobante As Boolean = False)
        Dim BookBAL As CLS_Book
        Dim DMSBAL As CLS_FileFieldAttachmentBAL
        Dim FileToFind As String
        Dim FileToSave As String
        Dim TempDir As String
        Dim TempSubDir As String

        Try
            'En validad hay que buscar en BOOK (para operaciones) o en la tabla en la BD para el Comprobante
            If ComprobanteInfo.Id > 0 AndAlso ComprobanteInfo.OperationBookId > 0 Then
                BookBAL = New CLS_Book


                DMSBAL = New CLS_FileFieldAttachmentBAL

                If Comprobante Then
                    FileToFind = DMSBAL.GetFileName(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile_ACUSE")
                Else
                    FileToFind = DMSBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile_ACUSE")
                End If


                If (String.IsNullOrWhiteSpace(FileToFind) = False) Then

                    'Antes de desplegar el PDF, debo confirmar que carpeta temporal
                    'voy a utilizar en la instalación
                    TempDir = Environment.CurrentDirectory & "\MINETRATEMP\"
                    Dim dirInfoBase As New DirectoryInfo(TempDir)

                    If dirInfoBase.Exists = False Then
                        dirInfoBase.Create()
                    End If

                    'La ruta del PDF que voy a visualizar
                    TempSubDir = Format(Now, "yyyyMMddHHmmss")
                    FileToSave = TempDir & TempSubDir & FileToFind


                    Try

                        ' Localizar en la BD el documento que se requiere
                        Dim DMSData As Byte()

                        If Comprobante Then
                            DMSData = DMSBAL.GetFileData(ComprobanteInfo.ComprobanteBookId, "E", ComprobanteInfo.Id, "PDFFile_ACUSE")
                        Else
                            DMSData = DMSBAL.GetFileData(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile_ACUSE")
                        End If


                        If DMSData IsNot Nothing Then
                            CLS_FileAccess.WriteFile(FileToSave, DMSData)

                            Dim p2 As New ProcessStartInfo(FileToSave) With
                                {
                                    .WorkingDirectory = TempDir
                                }
                            Dim newProcess As New Process With
                                {
                                    .StartInfo = p2
                                }
                            newProcess.Start()
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ShowPreview: {0}", ex.Message))
        End Try
    End Sub

End Class
