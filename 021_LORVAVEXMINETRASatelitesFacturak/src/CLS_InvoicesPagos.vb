' Turns the payment-receipt grid's actions into calls on the payment and comprobante business
' layers: viewing and exporting XML, exporting PDF through Crystal Reports, Excel reports, e-mail,
' stamping, suppression, cancellation with accounting entries, and transfer to a Zalrevik project.
' Many actions confirm with a message box, parse the selection into an Integer array, loop over it
' and end with a summary message. Actions that work on a single record refuse any selection
' containing a comma. The RECPAG methods read the eFact_ReceivedCFD book instead of the issued
' payments. Cancellation runs a fixed order: status check, reason form, system or SAT
' cancellation, accounting entry, project update and acuse e-mail.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Windows.Forms
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Collections
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports DevExpress.XtraExport.Helpers


''' <summary>
''' Screen-side actions on payment receipts. Selected ids arrive as comma-separated strings from the
''' grid. Overloads that take FechaAlta find the comprobante by number and date. An instance keeps
''' TableAux, ConnectionString and IdZalrevikProject between calls, so methods run on the same
''' instance affect each other.
''' </summary>
Public Class CLS_InvoicesPagos
    ''' <summary>
    ''' Related-invoice rows with four string columns (folio, series, operation book, operation id).
    ''' createTableAuxPago builds the table and AddFactAux fills it. Within this class only the
    ''' date-based CancelarPago rebuilds and reads it, passing it to GenerarPolizaPagoMulti when
    ''' posting method 0 is configured.
    ''' </summary>
    Private TableAux As DataTable
    ''' <summary>
    ''' Zalrevik project connection. Only the Export2Zalrevik methods that resolve the project fill
    ''' it.
    ''' </summary>
    Private ConnectionString As String = String.Empty
    ''' <summary>
    ''' Last Zalrevik project id read from configuration by the Export2Zalrevik methods.
    ''' </summary>
    Private IdZalrevikProject As Integer = 0
    ''' <summary>
    ''' Shows the stored XML of one payment in the xFEC750010 viewer. A comma in the selection stops
    ''' with a notice. Otherwise the text goes through Integer.Parse, so non-numeric or empty text
    ''' throws to the caller, and a number of zero or less does nothing. The XML is read from the
    ''' CFDXML column of the row that GetXMLByOperationID returns for that number.
    ''' </summary>
    Public Sub ViewXML(ByVal idRet As String)
        If idRet.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para visualizar,{vbCrLf}Debe seleccionar únicamente una factura a visualizar.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Integer.Parse accepts text such as "42" and throws FormatException on text like
            ' "abc" or "". No Try surrounds it.
            Dim NUM_DOC = Integer.Parse(idRet)
            If NUM_DOC > 0 Then
                Dim DAO As DataLayer.Complementos.CLS_RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO()
                Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                Dim row2 As DataRow

                ' The DAO returns a single DataRow for the number. The viewer only needs its
                ' CFDXML column, which is copied into a fresh comprobante object.
                row2 = DAO.GetXMLByOperationID(NUM_DOC)

                ' ToString turns a DBNull column into an empty string, and the check below treats
                ' that as nothing to show.
                EOComprobante.CFDXML = row2("CFDXML").ToString()

                ' EOComprobante was created just above, so in practice only an empty CFDXML keeps
                ' the viewer closed.
                If EOComprobante IsNot Nothing AndAlso Not String.IsNullOrEmpty(EOComprobante.CFDXML) Then
                    Using ViewForm As xFEC750010 = New xFEC750010(EOComprobante)
                        ViewForm.ShowDialog()
                    End Using
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation and a target folder, then calls ExportToXML once for each selected id.
    ''' Both the comma path and the single-id path end in an Integer array. For "12,15" the array is
    ''' {12, 15} and two exports run. The closing message names the folder and, unlike the FechaAlta
    ''' overload, does not count results.
    ''' </summary>
    Public Sub Export2XML(ByVal idRet As String)
        If MessageBox.Show($"¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            ' Closing the folder dialog with anything but OK leaves before any id is parsed or
            ' exported.
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim Dir As String = fbd.SelectedPath
            Dim idsArray() As Integer
            If idRet.Contains(",") Then
                Dim NumerosReten() As String
                ' Split on "12,,15" yields an empty middle piece, and Integer.Parse throws on it.
                ' No Try surrounds the parsing, so the exception leaves the method.
                NumerosReten = idRet.Split(",")
                ' ReDim sizes the array to the number of pieces. Its upper bound is Length - 1, so
                ' three pieces give indexes 0 to 2.
                ReDim idsArray(NumerosReten.Length - 1)
                For idx As Integer = 0 To NumerosReten.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosReten(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idRet)
            End If
            Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            For idx As Integer = 0 To idsArray.Length - 1
                ' ExportToXML receives the id and the chosen folder. The file name and the writing
                ' are left to the business layer.
                BALPago.ExportToXML(idsArray(idx), Dir)
            Next
            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en: " & Dir, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Opens the preview selector for one payment given by number. The complement is read first,
    ''' and its ComprobanteId and ComprobanteBookId find the comprobante. When
    ''' FaltanValoresEnComprobante reports gaps, the comprobante is saved before the preview, so the
    ''' preview works on the completed record.
    ''' </summary>
    Public Sub ViewReport(ByVal idPAG As Integer)
        Dim DAOS As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim EOD As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
        Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL()
        Dim EOPago As New EntityObjects.Complementos.CLS_Pago()
        Dim listaseleccionada As ArrayList = New ArrayList()

        listaseleccionada.Add(idPAG)
        ' GetComplementoByNumDoc returns the payment complement. The comprobante lookup on the
        ' next line needs its ComprobanteId and ComprobanteBookId.
        EOPago = BALPago.GetComplementoByNumDoc(idPAG)
        EOComprobante = BALComprobante.GetComprobanteByBookIdNum_Doc(EOPago.ComprobanteId, EOPago.ComprobanteBookId)
        ' The save happens before the series relabel below, so the saved record keeps its own
        ' series and only the object passed to the preview carries "RECPAG".
        If BALComprobante.FaltanValoresEnComprobante(EOComprobante) Then
            BALComprobante.Save(EOComprobante)
        End If
        EOD = DAOS.GetCompaniaInfo()
        ' A receptor RFC equal to the company's RFC marks a payment the company received. Only
        ' then is the series replaced in memory with "RECPAG".
        If EOComprobante.ReceptorRfc = EOD.Rfc Then
            EOComprobante.FolioSeries = "RECPAG"
        End If
        ' The preview selector receives the comprobante together with the bare payment number.
        CLS_FacturaPreview.ShowPreviewSelector(EOComprobante, idPAG)
    End Sub
    Public Sub Export2PDF(ByVal idPAG As String)
        If MessageBox.Show($"¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim idsArray() As Integer
            ' One ReportDocument variable serves the whole loop. Each pass disposes the previous
            ' document before LoadRPT assigns a new one, and the last one is disposed after the
            ' loop.
            Dim reportDocument1 As CrystalDecisions.CrystalReports.Engine.ReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            ' Leaving the folder dialog without OK ends the method. The fresh ReportDocument
            ' created above is then not disposed here.
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim Dir As String = fbd.SelectedPath
            If idPAG.Contains(",") Then
                Dim NumerosPAG() As String
                NumerosPAG = idPAG.Split(",")
                ReDim idsArray(NumerosPAG.Length - 1)
                For idx As Integer = 0 To NumerosPAG.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosPAG(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idPAG)
            End If
            Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
            Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
            Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL()
            Dim EOPago As New EntityObjects.Complementos.CLS_Pago()
            ' EOPago and EOComprobante are overwritten on every pass, so each id works only with
            ' its own records.
            For idx As Integer = 0 To idsArray.Length - 1
                Dim listaseleccionada As ArrayList = New ArrayList()
                EOPago = BALPago.GetComplementoByNumDoc(idsArray(idx))
                EOComprobante = BALComprobante.GetComprobanteByBookIdNum_Doc(EOPago.ComprobanteId, EOPago.ComprobanteBookId)
                ' This save runs outside the Try, so an exception here leaves the method instead
                ' of moving on to the next id.
                If BALComprobante.FaltanValoresEnComprobante(EOComprobante) Then
                    BALComprobante.Save(EOComprobante)
                End If

                Try
                    ' A print rule found for the comprobante decides which published report file
                    ' is used. Below, only whether EOPrintTemplate is Nothing decides rptPath.
                    Dim EOPrintTemplate As CLS_PrintTemplateInfo = BALComprobante.GetComprobantePrintRule(EOComprobante)
                    Dim EOFigure As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(EOComprobante.FolioSeries)
                    Dim ReportTypeCom As LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL
                    Dim EOTipoComprobante As CLS_TipoComprobanteInfo = ReportTypeCom.GetTipoComprobante(EOComprobante.OperationType)
                    Dim strTypeReportCom As String = ""
                    If EOTipoComprobante IsNot Nothing Then
                        strTypeReportCom = EOTipoComprobante.ReportType
                    End If
                    Dim strTypeReportPC As String = ""
                    If EOPrintTemplate IsNot Nothing Then
                        strTypeReportPC = EOPrintTemplate.ReportType
                    End If
                    Dim BALComprobanteX As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                    BALComprobanteX.GetReportDataSource(EOComprobante, EOFigure)
                    Dim rptPath As String = ""
                    Dim DSReport As DataSet
                    If EOPrintTemplate IsNot Nothing Then
                        Dim BALPrintTemplate As CLS_PrintTemplateBAL = New CLS_PrintTemplateBAL()
                        ' The path is the system temp directory joined by plain string
                        ' concatenation to the name LookForRPTPublished returns for the print
                        ' rule.
                        rptPath = gSystemConfig.TempDirectory + BALPrintTemplate.LookForRPTPublished(EOPrintTemplate)
                    Else
                        ' Without a print rule the comprobante itself decides the published report
                        ' file.
                        rptPath = gSystemConfig.TempDirectory + BALComprobanteX.LookForRPTPublished(EOComprobante)
                    End If

                    Dim strPathPDF As String
                    Dim ValFields As String = ""
                    strPathPDF = ""
                    ' This second check only warns with "Falta campos". The export continues
                    ' regardless.
                    If BALComprobanteX.FaltanValoresEnComprobante(EOComprobante) Then
                        MessageBox.Show("Falta campos")
                    End If
                    Dim ParameterTable = New Hashtable
                    ' Here @NUM_DOC receives the parsed payment number. The FechaAlta overload
                    ' passes the complement object from GetComplementoByNumDocP instead.
                    ParameterTable.Add("@NUM_DOC", idsArray(idx))
                    ' The previous document is disposed before LoadRPT replaces the variable, so
                    ' only one loaded report is held at a time.
                    reportDocument1.Dispose()
                    reportDocument1 = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(rptPath, ParameterTable)
                    ' LoadQRCodeParameters must run after LoadRPT, because LoadRPT returns a new
                    ' document and parameters set on the old one would be lost.
                    BALComprobante.LoadQRCodeParameters(reportDocument1, EOComprobante)
                    ' With a loaded configuration and a non-blank FormatOutputName,
                    ' GetComprobanteOutputFileName builds the name. Otherwise series and folio are
                    ' joined: series "P" and folio 125 give "P125.PDF".
                    If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                        strPathPDF = $"{BALComprobanteX.GetComprobanteOutputFileName(EOComprobante)}.PDF"
                    Else
                        strPathPDF = $"{EOComprobante.FolioSeries}{EOComprobante.FolioNumber}.PDF"
                    End If
                    DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
                    DiskOpts.DiskFileName = $"{Dir}\{strPathPDF}"
                    ' ExportFormatType is assigned twice, and the second assignment leaves it as
                    ' PortableDocFormat. PdfRtfWordFormatOptions is the options type shared by
                    ' PDF, RTF and Word exports.
                    reportDocument1.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                    reportDocument1.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                    reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                    reportDocument1.ExportOptions.DestinationOptions = DiskOpts
                    reportDocument1.Export()
                    ' Clearing DiskOpts means the next pass builds fresh destination options for
                    ' its own file name.
                    DiskOpts = Nothing
                Catch ex As Exception
                    ' The exception message is shown with the prefix "Exportar a PDF", and the
                    ' loop continues with the next id.
                    MessageBox.Show($"Exportar a PDF {ex.Message}")
                End Try
            Next
            reportDocument1.Dispose()
            ' The success message appears even after some ids failed inside the loop, because each
            ' failure only shows its own message.
            MessageBox.Show($"Archivo(s) PDF guardado(s) correctamente en: {Dir}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' E-mails each selected payment through EnvioCorreoPago and shows a finishing notice when the
    ''' returned values add up to more than zero. Parsing sits inside the Try, so a bad id shows its
    ''' error in a message box instead of leaving the method. Answering No shows "Proceso
    ''' Cancelado".
    ''' </summary>
    Public Sub EvioPagoF(ByVal idPAG As String)
        If MessageBox.Show($"¿Desea enviar la(s) [{idPAG}] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim NumerosPAG() As String
            Dim idsArray() As Integer

            Try
                If idPAG.Contains(",") Then
                    NumerosPAG = idPAG.Split(",")
                    ReDim idsArray(NumerosPAG.Length - 1)
                    For idx As Integer = 0 To NumerosPAG.Length - 1
                        idsArray(idx) = Integer.Parse(NumerosPAG(idx))
                    Next
                Else
                    ReDim idsArray(0)
                    idsArray(0) = Integer.Parse(idPAG)
                End If
                ' countenv starts at zero, the Integer default, and adds each EnvioCorreoPago
                ' result. If two ids return 1 and 0, it ends at 1 and the notice appears. If all
                ' return 0, no notice is shown.
                Dim countenv As Integer

                Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                For idx As Integer = 0 To idsArray.Length - 1
                    ' This overload passes the bare number. The date-based overload passes a
                    ' complement object and other arguments.
                    countenv += BALPago.EnvioCorreoPago(idsArray(idx))
                Next

                If countenv > 0 Then
                    MessageBox.Show("Proceso Terminado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("Proceso Cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Exports the payment report for the month of FechaAlta to Excel and then opens the file. Year
    ''' and month go to the business layer as plain strings, so a March date gives month "3", not
    ''' "03".
    ''' </summary>
    Public Sub ExportToExcelLineal(ByVal FechaAlta As Date)

        Try
            Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL

            Dim Year As String = FechaAlta.Year.ToString
            Dim Month As String = FechaAlta.Month.ToString

            ' GetRepSubPagosAnt returns the rows for that year and month. A Nothing or empty table
            ' leads to the error message below.
            Dim dtReportData As System.Data.DataTable = BALPago.GetRepSubPagosAnt(Year, Month)

            If dtReportData IsNot Nothing AndAlso dtReportData.Rows.Count > 0 Then
                Dim strFileName As String = ""
                'Exportando más de 65000 registros
                If dtReportData.Rows.Count > 65000 Then
                    strFileName = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave2()
                Else
                    strFileName = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave()
                End If

                ' A null or empty name from the dialog skips both saving and opening.
                If Not String.IsNullOrEmpty(strFileName) Then
                    ' The file is written first and then opened from the same path, so opening
                    ' always follows a completed save.
                    CLS_Excel.Save2ExcelFile(dtReportData, strFileName)
                    CLS_Excel.OpenExcelFile(strFileName)
                End If
            Else
                MessageBox.Show("No se pudo obtener información", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Any exception, from the query, the dialog or Excel, is shown with only its message.
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same flow and the same 65000-row dialog split as ExportToExcelLineal. The rows come from
    ''' GetRepSubPagosAntRECPAG for the year and month of FechaAlta.
    ''' </summary>
    Public Sub ExportToExcelLinealRECPAG(ByVal FechaAlta As Date)
        Try
            Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim Year As String = FechaAlta.Year.ToString
            Dim Month As String = FechaAlta.Month.ToString
            Dim dtReportData As System.Data.DataTable = BALPago.GetRepSubPagosAntRECPAG(Year, Month)

            If dtReportData IsNot Nothing AndAlso dtReportData.Rows.Count > 0 Then
                Dim strFileName As String = ""
                'Exportando más de 65000 registros
                If dtReportData.Rows.Count > 65000 Then
                    strFileName = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave2()
                Else
                    strFileName = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave()
                End If

                If Not String.IsNullOrEmpty(strFileName) Then
                    CLS_Excel.Save2ExcelFile(dtReportData, strFileName)
                    CLS_Excel.OpenExcelFile(strFileName)
                End If
            Else
                MessageBox.Show("No se pudo obtener información", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Lets the user edit the e-mail of the client found by RFC. When no client matches, nothing is
    ''' asked. Errors from the lookup or the update are shown in a message box.
    ''' </summary>
    Public Sub UpdateEmail(ByVal RFC As String)
        Try
            Dim BALCliente As CLS_ClienteBAL = New CLS_ClienteBAL
            Dim EOClente As CLS_ClienteInfo = New CLS_ClienteInfo
            EOClente = BALCliente.GetClienteByRfc(RFC)
            If EOClente IsNot Nothing Then
                ' InputBox shows the stored e-mail as default text and returns an empty string on
                ' Cancel. That empty string is still passed to UpdateClientEmail.
                Dim strEmail As String = InputBox("Captura Correo a Modificar", "Email", EOClente.Email)
                BALCliente.UpdateClientEmail(EOClente.Id, strEmail)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Suppresses one payment through the business layer's SuprimirPago. With a comma, the method
    ''' shows the several-ids notice and, when Pregunta is True, asks the question. The suppression
    ''' itself sits only in the Else branch, so a selection with several ids is never suppressed.
    ''' </summary>
    Public Sub SuprimirPago(ByVal idPAG As String, ByVal Pregunta As Boolean)
        Dim respuesta As DialogResult = DialogResult.Yes
        If idPAG.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para suprimir,{vbCrLf}Debe seleccionar únicamente un pago para suprimir.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Pregunta Then
                respuesta = MessageBox.Show($"¿Desea suprimir el pago [{idPAG}]?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If
        Else
            If respuesta = DialogResult.Yes Then
                ' CInt accepts numeric text such as "12" and throws on text like "abc". No Try
                ' surrounds it.
                Dim NUM_DOC As Integer = CInt(idPAG)
                Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL

                ' Pregunta is passed on, so the business layer decides about its own prompts.
                BALPago.SuprimirPago(NUM_DOC, Pregunta)
            Else
                If Pregunta Then
                    MsgBox("Suprimir Cancelado")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cancels one payment found by number. When enabled, it posts the cancellation entry, sends
    ''' the cancellation to Zalrevik and e-mails the acknowledgement. Pregunta False hides the
    ''' confirmation and most informational messages. The cancellation-reason form, the several-ids
    ''' warning and the not-found message still appear.
    ''' </summary>
    Public Sub CancelarPago(ByVal Num_Doc As String, ByVal Pregunta As Boolean)
        'Obtengo el Complemento de Pagos
        Dim EOComprobante = New CLS_ComprobanteInfo()
        ' Only one payment can be cancelled per call. A comma ends the method before anything is
        ' read.
        If Num_Doc.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para Cancelar,{vbCrLf}solo se puede Cancelar de uno por uno.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL
        Dim lsPAG As List(Of EntityObjects.Complementos.CLS_Pago) = New List(Of EntityObjects.Complementos.CLS_Pago)
        ' CInt throws on non-numeric text. The returned list's first entry supplies the
        ' comprobante keys and, for comprobantes without a UUID, the operation id for the
        ' accounting lookup.
        lsPAG = BALPago.GetComplementoByNumDocMulti(CInt(Num_Doc))
        ' A Nothing list, or a first entry whose Id is 0 or less, leads to the "not found" message
        ' at the end.
        If lsPAG IsNot Nothing AndAlso lsPAG(0).Id > 0 Then
            Dim BALComp As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            EOComprobante.Id = lsPAG(0).ComprobanteId
            EOComprobante.ComprobanteBookId = lsPAG(0).ComprobanteBookId
            ' GetComprobante fills the full record from the Id and ComprobanteBookId set just
            ' above. The variable is replaced by the returned object.
            EOComprobante = BALComp.GetComprobante(EOComprobante)

            Dim respuesta As DialogResult = DialogResult.Yes
            If Pregunta Then
                respuesta = MessageBox.Show($"¿Desea Cancelar la Factura (PAGO), Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " ?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If
            If respuesta = DialogResult.Yes Then
                Dim CxCContabilizaAutomatica As Boolean
                Dim codig As Integer = 0
                Dim CancelReason As String ' Motivo de Cancelación
                Dim Folioreplacing As String ' Folio Fiscal Reemplazo
                ' The status query uses the emitter RFC, the receptor RFC, the total converted
                ' with CDbl and the UUID. Its EsCancelable text is mapped to the enum that
                ' configures the reason form.
                Dim CancelacionEnum As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(CLS_ComprobanteBAL.GetCfdiStatus(EOComprobante.EmisorRFC, EOComprobante.ReceptorRfc, CDbl(EOComprobante.Total), EOComprobante.UUID).EsCancelable)
                Using FormCancel As Forms.xFEC830010 = New Forms.xFEC830010
                    ' NO_CANCELABLE limits the form to cancellation by substitution. Any other
                    ' status leaves all reasons available.
                    FormCancel.OnlyBySustitution = (CancelacionEnum = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE)
                    ' Any result other than OK ends the method before a cancellation, accounting
                    ' entry or e-mail happens.
                    If FormCancel.ShowDialog() <> DialogResult.OK Then
                        MessageBox.Show("Proceso cancelado al no especificar un motivo de cancelación", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        CancelReason = FormCancel.MotivoCancelacion
                        Folioreplacing = FormCancel.UUID
                    End If
                End Using
                ' IsCancelled marks a comprobante already cancelled in the system, so at most the
                ' SAT side remains. A comprobante not yet cancelled goes to CancelaComprobante in
                ' the Else branch.
                If EOComprobante.IsCancelled Then
                    ' Only versions 3.0, 3.2, 3.3 and 4.0 take the CFDI path. Any other Version
                    ' string falls into the CFD message branch and is not sent to the PAC here.
                    If EOComprobante.Version = "3.2" OrElse EOComprobante.Version = "3.0" OrElse EOComprobante.Version = "3.3" OrElse EOComprobante.Version = "4.0" Then
                        ' When both sides are already cancelled, only the shared cancelled flag is
                        ' raised. codig stays 0, so the acuse e-mail step at the end is skipped.
                        If EOComprobante.isCancelledSAT Then
                            If Pregunta Then
                                MessageBox.Show("El Comprobante CFDI, Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            ' SetCanceloDocumento is a Shared call on CLS_ComprobanteBAL, not a
                            ' call on the BALComp instance.
                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                        Else
                            If Pregunta Then
                                MessageBox.Show("El Comprobante CFDI, Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                            ' CancelaCFDIRetry sends the cancellation with the reason and the
                            ' replacing UUID from the form. A result above zero counts as success
                            ' and enables the acuse e-mail step below.
                            codig = BALComp.CancelaCFDIRetry(EOComprobante, CancelReason, Folioreplacing, True)
                            If codig > 0 Then
                                If Pregunta Then
                                    MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If

                            ' A result of 0 gets this message only when the comprobante has no
                            ' UUID. A comprobante with a UUID and a result of 0 gets no message
                            ' here.
                            If codig = 0 AndAlso String.IsNullOrEmpty(EOComprobante.UUID) Then
                                If Pregunta Then
                                    MessageBox.Show("Factura(PAGO) Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " cancelada correctamente en sl Sistema", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            End If
                        End If
                    Else
                        If Pregunta Then
                            MessageBox.Show("El Comprobante CFD, Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    ' CancelaComprobante receives the same reason and replacing UUID. A positive
                    ' result likewise enables the acuse e-mail step below.
                    codig = BALComp.CancelaComprobante(EOComprobante, CancelReason, Folioreplacing, True)
                    If codig > 0 Then
                        If Pregunta Then
                            MessageBox.Show("Factura(PAGO) Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                    If codig = 0 AndAlso String.IsNullOrEmpty(EOComprobante.UUID) Then
                        If Pregunta Then
                            MessageBox.Show("Factura(PAGO) Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                End If

                Dim InvoiceFunctions As CLS_Invoices = New CLS_Invoices()
                ' GetSeCancelo runs after the cancellation attempts. Its result gates both the
                ' accounting entry and the project transfer.
                CxCContabilizaAutomatica = InvoiceFunctions.GetSeCancelo()
                Dim BALConfig As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                ' The configuration is loaded once here and reused by the posting, the project
                ' transfer and the acuse step.
                Dim EOConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = BALConfig.LoadGeneralConfiguracion()
                ' Posting also needs CxCContabilizaAutomatica switched on in the loaded
                ' configuration. The date-based overload does not check that setting.
                If CxCContabilizaAutomatica AndAlso EOConfig.CxCContabilizaAutomatica Then
                    Dim sSerieS As String = EOComprobante.FolioSeries
                    Dim SerieEO As CLS_SerieInfo = New CLS_SerieInfo
                    Dim BALSerie As CLS_SerieBAL = New CLS_SerieBAL
                    ' The series found by the comprobante's FolioSeries supplies the book and the
                    ' context for the operation lookup.
                    SerieEO = BALSerie.GetSeriesBySerie(sSerieS)
                    If EOConfig Is Nothing Then
                        EOConfig = BALConfig.LoadGeneralConfiguracion()
                    End If
                    Dim BALOperacion As CLS_OperacionBAL = New CLS_OperacionBAL()
                    Dim EOOperacion As CLS_OperacionInfo
                    ' Without a UUID, the operation is found through the series book and the first
                    ' complement's OperacionId. With a UUID, it is found by that UUID among the
                    ' CxC entries of the series.
                    If EOComprobante.UUID = "" Then
                        EOOperacion = BALOperacion.GetOperacionByComprobante(SerieEO, SerieEO.BookId, lsPAG(0).OperacionId)
                    Else
                        EOOperacion = BALOperacion.GetOperacionPolizaCXCByUUID(SerieEO, EOComprobante.UUID)
                    End If
                    If EOOperacion IsNot Nothing Then
                        Dim FolioPoliza As String = ""
                        ' An empty or "0" cancellation folio means no cancellation entry exists
                        ' yet. Any other value is reported as already posted, so a repeated
                        ' cancellation does not post again.
                        If String.IsNullOrEmpty(EOOperacion.cxcFolioPolizaCanc) OrElse EOOperacion.cxcFolioPolizaCanc = "0" Then
                            ' idCxCProcesoDeContabilizacion picks the posting routine. Method 1
                            ' calls GenerarPolizaPago_Aldevia for each complement and keeps only
                            ' the last folio. Method 2 posts nothing and leaves FolioPoliza empty.
                            ' Method 0 and every other value call GenerarPolizaPagoMulti over all
                            ' complements, with client 0, no table and Date.MinValue.
                            Select Case EOConfig.idCxCProcesoDeContabilizacion
                                Case 0
                                    FolioPoliza = BALPago.GenerarPolizaPagoMulti(lsPAG, True, 0, Nothing, Date.MinValue)
                                Case 1
                                    For Each EOPago As EntityObjects.Complementos.CLS_Pago In lsPAG
                                        FolioPoliza = BALPago.GenerarPolizaPago_Aldevia(EOPago, True)
                                    Next
                                Case 2
                                Case Else
                                    FolioPoliza = BALPago.GenerarPolizaPagoMulti(lsPAG, True, 0, Nothing, Date.MinValue)
                            End Select
                            ' The folio is stored and saved in every case, including the empty
                            ' folio of method 2.
                            EOOperacion.cxcFolioPolizaCanc = FolioPoliza
                            BALOperacion.UpdateFolioPolizaCXC(EOOperacion, True)
                        Else
                            ' With Pregunta False, an already-posted cancellation passes without
                            ' any notice.
                            If Pregunta Then
                                MessageBox.Show($"La Cancelación del PAGO ya está Contabilizado: {EOOperacion.cxcFolioPolizaCanc}", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    Else
                        ' Avizar que no se pudo contabilizar la 
                        If Pregunta Then
                            ' No operation found means no entry is posted. With Pregunta False
                            ' this also passes without notice.
                            MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If

                ' The Zalrevik step needs the same GetSeCancelo result and a UUID. The
                ' configuration must also name a project and enable automatic sending.
                If CxCContabilizaAutomatica AndAlso Not String.IsNullOrEmpty(EOComprobante.UUID) Then ' Se cancelo entonces mandamos a Zalrevik configuracion 
                    ' The transfer runs only with a configured project id above zero and automatic
                    ' sending switched on.
                    If EOConfig IsNot Nothing AndAlso EOConfig.IdZalrevikProject > 0 AndAlso EOConfig.IsAutomaticSending2Zalrevik Then 'Automatico comenzar a mandar al proyecto Zalrevik que se elija
                        Dim licenseProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        ' LicenseServiceActive is called before the project lookup. The project is
                        ' read from the local system first and from the license service only when
                        ' the local lookup returns Nothing.
                        licenseProxy.LicenseServiceActive()

                        Dim BALProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                        Dim EOProject As CLS_ProjectInfo = BALProject.GetProjectFromSys(EOConfig.IdZalrevikProject)
                        If EOProject Is Nothing Then
                            EOProject = licenseProxy.GetProject(EOConfig.IdZalrevikProject)
                        End If

                        ' The connection string is built from the project's eBook server, user,
                        ' password and database.
                        Dim strCnn As String = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(EOProject.EbookServer, EOProject.EbookUser, EOProject.EbookPassword, EOProject.EbookDatabase)
                        Dim BALIo2Xml As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                        Dim BALIo2Xml1 As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik()
                        Dim NumMovimiento As Integer = 0
                        Try
                            Dim splash2 As New DevExpress.XtraSplashScreen.SplashScreenManager()
                            ' StartCancelacion receives the UUID, the project connection, a new
                            ' splash manager, the "Clientes" target and NumMovimiento starting at
                            ' 0. The empty Catch swallows any failure, so the acuse step still
                            ' runs.
                            BALIo2Xml1.StartCancelacion(EOComprobante.UUID, strCnn, splash2, "Clientes", NumMovimiento)
                        Catch ex As Exception

                        End Try

                    End If
                End If
                ' Only a positive cancellation result reaches the e-mail step. An
                ' already-cancelled comprobante never reaches it, because its codig stays 0.
                If codig > 0 Then ' cancelado correctamente en el SAT, además de cancelado en el sistema, enviar comprobante por correo
                    If EOConfig.IsAutoSendAcuse AndAlso EOComprobante IsNot Nothing AndAlso EOComprobante.Id > 0 Then
                        ' The comprobante is read again so that an acuse stored by the
                        ' cancellation call is visible on the object.
                        EOComprobante = BALComp.GetComprobante(EOComprobante)
                        ' IsDBNull maps a database null to an empty string. An empty acuse skips
                        ' the e-mail.
                        If (If(IsDBNull(EOComprobante.AcuseCancelado), "", EOComprobante.AcuseCancelado)) <> "" Then
                            ' EnvioCorreoPago receives the caller's number converted with CInt,
                            ' not the complement object.
                            Dim FaltantesEnvio As Integer = New Complementos.CLS_RecepcionPagosBAL().EnvioCorreoPago(CInt(Num_Doc))
                        End If
                    End If
                End If
            End If
        Else
            MessageBox.Show("No se encontró el Pago Seleccionado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Builds the list of operations behind a payment. Each row that PagoActual's table yields
    ''' names a comprobante through NUM_DOC, BOOKID and FOLIOSERIES. The comprobante's
    ''' OperationBookId and OperationId, together with the series, then locate the operation. One
    ''' entry is added per row, whatever GetOperacionByComprobante returns, with no filtering.
    ''' </summary>
    Public Function GetOperations(ByVal ID As Integer) As List(Of CLS_OperacionInfo)
        Dim BALSerie As CLS_SerieBAL = New CLS_SerieBAL
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL
        Dim BALOperacion As CLS_OperacionBAL = New CLS_OperacionBAL
        Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL
        Dim ListEOOperacon As List(Of CLS_OperacionInfo) = New List(Of CLS_OperacionInfo)
        ' If PagoActual returns Nothing, reading drTemp.Table throws NullReferenceException to the
        ' caller.
        Dim drTemp As DataRow = BALPago.PagoActual(ID)
        ' drTemp.Table.Rows walks every row of the table that the returned row belongs to, not
        ' only drTemp itself.
        For Each Renglon As DataRow In drTemp.Table.Rows
            ' CInt on a DBNull NUM_DOC or BOOKID throws InvalidCastException and ends the whole
            ' list.
            Dim idDocumento As Integer = CInt(Renglon("NUM_DOC"))
            Dim BookId As Integer = CInt(Renglon("BOOKID"))
            Dim SerieF As String = String.Empty
            SerieF = Renglon("FOLIOSERIES").ToString
            Dim EOSerie As CLS_SerieInfo = New CLS_SerieInfo
            Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
            EOSerie = BALSerie.GetSeriesBySerie(SerieF)
            EOComprobante.Id = idDocumento
            EOComprobante.ComprobanteBookId = BookId
            ' GetComprobante receives the object holding only Id and ComprobanteBookId and returns
            ' the full record used on the next line.
            EOComprobante = BALComprobante.GetComprobante(EOComprobante)
            ListEOOperacon.Add(BALOperacion.GetOperacionByComprobante(EOSerie, EOComprobante.OperationBookId, EOComprobante.OperationId))
        Next
        Return ListEOOperacon
    End Function
    ''' <summary>
    ''' Stamps one payment given by number. Several ids are refused. After confirmation, the general
    ''' configuration is reloaded, the Sinf connection string is loaded when still empty, and the
    ''' payment's operations go to TimbrarPagoOASIS or TimbrarPago depending on TipoPagoClientes.
    ''' Any exception, including a missing configuration, is shown in a message box.
    ''' </summary>
    Public Sub TimbradoPagos(ByVal idPAG As String)
        If idPAG.Contains(",") Then
            MsgBox("Solamente se puede Timbrar un Pago ala vez")
        ElseIf MessageBox.Show($"¿Desea Timbrar la(s) [{idPAG}] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim NUM_DOC As Integer = CInt(idPAG)
            Try
                ' gGeneralConfig is assigned here, so code that reads it later sees this newly
                ' loaded configuration.
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                If gGeneralConfig IsNot Nothing Then
                    ' GetSinfConnectionString runs only while the global gSinfConnectionString is
                    ' empty, so later calls reuse the loaded value.
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    ' A Nothing configuration is turned into an exception that the Catch below
                    ' shows.
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                Dim operid As Integer
                Dim BALPago As CLS_RecepcionPagos = New CLS_RecepcionPagos

                operid = NUM_DOC
                ' Here operid equals the parsed number. GetOperations turns it into the list
                ' handed to the stamping call.
                Dim ListEOOperacon As List(Of CLS_OperacionInfo) = GetOperations(operid)

                Dim EOOperacionRet As CLS_OperacionInfo = Nothing

                ' Any TipoPagoClientes other than ConClientePagos takes the OASIS route. An empty
                ' list or a False result shows no message.
                If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.ConClientePagos Then
                    If ListEOOperacon IsNot Nothing AndAlso ListEOOperacon.Count > 0 AndAlso BALPago.TimbrarPagoOASIS(ListEOOperacon, EOOperacionRet, operid) Then
                        ' EOOperacionRet starts as Nothing and is passed to the stamping call.
                        ' When it comes back set, series "P" with folio 10 adds " y el comprobante
                        ' [P-10]" to the message.
                        Dim strpolnum As String = If(EOOperacionRet IsNot Nothing, $" y el comprobante [{EOOperacionRet.FolioSerie}-{EOOperacionRet.FolioNumber}]", "")
                        MessageBox.Show($"Pago generado correctamente el Pago {strpolnum}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If ListEOOperacon IsNot Nothing AndAlso ListEOOperacon.Count > 0 AndAlso BALPago.TimbrarPago(ListEOOperacon, EOOperacionRet, operid) Then
                        Dim strpolnum As String = If(EOOperacionRet IsNot Nothing, $" y el comprobante [{EOOperacionRet.FolioSerie}-{EOOperacionRet.FolioNumber}]", "")
                        MessageBox.Show($"Pago generado correctamente el Pago {strpolnum}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                ' A null exception message is shown as empty text.
                MessageBox.Show(If(ex.Message Is Nothing, "", ex.Message))
            End Try
        Else
            MsgBox("Timbrado Cancelado")
        End If
    End Sub
    ''' <summary>
    ''' Date-based preview. The comprobante is found by number and FechaAlta, and an empty UUID is
    ''' refused as unstamped before anything is saved. The preview receives the complement object
    ''' from GetComplementoByNumDocP instead of the bare number.
    ''' </summary>
    Public Sub ViewReport(ByVal idPAG As Integer, ByVal FechaAlta As Date)
        Dim DAOS As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim EOD As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()

        Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL()
        Dim listaseleccionada As ArrayList = New ArrayList()

        listaseleccionada.Add(idPAG)
        EOComprobante = BALComprobante.GetComprobanteByNum_DocFecha(idPAG, FechaAlta)
        If String.IsNullOrEmpty(EOComprobante.UUID) Then
            MessageBox.Show($"El Pago Seleccionado no esta Timbrado.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If BALComprobante.FaltanValoresEnComprobante(EOComprobante) Then
            ' Missing values are saved before the RECPAG relabel below, so the stored series stays
            ' unchanged.
            BALComprobante.Save(EOComprobante)
        End If

        ' GetComplementoByNumDocP is keyed by the number and the comprobante's book. Its Object
        ' result is handed to the preview as it is.
        Dim EOPago As Object = BALPago.GetComplementoByNumDocP(idPAG, EOComprobante.ComprobanteBookId)

        EOD = DAOS.GetCompaniaInfo()
        If EOComprobante.ReceptorRfc = EOD.Rfc Then
            EOComprobante.FolioSeries = "RECPAG"
        End If

        CLS_FacturaPreview.ShowPreviewSelector(EOComprobante, EOPago)
    End Sub
    ''' <summary>
    ''' Date-based XML view that opens the viewer only for a stamped payment with stored XML. The
    ''' number is validated with Integer.Parse, but the lookup receives the original text together
    ''' with FechaAlta.
    ''' </summary>
    Public Sub ViewXML(ByVal idRet As String, ByVal FechaAlta As Date)
        If idRet.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para visualizar,{vbCrLf}Debe seleccionar únicamente una factura a visualizar.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If Integer.Parse(idRet) > 0 Then
                Dim DAO As DataLayer.Complementos.CLS_RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO()
                Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                EOComprobante = New CLS_ComprobanteBAL().GetComprobanteByNum_DocFecha(idRet, FechaAlta)
                ' The unstamped notice does not return, so the combined check below also keeps the
                ' viewer closed.
                If String.IsNullOrEmpty(EOComprobante.UUID) Then
                    MessageBox.Show($"El Pago Seleccionado no esta Timbrado.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

                ' All three conditions must hold: a comprobante, non-empty XML and a UUID.
                If EOComprobante IsNot Nothing AndAlso Not String.IsNullOrEmpty(EOComprobante.CFDXML) AndAlso Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                    Using ViewForm As xFEC750010 = New xFEC750010(EOComprobante)
                        ViewForm.ShowDialog()
                    End Using
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Date-based PDF export that counts results. pdfok counts files written. pdfnook counts
    ''' unstamped payments, which are skipped before any save or report work. An exception inside
    ''' the Try shows a message and is counted in neither total.
    ''' </summary>
    Public Sub Export2PDF(ByVal idPAG As String, ByVal FechaAlta As Date)
        If MessageBox.Show($"¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim idsArray() As Integer

            Dim reportDocument1 As CrystalDecisions.CrystalReports.Engine.ReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            ' Leaving the folder dialog without OK ends the method before any id is parsed.
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim Dir As String = fbd.SelectedPath
            Dim pdfok As Integer = 0
            Dim pdfnook As Integer = 0
            Dim SerieF As String = String.Empty
            If idPAG.Contains(",") Then
                Dim NumerosPAG() As String
                NumerosPAG = idPAG.Split(",")
                ReDim idsArray(NumerosPAG.Length - 1)
                For idx As Integer = 0 To NumerosPAG.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosPAG(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idPAG)
            End If
            Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
            Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
            Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL()
            Dim EOPago As New EntityObjects.Complementos.CLS_Pago()
            For idx As Integer = 0 To idsArray.Length - 1
                Dim listaseleccionada As ArrayList = New ArrayList()
                ' Each id is looked up with the same FechaAlta, so every selected number is
                ' expected to belong to that date.
                EOComprobante = BALComprobante.GetComprobanteByNum_DocFecha(idsArray(idx), FechaAlta)
                If String.IsNullOrEmpty(EOComprobante.UUID) Then
                    pdfnook += 1
                Else
                    If BALComprobante.FaltanValoresEnComprobante(EOComprobante) Then
                        BALComprobante.Save(EOComprobante)
                    End If
                    ' The complement is fetched outside the Try, so an exception here leaves the
                    ' method instead of moving on to the next id.
                    Dim EOPagoB As Object = BALPago.GetComplementoByNumDocP(idsArray(idx), EOComprobante.ComprobanteBookId)
                    Try
                        Dim EOPrintTemplate As CLS_PrintTemplateInfo = BALComprobante.GetComprobantePrintRule(EOComprobante)
                        Dim EOFigure As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(EOComprobante.FolioSeries)
                        Dim ReportTypeCom As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                        Dim EOTipoComprobante As CLS_TipoComprobanteInfo = ReportTypeCom.GetTipoComprobante(EOComprobante.OperationType)
                        Dim strTypeReportCom As String = ""
                        If EOTipoComprobante IsNot Nothing Then
                            strTypeReportCom = EOTipoComprobante.ReportType
                        End If
                        Dim strTypeReportPC As String = ""
                        If EOPrintTemplate IsNot Nothing Then
                            strTypeReportPC = EOPrintTemplate.ReportType
                        End If
                        Dim BALComprobanteX As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                        BALComprobanteX.GetReportDataSource(EOComprobante, EOFigure)
                        Dim rptPath As String = ""
                        Dim DSReport As DataSet
                        If EOPrintTemplate IsNot Nothing Then
                            Dim BALPrintTemplate As CLS_PrintTemplateBAL = New CLS_PrintTemplateBAL()
                            rptPath = gSystemConfig.TempDirectory + BALPrintTemplate.LookForRPTPublished(EOPrintTemplate)
                        Else
                            rptPath = gSystemConfig.TempDirectory + BALComprobanteX.LookForRPTPublished(EOComprobante)
                        End If
                        Dim strPathPDF As String
                        Dim ValFields As String = ""
                        strPathPDF = ""
                        If BALComprobanteX.FaltanValoresEnComprobante(EOComprobante) Then
                            MessageBox.Show("Falta campos")
                        End If
                        Dim ParameterTable = New Hashtable
                        ' Here @NUM_DOC receives the complement object from
                        ' GetComplementoByNumDocP, not the parsed id.
                        ParameterTable.Add("@NUM_DOC", EOPagoB)
                        reportDocument1.Dispose()
                        reportDocument1 = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(rptPath, ParameterTable)

                        ' The QR parameters are set on the document that LoadRPT just returned,
                        ' which replaced the previous one.
                        BALComprobante.LoadQRCodeParameters(reportDocument1, EOComprobante)
                        If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                            strPathPDF = $"{BALComprobanteX.GetComprobanteOutputFileName(EOComprobante)}.PDF"
                        Else
                            strPathPDF = $"{EOComprobante.FolioSeries}{EOComprobante.FolioNumber}.PDF"
                        End If
                        DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
                        DiskOpts.DiskFileName = $"{Dir}\{strPathPDF}"
                        reportDocument1.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                        reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                        reportDocument1.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                        reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                        reportDocument1.ExportOptions.DestinationOptions = DiskOpts
                        reportDocument1.Export()
                        DiskOpts = Nothing
                        ' A file counts as written only after Export returns without an exception.
                        pdfok += 1
                    Catch ex As Exception
                        MessageBox.Show($"Exportar a PDF {ex.Message}")
                    End Try
                End If
            Next
            reportDocument1.Dispose()
            ' Example: three ids, one unstamped and one failing export, give 1 saved and 1 not
            ' saved. The failed one is missing from both totals.
            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en " & Dir & ": " & pdfok & vbCrLf & " Archivo(s) PDF no guardado(s): " & pdfnook, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Exports each payment's XML through ExportToXML2, which returns the path it created. A null
    ''' or empty path counts as not saved. The counters keep their pdf names but count XML files
    ''' here.
    ''' </summary>
    Public Sub Export2XML(ByVal idRet As String, ByVal FechaAlta As Date)
        If MessageBox.Show($"¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim pdfok As Integer = 0
            Dim pdfnook As Integer = 0
            Dim SerieF As String = String.Empty
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim idsArray() As Integer
            Dim Dir As String = fbd.SelectedPath
            If idRet.Contains(",") Then

                Dim NumerosReten() As String
                NumerosReten = idRet.Split(",")
                ReDim idsArray(NumerosReten.Length - 1)
                For idx As Integer = 0 To NumerosReten.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosReten(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idRet)
            End If
            Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim CreatedPath As String
            For idx As Integer = 0 To idsArray.Length - 1
                ' ExportToXML2 receives the id, the folder and FechaAlta, so it can find the
                ' comprobante by number and date.
                CreatedPath = BALPago.ExportToXML2(idsArray(idx), Dir, FechaAlta)
                If String.IsNullOrEmpty(CreatedPath) Then
                    pdfnook += 1
                Else
                    pdfok += 1
                End If

            Next
            ' Example: four ids with one empty path give 3 saved and 1 not saved.
            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en " & Dir & ": " & pdfok & vbCrLf & " Archivo(s) xml no guardado(s): " & pdfnook, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the two-argument SuprimirPago. FechaAlta is passed on to the business layer
    ''' together with the number and Pregunta.
    ''' </summary>
    Public Sub SuprimirPago(ByVal idPAG As String, ByVal Pregunta As Boolean, ByVal FechaAlta As Date)
        Dim respuesta As DialogResult = DialogResult.Yes
        If idPAG.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para suprimir,{vbCrLf}Debe seleccionar únicamente un pago para suprimir.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Pregunta Then
                respuesta = MessageBox.Show($"¿Desea suprimir el pago [{idPAG}]?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If
        Else
            If respuesta = DialogResult.Yes Then
                Dim NUM_DOC As Integer = CInt(idPAG)
                Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                BALPago.SuprimirPago(NUM_DOC, Pregunta, FechaAlta)
            Else
                If Pregunta Then
                    MsgBox("Suprimir Cancelado")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses the selection first and then asks with the number of ids, not the raw text: "4,7,9"
    ''' asks about 3. Sending needs a sender login in the client configuration that is non-empty and
    ''' differs from the fixed login compared in the code. Each stamped payment is mailed with its
    ''' complement object. A result of 1 counts as sent, and any other result or a missing UUID
    ''' counts as not sent.
    ''' </summary>
    Public Sub EvioPagoF(ByVal idPAG As String, ByVal FechaAlta As Date)
        Try
            Dim NumerosPAG() As String
            Dim idsArray() As Integer
            If idPAG.Contains(",") Then
                NumerosPAG = idPAG.Split(",")
                ReDim idsArray(NumerosPAG.Length - 1)
                For idx As Integer = 0 To NumerosPAG.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosPAG(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idPAG)
            End If
            Dim pdfok As Integer = 0
            Dim pdfnook As Integer = 0
            If MessageBox.Show($"¿Desea enviar la(s) [{idsArray.Length}] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim optx As Boolean = False
                Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                Dim EOEstuderConfig As New LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
                EOEstuderConfig = (New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig()
                ' And evaluates both sides. Both conditions must hold before any payment is
                ' mailed.
                If EOEstuderConfig.SmtpLogin <> "demo.remitente@correo.example" And Not String.IsNullOrEmpty(EOEstuderConfig.SmtpLogin) Then
                    For idx As Integer = 0 To idsArray.Length - 1
                        ' Each number is looked up with the same FechaAlta.
                        EOComprobante = BALComprobante.GetComprobanteByNum_DocFecha(idsArray(idx), FechaAlta)
                        If String.IsNullOrEmpty(EOComprobante.UUID) Then
                            pdfnook += 1
                        Else
                            ' optx is True only when one payment is selected. It goes to
                            ' EnvioCorreoPago as the fifth argument, and the three skipped
                            ' arguments keep their defaults.
                            If idsArray.Length = 1 Then
                                optx = True
                            Else
                                optx = False
                            End If
                            Dim EOPago As Object = BALPago.GetComplementoByNumDocP(idsArray(idx), EOComprobante.ComprobanteBookId)
                            If BALPago.EnvioCorreoPago(EOPago, , , , optx) = 1 Then
                                pdfok += 1
                            Else
                                pdfnook += 1
                            End If

                        End If
                    Next
                    ' Example: five ids, one unstamped and one send returning 0, give 3 sent and 2
                    ' not sent.
                    MessageBox.Show("Proceso Terminado" & vbCrLf & "Correos Enviados: " & pdfok & vbCrLf & "Correos no Enviados: " & pdfnook, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("El Email Remitente de la empresa no esta Configurado", "Enviar Pagos", MessageBoxButtons.OK)
                End If
            Else
                MessageBox.Show("Proceso Cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Cancels one payment found by number and date. Before any change it checks the status. "No
    ''' Encontrado" while CFDIEnProduccion is set ends the call. NO_CANCELABLE asks whether to
    ''' continue with substitution only. A stored EnProceso status ends the call. It then collects
    ''' the related invoices into TableAux, confirms, takes the reason, cancels, posts the entry,
    ''' updates the project and mails the acuse.
    ''' </summary>
    Public Sub CancelarPago(ByVal Num_Doc As String, ByVal Pregunta As Boolean, ByVal FechaAlta As Date)
        Dim EOComprobante = New CLS_ComprobanteInfo()

        If Num_Doc.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para Cancelar,{vbCrLf}solo se puede Cancelar de uno por uno.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim BALComp As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL
        Dim lsPAG As List(Of EntityObjects.Complementos.CLS_Pago) = New List(Of EntityObjects.Complementos.CLS_Pago)
        Dim under As Integer = 0
        ' The comprobante is read once here, and every later step uses this object.
        EOComprobante = BALComp.GetComprobanteByNum_DocFecha(Num_Doc, FechaAlta)

        ' The status query uses the emitter RFC, the receptor RFC, the total converted with CDbl
        ' and the UUID. Its Estado, EsCancelable and EstatusCancelacion drive the checks below.
        Dim estatusCancelacion As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(EOComprobante.EmisorRFC, EOComprobante.ReceptorRfc, CDbl(EOComprobante.Total), EOComprobante.UUID)
        Dim CancelarBy = CLS_CancelacionCFDI.GetEnumEstatusCancelacion(estatusCancelacion.EstatusCancelacion)
        Dim esCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(estatusCancelacion.EsCancelable)

        ' gGeneralConfig must already be loaded, because its CFDIEnProduccion is read here and
        ' this overload does not load it.
        If estatusCancelacion.Estado = "No Encontrado" AndAlso gGeneralConfig.CFDIEnProduccion Then
            MessageBox.Show($"El pago Serie: {EOComprobante.FolioSeries} Folio: {EOComprobante.FolioNumber} no se Puede Cancelar, porque no se encuentra en el SAT.",
                           "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim respuesta As DialogResult = DialogResult.Yes
        ' NO_CANCELABLE does not stop the process. After Yes, the reason form below offers
        ' substitution only.
        If esCancelable = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE Then
            respuesta = MessageBox.Show($"La factura Serie: {EOComprobante.FolioSeries} Folio: {EOComprobante.FolioNumber} solo se puede Cancelar por un motivo 01 'Comprobantes emitidos con errores con relación' relacionando el UUID que sustituye (nuevo), esto al tener un estatus de No Cancelable.¿Desea continuar?",
                           "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If respuesta <> DialogResult.Yes Then Exit Sub
        End If

        ' This check reads the EstatusCancelacion stored on the comprobante, not the status just
        ' queried.
        If EOComprobante.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
            MessageBox.Show($"El pago Serie: {EOComprobante.FolioSeries} Folio: {EOComprobante.FolioNumber} ya se encuentra en proceso de cancelación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Obtengo el Complemento de Pagos
        createTableAuxPago()

        ' An empty UUID ends the call with the PUE notice. By this point TableAux has already been
        ' reset to an empty table.
        If String.IsNullOrEmpty(EOComprobante.UUID) Then
            MessageBox.Show("El pago: " & EOComprobante.FolioSeries & " - " & EOComprobante.FolioNumber & " no se puede cancelar porque está relacionado a una Factura con método de pago PUE.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The complements are read by the comprobante's Id and book. Each related document of the
        ' first complement is then found by series and folio and appended to TableAux.
        lsPAG = BALPago.GetComplementoByNumDocMulti(EOComprobante.Id, EOComprobante.ComprobanteBookId)
        For Each row2 As EntityObjects.Complementos.CLS_DoctoRelacionado In lsPAG(0).Documentos

            Dim EOCom As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
            EOCom = BALComp.GetComprobanteBySerieFolio(row2.Serie, row2.Folio)
            ' AddFactAux swallows its own errors, so a related invoice that cannot be added is
            ' left out of TableAux without a message.
            AddFactAux(EOCom)
        Next

        ' respuesta may already be Yes from the NO_CANCELABLE question. With Pregunta True the
        ' user is asked again.
        If Pregunta Then
            respuesta = MessageBox.Show($"¿Desea Cancelar la Factura (PAGO), Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " ?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End If
        If respuesta = DialogResult.Yes Then
            Dim codig As Integer = 0
            Dim CancelReason As String ' Motivo de Cancelación
            Dim Folioreplacing As String ' Folio Fiscal Reemplazo
            Using FormCancel As Forms.xFEC830010 = New Forms.xFEC830010
                ' The same status result that triggered the question above also limits the form to
                ' substitution.
                FormCancel.OnlyBySustitution = (esCancelable = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE)
                If FormCancel.ShowDialog() <> DialogResult.OK Then
                    MessageBox.Show("Proceso cancelado al no especificar un motivo de cancelación", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    CancelReason = FormCancel.MotivoCancelacion
                    Folioreplacing = FormCancel.UUID
                End If
            End Using
            If EOComprobante.IsCancelled Then
                If EOComprobante.Version = "3.2" OrElse EOComprobante.Version = "3.0" OrElse EOComprobante.Version = "3.3" OrElse EOComprobante.Version = "4.0" Then
                    If EOComprobante.isCancelledSAT Then
                        If Pregunta Then
                            MessageBox.Show("El Comprobante CFDI, Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        CLS_ComprobanteBAL.SetCanceloDocumento(True)
                    Else
                        If Pregunta Then
                            MessageBox.Show("El Comprobante CFDI, Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        CLS_ComprobanteBAL.SetCanceloDocumento(True)
                        ' CancelaCFDIRetry receives the reason and the replacing UUID from the
                        ' form. A positive result enables the acuse step at the end.
                        codig = BALComp.CancelaCFDIRetry(EOComprobante, CancelReason, Folioreplacing, True)
                        If codig > 0 Then
                            If Pregunta Then
                                MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If
                        If codig = 0 AndAlso String.IsNullOrEmpty(EOComprobante.UUID) Then
                            If Pregunta Then
                                MessageBox.Show("Factura(PAGO) Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " cancelada correctamente en sl Sistema", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If
                    End If
                Else
                    If Pregunta Then
                        MessageBox.Show("El Comprobante CFD, Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                ' A comprobante not yet cancelled in the system is cancelled here with the same
                ' reason and replacement.
                codig = BALComp.CancelaComprobante(EOComprobante, CancelReason, Folioreplacing, True)
                If codig > 0 Then
                    If Pregunta Then
                        MessageBox.Show("Factura(PAGO) Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                If codig = 0 AndAlso String.IsNullOrEmpty(EOComprobante.UUID) Then
                    If Pregunta Then
                        MessageBox.Show("Factura(PAGO) Serie: " & EOComprobante.FolioSeries & " Folio: " & EOComprobante.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
            ' under carries the client id when it is positive and stays 0 otherwise. It goes to
            ' GenerarPolizaPagoMulti for posting method 0.
            If EOComprobante.IDCliente > 0 Then
                under = EOComprobante.IDCliente
            End If
            Dim InvoiceFunctions As CLS_Invoices = New CLS_Invoices()
            ' GetSeCancelo runs after the cancellation attempts. Its result gates both the
            ' accounting entry and the project transfer.
            Dim CxCContabilizaAutomatica As Boolean = InvoiceFunctions.GetSeCancelo()

            '' Generar poliza
            Dim BALConfig As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
            Dim EOConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

            ' The configuration is loaded regardless of GetSeCancelo, because the acuse step below
            ' reads IsAutoSendAcuse from it.
            EOConfig = BALConfig.LoadGeneralConfiguracion()

            ' Unlike the other overload, posting here depends only on GetSeCancelo and not on
            ' CxCContabilizaAutomatica in the configuration.
            If CxCContabilizaAutomatica Then
                Dim sSerieS As String = EOComprobante.FolioSeries
                Dim SerieEO As CLS_SerieInfo = New CLS_SerieInfo
                Dim BALSerie As CLS_SerieBAL = New CLS_SerieBAL
                SerieEO = BALSerie.GetSeriesBySerie(sSerieS)
                If EOConfig Is Nothing Then
                    EOConfig = BALConfig.LoadGeneralConfiguracion()
                End If
                Dim BALOperacion As CLS_OperacionBAL = New CLS_OperacionBAL()
                Dim EOOperacion As CLS_OperacionInfo
                If EOComprobante.UUID = "" Then
                    EOOperacion = BALOperacion.GetOperacionByComprobante(SerieEO, SerieEO.BookId, lsPAG(0).OperacionId)
                Else
                    EOOperacion = BALOperacion.GetOperacionPolizaCXCByUUID(SerieEO, EOComprobante.UUID)

                End If
                If EOOperacion IsNot Nothing Then
                    Dim FolioPoliza As String = ""
                    ' Here only a null or empty cancellation folio counts as not yet posted. A
                    ' value of "0" is reported as already posted, unlike in the other overload.
                    If String.IsNullOrEmpty(EOOperacion.cxcFolioPolizaCanc) Then
                        ' Method 0 posts all complements in one call with the client id, the
                        ' related-invoice table and the current time, then stores and saves the
                        ' returned folio.
                        If EOConfig.idCxCProcesoDeContabilizacion = 0 Then

                            Dim TableAuxPago = TableAux
                            FolioPoliza = BALPago.GenerarPolizaPagoMulti(lsPAG, True, under, TableAuxPago, Date.Now)
                            EOOperacion.cxcFolioPolizaCanc = FolioPoliza
                            BALOperacion.UpdateFolioPolizaCXC(EOOperacion, True)
                        Else

                            ' Method 1 posts each complement and saves after each one, so the
                            ' stored folio ends as the last one's. Method 2 posts against the
                            ' existing cxcFolioPoliza and stores that original folio as the
                            ' cancellation folio. Any other value posts nothing.
                            Select Case EOConfig.idCxCProcesoDeContabilizacion
                                Case 1
                                    For Each EOPago As EntityObjects.Complementos.CLS_Pago In lsPAG
                                        FolioPoliza = BALPago.GenerarPolizaPago_Aldevia(EOPago, True)
                                        EOOperacion.cxcFolioPolizaCanc = FolioPoliza
                                        BALOperacion.UpdateFolioPolizaCXC(EOOperacion, True)
                                    Next
                                Case 2
                                    ' The folio returned by GenerarPolizaPagoCancela_DorlaTix is
                                    ' kept only in FolioPoliza. The value saved is the original
                                    ' cxcFolioPoliza.
                                    FolioPoliza = BALPago.GenerarPolizaPagoCancela_DorlaTix(EOOperacion.cxcFolioPoliza)
                                    EOOperacion.cxcFolioPolizaCanc = EOOperacion.cxcFolioPoliza
                                    BALOperacion.UpdateFolioPolizaCXC(EOOperacion, True)
                                Case Else

                            End Select
                        End If
                    Else
                        If Pregunta Then
                            MessageBox.Show($"La Cancelación del PAGO ya está Contabilizado: {EOOperacion.cxcFolioPolizaCanc}", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    ' Avizar que no se pudo contabilizar la 
                    If Pregunta Then
                        MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

            ' Same gate, project lookup and swallowed StartCancelacion failure as in the other
            ' CancelarPago overload.
            If CxCContabilizaAutomatica AndAlso Not String.IsNullOrEmpty(EOComprobante.UUID) Then ' Se cancelo entonces mandamos a Zalrevik configuracion 
                If EOConfig IsNot Nothing AndAlso EOConfig.IdZalrevikProject > 0 AndAlso EOConfig.IsAutomaticSending2Zalrevik Then 'Automatico comenzar a mandar al proyecto Zalrevik que se elija
                    Dim licenseProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    licenseProxy.LicenseServiceActive()

                    Dim BALProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    Dim EOProject As CLS_ProjectInfo = BALProject.GetProjectFromSys(EOConfig.IdZalrevikProject)
                    If EOProject Is Nothing Then
                        EOProject = licenseProxy.GetProject(EOConfig.IdZalrevikProject)
                    End If

                    ' The project's eBook server, user, password and database form the connection
                    ' string for StartCancelacion.
                    Dim strCnn As String = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(EOProject.EbookServer, EOProject.EbookUser, EOProject.EbookPassword, EOProject.EbookDatabase)
                    Dim BALIo2Xml As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                    Dim BALIo2Xml1 As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik()
                    Dim NumMovimiento As Integer = 0
                    Try
                        Dim splash2 As New DevExpress.XtraSplashScreen.SplashScreenManager()
                        BALIo2Xml1.StartCancelacion(EOComprobante.UUID, strCnn, splash2, "Clientes", NumMovimiento)
                    Catch ex As Exception

                    End Try

                End If
            End If
            ' Only a positive cancellation result leads to the e-mail. The comprobante is read
            ' again so that a newly stored acuse is seen.
            If codig > 0 Then ' cancelado correctamente en el SAT, además de cancelado en el sistema, enviar comprobante por correo
                If EOConfig.IsAutoSendAcuse AndAlso EOComprobante IsNot Nothing AndAlso EOComprobante.Id > 0 Then
                    EOComprobante = BALComp.GetComprobante(EOComprobante)
                    If (If(IsDBNull(EOComprobante.AcuseCancelado), "", EOComprobante.AcuseCancelado)) <> "" Then
                        ' EnvioCorreoPago receives the caller's number converted with CInt, not
                        ' the complement object.
                        Dim FaltantesEnvio As Integer = New Complementos.CLS_RecepcionPagosBAL().EnvioCorreoPago(CInt(Num_Doc))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the licence serial equals one fixed serial or the project code equals one
    ''' fixed number, and False otherwise. Or evaluates both comparisons. After an exception the
    ''' message is shown and the function ends without a Return, so it yields the Boolean default
    ''' False.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim d As Double = PROCNASA.[GLOBAL].CONFIG.LicenseCode
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "XXXX-XXXX-0000-0001" Or PROCNASA.[GLOBAL].CONFIG.ProjectCode = 94646 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Date-based stamping. The comprobante is found by number and FechaAlta, and an existing UUID
    ''' ends the call as already stamped. The complement object, converted with CInt, becomes the id
    ''' passed to GetOperations and to the stamping call. Loading the configuration and choosing
    ''' between TimbrarPagoOASIS and TimbrarPago follow the other overload.
    ''' </summary>
    Public Sub TimbradoPagos(ByVal idPAG As String, ByVal FechaAlta As Date)
        If idPAG.Contains(",") Then
            MsgBox("Solamente se puede Timbrar un Pago ala vez")
        ElseIf MessageBox.Show($"¿Desea Timbrar la factura [{idPAG}] seleccionada?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim NUM_DOC As Integer = CInt(idPAG)
            Dim operid As Integer
            Try
                Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim BALComp As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim EOComprobante = New CLS_ComprobanteInfo()
                EOComprobante = BALComp.GetComprobanteByNum_DocFecha(NUM_DOC, FechaAlta)

                ' The complement is read before the UUID check, so it is fetched even for payments
                ' that are already stamped.
                Dim EOPago As Object = BALPago.GetComplementoByNumDocP(NUM_DOC, EOComprobante.ComprobanteBookId)

                If Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                    MsgBox("Pago ya Timbrado")
                    Exit Sub
                End If

                ' This assignment replaces gGeneralConfig, so the rest of the program also sees
                ' the newly loaded configuration afterwards.
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                If gGeneralConfig IsNot Nothing Then
                    If String.IsNullOrEmpty(gSinfConnectionString) Then
                        GetSinfConnectionString()
                    End If
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                ' CInt converts the Object returned by GetComplementoByNumDocP. A value that is
                ' not numeric throws, and the Catch below shows the error.
                operid = CInt(EOPago)

                Dim BALPago2 As CLS_RecepcionPagos = New CLS_RecepcionPagos

                ' GetOperations walks every row of the payment's table, so the list can hold
                ' several operations for one payment.
                Dim ListEOOperacon As List(Of CLS_OperacionInfo) = GetOperations(operid)

                Dim EOOperacionRet As CLS_OperacionInfo = Nothing

                If gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.ConClientePagos Then
                    If ListEOOperacon IsNot Nothing AndAlso ListEOOperacon.Count > 0 AndAlso BALPago2.TimbrarPagoOASIS(ListEOOperacon, EOOperacionRet, operid) Then
                        Dim strpolnum As String = If(EOOperacionRet IsNot Nothing, $" y el comprobante [{EOOperacionRet.FolioSerie}-{EOOperacionRet.FolioNumber}]", "")
                        MessageBox.Show($"Pago generado correctamente el Pago {strpolnum}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If ListEOOperacon IsNot Nothing AndAlso ListEOOperacon.Count > 0 AndAlso BALPago2.TimbrarPago(ListEOOperacon, EOOperacionRet, operid) Then
                        Dim strpolnum As String = If(EOOperacionRet IsNot Nothing, $" y el comprobante [{EOOperacionRet.FolioSerie}-{EOOperacionRet.FolioNumber}]", "")
                        MessageBox.Show($"Pago generado correctamente el Pago {strpolnum}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(If(ex.Message Is Nothing, "", ex.Message))
            End Try
        Else
            MsgBox("Timbrado Cancelado")
        End If
    End Sub
    ''' <summary>
    ''' Replaces TableAux with a new empty table whose columns are, in order, Folio, Serie,
    ''' OperBookId and OperId, all strings. AddFactAux depends on that order. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub createTableAuxPago()
        Try
            TableAux = New DataTable("TableAux")
            TableAux.Columns.Add("Folio", GetType(String))
            TableAux.Columns.Add("Serie", GetType(String))
            TableAux.Columns.Add("OperBookId", GetType(String))
            TableAux.Columns.Add("OperId", GetType(String))

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Appends one row by position: folio number, series, operation book id and operation id,
    ''' stored in the string columns. Called before createTableAuxPago, it finds TableAux as
    ''' Nothing, the exception is swallowed and no row is added.
    ''' </summary>
    Public Sub AddFactAux(ByVal Comp As CLS_ComprobanteInfo)
        Try
            TableAux.Rows.Add(Comp.FolioNumber, Comp.FolioSeries, Comp.OperationBookId, Comp.OperationId)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sends the payments to the Zalrevik project, using NumDoc and UUID as given by the grid.
    ''' </summary>
    Public Sub Export2Zalrevik(ByVal NumDoc As String, ByVal UUID As String, ByVal RFC As String)
        ' Repetidos holds the optional second line of the final message, about payments that had
        ' no UUID.
        Dim Repetidos As String = ""
        Dim NumDocs() As String
        Dim UUIDs() As String
        Dim AddedCount As Integer = 0
        Dim EmptyUUID As Integer = 0
        Dim EOGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
        Dim BALCia As CLS_CompaniaBAL = New CLS_CompaniaBAL()
        Dim EOCia As CLS_CompaniaInfo = New CLS_CompaniaInfo()
        Try
            EOGeneralConfig = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
            ' The company's RFC decides below whether a payment is sent as "Proveedores" or
            ' "Clientes".
            EOCia = BALCia.GetCompaniaInfo()

            ' A missing configuration or one with Id 0 ends the method without any message. A
            ' configuration without a project raises the exception shown by the Catch.
            If EOGeneralConfig IsNot Nothing AndAlso EOGeneralConfig.Id > 0 Then
                If EOGeneralConfig.IdZalrevikProject > 0 Then
                    ' The instance field is overwritten with the configured project on every call.
                    IdZalrevikProject = EOGeneralConfig.IdZalrevikProject

                    Dim licenseProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    ' LicenseServiceActive is called before the project lookup. The project comes
                    ' from the local system, or from the license service when the local lookup
                    ' returns Nothing.
                    licenseProxy.LicenseServiceActive()

                    Dim BALProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    Dim EOProject As CLS_ProjectInfo = BALProject.GetProjectFromSys(IdZalrevikProject)
                    If EOProject Is Nothing Then
                        EOProject = licenseProxy.GetProject(IdZalrevikProject)
                    End If

                    ' This value is also kept in the instance field, which Export2Zalrevik3 reads
                    ' later.
                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(EOProject.EbookServer, EOProject.EbookUser, EOProject.EbookPassword, EOProject.EbookDatabase)
                    Dim BALIo2Xml2 As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik

                    'Recepcion de Pagos

                    If EOProject IsNot Nothing AndAlso EOProject.Id > 0 Then
                        ' NumDoc and UUID are split and paired by position: ids "5,8" with UUIDs
                        ' "A,B" pair 5 with A and 8 with B. A UUID list shorter than the id list
                        ' throws IndexOutOfRangeException at the missing position, which counts as
                        ' a payment without UUID.
                        If NumDoc.Contains(",") Then
                            NumDocs = NumDoc.Split(",")
                            UUIDs = UUID.Split(",")
                            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik los [{NumDocs.Length}] pagos seleccionados?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                For idx As Integer = 0 To NumDocs.Length - 1
                                    Try
                                        If Not String.IsNullOrEmpty(UUIDs(idx)) Then
                                            ' The target is "Proveedores" when an RFC is given and
                                            ' differs from the company's, and "Clientes"
                                            ' otherwise, so an empty RFC counts as the company's
                                            ' own. The value returned by Save_Pago adds to the
                                            ' sent count.
                                            AddedCount += BALIo2Xml2.Save_Pago(IIf(Not String.IsNullOrEmpty(RFC) AndAlso RFC <> EOCia.Rfc, "Proveedores", "Clientes"), ConnectionString, NumDocs(idx), UUIDs(idx))

                                        Else
                                            ' An empty UUID at a position is counted as skipped,
                                            ' and Save_Pago is not called for it.
                                            EmptyUUID += 1
                                        End If

                                    Catch ex As IndexOutOfRangeException
                                        EmptyUUID += 1
                                    End Try
                                Next
                            End If
                        Else
                            ' The single-id path asks its own question and sends the unsplit
                            ' NumDoc and UUID.
                            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik el pago seleccionado?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                If Not String.IsNullOrEmpty(UUID) Then
                                    AddedCount += BALIo2Xml2.Save_Pago(IIf(Not String.IsNullOrEmpty(RFC) AndAlso RFC <> EOCia.Rfc, "Proveedores", "Clientes"), ConnectionString, NumDoc, UUID)
                                Else
                                    EmptyUUID += 1
                                End If
                            End If
                        End If

                        ' Example: four ids, three saved with 1 each and one without UUID, give "3
                        ' pagos enviados correctamente." followed by the missing-UUID line.
                        If EmptyUUID > 0 Then
                            Repetidos = $"Se encontraron {EmptyUUID} pagos sin UUID los cuales no se enviaron."
                        End If

                        MessageBox.Show($"{AddedCount} pagos enviados correctamente. {vbCrLf}{Repetidos}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    Throw New Exception("No tiene configurado ningún proyecto de Zalrevik en la configuración general de Facturak.")
                End If
            End If
        Catch ex As Exception
            ' Every error from this method is shown with the prefix
            ' VerifyExtraModulesConfiguration.
            MessageBox.Show($"VerifyExtraModulesConfiguration: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Sends each payment's XML and cancellation status to Zalrevik, found by number and date.
    ''' </summary>
    Public Sub Export2Zalrevik3(ByVal NumDoc As String, ByVal FechaAlta As Date)
        Dim Repetidos As String = ""
        Dim NumDocs() As String
        Dim AddedCount As Integer = 0
        Dim EmptyUUID As Integer = 0
        Dim EOGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
        Dim BALCia As CLS_CompaniaBAL = New CLS_CompaniaBAL()
        Dim EOCia As CLS_CompaniaInfo = New CLS_CompaniaInfo()
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
        Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
        Dim BALPagos As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL
        Try
            ' This configuration goes into SendXML below. It is not checked for Nothing or for a
            ' project here.
            EOGeneralConfig = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
            EOCia = BALCia.GetCompaniaInfo()

            ' SendXML gets the ConnectionString field as it stands. Only Export2Zalrevik,
            ' Export2Zalrevik2 and Export2ZalrevikRECPAG fill that field, so on a new instance it
            ' is still String.Empty here.
            Dim SendXML As SendXMLtoZalrevik = New SendXMLtoZalrevik With {
            .ConnectionString = ConnectionString,
            .gGeneralConfig = EOGeneralConfig
        }

            ' Split always runs, so a single id becomes a one-element array and the question shows
            ' [1].
            NumDocs = NumDoc.Split(",")
            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik los [{NumDocs.Length}] pagos seleccionados?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                ' The master connection comes from the global gZalrevikConnectionString, while
                ' SendXML uses the instance field. The two come from separate settings.
                Dim MasterConn As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(gZalrevikConnectionString)

                ' MasterProccess writes to the comprobante table through MasterConn after each XML
                ' that was sent.
                Dim MasterProccess As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik()
                ' RecepStatus keeps the count at one per payment. It drops to False once the XML
                ' is sent, so a later successful status send adds only when the XML send failed.
                ' XML and status sent: +1. Only status sent: +1. Neither sent: 0.
                Dim RecepStatus As Boolean = True
                For idx As Integer = 0 To NumDocs.Length - 1
                    ' Only IndexOutOfRangeException is counted per payment. Any other exception
                    ' reaches the outer Catch and ends the remaining loop.
                    Try
                        EOComprobante = BALComprobante.GetComprobanteByNum_DocFecha(NumDocs(idx), FechaAlta)
                        If Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                            RecepStatus = True
                            ' SendXML sends the stored CFDXML. A True result counts the payment
                            ' and records it in the master comprobante table.
                            If SendXML.SendXML(EOComprobante.CFDXML) Then
                                AddedCount += 1
                                ' The target is "Proveedores" when the emitter RFC is set and
                                ' differs from the company's, and "Clientes" otherwise.
                                MasterProccess.UpdateComprobanteTable(EOComprobante, IIf(Not String.IsNullOrEmpty(EOComprobante.EmisorRFC) AndAlso EOComprobante.EmisorRFC <> EOCia.Rfc, "Proveedores", "Clientes"), MasterConn)
                                RecepStatus = False
                            End If
                            ' The status send runs for every stamped payment, whatever the XML
                            ' result. It receives the UUID, the stored acuse and the IsCancelled
                            ' flag.
                            If SendXML.SendIsEstatusCancelacion(EOComprobante.UUID, EOComprobante.AcuseCancelado, EOComprobante.IsCancelled) Then
                                If RecepStatus Then
                                    AddedCount += 1
                                End If
                            End If
                        Else
                            ' A payment without UUID sends neither its XML nor its status.
                            EmptyUUID += 1
                        End If
                    Catch ex As IndexOutOfRangeException
                        EmptyUUID += 1
                    End Try
                Next
                If EmptyUUID > 0 Then
                    Repetidos = $"Se encontraron {EmptyUUID} pagos sin UUID los cuales no se enviaron."
                End If

                MessageBox.Show($"{AddedCount} pagos enviados correctamente. {vbCrLf}{Repetidos}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            MessageBox.Show($"VerifyExtraModulesConfiguration: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Sends payments found by number and date to the Zalrevik project.
    ''' </summary>
    Public Sub Export2Zalrevik2(ByVal NumDoc As String, ByVal FechaAlta As Date)
        Dim Repetidos As String = ""
        Dim NumDocs() As String
        Dim AddedCount As Integer = 0
        Dim EmptyUUID As Integer = 0
        Dim EOGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
        Dim BALCia As CLS_CompaniaBAL = New CLS_CompaniaBAL()
        Dim EOCia As CLS_CompaniaInfo = New CLS_CompaniaInfo()
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
        Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
        Dim BALPagos As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL
        Try
            EOGeneralConfig = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
            EOCia = BALCia.GetCompaniaInfo()

            ' A missing configuration or one with Id 0 ends the method without any message. A
            ' configuration without a project raises the exception shown by the Catch.
            If EOGeneralConfig IsNot Nothing AndAlso EOGeneralConfig.Id > 0 Then
                If EOGeneralConfig.IdZalrevikProject > 0 Then
                    ' The instance field is overwritten with the configured project on every call.
                    IdZalrevikProject = EOGeneralConfig.IdZalrevikProject

                    Dim licenseProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    licenseProxy.LicenseServiceActive()

                    Dim BALProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    Dim EOProject As CLS_ProjectInfo = BALProject.GetProjectFromSys(IdZalrevikProject)
                    If EOProject Is Nothing Then
                        EOProject = licenseProxy.GetProject(IdZalrevikProject)
                    End If

                    ' This also fills the instance field that Export2Zalrevik3 reads later.
                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(EOProject.EbookServer, EOProject.EbookUser, EOProject.EbookPassword, EOProject.EbookDatabase)
                    Dim BALIo2Xml2 As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik

                    'Recepcion de Pagos

                    If EOProject IsNot Nothing AndAlso EOProject.Id > 0 Then
                        ' The single and multiple paths differ only in the question text and the
                        ' split. Each number is looked up with FechaAlta.
                        If NumDoc.Contains(",") Then
                            NumDocs = NumDoc.Split(",")
                            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik los [{NumDocs.Length}] pagos seleccionados?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                For idx As Integer = 0 To NumDocs.Length - 1
                                    Try
                                        EOComprobante = BALComprobante.GetComprobanteByNum_DocFecha(NumDocs(idx), FechaAlta)
                                        ' The complement object, keyed by the number and the
                                        ' comprobante's book, is what Save_Pago receives in place
                                        ' of the raw number.
                                        Dim EOPago As Object = BALPagos.GetComplementoByNumDocP(NumDocs(idx), EOComprobante.ComprobanteBookId)
                                        If Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                                            ' Here the "Proveedores" or "Clientes" choice uses
                                            ' each comprobante's emitter RFC, not an RFC supplied
                                            ' by the caller.
                                            AddedCount += BALIo2Xml2.Save_Pago(IIf(Not String.IsNullOrEmpty(EOComprobante.EmisorRFC) AndAlso EOComprobante.EmisorRFC <> EOCia.Rfc, "Proveedores", "Clientes"), ConnectionString, EOPago, EOComprobante.UUID)
                                        Else
                                            EmptyUUID += 1
                                        End If

                                    Catch ex As IndexOutOfRangeException
                                        ' Only IndexOutOfRangeException is counted per payment.
                                        ' Any other exception reaches the outer Catch and ends the
                                        ' remaining loop.
                                        EmptyUUID += 1
                                    End Try
                                Next
                            End If
                        Else
                            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik el pago seleccionado?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                EOComprobante = BALComprobante.GetComprobanteByNum_DocFecha(NumDoc, FechaAlta)
                                Dim EOPago As Object = BALPagos.GetComplementoByNumDocP(NumDoc, EOComprobante.ComprobanteBookId)
                                If Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                                    AddedCount += BALIo2Xml2.Save_Pago(IIf(Not String.IsNullOrEmpty(EOComprobante.EmisorRFC) AndAlso EOComprobante.EmisorRFC <> EOCia.Rfc, "Proveedores", "Clientes"), ConnectionString, EOPago, EOComprobante.UUID)
                                Else
                                    EmptyUUID += 1
                                End If
                            End If
                        End If


                        ' Example: three ids, one without UUID, give the sent count from Save_Pago
                        ' plus a line reporting 1 payment without UUID.
                        If EmptyUUID > 0 Then
                            Repetidos = $"Se encontraron {EmptyUUID} pagos sin UUID los cuales no se enviaron."
                        End If

                        MessageBox.Show($"{AddedCount} pagos enviados correctamente. {vbCrLf}{Repetidos}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    Throw New Exception("No tiene configurado ningún proyecto de Zalrevik en la configuración general de Facturak.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"VerifyExtraModulesConfiguration: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the XML of a received payment. The eFact_ReceivedCFD book is read with the system
    ''' connection string, and its Id together with the number finds the comprobante. Several ids
    ''' are refused, non-numeric text throws from Integer.Parse, and numbers of zero or less do
    ''' nothing.
    ''' </summary>
    Public Sub ViewXMLREC(ByVal idRet As String)
        If idRet.Contains(",") Then
            MessageBox.Show($"Se ha seleccionado más de un Pago para visualizar,{vbCrLf}Debe seleccionar únicamente una factura a visualizar.{vbCrLf}No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim NUM_DOC = Integer.Parse(idRet)
            If NUM_DOC > 0 Then
                Dim DAO As DataLayer.Complementos.CLS_RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO()
                Dim BALCom As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                Dim EOComprobante As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo()
                Dim BOOK = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {
                    .ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
               }

                ' The book is looked up by name on every call. CInt converts its Id for the
                ' comprobante lookup.
                Dim EOBoxRec As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BOOK.GetBook("eFact_ReceivedCFD")
                Dim HeaderTableNameDetail = EOBoxRec.HeaderTableName
                Dim BookID As Integer = CInt(EOBoxRec.Id)
                EOComprobante = BALCom.GetComprobanteByBookIdNum_Doc(NUM_DOC, BookID)

                ' The viewer opens only for a found comprobante with stored XML. A UUID is not
                ' required here, unlike the date-based ViewXML.
                If EOComprobante IsNot Nothing AndAlso Not String.IsNullOrEmpty(EOComprobante.CFDXML) Then
                    Using ViewForm As xFEC750010 = New xFEC750010(EOComprobante)
                        ViewForm.ShowDialog()
                    End Using
                End If


            End If
        End If
    End Sub
    ''' <summary>
    ''' Same confirmation, folder choice and parsing as the one-argument Export2XML. Each id goes to
    ''' ExportToXMLRECPAG, and the closing message does not count results.
    ''' </summary>
    Public Sub Export2XMLRECPAG(ByVal idRet As String)
        If MessageBox.Show($"¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim idsArray() As Integer
            Dim Dir As String = fbd.SelectedPath
            If idRet.Contains(",") Then
                Dim NumerosReten() As String
                NumerosReten = idRet.Split(",")
                ReDim idsArray(NumerosReten.Length - 1)
                For idx As Integer = 0 To NumerosReten.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosReten(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idRet)
            End If
            Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            For idx As Integer = 0 To idsArray.Length - 1
                BALPago.ExportToXMLRECPAG(idsArray(idx), Dir)
            Next
            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en: " & Dir, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as Export2XMLRECPAG. Each id goes to ExportToXMLRECPAG2 instead.
    ''' </summary>
    Public Sub Export2XMLRECPAG2(ByVal idRet As String)
        If MessageBox.Show($"¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim idsArray() As Integer
            Dim Dir As String = fbd.SelectedPath
            If idRet.Contains(",") Then
                Dim NumerosReten() As String
                NumerosReten = idRet.Split(",")
                ReDim idsArray(NumerosReten.Length - 1)
                For idx As Integer = 0 To NumerosReten.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosReten(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idRet)
            End If
            Dim BALReport As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim BALPago As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            For idx As Integer = 0 To idsArray.Length - 1
                BALPago.ExportToXMLRECPAG2(idsArray(idx), Dir)
            Next
            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en: " & Dir, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Previews a received payment found in the eFact_ReceivedCFD book. An empty UUID is refused as
    ''' unstamped. Without a stored PDFFile attachment, the preview selector renders the payment.
    ''' With an attachment, two fixed licence serials still get the selector and every other licence
    ''' gets the stored PDF.
    ''' </summary>
    Public Sub ViewReportRECPAG(ByVal idPAG As Integer)
        Dim DAOS As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim EOD As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()

        Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL()
        Dim listaseleccionada As ArrayList = New ArrayList()

        listaseleccionada.Add(idPAG)
        Dim BOOK = New CLS_Book() With {
            .ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        }
        Dim EOBoxRec As CLS_BookInfo = BOOK.GetBook("eFact_ReceivedCFD")
        Dim HeaderTableNameDetail = EOBoxRec.HeaderTableName
        Dim BookID As Integer = CInt(EOBoxRec.Id)
        ' The lookup uses the received-payments book Id, not a book taken from the payment itself.
        EOComprobante = BALComprobante.GetComprobanteByBookIdNum_Doc(idPAG, BookID)
        If String.IsNullOrEmpty(EOComprobante.UUID) Then
            MessageBox.Show($"El Pago Seleccionado no esta Timbrado.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The complement object is keyed by the number and the comprobante's book and is used only
        ' on the selector routes.
        Dim EOPago As Object = BALPago.GetComplementoByNumDocP(idPAG, EOComprobante.ComprobanteBookId)

        EOD = DAOS.GetCompaniaInfo()
        ' The RECPAG relabel happens before either route, so both the selector and the stored-PDF
        ' preview receive the relabelled object.
        If EOComprobante.ReceptorRfc = EOD.Rfc Then
            EOComprobante.FolioSeries = "RECPAG"
        End If
        Dim BALFile As CLS_FileFieldAttachmentBAL = New CLS_FileFieldAttachmentBAL()
        ' The file name is trimmed, so a blank name counts as no attachment. The attachment is
        ' found by operation book, "E", operation id and field "PDFFile".
        If BALFile.GetFileName(EOComprobante.OperationBookId, "E", EOComprobante.OperationId, "PDFFile").Trim() = "" Then

            CLS_FacturaPreview.ShowPreviewSelector(EOComprobante, EOPago)
        Else
            ' Or evaluates both comparisons. Only these two serials bypass the stored PDF.
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "XXXX-XXXX-0000-0002" Or PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "CICL-ODEP-RUEB-ASQA" Then
                CLS_FacturaPreview.ShowPreviewSelector(EOComprobante, EOPago)
            Else
                CLS_FacturaPreview.ShowPreviewPDF(EOComprobante)
            End If
        End If
    End Sub
    ''' <summary>
    ''' PDF export for received payments. For each stamped id, when the company is the receptor and
    ''' the operation has a stored PDF, those bytes are written directly. Otherwise the Crystal
    ''' report is rendered. Unlike the other PDF exports, this one loads the .rpt file, sets the
    ''' DataSet from GetReportDataSource and keeps one ReportDocument for all ids, disposing it only
    ''' after the loop.
    ''' </summary>
    Public Sub Export2PDFRECPAG(ByVal idPAG As String)
        If MessageBox.Show($"¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim idsArray() As Integer
            Dim reportDocument1 As CrystalDecisions.CrystalReports.Engine.ReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing
            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            ' Leaving the folder dialog without OK ends the method before any id is parsed.
            If fbd.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim Dir As String = fbd.SelectedPath
            Dim DAOS As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim EOD As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            Dim pdfok As Integer = 0
            Dim pdfnook As Integer = 0
            Dim SerieF As String = String.Empty
            If idPAG.Contains(",") Then
                Dim NumerosPAG() As String
                NumerosPAG = idPAG.Split(",")
                ReDim idsArray(NumerosPAG.Length - 1)
                For idx As Integer = 0 To NumerosPAG.Length - 1
                    idsArray(idx) = Integer.Parse(NumerosPAG(idx))
                Next
            Else
                ReDim idsArray(0)
                idsArray(0) = Integer.Parse(idPAG)
            End If
            Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
            Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
            Dim BALPago As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL()
            Dim EOPago As New EntityObjects.Complementos.CLS_Pago()
            For idx As Integer = 0 To idsArray.Length - 1
                Dim listaseleccionada As ArrayList = New ArrayList()
                ' The received-payments book is read again on every pass of the loop.
                Dim BOOK = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {
                    .ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                }

                Dim EOBoxRec As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BOOK.GetBook("eFact_ReceivedCFD")
                Dim HeaderTableNameDetail = EOBoxRec.HeaderTableName
                Dim BookID As Integer = CInt(EOBoxRec.Id)
                EOComprobante = BALComprobante.GetComprobanteByBookIdNum_Doc(idsArray(idx), BookID)

                ' Unstamped payments count as not saved and are skipped before any file or report
                ' work.
                If String.IsNullOrEmpty(EOComprobante.UUID) Then
                    pdfnook += 1
                Else
                    Dim EOPagoB As Object = BALPago.GetComplementoByNumDocP(idsArray(idx), EOComprobante.ComprobanteBookId)

                    ' Company data is read again for each stamped id. Its RFC decides both the
                    ' relabel and the stored-PDF route.
                    EOD = DAOS.GetCompaniaInfo()
                    If EOComprobante.ReceptorRfc = EOD.Rfc Then
                        EOComprobante.FolioSeries = "RECPAG"
                    End If
                    ' This repeats the condition just above. When it holds, the stored PDF is
                    ' tried before any rendering.
                    If EOComprobante.ReceptorRfc = EOD.Rfc Then
                        Dim BALFile As CLS_FileFieldAttachmentBAL = New CLS_FileFieldAttachmentBAL()
                        ' A stored name whose data comes back as Nothing writes no file and is
                        ' counted in neither total.
                        If Not String.IsNullOrEmpty(BALFile.GetFileName(EOComprobante.OperationBookId, "E", EOComprobante.OperationId, "PDFFile")) Then
                            Dim PDFdata As Byte() = BALFile.GetFileData(EOComprobante.OperationBookId, "E", EOComprobante.OperationId, "PDFFile")
                            If PDFdata IsNot Nothing Then
                                ' The stored file is always named through
                                ' GetComprobanteOutputFileName with a lowercase .pdf, whatever
                                ' FormatOutputName holds, unlike the rendered files.
                                Dim pdffilename As String = $"{BALComprobante.GetComprobanteOutputFileName(EOComprobante)}.pdf"
                                CLS_FileAccess.WriteFile($"{Dir}\{pdffilename}", PDFdata)
                                pdfok += 1
                            End If
                        Else
                            Try
                                Dim EOPrintTemplate As CLS_PrintTemplateInfo = BALComprobante.GetComprobantePrintRule(EOComprobante)
                                Dim EOFigure As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(EOComprobante.FolioSeries)
                                Dim ReportTypeCom As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                                Dim EOTipoComprobante As CLS_TipoComprobanteInfo = ReportTypeCom.GetTipoComprobante(EOComprobante.OperationType)
                                Dim strTypeReportCom As String = ""
                                If EOTipoComprobante IsNot Nothing Then
                                    strTypeReportCom = EOTipoComprobante.ReportType
                                End If
                                Dim strTypeReportPC As String = ""
                                If EOPrintTemplate IsNot Nothing Then
                                    strTypeReportPC = EOPrintTemplate.ReportType
                                End If
                                Dim BALComprobanteX As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                                ' rsX holds the data the report is filled with through
                                ' SetDataSource below.
                                Dim rsX As DataSet = BALComprobanteX.GetReportDataSource(EOComprobante, EOFigure)
                                Dim rptPath As String = ""
                                Dim DSReport As DataSet
                                If EOPrintTemplate IsNot Nothing Then
                                    Dim BALPrintTemplate As CLS_PrintTemplateBAL = New CLS_PrintTemplateBAL()
                                    rptPath = gSystemConfig.TempDirectory + BALPrintTemplate.LookForRPTPublished(EOPrintTemplate)
                                Else
                                    rptPath = gSystemConfig.TempDirectory + BALComprobanteX.LookForRPTPublished(EOComprobante)
                                End If
                                Dim strPathPDF As String
                                Dim ValFields As String = ""
                                strPathPDF = ""
                                ' On this route missing values are saved before the export instead
                                ' of only triggering a warning.
                                If BALComprobanteX.FaltanValoresEnComprobante(EOComprobante) Then
                                    BALComprobanteX.Save(EOComprobante)
                                End If
                                Dim ParameterTable = New Hashtable
                                ParameterTable.Add("@NUM_DOC", EOPagoB)

                                ' The document is loaded from rptPath and given the DataSet from
                                ' GetReportDataSource on each pass, and the QR parameters are set
                                ' afterwards on that loaded report.
                                reportDocument1.Load(rptPath)
                                reportDocument1.SetDataSource(rsX)
                                BALComprobante.LoadQRCodeParameters(reportDocument1, EOComprobante)
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                                    strPathPDF = $"{BALComprobanteX.GetComprobanteOutputFileName(EOComprobante)}.PDF"
                                Else
                                    strPathPDF = $"{EOComprobante.FolioSeries}{EOComprobante.FolioNumber}.PDF"
                                End If
                                DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
                                DiskOpts.DiskFileName = $"{Dir}\{strPathPDF}"
                                reportDocument1.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                                reportDocument1.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                                reportDocument1.ExportOptions.DestinationOptions = DiskOpts
                                reportDocument1.Export()
                                DiskOpts = Nothing
                                ' A rendered file counts as written only after Export returns
                                ' without an exception. A failure shows its message and is counted
                                ' in neither total.
                                pdfok += 1
                            Catch ex As Exception
                                MessageBox.Show($"Exportar a PDF {ex.Message}")
                            End Try
                        End If
                    Else
                        ' A payment whose receptor is not the company always goes through the
                        ' report, with the same steps as the rendering route above.
                        Try
                            Dim EOPrintTemplate As CLS_PrintTemplateInfo = BALComprobante.GetComprobantePrintRule(EOComprobante)
                            Dim EOFigure As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(EOComprobante.FolioSeries)
                            Dim ReportTypeCom As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                            Dim EOTipoComprobante As CLS_TipoComprobanteInfo = ReportTypeCom.GetTipoComprobante(EOComprobante.OperationType)
                            Dim strTypeReportCom As String = ""
                            If EOTipoComprobante IsNot Nothing Then
                                strTypeReportCom = EOTipoComprobante.ReportType
                            End If
                            Dim strTypeReportPC As String = ""
                            If EOPrintTemplate IsNot Nothing Then
                                strTypeReportPC = EOPrintTemplate.ReportType
                            End If
                            Dim BALComprobanteX As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                            Dim rsX As DataSet = BALComprobanteX.GetReportDataSource(EOComprobante, EOFigure)
                            Dim rptPath As String = ""
                            Dim DSReport As DataSet
                            If EOPrintTemplate IsNot Nothing Then
                                Dim BALPrintTemplate As CLS_PrintTemplateBAL = New CLS_PrintTemplateBAL()
                                rptPath = gSystemConfig.TempDirectory + BALPrintTemplate.LookForRPTPublished(EOPrintTemplate)
                            Else
                                rptPath = gSystemConfig.TempDirectory + BALComprobanteX.LookForRPTPublished(EOComprobante)
                            End If
                            Dim strPathPDF As String
                            Dim ValFields As String = ""
                            strPathPDF = ""
                            If BALComprobanteX.FaltanValoresEnComprobante(EOComprobante) Then
                                BALComprobanteX.Save(EOComprobante)
                            End If
                            Dim ParameterTable = New Hashtable
                            ParameterTable.Add("@NUM_DOC", EOPagoB)

                            reportDocument1.Load(rptPath)
                            reportDocument1.SetDataSource(rsX)
                            BALComprobante.LoadQRCodeParameters(reportDocument1, EOComprobante)
                            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                                strPathPDF = $"{BALComprobanteX.GetComprobanteOutputFileName(EOComprobante)}.PDF"
                            Else
                                strPathPDF = $"{EOComprobante.FolioSeries}{EOComprobante.FolioNumber}.PDF"
                            End If
                            DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
                            DiskOpts.DiskFileName = $"{Dir}\{strPathPDF}"
                            reportDocument1.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                            reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
                            reportDocument1.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                            reportDocument1.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                            reportDocument1.ExportOptions.DestinationOptions = DiskOpts
                            reportDocument1.Export()
                            DiskOpts = Nothing
                            pdfok += 1
                        Catch ex As Exception
                            MessageBox.Show($"Exportar a PDF {ex.Message}")
                        End Try
                    End If
                End If
            Next
            ' The single document reused for all ids is disposed only here, after the last export.
            reportDocument1.Dispose()
            ' Example: four ids, one unstamped and one failed export, give 2 saved and 1 not
            ' saved.
            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en " & Dir & ": " & pdfok & vbCrLf & " Archivo(s) PDF no guardado(s): " & pdfnook, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Sends received payments from the eFact_ReceivedCFD book to the Zalrevik project.
    ''' </summary>
    Public Sub Export2ZalrevikRECPAG(ByVal NumDoc As String)
        Dim Repetidos As String = ""
        Dim NumDocs() As String
        Dim AddedCount As Integer = 0
        Dim EmptyUUID As Integer = 0
        Dim EOGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
        Dim BALCia As CLS_CompaniaBAL = New CLS_CompaniaBAL()
        Dim EOCia As CLS_CompaniaInfo = New CLS_CompaniaInfo()
        Dim BALComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
        Dim EOComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
        Dim BALPagos As Complementos.CLS_RecepcionPagosBAL = New Complementos.CLS_RecepcionPagosBAL
        Try
            EOGeneralConfig = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
            EOCia = BALCia.GetCompaniaInfo()

            ' A missing configuration or one with Id 0 ends the method without any message. A
            ' configuration without a project raises the exception shown by the Catch.
            If EOGeneralConfig IsNot Nothing AndAlso EOGeneralConfig.Id > 0 Then
                If EOGeneralConfig.IdZalrevikProject > 0 Then
                    ' The instance field is overwritten with the configured project on every call.
                    IdZalrevikProject = EOGeneralConfig.IdZalrevikProject

                    Dim licenseProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    licenseProxy.LicenseServiceActive()

                    Dim BALProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    Dim EOProject As CLS_ProjectInfo = BALProject.GetProjectFromSys(IdZalrevikProject)
                    If EOProject Is Nothing Then
                        EOProject = licenseProxy.GetProject(IdZalrevikProject)
                    End If

                    ' This also fills the instance field that Export2Zalrevik3 reads later.
                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(EOProject.EbookServer, EOProject.EbookUser, EOProject.EbookPassword, EOProject.EbookDatabase)
                    ' This CLS_Book is created without setting a ConnectionString, unlike the one
                    ' in ViewXMLREC, which sets SystemConnectionString.
                    Dim BookBAL As CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                    Dim EOBoxRec As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook("eFact_ReceivedCFD")
                    Dim HeaderTableNameDetail = EOBoxRec.HeaderTableName
                    Dim BookID As Integer = CInt(EOBoxRec.Id)
                    Dim BALIo2Xml2 As CLS_Interface2Zalrevik = New CLS_Interface2Zalrevik

                    'Recepcion de Pagos

                    If EOProject IsNot Nothing AndAlso EOProject.Id > 0 Then
                        If NumDoc.Contains(",") Then
                            NumDocs = NumDoc.Split(",")
                            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik los [{NumDocs.Length}] pagos seleccionados?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                For idx As Integer = 0 To NumDocs.Length - 1
                                    Try
                                        ' Each number is looked up in the received-payments book.
                                        ' Save_Pago receives the complement object, and the
                                        ' "Proveedores" or "Clientes" choice uses the
                                        ' comprobante's emitter RFC.
                                        EOComprobante = BALComprobante.GetComprobanteByBookIdNum_Doc(NumDocs(idx), BookID)
                                        Dim EOPago As Object = BALPagos.GetComplementoByNumDocP(NumDocs(idx), EOComprobante.ComprobanteBookId)
                                        If Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                                            AddedCount += BALIo2Xml2.Save_Pago(IIf(Not String.IsNullOrEmpty(EOComprobante.EmisorRFC) AndAlso EOComprobante.EmisorRFC <> EOCia.Rfc, "Proveedores", "Clientes"), ConnectionString, EOPago, EOComprobante.UUID)
                                        Else
                                            EmptyUUID += 1
                                        End If

                                    Catch ex As IndexOutOfRangeException
                                        ' Only IndexOutOfRangeException is counted per payment.
                                        ' Any other exception reaches the outer Catch and ends the
                                        ' remaining loop.
                                        EmptyUUID += 1
                                    End Try
                                Next
                            End If
                        Else
                            If MessageBox.Show($"¿Desea enviar al proyecto de zalrevik el pago seleccionado?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                ' The single-id path uses the unsplit NumDoc with the same book,
                                ' complement and target choice as the loop.
                                EOComprobante = BALComprobante.GetComprobanteByBookIdNum_Doc(NumDoc, BookID)
                                Dim EOPago As Object = BALPagos.GetComplementoByNumDocP(NumDoc, EOComprobante.ComprobanteBookId)
                                If Not String.IsNullOrEmpty(EOComprobante.UUID) Then
                                    AddedCount += BALIo2Xml2.Save_Pago(IIf(Not String.IsNullOrEmpty(EOComprobante.EmisorRFC) AndAlso EOComprobante.EmisorRFC <> EOCia.Rfc, "Proveedores", "Clientes"), ConnectionString, EOPago, EOComprobante.UUID)
                                Else
                                    EmptyUUID += 1
                                End If
                            End If
                        End If


                        If EmptyUUID > 0 Then
                            Repetidos = $"Se encontraron {EmptyUUID} pagos sin UUID los cuales no se enviaron."
                        End If

                        MessageBox.Show($"{AddedCount} pagos enviados correctamente. {vbCrLf}{Repetidos}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    Throw New Exception("No tiene configurado ningún proyecto de Zalrevik en la configuración general de Facturak.")
                End If
            End If
        Catch ex As Exception
            ' Every error from this method is shown with the prefix
            ' VerifyExtraModulesConfiguration.
            MessageBox.Show($"VerifyExtraModulesConfiguration: {ex.Message}")
        End Try
    End Sub

End Class
