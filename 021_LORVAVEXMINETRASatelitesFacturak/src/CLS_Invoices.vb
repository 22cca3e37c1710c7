' Runs the invoice actions behind a WinForms invoice grid: preview, e-mail, XML/PDF/Word export,
' printing, cancellation, copying, scheduling as recurring invoices, SAT status checks of received
' invoices, grid layout files, and finding a document across modules. Most public methods read
' num_doc, BookId and FolioSeries from the rows checked in a GridCheckMarksSelection. They load
' the full record with CLS_ComprobanteBAL.GetComprobante, pass it to a preview, mail, Crystal
' Reports or cancellation routine, and report the outcome by MessageBox and a Boolean. State is
' shared through the global gSystemConfig directories, the global CONFIG connection strings that
' ChangeConfig99Connection rewrites, and the Shared error text.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions


''' <summary>
''' Holds no instance state of its own. The only field is the Shared m_ErrorMessage, so every
''' instance reads and writes the same error text. Each method creates the business-layer objects it
''' needs on every call, and usually on every row.
''' </summary>
Public Class CLS_Invoices
    ''' <summary>
    ''' Module keys used by VerFormato. Their integer values key the ProjectsIds dictionary. When
    ''' they are stored in VerFormato's List(Of String), each value becomes its numeric text, so
    ''' Facturak is carried as "3" and not as its name.
    ''' </summary>
    Public Enum eCFDModules
        Zalrevik = 0
        AuditaNet = 1
        ValidaNet = 2
        Facturak = 3
    End Enum
    ''' <summary>
    ''' Shared, so the last message written through ErrorMessage by any instance stays visible to
    ''' every instance until something overwrites it. In this class only the Catch of
    ''' SendByMailSelectorRequestForCancellation writes it, and nothing here clears it after a
    ''' success.
    ''' </summary>
    Public Shared m_ErrorMessage As String
    ''' <summary>
    ''' Instance wrapper over the Shared field: setting it on one instance changes what every other
    ''' instance returns.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal value As String)
            m_ErrorMessage = value
        End Set
    End Property
    ''' <summary>
    ''' Previews the first checked invoice without the single-selection check that PrintPreview
    ''' applies. With three rows checked, only GetSelectedRow(0) is shown and the other rows stay
    ''' checked. It also skips the FaltanValoresEnComprobante save. Returns False on an empty
    ''' selection or on any exception, and True otherwise.
    ''' </summary>
    Public Function PrintPreview33(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            ' Sets the shared module name and directories before the preview. ApplicationDirectory
            ' comes from the executable folder but TempDirectory comes from the current working
            ' directory, so the two differ when the process was started elsewhere. The report
            ' exports in this class build their template paths on TempDirectory.
            gSystemConfig.ModuleName = "eFact"
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
            gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"

            ' fIsOK is still False here, so an empty selection returns False after the notice.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    ' The grid rows must be DataRowView objects with num_doc, BookId and
                    ' FolioSeries columns. A missing column, a null key or a row of another type
                    ' throws into the Catch, which also clears the selection.
                    Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                    ' Only the key fields are filled. GetComprobante returns the full record and
                    ' the variable is replaced by it, so the code after it works on the loaded
                    ' object and not on the key object.
                    Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                    Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                    TempComprobanteInfo.Id = NumDoc
                    TempComprobanteInfo.ComprobanteBookId = BookId
                    TempComprobanteInfo.FolioSeries = Serie
                    TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                    ' The direction is fixed to FacturasEmitidas, so this path treats every
                    ' selected document as an issued invoice.
                    CLS_FacturaPreview.ShowPreviewSelector(TempComprobanteInfo, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
                End If
            End If

            fIsOK = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Previews exactly one checked invoice. Zero rows give a notice; more than one row gives a
    ''' warning and clears the checks; both cases return False. Before the preview opens, a record
    ''' that FaltanValoresEnComprobante reports as incomplete is saved.
    ''' </summary>
    Public Function PrintPreview(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            gSystemConfig.ModuleName = "eFact"
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
            gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    ' Chr(13) & Chr(10) is a CR/LF pair, so the warning appears on three lines.
                    MessageBox.Show("Se ha seleccionado más de una Factura para visualizar," & Chr(13) & _
                                    Chr(10) & "Debe seleccionar únicamente una factura a visualizar." & Chr(13) & _
                                    Chr(10) & "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Clearing the checks here makes the user pick a single row again, instead of
                    ' leaving the multi-row selection in place.
                    TempGridCheckMarksSelection.ClearSelection()
                    Return fIsOK
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = NumDoc
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo.FolioSeries = Serie
                        TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                        ' Incomplete records are persisted with Save(…, Date.MinValue) before the
                        ' preview opens. ExportPDF and PrintPDF run the same check before
                        ' rendering.
                        If TempComprobanteBAL.FaltanValoresEnComprobante(TempComprobanteInfo) Then
                            TempComprobanteBAL.Save(TempComprobanteInfo, Date.MinValue)
                        End If


                        CLS_FacturaPreview.ShowPreviewSelector(TempComprobanteInfo, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)

                    End If
                End If
            End If

            fIsOK = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Previews the invoice of a single DataRow instead of a grid selection. A Nothing row does
    ''' nothing and still returns True. A missing column, or a num_doc or BookId that is not an
    ''' integer, throws into the Catch, which returns False. There is no selection to clear, and
    ''' unlike the grid overload there is no save of incomplete records.
    ''' </summary>
    Public Function PrintPreview(InvoiceRow As DataRow) As Boolean
        Dim fIsOK As Boolean
        Try
            If Not InvoiceRow Is Nothing Then
                ' The explicit CType to Integer throws InvalidCastException on a DBNull in num_doc
                ' or BookId rather than yielding 0.
                Dim NumDoc As Integer = CType(InvoiceRow("num_doc"), Integer)
                Dim BookId As Integer = CType(InvoiceRow("BookId"), Integer)
                Dim Serie As String = InvoiceRow("FolioSeries").ToString()

                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                TempComprobanteInfo.Id = NumDoc
                TempComprobanteInfo.ComprobanteBookId = BookId
                TempComprobanteInfo.FolioSeries = Serie
                TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                CLS_FacturaPreview.ShowPreviewSelector(TempComprobanteInfo, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
            End If

            fIsOK = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Re-sends each checked invoice by mail after one Yes/No confirmation. For each row the stored
    ''' record is loaded, its Email is replaced by the grid's Email column, and SendByMailSelector
    ''' picks the report engine. IsRefact suppresses every use of the progress control. The checks
    ''' are cleared in Finally on every path, including the return on an empty selection.
    ''' </summary>
    Public Function ReSendByEmail(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl, Optional IsRefact As Boolean = False) As Boolean
        Dim fIsOK As Boolean
        Dim fResult As Integer
        Try
            ' One business object serves every row of the loop.
            Dim tempComprobanteBAL As New CLS_ComprobanteBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Reenviar.")
                Return fIsOK
            Else
                ' The confirmation shows the count, for example "[3]" for three checked rows.
                ' Answering No skips all sending but still reaches fIsOK = True, so No returns
                ' True.
                If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount) _
                , "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    If Not IsRefact Then
                        ' The maximum equals the number of checked rows, so one PerformStep per
                        ' row fills the control by the end.
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                        ' The whole loop runs on the UI thread, so DoEvents lets the progress
                        ' control repaint between rows.
                        Application.DoEvents()
                    End If

                    ' Rows are handled in selection order, from index 0 to SelectedCount - 1. Each
                    ' value is read again from the selection at that index.
                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()
                        Dim Email As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("Email").ToString()

                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = NumDoc
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo.FolioSeries = Serie
                        TempComprobanteInfo = tempComprobanteBAL.GetComprobante(TempComprobanteInfo)
                        ' The address comes from the grid row, so the address in the grid takes
                        ' precedence over the stored one for this send. This method does not save
                        ' it back.
                        TempComprobanteInfo.Email = Email

                        ' SendByMailSelector rethrows any failure, so one failing row ends the
                        ' loop here and the remaining rows are not sent. Rows already sent keep
                        ' their IsSent mark.
                        fResult = SendByMailSelector(TempComprobanteInfo)

                        If fResult > 0 Then
                            ' The grid row is marked as sent only when the mailer returns a
                            ' positive count. The value goes into the bound DataRowView, and this
                            ' method does nothing to persist it.
                            CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("IsSent") = 1
                        End If
                        If Not IsRefact Then
                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        End If
                    Next

                    If Not IsRefact Then
                        XtraProgressControl1.Visible = False
                    End If

                    If fResult > 0 Then
                        MessageBox.Show("Proceso de envío terminado correctamente.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Proceso de envío con errores.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End If
            End If
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally hides the progress control (unless IsRefact is set) and clears the checks,
            ' whether the run finished, was declined or failed.
            If Not IsRefact Then
                XtraProgressControl1.Visible = False
            End If
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Mails pre-invoices, which have no stored comprobante yet. Each checked row supplies num_doc
    ''' and serie. The series record yields the document type and the operation, and
    ''' GetFakeComprobante builds a comprobante from the operation for SendByMailSelector to render
    ''' and send. A failing row ends the loop through the Catch, and the checks are always cleared
    ''' in Finally.
    ''' </summary>
    Public Function SendPrefactEmail(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl) As Boolean
        Dim fIsOK As Boolean
        Dim fResult As Integer
        Try
            ' The three business objects are created once and reused for every row.
            Dim TempSerieBAL As New CLS_SerieBAL
            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempOperacionBAL As New CLS_OperacionBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Reenviar.")
                Return fIsOK
            Else
                If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] pre-factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount) _
                        , "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        ' These rows use the column serie, not FolioSeries as the issued-invoice
                        ' rows do. The direct casts throw on DBNull. num_doc is read as text and
                        ' converted with CInt afterwards, so a non-numeric value fails at that
                        ' conversion.
                        Dim NumDoc As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("serie")
                        Dim Email As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("Email").ToString()

                        ' Lookup chain: the series gives OperationType, which selects the document
                        ' type, and the series together with the document number selects the
                        ' operation.
                        Dim TempSerieInfo As CLS_SerieInfo = TempSerieBAL.GetSeriesBySerie(Serie)
                        Dim TempTipoComprobanteInfo As CLS_TipoComprobanteInfo = TempTipoComprobanteBAL.GetTipoComprobante(CInt(TempSerieInfo.OperationType))
                        Dim TempOperacionInfo As CLS_OperacionInfo = TempOperacionBAL.GetOperacion(TempSerieInfo, CInt(NumDoc))
                        ' The operation is stamped with the current time as its invoice date, so
                        ' the pre-invoice that is sent carries the moment of sending rather than a
                        ' stored date.
                        TempOperacionInfo.InvoiceDate = Now
                        TempOperacionInfo.TipoComprobante = TempTipoComprobanteInfo
                        'Get the Comprobante Information to send it as inline attach
                        Dim TempComprobante As New CLS_ComprobanteInfo
                        ' The comprobante built here is only passed to the mailer; nothing in this
                        ' method saves it. The New instance created just before is replaced at
                        ' once.
                        TempComprobante = New CLS_OperacionBAL().GetFakeComprobante(TempOperacionInfo, Nothing)
                        TempComprobante.Email = Email

                        fResult = SendByMailSelector(TempComprobante)
                    Next

                    If fResult > 0 Then
                        MessageBox.Show("Proceso de envío terminado correctamente.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Proceso de envío con errores.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End If
            End If
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Renders pre-invoices to PDF files in a folder the user picks. Each row becomes a comprobante
    ''' the same way as in SendPrefactEmail. Its report data set and print template are then
    ''' fetched, and one shared ReportDocument is loaded, bound and exported for the row. Rows
    ''' without data are skipped silently.
    ''' </summary>
    Public Function ExportPDFPrefact(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl) As Boolean
        Dim fIsOK As Boolean
        Try
            Dim TempSerieBAL As New CLS_SerieBAL
            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempOperacionBAL As New CLS_OperacionBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Reenviar.")
                Return fIsOK
            Else
                If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] pre-factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount) _
                        , "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' One ReportDocument serves every row, and each Load replaces the previous
                    ' report. The Using disposes it on every exit, including the Return when no
                    ' folder is chosen.
                    Using TempCRDOC As New ReportDocument
                    Dim TempDiskFileDestinationOptions As DiskFileDestinationOptions = Nothing

                    Dim CarpetaGuardado As New FolderBrowserDialog

                    ' The dialog result is not read. A cancelled dialog leaves SelectedPath empty
                    ' on this new instance, and the next check treats that as no folder chosen.
                    CarpetaGuardado.ShowDialog()

                    Dim directory As String = CarpetaGuardado.SelectedPath

                    If directory = "" Then
                        MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                        ' Return Nothing in a Boolean function returns False. Finally still clears
                        ' the checks.
                        Return Nothing
                    End If

                    ' A trailing separator is appended so that file names can be concatenated
                    ' directly. For example, C:\Out becomes C:\Out\ and the file is written as
                    ' C:\Out\<name>.PDF.
                    directory = directory & "\"

                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim NumDoc As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("serie")

                        ' Same lookup chain as in SendPrefactEmail: series, then document type,
                        ' then operation.
                        Dim TempSerieInfo As CLS_SerieInfo = TempSerieBAL.GetSeriesBySerie(Serie)
                        Dim TempTipoComprobanteInfo As CLS_TipoComprobanteInfo = TempTipoComprobanteBAL.GetTipoComprobante(CInt(TempSerieInfo.OperationType))
                        Dim TempOperacionInfo As CLS_OperacionInfo = TempOperacionBAL.GetOperacion(TempSerieInfo, CInt(NumDoc))
                        TempOperacionInfo.InvoiceDate = Now
                        TempOperacionInfo.TipoComprobante = TempTipoComprobanteInfo
                        Dim TempComprobante As New CLS_ComprobanteInfo
                        TempComprobante = New CLS_OperacionBAL().GetFakeComprobante(TempOperacionInfo, Nothing)


                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        ' A Nothing data set, or one with no tables, skips the row without a
                        ' message, and the final success message is still shown.
                        Dim TempDs As DataSet = TempComprobanteBAL.GetReportDataSource(TempComprobante, TempSerieInfo)

                        If Not TempDs Is Nothing Then
                            If TempDs.Tables.Count > 0 Then
                                ' A print rule matched for this document, series and data set
                                ' takes precedence. Otherwise the comprobante's default published
                                ' template is used. Both names are prefixed with
                                ' gSystemConfig.TempDirectory, which this method never sets, so an
                                ' earlier call such as PrintPreview or a layout method must have
                                ' set it.
                                Dim TempComprobantePrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(TempComprobante, TempSerieInfo, TempDs)

                                Dim RptFileName As String = ""

                                If Not TempComprobantePrintTemplateInfo Is Nothing Then
                                    Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                    RptFileName = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempComprobantePrintTemplateInfo)
                                Else
                                    RptFileName = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(TempComprobante)
                                End If

                                'RELLENO DE LOS DATOS PDF
                                Dim nombreArchivo As String = ""

                                ' The data set is bound after Load, because each Load brings in
                                ' the report definition for this row.
                                TempCRDOC.Load(RptFileName)
                                TempCRDOC.SetDataSource(TempDs)

                                Dim TempComprobanteBAL2 As New CLS_ComprobanteBAL
                                ' The report's QR-code parameters are filled from the comprobante
                                ' before the export runs, using a separate business object.
                                TempComprobanteBAL2.LoadQRCodeParameters(TempCRDOC, TempComprobante)

                                ' The file name is the result of GetComprobanteOutputFileName plus
                                ' .PDF, so two rows that yield the same name export to the same
                                ' path.
                                nombreArchivo = String.Format("{0}.PDF", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobante))
                                TempDiskFileDestinationOptions = New DiskFileDestinationOptions()

                                TempDiskFileDestinationOptions.DiskFileName = String.Format("{0}{1}", directory, nombreArchivo)
                                ' ExportFormatType is assigned twice. The later value,
                                ' PortableDocFormat, is the one in force when Export runs.
                                TempCRDOC.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                TempCRDOC.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                TempCRDOC.ExportOptions.DestinationOptions = TempDiskFileDestinationOptions

                                TempCRDOC.Export()
                                TempDiskFileDestinationOptions = Nothing
                                Dim TempQRCodeBAL As New CLS_QRCodeBAL
                                TempQRCodeBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                            End If
                        End If


                    Next


                    ' Shown after the loop however many rows were skipped for missing data.
                    MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Using

                End If
            End If
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function


    ''' <summary>
    ''' Sends a document by mail using the same engine choice as SendByMailSelector. On failure the
    ''' user is asked whether to continue. Both answers return fResult, which is still 0 because the
    ''' failing send never assigned it.
    ''' </summary>
    Public Function SendAcuseByMailSelector(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim fResult As Integer
        Try
            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
            Dim TempComprobantePrintRuleInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(ComprobanteInfo)
            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempTipoComprobanteInfo As CLS_TipoComprobanteInfo = TempTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
            Dim TempReportType As String = ""

            ' Engine choice: the document type's ReportType is taken first, and a non-empty
            ' ReportType on the print rule overrides it. For example, type "Rpt" with rule "Xtra"
            ' gives "Xtra"; type "Rpt" with no rule gives "Rpt"; neither set leaves "", which is
            ' not "Rpt".
            If Not TempTipoComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TempTipoComprobanteInfo.ReportType) Then
                TempReportType = TempTipoComprobanteInfo.ReportType
            End If
            If Not TempComprobantePrintRuleInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TempComprobantePrintRuleInfo.ReportType) Then
                TempReportType = TempComprobantePrintRuleInfo.ReportType
            End If

            ' String.Compare runs with ignoreCase True, so "RPT" or "rpt" also select the Crystal
            ' path with the client configuration. Every other value, including an empty one, goes
            ' to SendByMailEx with a new XtraReportFactura.
            If String.Compare(TempReportType, "Rpt", True) = 0 Then
                Dim TempEstuderConfigurationBAL As New CLS_ClientConfiguration
                Dim TempEstuderConfigurationInfo As CLS_EstuderConfigurationInfo = TempEstuderConfigurationBAL.GetConfig()
                fResult = TempComprobanteBAL.SendByMail(ComprobanteInfo, TempEstuderConfigurationInfo, TempComprobantePrintRuleInfo)
            Else
                fResult = TempComprobanteBAL.SendByMailEx(ComprobanteInfo, New XtraReportFactura(), TempComprobantePrintRuleInfo)
            End If

        Catch ex As Exception
            If MessageBox.Show(String.Format("Se produjo un problema en el envio de la factura [{0}]. ¿Desea continuar?{1}{2}", ComprobanteInfo.FolioNumber, vbCrLf, ex.Message), _
                            "Seleccione una opcion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return fResult
            End If

        End Try

        Return fResult
    End Function

    ''' <summary>
    ''' Chooses the mail engine from the document type and the print rule (the rule wins when it
    ''' sets ReportType), and returns the count from SendByMail or SendByMailEx. Failures are
    ''' rethrown as a plain Exception that carries only the message, so callers lose the original
    ''' type and stack trace. ReSendByEmail and SendPrefactEmail stop their loops on it.
    ''' </summary>
    Public Function SendByMailSelector(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim fResult As Integer
        Try
            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
            Dim TempComprobantePrintRuleInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(ComprobanteInfo)
            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempTipoComprobanteInfo As CLS_TipoComprobanteInfo = TempTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
            Dim TempReportType As String = ""

            If Not TempTipoComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TempTipoComprobanteInfo.ReportType) Then
                TempReportType = TempTipoComprobanteInfo.ReportType
            End If
            If Not TempComprobantePrintRuleInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TempComprobantePrintRuleInfo.ReportType) Then
                TempReportType = TempComprobantePrintRuleInfo.ReportType
            End If

            If String.Compare(TempReportType, "Rpt", True) = 0 Then
                Dim TempEstuderConfigurationBAL As New CLS_ClientConfiguration
                Dim TempEstuderConfigurationInfo As CLS_EstuderConfigurationInfo = TempEstuderConfigurationBAL.GetConfig()
                fResult = TempComprobanteBAL.SendByMail(ComprobanteInfo, TempEstuderConfigurationInfo, TempComprobantePrintRuleInfo)
            Else
                fResult = TempComprobanteBAL.SendByMailEx(ComprobanteInfo, New XtraReportFactura(), TempComprobantePrintRuleInfo)
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return fResult
    End Function

    ''' <summary>
    ''' Same engine choice as SendByMailSelector, for a cancellation request. The flag is set on the
    ''' business object before the print-rule lookup, so both that lookup and the send see it. No
    ''' dialog is shown: a failure returns 0 and leaves its text in the Shared ErrorMessage for the
    ''' caller to read.
    ''' </summary>
    Public Function SendByMailSelectorRequestForCancellation(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim fResult As Integer
        Try
            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
            TempComprobanteBAL.EsSolicitudCancelacion = True
            Dim TempComprobantePrintRuleInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(ComprobanteInfo)
            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempTipoComprobanteInfo As CLS_TipoComprobanteInfo = TempTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
            Dim TempReportType As String = ""

            If Not TempTipoComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TempTipoComprobanteInfo.ReportType) Then
                TempReportType = TempTipoComprobanteInfo.ReportType
            End If
            If Not TempComprobantePrintRuleInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TempComprobantePrintRuleInfo.ReportType) Then
                TempReportType = TempComprobantePrintRuleInfo.ReportType
            End If

            If String.Compare(TempReportType, "Rpt", True) = 0 Then
                Dim TempEstuderConfigurationBAL As New CLS_ClientConfiguration
                Dim TempEstuderConfigurationInfo As CLS_EstuderConfigurationInfo = TempEstuderConfigurationBAL.GetConfig()
                fResult = TempComprobanteBAL.SendByMail(ComprobanteInfo, TempEstuderConfigurationInfo, TempComprobantePrintRuleInfo)
            Else
                fResult = TempComprobanteBAL.SendByMailEx(ComprobanteInfo, New XtraReportFactura(), TempComprobantePrintRuleInfo)
            End If

        Catch ex As Exception
            ErrorMessage = ex.Message
            Return 0
        End Try

        Return fResult
    End Function
    ''' <summary>
    ''' Creates a new pre-invoice operation from each checked invoice through
    ''' CopyAndCreateOperationFromComprobante, with progress shown per row. A failing row stops the
    ''' loop in the Catch, and copies already made remain. Finally clears the checks and hides the
    ''' progress control on every path.
    ''' </summary>
    Public Function CopyOperation(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl) As Boolean
        Dim fIsOK As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Copiar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    ' Rows are copied in selection order, one business object per row.
                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                        ' Only this method trims the series before use, so a series stored with
                        ' trailing spaces reaches the business layer without them.
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString().Trim

                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        TempComprobanteBAL.CopyAndCreateOperationFromComprobante(NumDoc, BookId, Serie)

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    XtraProgressControl1.Visible = False
                    MessageBox.Show("Prefacturas copiadas y generadas correctamente. Puede verificarlas en la opción Facturas pendientes por emitir.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Creates the replacement operation for a re-invoiced document and returns the business
    ''' layer's result, or 0 after a message box when that call throws. The function name serves as
    ''' the return variable and starts at 0.
    ''' </summary>
    Public Function CopyOperationRefacturacion(SelectedCount As Integer, ComprobanteId As Integer, ComprobanteBookId As Integer, Serie As String _
                                               , TipoRelacion As String, UUIDRelacionado As String, FHAFacturaOriginalRefact As DateTime) As Integer
        CopyOperationRefacturacion = 0
        Try
            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
            CopyOperationRefacturacion = TempComprobanteBAL.CopyAndCreateOperationFromComprobanteRefacturacion(ComprobanteId, ComprobanteBookId, Serie, "04", UUIDRelacionado, FHAFacturaOriginalRefact)

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

        Return CopyOperationRefacturacion
    End Function
    ''' <summary>
    ''' Schedules each checked invoice as a recurring one. The user first picks a start date and a
    ''' periodicity. A date before today or an empty periodicity aborts with False before any row is
    ''' touched. Each row then goes to SendOperationToFacturasFijas with the same date and
    ''' periodicity.
    ''' </summary>
    Public Function SendInvoiceToFacturasFijas(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl) As Boolean
        Dim fIsOK As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
            Else
                Dim fecha As Date
                fecha = CLS_OpenCommonDialogs.PerformDateParameterDialog("Seleccione la fecha de programación de la factura.", "Fecha:")
                If IsDate(fecha) Then
                    ' The comparison is with Now.Date, which is midnight today, so today itself
                    ' passes. At 10:00, picking today gives today at 00:00, which is not less than
                    ' Now.Date, so it is accepted; yesterday is rejected.
                    If fecha < Now.Date Then
                        MessageBox.Show("La fecha seleccionada es incorrecta, Debe ser mayor o igual a la fecha actual.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If

                ' GetPeriodicidad returns an empty string on cancel and Nothing if its dialog
                ' throws. Both stop the process here.
                Dim Periodicidad As String = GetPeriodicidad()
                If String.IsNullOrEmpty(Periodicidad) Then
                    MessageBox.Show("Porceso Incorrecto, Debe seleccionar un Periodo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                Dim Resultado As Boolean = False

                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()
                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()


                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Resultado = TempComprobanteBAL.SendOperationToFacturasFijas(NumDoc, BookId, Serie, fecha, Periodicidad)
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()


                    Next

                End If
                ' Returning from inside Try still runs Finally, which hides the progress control
                ' and clears the checks. The closing Return fIsOK is reached only on an empty
                ' selection or through the Catch, and gives False in both cases.
                Return Resultado
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False

            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Same flow as SendInvoiceToFacturasFijas for pre-invoice rows, without a progress control,
    ''' and calling SendOperationToFacturasFijas2. These rows are read through the columns NUM_DOC
    ''' and Serie.
    ''' </summary>
    Public Function SendPreFacToFacturasFijas(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
            Else

                Dim fecha As Date
                fecha = CLS_OpenCommonDialogs.PerformDateParameterDialog("Seleccione la fecha de programación de la factura.", "Fecha:")
                If IsDate(fecha) Then
                    If fecha < Now.Date Then
                        MessageBox.Show("La fecha seleccionada es incorrecta, Debe ser mayor o igual a la fecha actual.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If

                Dim Periodicidad As String = GetPeriodicidad()
                If String.IsNullOrEmpty(Periodicidad) Then
                    MessageBox.Show("Porceso Incorrecto, Debe seleccionar un Periodo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                Dim Resultado As Boolean = False
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        ' DataRowView finds columns by name regardless of case when no two columns
                        ' differ only by case, so NUM_DOC resolves to a num_doc column.
                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("NUM_DOC")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("Serie").ToString()


                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Resultado = TempComprobanteBAL.SendOperationToFacturasFijas2(NumDoc, BookId, Serie, fecha, Periodicidad)

                    Next

                End If
                Return Resultado
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function


    ''' <summary>
    ''' Returns CanceloDocumento of a fresh CLS_ComprobanteBAL, converted to Boolean. Cancel and
    ''' CancelarFacturaImportada write this flag through the Shared SetCanceloDocumento.
    ''' </summary>
    Public Function GetSeCancelo() As Boolean
        Return CType(New CLS_ComprobanteBAL().CanceloDocumento, Boolean)
    End Function

    ''' <summary>
    ''' Cancels exactly one checked document. After the optional confirmation it asks the SAT status
    ''' service whether the document can be cancelled and collects the reason and related UUID in
    ''' xFEC830010. It then either retries an already-cancelled CFDI with the PAC, or cancels the
    ''' document through CancelaComprobante and copies the new flags into the grid row. Returns True
    ''' only when this call cancelled the document.
    ''' </summary>
    Public Function Cancel(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl, Optional SeCancelaPago As Boolean = False, Optional IsRefact As Boolean = False) As Boolean
        Dim fIsOK As Boolean
        Dim fResult As Integer
        Dim fIsCanceled As Boolean
        Try
            Dim TempComprobanteBAL As New CLS_ComprobanteBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Factura a Cancelar," & Chr(13) & _
                                    Chr(10) & "solo se puede Cancelar de una por una." & Chr(13) & _
                                    Chr(10) & "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return fIsOK
                Else
                    ' Read from GetSelectedRow(0), which is the only checked row at this point.
                    Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                    Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                    TempComprobanteInfo.Id = NumDoc
                    TempComprobanteInfo.ComprobanteBookId = BookId
                    ' The key carries no FolioSeries here, unlike the preview methods, so
                    ' GetComprobante receives only the Id and the book.
                    TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                    Dim TempResult As DialogResult = DialogResult.Yes
                    ' A payment cancellation (SeCancelaPago) or a re-invoicing run (IsRefact)
                    ' skips the question, and TempResult stays Yes.
                    If Not SeCancelaPago AndAlso Not IsRefact Then
                        TempResult = MessageBox.Show(String.Format("¿Desea Cancelar la Factura, Serie: " & TempComprobanteInfo.FolioSeries & " Folio: " & TempComprobanteInfo.FolioNumber & " ?", _
                                                                    TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    End If
                    If TempResult = DialogResult.Yes Then
                        ' With IsRefact set, the progress control is never touched, either here or
                        ' in Finally.
                        If Not IsRefact Then
                            XtraProgressControl1.Visible = True
                            XtraProgressControl1.BringToFront()
                            XtraProgressControl1.Reset()
                            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                            Application.DoEvents()
                        End If

                        'FORMATO DE CANCELACIÓN
                        Dim cancelEnum As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(CLS_ComprobanteBAL.GetCfdiStatus(TempComprobanteInfo.EmisorRFC, TempComprobanteInfo.ReceptorRfc, TempComprobanteInfo.Total, TempComprobanteInfo.UUID).EsCancelable)
                        Dim MotivoCancelacion As String
                        Dim UUID As String
                        Using xfec83010 As New Forms.xFEC830010()
                            ' Only a NO_CANCELABLE answer restricts the dialog to cancellation by
                            ' substitution; every other answer leaves the dialog unrestricted.
                            xfec83010.OnlyBySustitution = (cancelEnum = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE)
                            ' Any result other than OK aborts before anything is cancelled.
                            ' Finally still hides the progress control.
                            If xfec83010.ShowDialog <> DialogResult.OK Then
                                MessageBox.Show("Proceso de cancelación de comprobante cancelado por el usuario", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return False
                            End If
                            MotivoCancelacion = xfec83010.MotivoCancelacion
                            UUID = xfec83010.UUID
                        End Using
                        'FINAL FORMATO DE CANCELACIÓN


                        If TempComprobanteInfo.IsCancelled Then
                            ' Only versions 3.0, 3.2, 3.3 and 4.0 are sent to the PAC. Any other
                            ' version that is already cancelled only gets the CFD notice.
                            If TempComprobanteInfo.Version = "3.2" OrElse TempComprobanteInfo.Version = "3.0" OrElse TempComprobanteInfo.Version = "3.3" OrElse TempComprobanteInfo.Version = "4.0" Then
                                If TempComprobanteInfo.isCancelledSAT Then
                                    MessageBox.Show("El Comprobante CFDI, Serie: " & TempComprobanteInfo.FolioSeries & " Folio: " & TempComprobanteInfo.FolioNumber & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' Records that the document ended up cancelled, for
                                    ' GetSeCancelo to read, in the case where both the system and
                                    ' the SAT already show it as cancelled.
                                    CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                Else
                                    MessageBox.Show("El Comprobante CFDI, Serie: " & TempComprobanteInfo.FolioSeries & " Folio: " & TempComprobanteInfo.FolioNumber & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' The document is cancelled in the system but not in the SAT,
                                    ' so the cancellation is retried with the PAC using the reason
                                    ' and UUID from the dialog. This branch never sets
                                    ' fIsCanceled, so after its messages the method returns False.
                                    fResult = TempComprobanteBAL.CancelaCFDIRetry(TempComprobanteInfo, MotivoCancelacion, UUID, False)
                                    If fResult > 0 Then
                                        MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If

                                End If

                            Else
                                MessageBox.Show("El Comprobante CFD, Serie: " & TempComprobanteInfo.FolioSeries & " Folio: " & TempComprobanteInfo.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            'Si no esta cancelado
                            fResult = TempComprobanteBAL.CancelaComprobante(TempComprobanteInfo, MotivoCancelacion, UUID, False)
                            If fResult > 0 Then
                                ' The grid row mirrors the object's flags, written as 1 or 0, as
                                ' they stand after CancelaComprobante returns.
                                CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelled") = If(TempComprobanteInfo.IsCancelled, 1, 0)
                                CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT") = If(TempComprobanteInfo.isCancelledSAT, 1, 0)


                                fIsCanceled = True
                            End If

                        End If
                        ' With IsRefact set, the caller's progress control stays as it was.
                        If Not IsRefact Then
                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                            XtraProgressControl1.Visible = False
                        End If

                        ' fIsCanceled implies fResult > 0. So for CFDI, CFDI32 and CFDI33
                        ' configurations the message names both the system and the SAT, and every
                        ' other configured version gets the system-only message.
                        If fIsCanceled Then
                            Dim tempGeneralConfigInfo As CLS_GeneralConfigInfo
                            Dim tempGeneralConfigBal As New CLS_GeneralConfigBAL()
                            ' The general configuration only decides the wording of the closing
                            ' message.
                            tempGeneralConfigInfo = tempGeneralConfigBal.LoadGeneralConfiguracion

                            If tempGeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse tempGeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse tempGeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                If fResult > 0 Then
                                    MessageBox.Show("Comprobante CFDI Cancelado correctamente en el sistema y en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show("Comprobante Cancelado correctamente en el sistema.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                MessageBox.Show("Comprobante Cancelado correctamente en el sistema.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            Return False
                        End If

                    Else
                        Return False
                    End If
                End If
            End If
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            If Not IsRefact Then
                XtraProgressControl1.Visible = False
            End If
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Cancels an imported document found by UUID and date, with no dialogs. The Integer result of
    ''' CancelaComprobanteImportado is passed to SetCanceloDocumento, the same flag that Cancel sets
    ''' and GetSeCancelo reads. Failures are rethrown with the message only.
    ''' </summary>
    Public Sub CancelarFacturaImportada(uuid As String, fecha As Date)
        Try
            Dim lMaestraBAL As New CLS_ComprobanteBAL
            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
            TempComprobanteInfo = lMaestraBAL.GetComprobanteByUuidFecha(uuid, fecha)
            Dim Result As Integer = lMaestraBAL.CancelaComprobanteImportado(TempComprobanteInfo)
            CLS_ComprobanteBAL.SetCanceloDocumento(Result)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels every checked document after one confirmation of the count. Each row loads its
    ''' record, queries SAT cancelability and opens the reason dialog, then either retries an
    ''' already-cancelled CFDI with the PAC or cancels the document. Cancelling the dialog on any
    ''' row returns False at once, and rows handled before it stay cancelled. The checks are not
    ''' cleared afterwards.
    ''' </summary>
    Public Function CancelMany(TempGridCheckMarksSelection As GridCheckMarksSelection, XtraProgressControl1 As XtraProgressControl) As Boolean
        Dim fIsOK As Boolean
        Dim fResult As Integer
        Try
            ' One business object serves every row of the loop.
            Dim TempComprobanteBAL As New CLS_ComprobanteBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
                Return fIsOK
            Else
                If MessageBox.Show(String.Format("¿Confirma que desea cancelar {0} comprobantes?", TempGridCheckMarksSelection.SelectedCount) _
                        , "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()


                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = NumDoc
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                        Application.DoEvents()


                        'FORMATO DE CANCELACIÓN
                        Dim cancelEnum As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(CLS_ComprobanteBAL.GetCfdiStatus(TempComprobanteInfo.EmisorRFC, TempComprobanteInfo.ReceptorRfc, TempComprobanteInfo.Total, TempComprobanteInfo.UUID).EsCancelable)
                        Dim MotivoCancelacion As String
                        Dim UUID As String
                        Using xfec83010 As New Forms.xFEC830010()
                            ' The reason dialog opens once per row, so each document gets its own
                            ' reason and related UUID.
                            xfec83010.OnlyBySustitution = cancelEnum = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE
                            If xfec83010.ShowDialog <> DialogResult.OK Then
                                MessageBox.Show("Proceso de cancelación de comprobante cancelado por el usuario", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return False
                            End If
                            MotivoCancelacion = xfec83010.MotivoCancelacion
                            UUID = xfec83010.UUID
                        End Using
                        'FINAL FORMATO DE CANCELACIÓN


                        If TempComprobanteInfo.IsCancelled Then
                            ' Here versions 3.2, 3.0, 3.3 and 4.0 are retried with the PAC. Every other
                            ' already-cancelled version only gets the CFD message.
                            If TempComprobanteInfo.Version = "3.2" OrElse TempComprobanteInfo.Version = "3.0" OrElse TempComprobanteInfo.Version = "3.3" OrElse TempComprobanteInfo.Version = "4.0" Then
                                fResult = TempComprobanteBAL.CancelaCFDIRetry(TempComprobanteInfo, MotivoCancelacion, UUID, False)
                            Else
                                MessageBox.Show("El Comprobante CFD, Serie: " & TempComprobanteInfo.FolioSeries & " Folio: " & TempComprobanteInfo.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        Else
                            'Si no esta cancelado
                            fResult = TempComprobanteBAL.CancelaComprobante(TempComprobanteInfo, MotivoCancelacion, UUID, False)
                            If fResult > 0 Then
                                ' Unlike Cancel, both grid flags are set to 1 directly instead of
                                ' being copied from the record.
                                CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("IsCancelled") = 1
                                CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("IsCancelledSAT") = 1
                            End If

                        End If

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                        XtraProgressControl1.Visible = False
                    Next

                    ' Shown whenever the loop finishes, whatever the results of the individual
                    ' rows were.
                    MessageBox.Show("Proceso de cancelacion terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Opens the XML viewer xFEC750010 for exactly one checked document, as a modal dialog owned by
    ''' ParentForm. Zero or several checked rows return False with a notice, and several rows also
    ''' clear the checks.
    ''' </summary>
    Public Function ShowXML(TempGridCheckMarksSelection As GridCheckMarksSelection, ParentForm As Form) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Factura para visualizar," & Chr(13) & _
                                    Chr(10) & "Debe seleccionar únicamente una factura a visualizar." & Chr(13) & _
                                    Chr(10) & "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return fIsOK
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = NumDoc
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo.FolioSeries = Serie
                        TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                        ' The type is inferred from the New expression. ShowDialog(ParentForm)
                        ' blocks until the viewer closes.
                        Dim fShowXML = New xFEC750010(TempComprobanteInfo)
                        fShowXML.ShowDialog(ParentForm)

                    End If
                End If
            End If

            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Shows the PDF preview of exactly one checked document through ShowPreviewPDF, with True as
    ''' its second argument. Zero or several checked rows return False with a notice.
    ''' </summary>
    Public Function ShowPDF(TempGridCheckMarksSelection As GridCheckMarksSelection, ParentForm As Form) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Factura para visualizar," & Chr(13) & _
                                    Chr(10) & "Debe seleccionar únicamente una factura a visualizar." & Chr(13) & _
                                    Chr(10) & "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return fIsOK
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = NumDoc
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo.FolioSeries = Serie
                        TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                        CLS_FacturaPreview.ShowPreviewPDF(TempComprobanteInfo, True)

                    End If
                End If
            End If

            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Shows the cancellation acknowledgement of one checked document. The grid row must say
    ''' IsCancelledSAT and the loaded record must carry AcuseCancelado. Otherwise a notice is shown
    ''' and the checks are cleared.
    ''' </summary>
    Public Function ShowAcuse(TempGridCheckMarksSelection As GridCheckMarksSelection, ParentForm As Form) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Mostrar Acuse.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Se ha seleccionado más de una Factura para visualizar," & Chr(13) & _
                                    Chr(10) & "Debe seleccionar únicamente una factura a visualizar." & Chr(13) & _
                                    Chr(10) & "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return fIsOK
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        ' CBool on the grid value throws on a DBNull, and the Catch then shows the
                        ' error. Exit Function returns the default False.
                        If Not CBool(CType((TempGridCheckMarksSelection.GetSelectedRow(0)), DataRowView)("IsCancelledSAT")) Then
                            MessageBox.Show("Debe seleccionar una factura cancelada (en el SAT) para poder visualizar el Acuse", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TempGridCheckMarksSelection.ClearSelection()
                            Exit Function
                        End If
                        Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = NumDoc
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo.FolioSeries = Serie
                        TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                        ' The acknowledgement must be present on the loaded record even when the
                        ' grid row already says cancelled in the SAT. Without it no viewer opens,
                        ' and fIsOK still becomes True.
                        If TempComprobanteInfo.AcuseCancelado IsNot Nothing Then
                            Dim xfec77010 = New xFEC770010(TempComprobanteInfo)
                            xfec77010.ShowDialog(ParentForm)
                        Else
                            MessageBox.Show("El comprobante seleccionado no tiene Acuse de Cancelación", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TempGridCheckMarksSelection.ClearSelection()
                        End If
                    End If
                End If
            End If

            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Runs VerifyAddenda on the first checked document only. Other checked rows are ignored, and
    ''' the checks are not cleared. The success message appears whenever VerifyAddenda returns
    ''' without throwing, and errors are shown prefixed with AddAddenda:.
    ''' </summary>
    Public Function AddAddenda(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                    Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                    Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                    TempComprobanteInfo.Id = NumDoc
                    TempComprobanteInfo.ComprobanteBookId = BookId
                    TempComprobanteInfo.FolioSeries = Serie
                    TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                    CLS_Addenda.VerifyAddenda(TempComprobanteInfo)

                    MessageBox.Show("Addenda agregada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If

            fIsOK = True

        Catch ex As Exception
            MessageBox.Show(String.Format("AddAddenda: {0}", ex.Message))
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Saves the stored XML of each checked document into a chosen folder, named by
    ''' GetComprobanteOutputFileName plus .xml. Documents of version "CBB" are skipped. A file that
    ''' already exists is left untouched and that row is skipped without notice. An XML that fails
    ''' to parse ends the loop through the Catch.
    ''' </summary>
    Public Function ExportXML(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar los XML seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                        Dim CarpetaGuardado As New FolderBrowserDialog

                        CarpetaGuardado.ShowDialog()

                        Dim directory As String = CarpetaGuardado.SelectedPath

                        If directory = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            ' Nothing becomes False here. This method has no Finally, so the
                            ' checks stay as they were.
                            Return Nothing
                        End If

                        directory = directory & "\"


                        For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                            Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                            Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                            TempComprobanteInfo.Id = NumDoc
                            TempComprobanteInfo.ComprobanteBookId = BookId
                            TempComprobanteInfo.FolioSeries = Serie
                            TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)
                            ' Rows of version "CBB" are passed over with no file and no notice.
                            If TempComprobanteInfo.Version <> "CBB" Then
                                Dim TempXmlDocument As New System.Xml.XmlDocument
                                ' Trim matters because LoadXml rejects whitespace before an XML
                                ' declaration, and stored text may carry such whitespace. The
                                ' document is saved back out through XmlDocument rather than
                                ' written as raw text.
                                TempXmlDocument.LoadXml(TempComprobanteInfo.CFDXML.Trim())
                                Dim ArchivoGuardado As String = ""

                                ArchivoGuardado = String.Format("{0}.xml", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))

                                'GUARDANDO EL XML
                                If Not System.IO.File.Exists(directory & ArchivoGuardado) Then
                                    ' Existing files are never overwritten, so exporting twice to
                                    ' the same folder keeps the first copies.
                                    TempXmlDocument.Save(directory & ArchivoGuardado)
                                End If
                            End If
                        Next

                        MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                End If
            End If

            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function
    ''' <summary>
    ''' Performs the same steps as ExportXML: the same prompts, the same CBB skip, the same file
    ''' names and the same rule of not overwriting.
    ''' </summary>
    Public Function ExportXML2(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar los XML seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                        Dim CarpetaGuardado As New FolderBrowserDialog

                        CarpetaGuardado.ShowDialog()

                        Dim directory As String = CarpetaGuardado.SelectedPath

                        If directory = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Return Nothing
                        End If

                        directory = directory & "\"


                        For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                            Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                            Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                            TempComprobanteInfo.Id = NumDoc
                            TempComprobanteInfo.ComprobanteBookId = BookId
                            TempComprobanteInfo.FolioSeries = Serie
                            TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)
                            If TempComprobanteInfo.Version <> "CBB" Then
                                Dim TempXmlDocument As New System.Xml.XmlDocument
                                TempXmlDocument.LoadXml(TempComprobanteInfo.CFDXML.Trim())
                                Dim ArchivoGuardado As String = ""

                                ArchivoGuardado = String.Format("{0}.xml", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))

                                'GUARDANDO EL XML
                                If Not System.IO.File.Exists(directory & ArchivoGuardado) Then
                                    TempXmlDocument.Save(directory & ArchivoGuardado)
                                End If
                            End If
                        Next

                        MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                End If
            End If

            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Saves the SAT cancellation acknowledgement of each checked document as AC_&lt;output
    ''' name&gt;.XML. Three kinds of row are skipped: rows the grid shows as not cancelled in the
    ''' SAT, rows without AcuseCancelado, and CBB documents. The first two get a notice each. The
    ''' final success message appears in every case.
    ''' </summary>
    Public Function ExportAcuseCancelado(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Mostrar Acuse.")
                Return fIsOK
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar los Acuses de Cancelación de los comprobantes seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                        Dim CarpetaGuardado As New FolderBrowserDialog

                        CarpetaGuardado.ShowDialog()

                        Dim directory As String = CarpetaGuardado.SelectedPath

                        If directory = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Return Nothing
                        End If

                        directory = directory & "\"


                        For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            ' Read as Boolean from the grid before the record loads; a DBNull
                            ' throws and the Catch ends the run. The record is loaded even for
                            ' rows that are not cancelled, so that the notice can show the series
                            ' and folio.
                            Dim cancel As Boolean = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("IsCancelledSAT")
                            Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                            Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                            TempComprobanteInfo.Id = NumDoc
                            TempComprobanteInfo.ComprobanteBookId = BookId
                            TempComprobanteInfo.FolioSeries = Serie
                            TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                            If cancel Then

                                If TempComprobanteInfo.AcuseCancelado IsNot Nothing Then

                                    If TempComprobanteInfo.Version <> "CBB" Then
                                        Dim TempXmlDocument As New System.Xml.XmlDocument
                                        ' Unlike the invoice XML export, the acknowledgement text
                                        ' is not trimmed before parsing.
                                        TempXmlDocument.LoadXml(TempComprobanteInfo.AcuseCancelado)
                                        Dim ArchivoGuardado As String = ""

                                        ArchivoGuardado = String.Format("AC_{0}.XML", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))

                                        'GUARDANDO EL XML
                                        If Not System.IO.File.Exists(directory & ArchivoGuardado) Then
                                            TempXmlDocument.Save(directory & ArchivoGuardado)
                                        End If
                                    End If

                                Else
                                    ' The notice joins the series and folio with no separator, so
                                    ' series A and folio 15 show as A15.
                                    MessageBox.Show("El comprobante " & TempComprobanteInfo.FolioSeries.ToString & TempComprobanteInfo.FolioNumber & " no tiene Acuse de Cancelación, no pudo descargarse.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                End If

                            Else
                                MessageBox.Show("El comprobante " & TempComprobanteInfo.FolioSeries.ToString & TempComprobanteInfo.FolioNumber & " no está cancelado (en el SAT), no se pudo exportar el acuse.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            End If

                        Next

                        MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                End If
            End If

            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Defaults to issued invoices.
    ''' </summary>
    Public Function ExportPDF(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Return ExportPDF(TempGridCheckMarksSelection, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
    End Function

    ''' <summary>
    ''' Exports each checked document as a PDF into a chosen folder. For received invoices, a PDF
    ''' stored on the operation is copied as is when present. Otherwise the report data set and
    ''' print template are used, with the "Recibidas" series for received invoices. CBB documents
    ''' and rows without report data are skipped silently. Returns True once the selection is
    ''' non-empty and no exception occurred, whether or not the user confirmed.
    ''' </summary>
    Public Function ExportPDF(TempGridCheckMarksSelection As GridCheckMarksSelection, CfdDirection As CLS_ComprobanteInfo.eCFDDirection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Using TempCRDOC As New ReportDocument
                        Dim TempDiskFileDestinationOptions As DiskFileDestinationOptions = Nothing

                        Dim CarpetaGuardado As New FolderBrowserDialog

                        CarpetaGuardado.ShowDialog()

                        Dim directory As String = CarpetaGuardado.SelectedPath

                        If directory = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Return Nothing
                        End If

                        directory = directory & "\"

                        For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                            Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                            Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                            Dim TempSerieInfo As CLS_SerieInfo
                            TempComprobanteInfo.Id = NumDoc
                            TempComprobanteInfo.ComprobanteBookId = BookId
                            TempComprobanteInfo.FolioSeries = Serie
                            TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)
                            ' Version "CBB" rows produce no file and no notice.
                            If TempComprobanteInfo.Version <> "CBB" Then

                                Dim TempSerieBAL As New CLS_SerieBAL
                                TempSerieInfo = New CLS_SerieInfo
                                ' Every direction other than FacturasEmitidas reads the series
                                ' named "Recibidas" instead of the document's own series.
                                If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                    TempSerieInfo = TempSerieBAL.GetSeriesBySerie(Serie)
                                Else
                                    TempSerieInfo = TempSerieBAL.GetSeriesBySerie("Recibidas")
                                End If

                                ' Attachment path for received invoices: a stored file name means
                                ' a PDF exists. If its data is Nothing, the row is skipped and no
                                ' file is written. Otherwise the bytes are written to
                                ' <folder><output name>.pdf and the row ends there. With no stored
                                ' name, the code falls through to rendering.
                                If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                                    Dim TempFileFieldAttachmentBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                                    Dim TempFileNamePDF As String = TempFileFieldAttachmentBAL.GetFileName(TempComprobanteInfo.OperationBookId, "E", TempComprobanteInfo.OperationId, "PDFFile")

                                    If Not String.IsNullOrEmpty(TempFileNamePDF) Then
                                        Dim file As Byte()
                                        file = TempFileFieldAttachmentBAL.GetFileData(TempComprobanteInfo.OperationBookId, "E", TempComprobanteInfo.OperationId, "PDFFile")
                                        If file Is Nothing Then
                                            Continue For
                                        End If
                                        Dim ArchivoGuardadoPDF As String = String.Format("{0}.pdf", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))
                                        PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(String.Format("{0}{1}", directory, ArchivoGuardadoPDF), file)
                                        Continue For
                                    End If
                                End If

                                Dim TempDs As DataSet = TempComprobanteBAL.GetReportDataSource(TempComprobanteInfo, TempSerieInfo)

                                If Not TempDs Is Nothing Then
                                    If TempDs.Tables.Count > 0 Then
                                        Dim TempComprobantePrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(TempComprobanteInfo, TempSerieInfo, TempDs)

                                        Dim RptFileName As String = ""

                                        If Not TempComprobantePrintTemplateInfo Is Nothing Then
                                            Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                            RptFileName = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempComprobantePrintTemplateInfo)
                                        Else
                                            RptFileName = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(TempComprobanteInfo)
                                        End If

                                        'RELLENO DE LOS DATOS PDF
                                        Dim nombreArchivo As String = ""

                                        ' Incomplete issued records are saved before rendering;
                                        ' received ones never are. The data set was read before
                                        ' this save, so the PDF is rendered from data fetched
                                        ' before it.
                                        If TempComprobanteBAL.FaltanValoresEnComprobante(TempComprobanteInfo) Then
                                            If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                                TempComprobanteBAL.Save(TempComprobanteInfo, Date.MinValue)
                                            End If
                                        End If

                                        TempCRDOC.Load(RptFileName)
                                        TempCRDOC.SetDataSource(TempDs)

                                        Dim TempComprobanteBAL2 As New CLS_ComprobanteBAL
                                        TempComprobanteBAL2.LoadQRCodeParameters(TempCRDOC, TempComprobanteInfo)

                                        nombreArchivo = String.Format("{0}.PDF", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))
                                        TempDiskFileDestinationOptions = New DiskFileDestinationOptions()

                                        TempDiskFileDestinationOptions.DiskFileName = String.Format("{0}{1}", directory, nombreArchivo)
                                        TempCRDOC.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                        TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                        TempCRDOC.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                        TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                        TempCRDOC.ExportOptions.DestinationOptions = TempDiskFileDestinationOptions

                                        TempCRDOC.Export()
                                        TempDiskFileDestinationOptions = Nothing
                                        Dim TempQRCodeBAL As New CLS_QRCodeBAL
                                        TempQRCodeBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    End If
                                End If
                            End If

                        Next

                        MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Using

                    End If
                    fIsOK = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Overload of the two-argument ExportPDFPrefact that follows the steps of ExportPDF(grid,
    ''' direction). It loads stored records by num_doc, BookId and FolioSeries through
    ''' GetComprobante instead of building them from operations.
    ''' </summary>
    Public Function ExportPDFPrefact(TempGridCheckMarksSelection As GridCheckMarksSelection, CfdDirection As CLS_ComprobanteInfo.eCFDDirection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Using TempCRDOC As New ReportDocument
                        Dim TempDiskFileDestinationOptions As DiskFileDestinationOptions = Nothing

                        Dim CarpetaGuardado As New FolderBrowserDialog

                        CarpetaGuardado.ShowDialog()

                        Dim directory As String = CarpetaGuardado.SelectedPath

                        If directory = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Return Nothing
                        End If

                        directory = directory & "\"

                        For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                            Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                            Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                            Dim TempSerieInfo As CLS_SerieInfo
                            TempComprobanteInfo.Id = NumDoc
                            TempComprobanteInfo.ComprobanteBookId = BookId
                            TempComprobanteInfo.FolioSeries = Serie
                            TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)
                            If TempComprobanteInfo.Version <> "CBB" Then

                                Dim TempSerieBAL As New CLS_SerieBAL
                                TempSerieInfo = New CLS_SerieInfo
                                If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                    TempSerieInfo = TempSerieBAL.GetSeriesBySerie(Serie)
                                Else
                                    TempSerieInfo = TempSerieBAL.GetSeriesBySerie("Recibidas")
                                End If

                                If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                                    Dim TempFileFieldAttachmentBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                                    Dim TempFileNamePDF As String = TempFileFieldAttachmentBAL.GetFileName(TempComprobanteInfo.OperationBookId, "E", TempComprobanteInfo.OperationId, "PDFFile")

                                    If Not String.IsNullOrEmpty(TempFileNamePDF) Then
                                        Dim file As Byte()
                                        file = TempFileFieldAttachmentBAL.GetFileData(TempComprobanteInfo.OperationBookId, "E", TempComprobanteInfo.OperationId, "PDFFile")
                                        If file Is Nothing Then
                                            Continue For
                                        End If
                                        Dim ArchivoGuardadoPDF As String = String.Format("{0}.pdf", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))
                                        PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(String.Format("{0}{1}", directory, ArchivoGuardadoPDF), file)
                                        Continue For
                                    End If
                                End If

                                Dim TempDs As DataSet = TempComprobanteBAL.GetReportDataSource(TempComprobanteInfo, TempSerieInfo)

                                If Not TempDs Is Nothing Then
                                    If TempDs.Tables.Count > 0 Then
                                        Dim TempComprobantePrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(TempComprobanteInfo, TempSerieInfo, TempDs)

                                        Dim RptFileName As String = ""

                                        If Not TempComprobantePrintTemplateInfo Is Nothing Then
                                            Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                            RptFileName = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempComprobantePrintTemplateInfo)
                                        Else
                                            RptFileName = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(TempComprobanteInfo)
                                        End If

                                        'RELLENO DE LOS DATOS PDF
                                        Dim nombreArchivo As String = ""

                                        If TempComprobanteBAL.FaltanValoresEnComprobante(TempComprobanteInfo) Then
                                            If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                                TempComprobanteBAL.Save(TempComprobanteInfo, Date.MinValue)
                                            End If
                                        End If

                                        TempCRDOC.Load(RptFileName)
                                        TempCRDOC.SetDataSource(TempDs)

                                        Dim TempComprobanteBAL2 As New CLS_ComprobanteBAL
                                        TempComprobanteBAL2.LoadQRCodeParameters(TempCRDOC, TempComprobanteInfo)

                                        nombreArchivo = String.Format("{0}.PDF", TempComprobanteBAL.GetComprobanteOutputFileName(TempComprobanteInfo))
                                        TempDiskFileDestinationOptions = New DiskFileDestinationOptions()

                                        TempDiskFileDestinationOptions.DiskFileName = String.Format("{0}{1}", directory, nombreArchivo)
                                        TempCRDOC.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                        TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                        TempCRDOC.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                        TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                        TempCRDOC.ExportOptions.DestinationOptions = TempDiskFileDestinationOptions

                                        TempCRDOC.Export()
                                        TempDiskFileDestinationOptions = Nothing
                                        Dim TempQRCodeBAL As New CLS_QRCodeBAL
                                        TempQRCodeBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    End If
                                End If
                            End If

                        Next

                        MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Using

                    End If
                    fIsOK = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function


    ''' <summary>
    ''' Exports each checked document to a Word file named series plus folio; for example, series "A
    ''' " and folio 15 give A15.doc. Template selection is the same as in the PDF export. It does
    ''' not skip CBB documents or save incomplete ones. After each export, the document's QR code is
    ''' deleted using the system connection string.
    ''' </summary>
    Public Function ExportWord(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    If MessageBox.Show("¿Desea exportar las facturas seleccionadas a Word?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Using TempCRDOC As New ReportDocument
                        Dim TempDiskFileDestinationOptions As DiskFileDestinationOptions = Nothing


                        Dim CarpetaGuardado As New FolderBrowserDialog

                        CarpetaGuardado.ShowDialog()

                        Dim directory As String = CarpetaGuardado.SelectedPath

                        If directory = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Return Nothing
                        End If

                        directory = directory & "\"

                        For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                            Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                            Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                            Dim TempSerieInfo As CLS_SerieInfo
                            TempComprobanteInfo.Id = NumDoc
                            TempComprobanteInfo.ComprobanteBookId = BookId
                            TempComprobanteInfo.FolioSeries = Serie
                            TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                            Dim TempSerieBAL As New CLS_SerieBAL
                            TempSerieInfo = New CLS_SerieInfo
                            TempSerieInfo = TempSerieBAL.GetSeriesBySerie(Serie)
                            Dim TempDs As DataSet = TempComprobanteBAL.GetReportDataSource(TempComprobanteInfo, TempSerieInfo)

                            If Not TempDs Is Nothing Then
                                If TempDs.Tables.Count > 0 Then
                                    Dim TempComprobantePrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(TempComprobanteInfo, TempSerieInfo, TempDs)

                                    Dim RptFileName As String = ""

                                    If Not TempComprobantePrintTemplateInfo Is Nothing Then
                                        Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                        RptFileName = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempComprobantePrintTemplateInfo)
                                    Else
                                        RptFileName = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(TempComprobanteInfo)
                                    End If
                                    TempCRDOC.Load(RptFileName)
                                    TempCRDOC.SetDataSource(TempDs)

                                    Dim TempComprobanteBAL2 As New CLS_ComprobanteBAL
                                    TempComprobanteBAL2.LoadQRCodeParameters(TempCRDOC, TempComprobanteInfo)

                                    Dim nombreArchivo As String = ""
                                    nombreArchivo = String.Format("{0}{1}.doc", TempComprobanteInfo.FolioSeries.ToString().Trim(), TempComprobanteInfo.FolioNumber.ToString().Trim())
                                    TempDiskFileDestinationOptions = New DiskFileDestinationOptions()

                                    TempDiskFileDestinationOptions.DiskFileName = String.Format("{0}{1}", directory, nombreArchivo)
                                    TempCRDOC.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                    TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                    TempCRDOC.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                    TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                    TempCRDOC.ExportOptions.DestinationOptions = TempDiskFileDestinationOptions

                                    CONFIG.VerifyConnectionToDatabases()

                                    TempCRDOC.Export()

                                    TempDiskFileDestinationOptions = Nothing
                                    Dim qrbln As New CLS_QRCodeBAL
                                    qrbln.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    ' Removes this document's QR code once the file is written. If
                                    ' Export throws, this step is skipped and the loop ends in the
                                    ' Catch.
                                    qrbln.DeleteQRCode(TempComprobanteInfo)
                                End If
                            End If

                        Next
                        MessageBox.Show("Archivo(s) guardado(s) correctamente en: " & directory, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Using

                    End If
                    fIsOK = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Prints each checked document on the default printer after asking for a copy count. Template
    ''' choice follows the export methods, with an extra branch for OperationType 9 that uses the
    ''' eBook report "ReciboNomina". Incomplete records are saved before printing. A missing report
    ''' or any other failure ends the loop and shows the error prefixed with PrintPDF:.
    ''' </summary>
    Public Function PrintPDF(TempGridCheckMarksSelection As GridCheckMarksSelection) As Boolean
        Dim fIsOK As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para imprimir.")
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    If MessageBox.Show("¿Desea imprimir los PDFs seleccionados?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Using TempCRDOC As New ReportDocument
                        Dim TempDiskFileDestinationOptions As DiskFileDestinationOptions = Nothing

                        Dim Copias As String = CLS_OpenCommonDialogs.PerformTextParameterDialog("Indique el numero de copias", "No. de Copias", 5, Nothing)

                        ' The copy count must be numeric and above zero: "2" prints two copies of
                        ' each document. An empty value, "0" or "abc" gives the notice and prints
                        ' nothing, though the method still returns True.
                        If Not String.IsNullOrEmpty(Copias) AndAlso IsNumeric(Copias) AndAlso CType(Copias, Integer) > 0 Then

                            For Current_I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                                Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("num_doc")
                                Dim BookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("BookId")
                                Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Current_I), DataRowView)("FolioSeries").ToString()

                                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                                Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                                TempComprobanteInfo.Id = NumDoc
                                TempComprobanteInfo.ComprobanteBookId = BookId
                                TempComprobanteInfo.FolioSeries = Serie
                                TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                                Dim TempSerieBAL As New CLS_SerieBAL
                                Dim TempSerieInfo As New CLS_SerieInfo
                                ' Always the document's own series; PrintPDF has no direction
                                ' switch.
                                TempSerieInfo = TempSerieBAL.GetSeriesBySerie(Serie)
                                Dim TempDs As DataSet = TempComprobanteBAL.GetReportDataSource(TempComprobanteInfo, TempSerieInfo)

                                If Not TempDs Is Nothing Then
                                    If TempDs.Tables.Count > 0 Then

                                        Dim TempComprobantePrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(TempComprobanteInfo, TempSerieInfo, TempDs)

                                        Dim RptFileName As String = ""

                                        If Not TempComprobantePrintTemplateInfo Is Nothing Then
                                            Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                            RptFileName = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempComprobantePrintTemplateInfo)
                                        ElseIf TempComprobanteInfo.OperationType = 9 Then
                                            Dim tempBookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                            Dim tempReportINFO As CLS_ReportInfo
                                            tempReportINFO = tempBookBAL.GetReport("ReciboNomina")
                                            If tempReportINFO Is Nothing Then
                                                Throw New Exception("No se ha encontrado el reporte.")

                                            End If

                                            ' This folder is built from the current directory on
                                            ' its own, not from gSystemConfig.TempDirectory.
                                            Dim TempEBookFolder As String = String.Format("{0}\eFactTMP\", Environment.CurrentDirectory)

                                            RptFileName = tempBookBAL.GetRPTFilePath(TempEBookFolder, tempReportINFO.Id)
                                        Else
                                            RptFileName = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(TempComprobanteInfo)
                                        End If

                                        ' Incomplete records are saved before printing, whatever
                                        ' their direction.
                                        If TempComprobanteBAL.FaltanValoresEnComprobante(TempComprobanteInfo) Then
                                            TempComprobanteBAL.Save(TempComprobanteInfo, Date.MinValue)
                                        End If

                                        TempCRDOC.Load(RptFileName)
                                        TempCRDOC.SetDataSource(TempDs)

                                        Dim TempComprobanteBAL2 As New CLS_ComprobanteBAL
                                        TempComprobanteBAL2.LoadQRCodeParameters(TempCRDOC, TempComprobanteInfo)

                                        Dim nombreArchivo As String

                                        nombreArchivo = TempComprobanteInfo.FolioSeries.ToString().Trim() & TempComprobanteInfo.FolioNumber.ToString().Trim() & ".pdf"

                                        TempCRDOC.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                        TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                        TempCRDOC.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                        TempCRDOC.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                        TempCRDOC.ExportOptions.DestinationOptions = TempDiskFileDestinationOptions
                                        ' A new PrinterSettings starts on the system default
                                        ' printer, so its name routes the job there.
                                        Dim TempPrinterSettings As New System.Drawing.Printing.PrinterSettings
                                        TempCRDOC.PrintOptions.PrinterName = TempPrinterSettings.PrinterName
                                        ' Collation is off. A start page and end page of 0 tell
                                        ' Crystal Reports to print all pages.
                                        TempCRDOC.PrintToPrinter(CType(Copias, Integer), False, 0, 0)

                                        TempDiskFileDestinationOptions = Nothing
                                        Dim TempQRCodeBAL As New CLS_QRCodeBAL
                                        TempQRCodeBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    End If
                                End If

                            Next

                            MessageBox.Show("Archivo(s) PDF impresos correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Debe especificar el número de copias a imprimir.")
                        End If
                        End Using
                    End If
                    fIsOK = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Concat("PrintPDF: ", ex.Message))
            TempGridCheckMarksSelection.ClearSelection()
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Loads the saved grid layout for ParentForm, first resetting the shared ApplicationDirectory
    ''' and TempDirectory to the current directory. File names come from the lowercased form name,
    ''' so a form xFEC100 uses vxfec100.xml. When that file is missing, the current layout is saved
    ''' as v1xfec100.xml as the default and False is returned. True means a saved layout was
    ''' applied.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Dim fIsOK As Boolean
        Try
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Environment.CurrentDirectory)
            gSystemConfig.TempDirectory = gSystemConfig.ApplicationDirectory & "eFactTMP\"
            Dim TempFileName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)

            If System.IO.File.Exists(TempFileName) Then
                gv.RestoreLayoutFromXml(TempFileName)
                fIsOK = True
            Else
                ' The v1 file captures the layout the grid has before any user layout is applied,
                ' and ClearDevexpressLayout restores from it.
                System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                TempFileName = String.Format("{0}\v1{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)
                gv.SaveLayoutToXml(TempFileName)
                fIsOK = False
            End If

        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
        Return fIsOK

    End Function

    ''' <summary>
    ''' Writes the grid's current layout over v&lt;form&gt;.xml, creating the folder first, so the
    ''' next RestoreDevexpressLayout applies it.
    ''' </summary>
    Public Function SaveDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Dim fIsOK As Boolean
        Try
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Environment.CurrentDirectory)
            gSystemConfig.TempDirectory = gSystemConfig.ApplicationDirectory & "eFactTMP\"
            If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If
            Dim TempFileName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)

            gv.SaveLayoutToXml(TempFileName)
            fIsOK = True
        Catch ex As Exception
            MessageBox.Show(String.Format("SaveDevexpressLayout: {0}", ex.Message))
        End Try

        Return fIsOK
    End Function

    ''' <summary>
    ''' Removes the saved user layout and reapplies the v1 default captured by
    ''' RestoreDevexpressLayout. It uses TempDirectory as already set, so one of the other layout
    ''' methods must have run earlier in the session. Returns False when no user layout exists. The
    ''' user file is deleted before the restore, so if the restore fails the Catch shows the error
    ''' and the user layout is already gone.
    ''' </summary>
    Public Function ClearDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Dim fIsOK As Boolean
        Try
            Dim TempFileName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)

            If System.IO.File.Exists(TempFileName) Then
                System.IO.File.Delete(TempFileName)
                TempFileName = String.Format("{0}\v1{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)
                gv.RestoreLayoutFromXml(TempFileName)
                fIsOK = True
            Else
                fIsOK = False
            End If

        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
        Return fIsOK

    End Function

    ''' <summary>
    ''' Checks received invoices, given as a comma-separated list of ids, against the SAT status
    ''' service. Each record found is sent with its issuer, receiver, parsed total and UUID.
    ''' CANCELADO marks it cancelled, VIGENTE clears the cancellation, and any other answer is
    ''' counted as not found and left unchanged. Updated records are reloaded by UUID and synced
    ''' through SetEstatusDeComprobanteRespectoAZalrevik, then a summary of the counts is shown.
    ''' </summary>
    Public Function ValidarContraElSAT(IdComprobantesRecibidos As String) As Boolean
        Dim fIsOK As Boolean
        Dim Publicados As Integer = 0
        Dim Cancelados As Integer = 0
        Dim NonExist As Integer = 0
        Dim IsCancelledEnSAT As Boolean = False
        Dim IsCancelledEnSistema As Boolean = False
        Try
            If String.IsNullOrEmpty(IdComprobantesRecibidos) Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
            Else
                If Not String.IsNullOrEmpty(IdComprobantesRecibidos) Then
                    ' Ids are split on commas and each piece is converted to Integer. Surrounding
                    ' spaces convert without trouble, but an empty piece, such as the one after
                    ' the trailing comma in "4,7,", throws, and the Catch ends the run with no
                    ' summary.
                    Dim ArrIdComprobantes() As String = IdComprobantesRecibidos.Split(","c)
                    For Current_I As Integer = 0 To ArrIdComprobantes.Length - 1
                        Application.DoEvents()
                        Dim Id As Integer = CType(ArrIdComprobantes(Current_I), Integer)

                        Dim BookId As Integer = New CLS_Book().GetId("eFact_ReceivedCFD")

                        Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                        Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                        TempComprobanteInfo.Id = Id
                        TempComprobanteInfo.ComprobanteBookId = BookId
                        TempComprobanteInfo = TempComprobanteBAL.GetComprobanteRecibido(Id)

                        ' Ids with no record, or with a record whose Id is not positive, are
                        ' skipped without being counted anywhere.
                        If Not TempComprobanteInfo Is Nothing AndAlso TempComprobanteInfo.Id > 0 Then
                            Dim ResultadoValidacionAnterior As String

                            ' Cancelados counts records that were already cancelled in the system
                            ' before the SAT answer. It feeds the summary's line about documents
                            ' cancelled in the system.
                            IsCancelledEnSAT = TempComprobanteInfo.IsCancelled
                            If TempComprobanteInfo.IsCancelled Then
                                Cancelados = Cancelados + 1
                            End If
                            Dim validationFlag As Boolean = True
                            Dim validationFlagOK As Boolean = False
                            ' The amount is taken from the raw XML text, not from a parsed
                            ' document. The text is lowercased and its CR/LF pairs made spaces,
                            ' so the search for ' total="' finds total= (CFD 2/3.2) and Total=
                            ' (CFDI 3.3/4.0) alike and, by its leading space, skips subtotal=.
                            ' It skips those 8 characters, reads up to 50 more and cuts at the
                            ' next quote. For example, Total="1160.00" gives 1160.00. If fewer
                            ' than 50 characters follow the marker, Substring throws and the
                            ' Catch below ends the whole run.
                            Dim total As String = TempComprobanteInfo.CFDXML.ToLower.Replace(vbNewLine, " ").Substring(TempComprobanteInfo.CFDXML.ToLower.Replace(vbNewLine, " ").IndexOf(" total=""") + 8, 50)
                            Dim l_total As Decimal = CDec(total.Substring(0, total.IndexOf("""")))

                            ' The parsed total goes to the service as a Double, together with both
                            ' RFCs and the UUID. The answer is compared as exact uppercase text.
                            ResultadoValidacionAnterior = TempComprobanteBAL.EstatusAnteSAT(TempComprobanteInfo.EmisorRFC, TempComprobanteInfo.ReceptorRfc, CDbl(l_total), TempComprobanteInfo.UUID)
                            ' Only the exact texts VIGENTE and CANCELADO count as answers. Any
                            ' other text, including a lowercase variant, is stored as NO
                            ' ENCONTRADO and the record is not written.
                            If (ResultadoValidacionAnterior = "VIGENTE" Or ResultadoValidacionAnterior = "CANCELADO") Then
                                validationFlagOK = True
                                If ResultadoValidacionAnterior = "VIGENTE" Then
                                    validationFlag = True
                                End If
                                If ResultadoValidacionAnterior = "CANCELADO" Then
                                    validationFlag = False
                                End If
                                TempComprobanteInfo.EstatusSAT = ResultadoValidacionAnterior
                            Else
                                TempComprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                            End If

                            If validationFlagOK = True Then
                                If validationFlag = False Then
                                    ' Publicados goes up by one on each CANCELADO answer.
                                    Publicados = Publicados + 1
                                    ' The cancellation timestamps are set only when the flag
                                    ' changes, so a document already cancelled keeps its original
                                    ' dates.
                                    If TempComprobanteInfo.isCancelledSAT = False Then TempComprobanteInfo.CancelledOnSAT = DateTime.Now
                                    If TempComprobanteInfo.IsCancelled = False Then TempComprobanteInfo.CancelledOn = DateTime.Now
                                    TempComprobanteInfo.IsCancelled = True
                                    TempComprobanteInfo.isCancelledSAT = True
                                Else
                                    ' A VIGENTE answer clears both flags, which reverses a
                                    ' cancellation recorded only in the system.
                                    TempComprobanteInfo.IsCancelled = False
                                    TempComprobanteInfo.isCancelledSAT = False
                                End If

                                ' Both outcomes are written through SetComprobanteVigente. Only
                                ' when it reports a positive count is the record reloaded by UUID
                                ' from the eFact_ReceivedCFD book and its status propagated.
                                If TempComprobanteBAL.SetComprobanteVigente(TempComprobanteInfo) > 0 Then
                                    TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo.UUID, "eFact_ReceivedCFD")
                                    IsCancelledEnSistema = TempComprobanteInfo.IsCancelled
                                    TempComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(TempComprobanteInfo)
                                End If
                            Else
                                NonExist += 1
                            End If
                        End If
                    Next
                    ' Summary example: five ids with two CANCELADO answers, one NO ENCONTRADO and
                    ' one record already cancelled give 2 cancelled in the SAT, 1 cancelled in the
                    ' system and 1 not found. The two update lines then both read 2, since both
                    ' use Publicados.
                    Dim td As String = String.Concat("El proceso de validación ha finalizado, se encontraron: " & vbNewLine & Publicados.ToString & " comprobantes cancelados en SAT." & vbNewLine, Cancelados.ToString & " comprobantes cancelados en el Sistema." & vbNewLine, NonExist.ToString & " comprobantes NO encontrados en el SAT." & vbNewLine, "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & vbNewLine, Publicados.ToString & " comprobantes cancelados en SAT." & vbNewLine, Publicados.ToString & " comprobantes cancelados en el Sistema." & vbNewLine)
                    MessageBox.Show(td, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Return fIsOK
    End Function
    ''' <summary>
    ''' Same check as ValidarContraElSAT without any message box. Every exception is swallowed, so
    ''' one bad entry silently stops the remaining ids. Returns True once every id is checked.
    ''' </summary>
    Public Function ValidarContraElSATSinMsj(IdComprobantesRecibidos As String) As Boolean
        Dim fIsOK As Boolean
        Dim Publicados As Integer = 0
        Dim Cancelados As Integer = 0
        Dim NonExist As Integer = 0
        Dim IsCancelledEnSAT As Boolean = False
        Dim IsCancelledEnSistema As Boolean = False
        Try
            ' An empty or Nothing list returns False, with no work and no message.
            If Not String.IsNullOrEmpty(IdComprobantesRecibidos) Then
                Dim ArrIdComprobantes() As String = IdComprobantesRecibidos.Split(","c)
                For Current_I As Integer = 0 To ArrIdComprobantes.Length - 1
                    Application.DoEvents()
                    Dim Id As Integer = CType(ArrIdComprobantes(Current_I), Integer)

                    Dim BookId As Integer = New CLS_Book().GetId("eFact_ReceivedCFD")

                    Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                    Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                    TempComprobanteInfo.Id = Id
                    TempComprobanteInfo.ComprobanteBookId = BookId
                    TempComprobanteInfo = TempComprobanteBAL.GetComprobanteRecibido(Id)

                    If Not TempComprobanteInfo Is Nothing AndAlso TempComprobanteInfo.Id > 0 Then
                        Dim ResultadoValidacionAnterior As String

                        Dim FlagEjecutaValidacion As Integer = 1

                        IsCancelledEnSAT = TempComprobanteInfo.IsCancelled
                        If TempComprobanteInfo.IsCancelled Then
                            Cancelados = Cancelados + 1
                        End If
                        Dim validationFlag As Boolean = True
                        ' Same total extraction as in ValidarContraElSAT, with the same failure
                        ' when the marker is missing or too little text follows it.
                        Dim total As String = TempComprobanteInfo.CFDXML.ToLower.Replace(vbNewLine, " ").Substring(TempComprobanteInfo.CFDXML.ToLower.Replace(vbNewLine, " ").IndexOf(" total=""") + 8, 50)
                        Dim l_total As Decimal = CDec(total.Substring(0, total.IndexOf("""")))

                        ResultadoValidacionAnterior = TempComprobanteBAL.EstatusAnteSAT(TempComprobanteInfo.EmisorRFC.ToString, TempComprobanteInfo.ReceptorRfc.ToString, CDbl(l_total), TempComprobanteInfo.UUID)
                        If (ResultadoValidacionAnterior = "VIGENTE" Or ResultadoValidacionAnterior = "CANCELADO") Then
                            If ResultadoValidacionAnterior = "VIGENTE" Then
                                validationFlag = True
                            End If
                            If ResultadoValidacionAnterior = "CANCELADO" Then
                                validationFlag = False
                            End If
                            TempComprobanteInfo.EstatusSAT = ResultadoValidacionAnterior
                        Else
                            TempComprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                            FlagEjecutaValidacion = 0
                        End If

                        ' FlagEjecutaValidacion is 0 only for "NO ENCONTRADO", which is counted as
                        ' not found and not written back. VIGENTE saves the record as not cancelled.
                        If FlagEjecutaValidacion <> 0 Then
                            If validationFlag = False Then
                                Publicados = Publicados + 1
                                If TempComprobanteInfo.isCancelledSAT = False Then TempComprobanteInfo.CancelledOnSAT = DateTime.Now
                                If TempComprobanteInfo.IsCancelled = False Then TempComprobanteInfo.CancelledOn = DateTime.Now
                                TempComprobanteInfo.IsCancelled = True
                                TempComprobanteInfo.isCancelledSAT = True
                            Else
                                TempComprobanteInfo.IsCancelled = False
                                TempComprobanteInfo.isCancelledSAT = False
                            End If

                            If TempComprobanteBAL.SetComprobanteVigente(TempComprobanteInfo) > 0 Then
                                TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo.UUID, "eFact_ReceivedCFD")
                                IsCancelledEnSistema = TempComprobanteInfo.IsCancelled
                                TempComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(TempComprobanteInfo)
                            End If
                        Else
                            NonExist += 1
                        End If
                    End If
                Next
                Dim td As String = String.Concat("El proceso de validación ha finalizado, se encontraron: " & vbNewLine & Publicados.ToString & " comprobantes cancelados en SAT." & vbNewLine, Cancelados.ToString & " comprobantes cancelados en el Sistema." & vbNewLine, NonExist.ToString & " comprobantes NO encontrados en el SAT." & vbNewLine, "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & vbNewLine, Publicados.ToString & " comprobantes cancelados en SAT." & vbNewLine, Publicados.ToString & " comprobantes cancelados en el Sistema." & vbNewLine)
                fIsOK = True
            End If
        Catch ex As Exception
        End Try
        Return fIsOK
    End Function
    Public Function GetPeriodicidad() As String
        Dim Periodicidad As String
        Try
            Dim ListaDeQuestions As New List(Of CLS_ReportQuestionInfo)
            Dim ListaDeQuestions2 As New CLS_ReportQuestionInfo
            ListaDeQuestions2.CompareOperator = "="
            ListaDeQuestions2.FilterPrompt = "Periodicidad"
            ListaDeQuestions2.FieldType = "NUMERO"
            ListaDeQuestions2.FilterName = "@Periodicidad"
            ListaDeQuestions2.Obligatorio = True
            ListaDeQuestions2.HelpId = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-PeriodicidadFactFijas")
            ListaDeQuestions2.Id = 1
            ListaDeQuestions.Add(ListaDeQuestions2)


            Dim xreportQuestion As LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013 = New LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013()
            xreportQuestion.Text = "Ingresar los datos solicitados"
            xreportQuestion.ReportQuestions = ListaDeQuestions
            If xreportQuestion.ShowDialog = DialogResult.OK Then
                Dim vlrs = xreportQuestion.GetAnswers()
                Periodicidad = CStr(vlrs("@PERIODICIDAD"))
                Return Periodicidad
            Else
                Return String.Empty
            End If
        Catch ex As Exception

        End Try
        Return Periodicidad
    End Function

    ''' <summary>
    ''' Updates one received invoice from a status text the caller already has, instead of calling
    ''' the SAT service. Returns False when the id is not positive, the record is missing or
    ''' anything throws, and True after the update attempt.
    ''' </summary>
    Public Function ValidarContraElSATSinMsj(ComprobanteId As Integer, CFDIStatus As String) As Boolean
        Try
            If ComprobanteId > 0 Then
                Application.DoEvents()
                Dim BookId As Integer = New CLS_Book().GetId("eFact_ReceivedCFD")

                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                TempComprobanteInfo.ComprobanteBookId = BookId
                TempComprobanteInfo = TempComprobanteBAL.GetComprobanteRecibido(ComprobanteId)

                If TempComprobanteInfo Is Nothing OrElse TempComprobanteInfo.Id <= 0 Then
                    Return False
                End If

                Dim ResultadoValidacionAnterior As String

                Dim validationFlag As Boolean = True

                ' The total extraction still runs here, so a document whose XML lacks the marker
                ' makes the method return False before any update.
                Dim total As String = TempComprobanteInfo.CFDXML.ToLower.Replace(vbNewLine, " ").Substring(TempComprobanteInfo.CFDXML.ToLower.Replace(vbNewLine, " ").IndexOf(" total=""") + 8, 50)
                Dim l_total As Decimal = CDec(total.Substring(0, total.IndexOf("""")))

                ' A case-sensitive, greedy capture between COMPROBANTE and the last following "
                ' EN". For "COMPROBANTE CANCELADO EN SAT", group 1 is "CANCELADO". Lowercase text,
                ' or text without that frame, yields an empty group, which becomes NO ENCONTRADO
                ' below.
                Dim ObjRegEx As New Regex("COMPROBANTE\s([\sA-Z]{1,})\sEN", RegexOptions.Multiline)
                Dim resultado As Match = ObjRegEx.Match(CFDIStatus)
                ResultadoValidacionAnterior = resultado.Groups(1).Value

                If String.IsNullOrEmpty(ResultadoValidacionAnterior) Then
                    ResultadoValidacionAnterior = "NO ENCONTRADO"
                End If

                If ResultadoValidacionAnterior = "VIGENTE" Then
                    validationFlag = True
                End If
                If ResultadoValidacionAnterior = "CANCELADO" Then
                    validationFlag = False
                End If
                TempComprobanteInfo.EstatusSAT = ResultadoValidacionAnterior


                ' Only CANCELADO takes the cancelled path. Every other value, NO ENCONTRADO
                ' included, clears both flags and is written back; the list overloads instead
                ' leave records that were not found untouched.
                If validationFlag = False Then
                    If TempComprobanteInfo.IsCancelled = False Then TempComprobanteInfo.CancelledOn = DateTime.Now
                    TempComprobanteInfo.IsCancelled = True
                    TempComprobanteInfo.isCancelledSAT = True
                Else
                    TempComprobanteInfo.IsCancelled = False
                    TempComprobanteInfo.isCancelledSAT = False
                End If

                ' Same write-and-sync step as in the list overloads: the record is reloaded by
                ' UUID from eFact_ReceivedCFD and its status propagated, but only when the write
                ' reports a positive count.
                If TempComprobanteBAL.SetComprobanteVigente(TempComprobanteInfo) > 0 Then
                    TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo.UUID, "eFact_ReceivedCFD")
                    TempComprobanteBAL.SetEstatusDeComprobanteRespectoAZalrevik(TempComprobanteInfo)
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Points the global CONFIG at another project's databases. The project comes from the local
    ''' system first, and from the license service if the local lookup returns Nothing. On success
    ''' it replaces the project name, license data, project code, the three connection strings and
    ''' their CONN_STRING aliases, and returns True. A ProjectId that is not positive, a missing
    ''' project, or a project Id of 0 leaves CONFIG as it was and returns False.
    ''' </summary>
    Public Function ChangeConfig99Connection(ProjectId As Integer) As Boolean
        Try


            ' The function name is the return value, and it becomes True only after every CONFIG
            ' field is written. An exception part-way is swallowed, which returns False with
            ' CONFIG partly rewritten.
            ChangeConfig99Connection = False

            If ProjectId > 0 Then
                Dim TempLicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                TempLicenseServiceProxy.LicenseServiceActive()
                Dim xproject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(ProjectId)
                If xproject Is Nothing Then
                    xproject = TempLicenseServiceProxy.GetProject(ProjectId)
                End If
                Dim TempMessage As String = String.Empty
                If Not xproject Is Nothing Then

                    If xproject.Id > 0 Then
                        With CONFIG
                            .ProjectName = xproject.ConfigurationName
                            .LicenseSerial = xproject.LicenseSerial
                            .LicenseObjectId = xproject.LicenseObjectId
                            .ProjectCode = CStr(xproject.Id)

                            ' Each connection string is built from the server, user, password and
                            ' database stored on the project record, so that record supplies the
                            ' access details for all three databases.
                            .SystemConnectionString = SqlHelper.BuildSQLConnectionString(xproject.EbookServer, xproject.EbookUser, xproject.EbookPassword, xproject.EbookDatabase)
                            .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(xproject.EstuderServer, xproject.EstuderUser, xproject.EstuderPassword, xproject.EstuderDatabase)
                            .PassConnectionString = SqlHelper.BuildSQLConnectionString(xproject.PasswordServer, xproject.PasswordUser, xproject.PasswordPassword, xproject.PasswordDatabase)

                            ' The CONN_STRING aliases copy the strings just built, so both naming
                            ' schemes point at the same servers.
                            .CONN_STRING_SIST = .EstuderConnectionString
                            .CONN_STRING_PASS = .PassConnectionString
                            .CONN_STRING_BOOK = .SystemConnectionString
                            ChangeConfig99Connection = True
                        End With
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Finds the document with this UUID and opens its format, trying modules in turn. For each
    ''' module it switches CONFIG to that module's project and skips the module when
    ''' GetSatelliteAlert returns something. Otherwise it looks the document up and shows a report
    ''' or preview, and the first success ends the search. Failures inside a module are written to
    ''' the console and the next module is tried. Afterwards CONFIG stays on the project of the last
    ''' module tried.
    ''' </summary>
    Public Function VerFormato(ProjectsIds As Dictionary(Of Integer, Integer), UUID As String, BookId As Integer, CfdModule As eCFDModules, Optional FindOnAllModules As Boolean = True) As Boolean

        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                ' A blank UUID throws into the outer Catch, which shows the message, and the
                ' function then returns False.
                Throw New Exception("No se recibió el UUID del comprobante")
            End If

            Dim Modules As New List(Of String)
            ' The requested module goes first. With FindOnAllModules, the rest follow in enum
            ' order, skipping the one already listed. For example, requesting Facturak gives
            ' "3","0","1","2", so Facturak is searched before Zalrevik.
            Modules.Add(CfdModule)

            'Buscando el XML en todas las aplicaciones
            If FindOnAllModules Then
                If Not Modules.Contains(eCFDModules.Zalrevik) Then Modules.Add(eCFDModules.Zalrevik)
                If Not Modules.Contains(eCFDModules.AuditaNet) Then Modules.Add(eCFDModules.AuditaNet)
                If Not Modules.Contains(eCFDModules.ValidaNet) Then Modules.Add(eCFDModules.ValidaNet)
                If Not Modules.Contains(eCFDModules.Facturak) Then Modules.Add(eCFDModules.Facturak)
            End If

            ' Read once before the loop, because each ChangeConfig99Connection call rewrites
            ' CONFIG.ProjectCode.
            Dim DefaultProjectId As Integer = CInt(CONFIG.ProjectCode)

            Dim Buscado As Boolean = False

            For Each Modulo As String In Modules

                Try
                    Select Case Modulo
                        Case eCFDModules.Zalrevik

                            ' ProjectsIds maps a module's integer value to its project id. A
                            ' Nothing dictionary or a missing key falls back to the project that
                            ' was active when VerFormato started. If the switch fails, CONFIG
                            ' keeps its previous project for this lookup.
                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(eCFDModules.Zalrevik), ProjectsIds(eCFDModules.Zalrevik), DefaultProjectId))

                            ' A non-Nothing result from GetSatelliteAlert skips this module
                            ' without looking the document up.
                            Dim Satelite = GetSatelliteAlert(CONFIG.SystemConnectionString, "Zalrevik")
                            If Satelite IsNot Nothing Then Continue For

                            ' The master record is looked up by UUID in the database just
                            ' selected. Nothing moves on to the next module.
                            Dim infoMaster As Entity.CLS_gMaestraInfo = New Business.CLS_gMaestraBAL().GetEntityObjectsByUUID(UUID)
                            If infoMaster Is Nothing Then Continue For

                            Dim rptBAL = New CLS_ReportBAL
                            Dim report As CLS_ReportInfo

                            ' An exact, case-sensitive match on the trimmed origin selects the
                            ' receipts report instead of the general one.
                            If String.Equals(infoMaster.Origen.Trim, "Recibos de Nómina".Trim) Then
                                report = rptBAL.GetReport("GetRecibos")
                            Else
                                report = rptBAL.GetReport("GetComprobantes")
                            End If

                            Dim lstDatos = New ArrayList()
                            Dim Ids = String.Empty
                            ' Ids always starts empty, so the list receives the single id of the
                            ' master record, as text.
                            If String.IsNullOrEmpty(Ids) Then
                                Ids = infoMaster.ID.ToString
                            Else : Ids = String.Format("{0},{1}", Ids, infoMaster.ID)
                            End If
                            lstDatos.Add(Ids)

                            ' The report is not checked for Nothing here. A missing report throws,
                            ' the inner Catch logs it, and the next module is tried.
                            Call New WinForms.eBook.CLS_Report().PerformReport(report.Id, lstDatos, 0)
                            Buscado = True
                            ' Exit For leaves the module loop at the first module that shows a
                            ' result, and the remaining modules are never queried.
                            Exit For

                        Case eCFDModules.AuditaNet

                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(eCFDModules.AuditaNet), ProjectsIds(eCFDModules.AuditaNet), DefaultProjectId))

                            Dim Satelite = GetSatelliteAlert(CONFIG.SystemConnectionString, "AuditaNet")
                            If Satelite IsNot Nothing Then Continue For

                            Dim infoMaster As Entity.CLS_gMaestraInfo = New Business.CLS_gMaestraBAL().GetEntityObjectsByUUID(UUID)
                            If infoMaster Is Nothing Then Continue For

                            Dim rptBAL = New CLS_ReportBAL
                            Dim report As CLS_ReportInfo

                            If String.Equals(infoMaster.Origen.Trim, "Recibos de Nómina".Trim) Then
                                report = rptBAL.GetReport("GetRecibosSAT")
                            Else
                                report = rptBAL.GetReport("GetComprobantesSAT")
                            End If

                            ' In this case a missing report moves straight on to the next module.
                            If report Is Nothing Then Continue For

                            Dim lstDatos = New ArrayList()
                            Dim Ids = String.Empty
                            If String.IsNullOrEmpty(Ids) Then
                                Ids = infoMaster.ID.ToString
                            Else : Ids = String.Format("{0},{1}", Ids, infoMaster.ID)
                            End If
                            lstDatos.Add(Ids)

                            Call New WinForms.eBook.CLS_Report().PerformReport(report.Id, lstDatos, 0)
                            Buscado = True
                            Exit For

                        Case eCFDModules.ValidaNet

                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(eCFDModules.ValidaNet), ProjectsIds(eCFDModules.ValidaNet), DefaultProjectId))

                            Dim Satelite = GetSatelliteAlert(CONFIG.SystemConnectionString, "ValidaNet")
                            If Satelite IsNot Nothing Then Continue For

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                            ' If the received-invoice book does not exist, ComprobanteInfo stays
                            ' Nothing and the next module is tried.
                            Dim ReceivedCFDBookId As Integer = New CLS_Book().GetBookId("eFact_ReceivedCFD")

                            If ReceivedCFDBookId > 0 Then
                                Dim TempReceivedComprobanteBAL As New CLS_ReceivedComprobanteBAL
                                ComprobanteInfo = TempComprobanteBAL.GetComprobante2(UUID, ReceivedCFDBookId)
                            End If

                            If ComprobanteInfo Is Nothing Then Continue For

                            If Not ComprobanteInfo Is Nothing Then
                                ' The series is set to "Recibidas" on the loaded object before any
                                ' preview.
                                ComprobanteInfo.FolioSeries = "Recibidas"
                                If ComprobanteInfo.Version <> "CBB" Then
                                    Dim filens As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                                    Dim nombre = filens.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                                    ' A stored PDF file name selects the stored-PDF preview;
                                    ' without one, the report selector renders the document. If
                                    ' GetFileName returns Nothing, Trim throws and the inner Catch
                                    ' moves on to the next module.
                                    If Not String.IsNullOrWhiteSpace(nombre.Trim) Then
                                        CLS_FacturaPreview.ShowPreviewPDF(ComprobanteInfo, False)
                                    Else
                                        CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
                                    End If

                                Else
                                    ' Version "CBB" documents open in the CBB preview instead.
                                    CLS_FacturaPreview.ShowPreviewCBB(ComprobanteInfo)
                                End If
                            End If

                            ' Buscado is set once a document was found and a preview call
                            ' returned, whichever preview was used.
                            Buscado = True
                            Exit For

                        Case eCFDModules.Facturak

                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(eCFDModules.Facturak), ProjectsIds(eCFDModules.Facturak), DefaultProjectId))

                            Dim Satelite = GetSatelliteAlert(CONFIG.SystemConnectionString, "Facturak")
                            If Satelite IsNot Nothing Then Continue For

                            Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                            Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing

                            ' A positive BookId limits the search to that book; otherwise the
                            ' document is looked up by UUID alone.
                            If BookId > 0 Then
                                ComprobanteInfo = TempComprobanteBAL.GetComprobante2(UUID, BookId)
                            Else
                                ComprobanteInfo = TempComprobanteBAL.GetComprobanteByUUID(UUID)
                            End If

                            ' If nothing is found, Buscado stays False, and since this is the last
                            ' case the loop goes on to the next module in the list.
                            If Not ComprobanteInfo Is Nothing Then
                                If ComprobanteInfo.Version <> "CBB" Then
                                    Dim filens As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL()
                                    Dim nombre = filens.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile")
                                    If Not String.IsNullOrWhiteSpace(nombre.Trim) Then
                                        CLS_FacturaPreview.ShowPreviewPDF(ComprobanteInfo, False)
                                    Else
                                        CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
                                    End If

                                Else
                                    CLS_FacturaPreview.ShowPreviewCBB(ComprobanteInfo)
                                End If

                                Buscado = True
                                Exit For

                            End If

                    End Select

                Catch ex As Exception
                    ' Modulo holds the numeric text, so for ValidaNet the console line reads, for
                    ' example, "2: <message>".
                    Console.WriteLine(String.Format("{0}: {1}", Modulo, ex.Message))
                End Try

            Next

            ' Shown once, after all modules have been tried without success.
            If Not Buscado Then
                MessageBox.Show("No fue posible abrir el formato para visualizar el comprobante.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return Buscado

        Catch ex As Exception
            ' After this Catch the function falls off its end and returns the default False.
            MessageBox.Show(String.Format("VerFormato: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

End Class
