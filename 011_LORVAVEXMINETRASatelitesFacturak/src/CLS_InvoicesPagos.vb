' Handles the actions behind a grid of payment receipts: viewing and exporting their XML and PDF,
' emailing, stamping, deleting and cancelling them, exporting monthly lists to Excel, and sending
' them to the project set in the general configuration as IdZalrevikProject. Every action gets the
' selected row keys as one comma-separated string; single-item actions refuse a string that
' contains a comma, while batch actions split it, parse each piece as Integer and loop. Most
' actions come in pairs: one finds the receipt through its payment complement, and the overload
' taking FechaAlta finds it by document number and date and mostly skips receipts that have no
' UUID. The RECPAG variants read from the received-CFD book, looked up by name. The FechaAlta
' overload of CancelarPago calls createTableAuxPago before AddFactAux, because both work on the
' shared TableAux field that is then handed to the accounting entry.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Plugings
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Web
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Adendas
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms
Imports LORVAVEX.MINETRA.Library.SinfonicV40.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports CrystalDecisions.ReportSource
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Library.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.CoreData
Imports LORVAVEX.MINETRA.Library.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.Common.Classes


''' <summary>
''' Keeps only three fields between calls; every public method builds its own business-layer
''' objects, so one instance can serve any sequence of grid actions.
''' </summary>
Public Class CLS_InvoicesPagos
    ''' <summary>
    ''' Related invoices of a payment being cancelled, with the columns Folio, Serie, OperBookId and
    ''' OperId. createTableAuxPago replaces it and AddFactAux appends to it. Only the FechaAlta
    ''' overload of CancelarPago fills it and passes it to GenerarPolizaPagoMulti.
    ''' </summary>
    Dim TableAux As DataTable
    ''' <summary>
    ''' Connection string to the project database. Each Export2Zalrevik variant rebuilds it from the
    ''' project's server, user, password and database before any Save_Pago call, so its value is
    ''' whatever the last send produced.
    ''' </summary>
    Dim ConnectionString As String = String.Empty
    ''' <summary>
    ''' Zero until an Export2Zalrevik variant copies the project id from the general configuration;
    ''' the cancellation methods read the id straight from the configuration and leave this field
    ''' alone.
    ''' </summary>
    Dim IdZalrevikProject As Integer = 0

#Region "Grid Invoices"

    ''' <summary>
    ''' Shows the stored XML of one payment in the xFEC750010 viewer. The key goes through
    ''' Integer.Parse, so a non-numeric key throws to the caller, and a key of zero or less ends the
    ''' method without doing anything.
    ''' </summary>
    Public Sub ViewXML(ByVal idRet As String)

        ' A comma means several rows were selected; the viewer shows one receipt, so the method
        ' warns and returns before parsing anything.
        If idRet.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        Dim regs As DataRow
        ' id is declared Object, so the test id > 0 is evaluated late-bound on the boxed Integer.
        Dim id As Object = Integer.Parse(idRet)
        If id > 0 Then
            Dim d As New CLS_RecepcionPagosDAO
            Dim comp As New CLS_ComprobanteInfo
            ' GetXMLByOperationID returns one DataRow. Only its CFDXML column is copied as text
            ' onto a fresh CLS_ComprobanteInfo, which carries nothing else, and the viewer opens
            ' only when that text is not empty.
            regs = d.GetXMLByOperationID(id)
            comp.CFDXML = regs("CFDXML").ToString
            If Not comp Is Nothing _
            AndAlso Not String.IsNullOrEmpty(comp.CFDXML) Then
                Using frm As New xFEC750010(comp)
                    frm.ShowDialog()
                End Using
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the XML of each selected payment into a folder picked by the user. Nothing is written
    ''' unless the user answers Yes and then confirms a folder; cancelling the folder dialog leaves
    ''' without a message.
    ''' </summary>
    Public Sub Export2XML(ByVal idRet As String)

        If MessageBox.Show("¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            Dim Dialogo As New FolderBrowserDialog
            If Dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim strPath As String = Dialogo.SelectedPath
            Dim regs As Integer()

            ' Example: "12,15,20" splits into three pieces and gives regs = {12, 15, 20}; a key
            ' with no comma gives a one-element array. An empty piece, as from a trailing comma,
            ' makes Integer.Parse throw, and nothing in this method catches it.
            If idRet.Contains(",") = True Then
                Dim arr() As String
                arr = idRet.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next

            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idRet)

            End If


            Dim RB As New CLS_ReportBAL
            Dim RecP2 As New CLS_RecepcionPagosBAL

            ' Each key is passed to ExportToXML with two empty strings. No result is checked, so
            ' the closing message claims success for every key that did not throw.
            For n2 As Integer = 0 To regs.Length - 1
                RecP2.ExportToXML(regs(n2), strPath, "", "")
            Next

            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en: " & strPath, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Opens the print preview of one payment. The payment complement found by number supplies the
    ''' ComprobanteId and book of the receipt; the receipt is loaded and, when
    ''' FaltanValoresEnComprobante reports missing values, saved back before the preview is opened.
    ''' </summary>
    Public Sub ViewReport(ByVal idPAG As Integer)

        Dim compBal As New CLS_CompaniaBAL
        Dim compInfo As New CLS_CompaniaInfo
        Dim cmp As New CLS_ComprobanteInfo
        Dim comprobanteBal As New CLS_ComprobanteBAL
        Dim pBal As New CLS_RecepcionPagosBAL
        Dim pago As New CLS_Pago

        Dim ids As ArrayList
        ids = New ArrayList
        ids.Add(idPAG)


        ' GetComplementoByNumDoc maps the grid key to the complement, whose ComprobanteId and
        ' ComprobanteBookId are the keys of the receipt record.
        pago = pBal.GetComplementoByNumDoc(idPAG)

        cmp = comprobanteBal.GetComprobanteByBookIdNum_Doc(pago.ComprobanteId, pago.ComprobanteBookId)
        If comprobanteBal.FaltanValoresEnComprobante(cmp) Then
            comprobanteBal.Save(cmp, Date.MinValue)
        End If


        compInfo = compBal.GetCompaniaInfo()
        ' A receiver RFC equal to the company's own RFC means the receipt was issued to this
        ' company. FolioSeries is then set to "RECPAG" after the optional save, so the save does
        ' not carry the changed series; the preview gets it.
        If cmp.ReceptorRfc = compInfo.Rfc Then
            cmp.FolioSeries = "RECPAG"
        End If

        CLS_FacturaPreview.ShowPreviewSelector(cmp, idPAG)

    End Sub

    ''' <summary>
    ''' Renders each selected payment through its Crystal Reports template and exports it as PDF
    ''' into the chosen folder. Each receipt is found through its payment complement and saved when
    ''' values are missing. Every export runs inside its own Try, so a failing receipt shows a
    ''' message and the loop moves on to the next key.
    ''' </summary>
    Public Sub Export2PDF(ByVal idPAG As String)

        If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' A single ReportDocument is reused for every key: it is disposed before each reload
            ' and once more after the loop.
            Dim Report As ReportDocument
            Dim regs As Integer()
            Report = New ReportDocument

            Dim DestOpt As DiskFileDestinationOptions = Nothing
            Dim FolderDialog As New FolderBrowserDialog
            If FolderDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim strPath As String = FolderDialog.SelectedPath
            Dim ids As ArrayList

            If idPAG.Contains(",") = True Then
                Dim arr() As String
                arr = idPAG.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next
            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idPAG)
            End If

            Dim componentInfo As New CLS_ComprobanteInfo
            Dim comprobanteBal As New CLS_ComprobanteBAL
            Dim recepcionP As New CLS_RecepcionPagosBAL
            Dim pago As New CLS_Pago

            For n2 As Integer = 0 To regs.Length - 1
                ids = New ArrayList
                pago = recepcionP.GetComplementoByNumDoc(regs(n2))

                componentInfo = comprobanteBal.GetComprobanteByBookIdNum_Doc(pago.ComprobanteId, pago.ComprobanteBookId)
                If comprobanteBal.FaltanValoresEnComprobante(componentInfo) Then
                    comprobanteBal.Save(componentInfo, Date.MinValue)
                End If

                Try

                    Dim customPrintRuleInfo As CLS_PrintTemplateInfo
                    Dim serieBAL As New CLS_SerieBAL
                    Dim serieInfo As CLS_SerieInfo
                    Dim tipoInfo As CLS_TipoComprobanteInfo

                    ' The print rule, the series and the receipt type are looked up here. A custom
                    ' rule's ReportType overrides the type's, but the template file chosen below
                    ' depends only on whether a custom rule exists.
                    customPrintRuleInfo = comprobanteBal.GetComprobantePrintRule(componentInfo)
                    serieInfo = serieBAL.GetSeriesBySerie(componentInfo.FolioSeries)

                    Dim tipoBal As New CLS_TipoComprobanteBAL
                    tipoInfo = tipoBal.GetTipoComprobante(componentInfo.OperationType)

                    Dim rptTypeStr As String = ""
                    If Not tipoInfo Is Nothing Then
                        rptTypeStr = tipoInfo.ReportType
                    End If

                    If Not customPrintRuleInfo Is Nothing Then
                        rptTypeStr = customPrintRuleInfo.ReportType
                    End If

                    Dim comprbobanteBAL As New CLS_ComprobanteBAL
                    Dim dataSource As DataSet = comprbobanteBAL.GetReportDataSource(componentInfo, serieInfo)

                    Dim rptName As String = ""
                    Dim fileName As String
                    Dim prms As Hashtable

                    ' With a custom print rule its published .rpt is used, otherwise the receipt's
                    ' own. Either name is appended to gSystemConfig.TempDirectory with
                    ' String.Concat, which adds no separator, so the directory value has to end
                    ' with one.
                    If Not customPrintRuleInfo Is Nothing Then
                        Dim customPrintRuleBal As CLS_PrintTemplateBAL
                        customPrintRuleBal = New CLS_PrintTemplateBAL

                        rptName = String.Concat(gSystemConfig.TempDirectory, customPrintRuleBal.LookForRPTPublished(customPrintRuleInfo))

                    Else

                        rptName = String.Concat(gSystemConfig.TempDirectory, comprbobanteBAL.LookForRPTPublished(componentInfo))
                    End If

                    fileName = ""

                    ' Only warns; the export still goes on with the receipt as it is, since the
                    ' missing values were already saved before the Try.
                    If comprbobanteBAL.FaltanValoresEnComprobante(componentInfo) Then
                        MessageBox.Show("Falta campos")
                    End If


                    ' The template gets a single parameter, @NUM_DOC, set to the selection key of
                    ' this pass.
                    prms = New Hashtable
                    prms.Add("@NUM_DOC", regs(n2))

                    ' Dispose runs before the reload so the previous document is released before
                    ' Report points at the next one; on the first pass it disposes the empty
                    ' ReportDocument created above.
                    Report.Dispose()
                    Report = CLS_Report.LoadRPT(rptName, prms)

                    comprobanteBal.LoadQRCodeParameters(Report, componentInfo)

                    ' File name: when the general configuration has a FormatOutputName,
                    ' GetComprobanteOutputFileName builds it; otherwise series and folio are
                    ' joined, so series "P" with folio 125 gives "P125.PDF". Two receipts that
                    ' produce the same name target the same file in the folder.
                    If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                        fileName = String.Format("{0}.PDF", comprbobanteBAL.GetComprobanteOutputFileName(componentInfo))
                    Else
                        fileName = String.Format("{0}{1}.PDF", componentInfo.FolioSeries, componentInfo.FolioNumber)
                    End If

                    DestOpt = New DiskFileDestinationOptions

                    DestOpt.DiskFileName = String.Format("{0}\{1}", strPath, fileName)

                    ' ExportFormatType is assigned twice; only the last value, PortableDocFormat,
                    ' is in effect when Export runs.
                    Report.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                    Report.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                    Report.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                    Report.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat

                    Report.ExportOptions.DestinationOptions = DestOpt
                    Report.Export()

                    DestOpt = Nothing

                Catch ex As Exception
                    MessageBox.Show(String.Format("Exportar a PDF {0}", ex.Message))
                End Try

            Next
            Report.Dispose()

            ' This message is shown after the loop regardless of how many exports failed inside
            ' it.
            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & strPath, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Emails each selected payment through EnvioCorreoPago. The confirmation shows the raw key
    ''' string, not a count. The results are summed, and the completion message appears only when
    ''' the sum is above zero, so a run where every call returned zero ends silently.
    ''' </summary>
    Public Sub EvioPagoF(ByVal idPAG As String)
        Dim regs As Integer()
        Dim resp2 As Integer

        If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] factura(s) seleccionada(s)?", idPAG), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            Try
                If idPAG.Contains(",") = True Then
                    Dim arr() As String
                    arr = idPAG.Split(",")
                    ReDim regs(arr.Length - 1)
                    For n As Integer = 0 To arr.Length - 1
                        regs(n) = Integer.Parse(arr(n))
                    Next
                Else
                    ReDim regs(0)
                    regs(0) = Integer.Parse(idPAG)
                End If

                Dim RB As New CLS_ReportBAL
                Dim RecP As New CLS_RecepcionPagosBAL
                For n2 As Integer = 0 To regs.Length - 1
                    ' The three False flags and empty strings are passed unchanged for every key;
                    ' only the payment key varies.
                    resp2 += RecP.EnvioCorreoPago(regs(n2), "", False, False, False, "", "")
                Next

                If resp2 > 0 Then
                    MessageBox.Show("Proceso Terminado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            ' Reached only when the user answers No; a parse error inside the Try shows the error
            ' box instead.
            MessageBox.Show("Proceso Cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Exports to Excel the payments of the month in FechaAlta. Year and month go as strings, so a
    ''' FechaAlta in March gives month "3", without a leading zero. An empty or missing result shows
    ''' an error message and writes nothing.
    ''' </summary>
    Public Sub ExportToExcelLineal(ByVal FechaAlta As Date)
        Try
            Dim rec As New CLS_RecepcionPagosBAL
            Dim anio As String = FechaAlta.Year.ToString
            Dim mes As String = FechaAlta.Month.ToString
            Dim dtable As DataTable = rec.GetRepSubPagosAnt(anio, mes)

            If Not dtable Is Nothing AndAlso dtable.Rows.Count > 0 Then
                Dim fileName3 As String = ""
                ' Above 65000 rows the alternative prompt AskForExcelFileNameToSave2 is used; at
                ' 65000 rows or fewer the standard one. An empty name means the user cancelled,
                ' and nothing is saved or opened.
                If dtable.Rows.Count > 65000 Then
                    fileName3 = WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave2
                Else
                    fileName3 = WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave
                End If
                If Not String.IsNullOrEmpty(fileName3) Then
                    ' The file is written by the PROCNASA helper and then opened. Two classes
                    ' named CLS_Excel are imported, which is why each call spells out its
                    ' namespace.
                    PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtable, fileName3)
                    PROCNASA.BusinessLayer.CLS_Excel.OpenExcelFile(fileName3)
                End If
            Else
                MessageBox.Show("No se pudo obtener información", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ExportToExcelLineal but reads GetRepSubPagosAntRECPAG; any exception, including
    ''' one from saving or opening the file, ends in a plain message box.
    ''' </summary>
    Public Sub ExportToExcelLinealRECPAG(ByVal FechaAlta As Date)
        Try
            Dim rec As New CLS_RecepcionPagosBAL
            Dim anio As String = FechaAlta.Year.ToString
            Dim mes As String = FechaAlta.Month.ToString
            Dim dtable As DataTable = rec.GetRepSubPagosAntRECPAG(anio, mes)

            If Not dtable Is Nothing AndAlso dtable.Rows.Count > 0 Then
                Dim fileName3 As String = ""
                If dtable.Rows.Count > 65000 Then
                    fileName3 = WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave2
                Else
                    fileName3 = WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave
                End If
                If Not String.IsNullOrEmpty(fileName3) Then
                    PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtable, fileName3)
                    PROCNASA.BusinessLayer.CLS_Excel.OpenExcelFile(fileName3)
                End If
            Else
                MessageBox.Show("No se pudo obtener información", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the client by RFC and lets the user edit its email in an InputBox prefilled with the
    ''' current value, then stores whatever the box returns. An unknown RFC does nothing and shows
    ''' nothing.
    ''' </summary>
    Public Sub UpdateEmail(ByVal RFC As String)

        Try
            Dim clientBal As New CLS_ClienteBAL
            Dim clientInfo As CLS_ClienteInfo

            clientInfo = clientBal.GetClienteByRfc(RFC)

            If Not clientInfo Is Nothing Then
                Dim auxEmail As String = InputBox("Captura Correo a Modificar", "Email", clientInfo.Email)
                clientBal.UpdateClientEmail(clientInfo.Id, auxEmail)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one payment through CLS_RecepcionPagosBAL.SuprimirPago, passing Pregunta on to the
    ''' business layer. result starts as Yes, so in the single-key path the delete call is made at
    ''' once with no confirmation asked here.
    ''' </summary>
    Public Sub SuprimirPago(ByVal idPAG As String, ByVal Pregunta As Boolean)

        Dim result As DialogResult = System.Windows.Forms.DialogResult.Yes

        If idPAG.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para suprimir,{0}Debe seleccionar únicamente un pago para suprimir.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Pregunta Then
                result = MessageBox.Show(String.Format("¿Desea suprimir el pago [{0}]?", idPAG), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If

        Else

            If result = System.Windows.Forms.DialogResult.Yes Then
                ' CInt takes the key as text; a non-numeric key throws an InvalidCastException
                ' that this method does not catch.
                Dim id As Integer = CInt(idPAG)
                Dim RB As New CLS_ReportBAL

                Dim RecP3 As New CLS_RecepcionPagosBAL

                RecP3.SuprimirPago(id, Pregunta)

            Else
                If Pregunta Then
                    MsgBox("Suprimir Cancelado")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels one payment receipt: finds its complements, asks for confirmation when Pregunta is
    ''' True, reads the SAT status, asks for a reason, cancels locally and/or at the PAC, then books
    ''' the reversing entry and, when configured, notifies the storage project and mails the acuse.
    ''' Pregunta False silences the informational messages but the reason form still opens.
    ''' </summary>
    Public Sub CancelarPago(ByVal Num_Doc As String, ByVal Pregunta As Boolean)

        Dim instanceDetail As Boolean = False

        Dim cmp As New CLS_ComprobanteInfo

        If Num_Doc.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para Cancelar,{0}solo se puede Cancelar de uno por uno.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim pagoBAL As New CLS_RecepcionPagosBAL
            Dim pagoListInfo As New List(Of CLS_Pago)

            ' GetComplementoByNumDocMulti returns a list of CLS_Pago; the first item's
            ' ComprobanteId and book locate the receipt, and the whole list is passed to the entry
            ' generators.
            pagoListInfo = pagoBAL.GetComplementoByNumDocMulti(CInt(Num_Doc))

            ' A first item whose Id is zero or less counts as not found and ends in the message of
            ' the Else branch.
            If Not pagoListInfo Is Nothing AndAlso pagoListInfo.Item(0).Id > 0 Then
                Dim comprobanteBAL As New CLS_ComprobanteBAL
                Dim result As DialogResult
                cmp.Id = pagoListInfo.Item(0).ComprobanteId
                cmp.ComprobanteBookId = pagoListInfo.Item(0).ComprobanteBookId
                ' GetComprobante fills the receipt from the two keys set on the empty object just
                ' above.
                cmp = comprobanteBAL.GetComprobante(cmp)
                result = DialogResult.Yes

                If Pregunta Then
                    result = MessageBox.Show(String.Format("¿Desea Cancelar la Factura (PAGO), Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " ?"), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                End If

                If result = DialogResult.Yes Then
                    Dim pagoResp As Integer = 0

                    ' The SAT status is queried with issuer, receiver, total and UUID. This
                    ' overload uses only EsCancelable, to open the reason form in
                    ' substitution-only mode when the SAT accepts nothing else.
                    Dim newStatusInfo As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(cmp.EmisorRFC, cmp.ReceptorRfc, cmp.Total, cmp.UUID)
                    Dim myEsCancelable As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(newStatusInfo.EsCancelable)

                    Dim motivoCancelacion As String
                    Dim uuidSustituto As String
                    ' The reason and the substitute UUID are read before End Using disposes the
                    ' form. Any result other than OK ends the whole cancellation before the
                    ' receipt is changed.
                    Using frm As New xFEC830010
                        frm.OnlyBySustitution = (myEsCancelable = CLS_ComprobanteInfo.eEsCancelable.CancelableBySust)
                        If frm.ShowDialog() <> DialogResult.OK Then
                            MessageBox.Show("Proceso cancelado al no especificar un motivo de cancelación", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        motivoCancelacion = frm.MotivoCancelacion
                        uuidSustituto = frm.UUID
                    End Using

                    ' Two paths: a receipt already marked cancelled locally needs only the SAT
                    ' side, done by CancelaCFDIRetry; a receipt still active goes through
                    ' CancelaComprobante. Both receive the reason and the substitute UUID.
                    If cmp.IsCancelled Then
                        ' True only for Version "3.0", "3.2", "3.3" or "4.0". "3.0" and "3.2" pass
                        ' the first test, "3.3" and "4.0" the others. Any other value takes the CFD
                        ' branch below, which neither calls SetCanceloDocumento nor contacts the
                        ' PAC and leaves pagoResp at 0.
                        If Not (cmp.Version <> "3.2" AndAlso cmp.Version <> "3.0") OrElse cmp.Version = "3.3" OrElse cmp.Version = "4.0" Then
                            ' When isCancelledSAT is already set nothing is sent to the PAC;
                            ' SetCanceloDocumento(True) is still called and pagoResp stays 0, so
                            ' the acuse mail at the end is skipped.
                            If cmp.isCancelledSAT Then
                                If Pregunta Then
                                    MessageBox.Show("El Comprobante CFDI, Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                            Else
                                If Pregunta Then
                                    MessageBox.Show("El Comprobante CFDI, Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                ' A result above zero is treated as accepted by the SAT. The
                                ' second message covers a zero result on a receipt with no UUID,
                                ' one that exists only in the system.
                                pagoResp = comprobanteBAL.CancelaCFDIRetry(cmp, motivoCancelacion, uuidSustituto, True)
                                If pagoResp > 0 AndAlso Pregunta Then
                                    MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                If pagoResp = 0 AndAlso String.IsNullOrEmpty(cmp.UUID) AndAlso Pregunta Then
                                    MessageBox.Show("Factura(PAGO) Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " cancelada correctamente en sl Sistema", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        Else
                            If Pregunta Then
                                MessageBox.Show("El Comprobante CFD, Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    Else
                        ' Same reading of the result as the retry path: above zero means
                        ' cancelled; zero on a receipt without UUID still reports a cancellation.
                        pagoResp = comprobanteBAL.CancelaComprobante(cmp, motivoCancelacion, uuidSustituto, True)
                        If pagoResp > 0 AndAlso Pregunta Then
                            MessageBox.Show("Factura(PAGO) Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                        If pagoResp = 0 AndAlso String.IsNullOrEmpty(cmp.UUID) AndAlso Pregunta Then
                            MessageBox.Show("Factura(PAGO) Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                    ' seGeneroPoliza comes from GetSeCancelo on a fresh CLS_Invoices instance, not
                    ' from anything computed in this method; the accounting and storage steps
                    ' below run only when it is True.
                    Dim seGeneroPoliza As Boolean

                    Dim cf As New CLS_Invoices
                    seGeneroPoliza = cf.GetSeCancelo()

                    Dim configBAL As New CLS_GeneralConfigBAL
                    ' The general configuration is reloaded here instead of using gGeneralConfig.
                    ' In this overload the reversing entry is also gated by
                    ' CxCContabilizaAutomatica.
                    Dim configInfo As CLS_GeneralConfigInfo = configBAL.LoadGeneralConfiguracion()

                    If seGeneroPoliza AndAlso configInfo.CxCContabilizaAutomatica Then
                        Dim strSerieAux As String
                        Dim serieAuxInfo As New CLS_SerieInfo

                        strSerieAux = cmp.FolioSeries

                        Dim serieAuxBAL As New CLS_SerieBAL
                        serieAuxInfo = serieAuxBAL.GetSeriesBySerie(strSerieAux)

                        If configInfo Is Nothing Then
                            configInfo = configBAL.LoadGeneralConfiguracion()
                        End If

                        Dim operationBAL As New CLS_OperacionBAL
                        Dim operationInfo As CLS_OperacionInfo
                        Dim result21 As String

                        ' The operation is found by the series book and the complement's
                        ' OperacionId when the receipt has no UUID, and by UUID through
                        ' GetOperacionPolizaCXCByUUID when it has one.
                        If cmp.UUID = "" Then
                            operationInfo = operationBAL.GetOperacionByComprobante(serieAuxInfo, serieAuxInfo.BookId, pagoListInfo(0).OperacionId)
                        Else
                            operationInfo = operationBAL.GetOperacionPolizaCXCByUUID(serieAuxInfo, cmp.UUID)
                        End If

                        If Not operationInfo Is Nothing Then
                            result21 = ""

                            ' An existing cancellation folio means the reversal was already
                            ' booked. Here both an empty folio and "0" count as not booked, so a
                            ' stored "0" is replaced by the newly generated folio.
                            If String.IsNullOrEmpty(operationInfo.cxcFolioPolizaCanc) OrElse operationInfo.cxcFolioPolizaCanc = "0" Then
                                ' The configured accounting process picks the generator.
                                ' PagoAntCor and every unlisted process call
                                ' GenerarPolizaPagoMulti with client id 0, no detail table and
                                ' Date.MinValue. Aldevia makes one entry per payment and keeps
                                ' only the last folio in result21.
                                Select Case configInfo.idCxCProcesoDeContabilizacion

                                    Case CLS_GeneralConfigInfo.eProcesoContabilizado.PagoAntCor
                                        result21 = pagoBAL.GenerarPolizaPagoMulti(pagoListInfo, True, 0, Nothing, Date.MinValue)

                                    Case CLS_GeneralConfigInfo.eProcesoContabilizado.Aldevia
                                        For Each newPago As CLS_Pago In pagoListInfo
                                            result21 = pagoBAL.GenerarPolizaPago_Aldevia(newPago, True)
                                        Next

                                    ' DorlaTix generates nothing here. result21 stays "" and that
                                    ' empty value is still written by UpdateFolioPolizaCXC below.
                                    Case CLS_GeneralConfigInfo.eProcesoContabilizado.DorlaTix

                                    Case Else
                                        result21 = pagoBAL.GenerarPolizaPagoMulti(pagoListInfo, True, 0, Nothing, Date.MinValue)
                                End Select
                                ' The folio is stored on the operation and saved with
                                ' UpdateFolioPolizaCXC; when it is neither empty nor "0", a later
                                ' run takes the already-booked branch instead of generating again.
                                operationInfo.cxcFolioPolizaCanc = result21

                                operationBAL.UpdateFolioPolizaCXC(operationInfo, True)
                            Else
                                If Pregunta Then
                                    MessageBox.Show("La Cancelación del PAGO ya está Contabilizado: " & operationInfo.cxcFolioPolizaCanc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        Else
                            If Pregunta Then
                                MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If

                    End If

                    ' Storage project step: only for receipts with a UUID and only when the
                    ' configuration names a project and has IsAutomaticSending2Zalrevik set. The
                    ' project is read from the local system first and fetched through the license
                    ' service proxy when not found there.
                    If seGeneroPoliza AndAlso Not String.IsNullOrEmpty(cmp.UUID) Then
                        If Not configInfo Is Nothing AndAlso configInfo.IdZalrevikProject > 0 AndAlso configInfo.IsAutomaticSending2Zalrevik Then
                            Dim ServiceProxy As New CLS_LicenseServiceProxy
                            ServiceProxy.LicenseServiceActive()

                            Dim projInfo As CLS_ProjectInfo
                            Dim ProjectBal As New CLS_Project
                            projInfo = ProjectBal.GetProjectFromSys(configInfo.IdZalrevikProject)

                            If projInfo Is Nothing Then
                                projInfo = ServiceProxy.GetProject(configInfo.IdZalrevikProject)
                            End If

                            ' The connection string is built from the project's server, user,
                            ' password and database and used only for this cancellation call.
                            Dim connString As String = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase)

                            Dim cfdiClass As New CLS_Interface2ZalrevikCore
                            Dim oZalrevikClass As New CLS_Interface2Zalrevik
                            Dim ttSoloBorrar As Integer = 0
                            ' StartCancelacion runs with a new splash manager, the side "Clientes"
                            ' and ttSoloBorrar 0. Any exception is caught and dropped without a
                            ' message, so a failure here does not stop the acuse mail below.
                            Try
                                Dim scrManager As New DevExpress.XtraSplashScreen.SplashScreenManager
                                Dim ht As Hashtable = oZalrevikClass.StartCancelacion(cmp.UUID, connString, scrManager, "Clientes", ttSoloBorrar)
                            Catch exs As Exception

                            End Try

                        End If
                    End If

                    ' Acuse mail: only after a cancellation call returned above zero and
                    ' IsAutoSendAcuse is on. The receipt is reloaded so AcuseCancelado is read
                    ' after the cancellation, and the mail goes out only when that acuse is not
                    ' empty.
                    If pagoResp > 0 Then
                        'Envio Mail
                        If configInfo.IsAutoSendAcuse Then
                            If Not cmp Is Nothing AndAlso cmp.Id > 0 Then
                                cmp = comprobanteBAL.GetComprobante(cmp)
                                Dim retAcuse As String = ""
                                ' IsDBNull covers an AcuseCancelado holding DBNull, which is
                                ' treated like an empty acuse.
                                If IsDBNull(cmp.AcuseCancelado) Then retAcuse = "" Else retAcuse = cmp.AcuseCancelado

                                If Not retAcuse = "" Then
                                    Dim RecP As New CLS_RecepcionPagosBAL
                                    ' The mail is sent for the original Num_Doc key converted with
                                    ' CInt, not for the receipt id.
                                    RecP.EnvioCorreoPago(CInt(Num_Doc), "", False, False, False, "", "")

                                End If

                            End If

                        End If
                    End If
                End If
            Else
                MessageBox.Show("No se encontró el Pago Seleccionado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Collects the accounting operation behind each document related to a payment. For every
    ''' related row, the series gives the CLS_SerieInfo, the document number and book load the
    ''' receipt, and its OperationBookId and OperationId locate the operation that is added to the
    ''' list.
    ''' </summary>
    Public Function GetOperations(ByVal ID As Integer) As List(Of CLS_OperacionInfo)
        Dim SerieBal As New CLS_SerieBAL
        Dim ComprobanteBal As New CLS_ComprobanteBAL
        Dim OperacionBal As New CLS_OperacionBAL
        Dim result As DataRow
        Dim lst As New List(Of CLS_OperacionInfo)
        Dim recP As New CLS_RecepcionPagosBAL
        ' PagoActual returns a single DataRow, but the loop walks result.Table.Rows, the whole
        ' table that row belongs to, so every returned row is covered, not just the first.
        result = recP.PagoActual(ID)
        For Each rwPago As DataRow In result.Table.Rows
            Dim ID_DOC_REL As Integer = rwPago("NUM_DOC")
            Dim BookID As Integer = rwPago("BOOKID")
            Dim strSerie As String = String.Empty
            strSerie = rwPago("FOLIOSERIES").ToString
            Dim oSerie As New CLS_SerieInfo
            Dim oComp As New CLS_ComprobanteInfo
            oSerie = SerieBal.GetSeriesBySerie(strSerie)
            oComp.Id = ID_DOC_REL
            oComp.ComprobanteBookId = BookID
            oComp = ComprobanteBal.GetComprobante(oComp)
            lst.Add(OperacionBal.GetOperacionByComprobante(oSerie, oComp.OperationBookId, oComp.OperationId))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Stamps one payment: reloads gGeneralConfig, makes sure gSinfConnectionString is set,
    ''' collects the related operations with GetOperations and calls TimbrarPagoOASIS or TimbrarPago
    ''' depending on TipoPagoClientes.
    ''' </summary>
    Public Sub TimbradoPagos(ByVal idPAG As String)

        If idPAG.Contains(",") Then
            MsgBox("Solamente se puede Timbrar un Pago ala vez")
        Else

            If MessageBox.Show(String.Format("¿Desea Timbrar la(s) [{0}] factura(s) seleccionada(s)?", idPAG), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim ID As Integer = CInt(idPAG)
                Try
                    Dim pago As Integer

                    ' gGeneralConfig is global, so this reload replaces the configuration every
                    ' other caller reads. gSinfConnectionString is filled only when still empty; a
                    ' missing configuration throws and lands in the Catch below.
                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                    If Not gGeneralConfig Is Nothing Then
                        If String.IsNullOrEmpty(gSinfConnectionString) Then
                            GetSinfConnectionString()
                        End If
                    Else
                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                    End If

                    pago = ID
                    Dim rec As New CLS_RecepcionPagos
                    ' At least one related operation is required: a Nothing or empty list skips
                    ' both stamping calls and shows no message.
                    Dim lst As List(Of CLS_OperacionInfo) = GetOperations(pago)
                    Dim Operacion As CLS_OperacionInfo = Nothing

                    ' CBool on TipoPagoClientes picks the routine. Operacion starts as Nothing;
                    ' when it comes back set, the success message adds its series and folio, for
                    ' example " y el comprobante [A-10]".
                    If CBool(gGeneralConfig.TipoPagoClientes) Then
                        If Not lst Is Nothing AndAlso lst.Count > 0 AndAlso rec.TimbrarPagoOASIS(lst, Operacion, pago) Then
                            Dim mySer As String = If(Operacion Is Nothing = False, String.Format(" y el comprobante [{0}-{1}]", Operacion.FolioSerie, Operacion.FolioNumber), "")
                            MessageBox.Show(String.Format("Pago generado correctamente el Pago {0}.", mySer), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not lst Is Nothing AndAlso lst.Count > 0 AndAlso rec.TimbrarPago(lst, Operacion, pago) Then
                            Dim mySer As String = If(Operacion Is Nothing = False, String.Format(" y el comprobante [{0}-{1}]", Operacion.FolioSerie, Operacion.FolioNumber), "")
                            MessageBox.Show(String.Format("Pago generado correctamente el Pago {0}.", mySer), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Catch ex As Exception
                    ' If(ex.Message, "") puts an empty string in place of a Nothing message.
                    MessageBox.Show(If(ex.Message, ""))
                Finally
                End Try
            Else
                MsgBox("Timbrado Cancelado")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Preview by number and date. The receipt comes from GetComprobanteByNum_DocFecha; an
    ''' unstamped one, without UUID, gets only a warning. The preview receives the complement key
    ''' from GetComplementoByNumDocP instead of idPAG.
    ''' </summary>
    Public Sub ViewReport(ByVal idPAG As Integer, ByVal FechaAlta As Date)

        Dim compBal As New CLS_CompaniaBAL
        Dim compInfo As New CLS_CompaniaInfo
        Dim cmp As New CLS_ComprobanteInfo
        Dim comprobanteBal As New CLS_ComprobanteBAL
        Dim pBal As New CLS_RecepcionPagosBAL

        Dim ids As ArrayList
        ids = New ArrayList
        ids.Add(idPAG)

        cmp = comprobanteBal.GetComprobanteByNum_DocFecha(CStr(idPAG), FechaAlta)

        ' vbNewLine is passed to String.Format, but the text has no placeholder, so it does not
        ' appear in the message.
        If String.IsNullOrEmpty(cmp.UUID) Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If comprobanteBal.FaltanValoresEnComprobante(cmp) Then
                comprobanteBal.Save(cmp, Date.MinValue)
            End If

            Dim DB_ID As Object = pBal.GetComplementoByNumDocP(idPAG, cmp.ComprobanteBookId)

            compInfo = compBal.GetCompaniaInfo()
            If cmp.ReceptorRfc = compInfo.Rfc Then
                cmp.FolioSeries = "RECPAG"
            End If

            CLS_FacturaPreview.ShowPreviewSelector(cmp, DB_ID)
        End If

    End Sub

    ''' <summary>
    ''' Same guard as the other ViewXML, but the receipt is found by number and date. An unstamped
    ''' receipt shows the warning and is then stopped either by the empty-XML test or by the UUID
    ''' check inside it, so the viewer opens only for a stamped receipt with XML.
    ''' </summary>
    Public Sub ViewXML(ByVal idRet As String, ByVal FechaAlta As Date)

        If idRet.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        Dim id As Object = Integer.Parse(idRet)
        If id > 0 Then
            Dim d As New CLS_RecepcionPagosDAO
            Dim comp As New CLS_ComprobanteInfo
            Dim compBal As New CLS_ComprobanteBAL

            comp = compBal.GetComprobanteByNum_DocFecha(idRet, FechaAlta)

            If String.IsNullOrEmpty(comp.UUID) Then
                MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If Not comp Is Nothing _
            AndAlso Not String.IsNullOrEmpty(comp.CFDXML) Then
                If String.IsNullOrEmpty(comp.UUID) Then
                    Exit Sub
                End If
                Using frm As New xFEC750010(comp)
                    frm.ShowDialog()
                End Using
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same PDF export as the other Export2PDF, with counts. conP counts receipts without UUID,
    ''' which are skipped, and okP counts files written. A failed export adds to neither: five keys
    ''' with one unstamped and one failing report end as 3 saved and 1 not saved.
    ''' </summary>
    Public Sub Export2PDF(ByVal idPAG As String, ByVal FechaAlta As Date)

        If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim Report As ReportDocument
            Dim regs As Integer()
            Report = New ReportDocument

            Dim DestOpt As DiskFileDestinationOptions = Nothing
            Dim FolderDialog As New FolderBrowserDialog
            If FolderDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim strPath As String = FolderDialog.SelectedPath
            Dim ids As ArrayList

            Dim conP As Integer = 0
            Dim okP As Integer = 0

            Dim rutaPDF As String = String.Empty

            If idPAG.Contains(",") = True Then
                Dim arr() As String
                arr = idPAG.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next
            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idPAG)
            End If

            Dim componentInfo As New CLS_ComprobanteInfo
            Dim comprobanteBal As New CLS_ComprobanteBAL
            Dim recepcionP As New CLS_RecepcionPagosBAL
            Dim pago As New CLS_Pago

            For n2 As Integer = 0 To regs.Length - 1
                ids = New ArrayList

                ' CStr turns the parsed key back into text for the lookup by number and date.
                componentInfo = comprobanteBal.GetComprobanteByNum_DocFecha(CStr(regs(n2)), FechaAlta)
                If String.IsNullOrEmpty(componentInfo.UUID) Then
                    conP = conP + 1
                Else
                    If comprobanteBal.FaltanValoresEnComprobante(componentInfo) Then
                        comprobanteBal.Save(componentInfo, Date.MinValue)
                    End If

                    ' Here @NUM_DOC receives the complement key from GetComplementoByNumDocP,
                    ' where the other overload passes the selection key.
                    Dim DBId As Object = recepcionP.GetComplementoByNumDocP(regs(n2), componentInfo.ComprobanteBookId)

                    Try
                        Dim customPrintRuleInfo As CLS_PrintTemplateInfo
                        Dim serieBAL As New CLS_SerieBAL
                        Dim serieInfo As CLS_SerieInfo
                        Dim tipoInfo As CLS_TipoComprobanteInfo

                        customPrintRuleInfo = comprobanteBal.GetComprobantePrintRule(componentInfo)
                        serieInfo = serieBAL.GetSeriesBySerie(componentInfo.FolioSeries)

                        Dim tipoBal As New CLS_TipoComprobanteBAL
                        tipoInfo = tipoBal.GetTipoComprobante(componentInfo.OperationType)

                        Dim rptTypeStr As String = ""
                        If Not tipoInfo Is Nothing Then
                            rptTypeStr = tipoInfo.ReportType
                        End If

                        If Not customPrintRuleInfo Is Nothing Then
                            rptTypeStr = customPrintRuleInfo.ReportType
                        End If

                        Dim comprbobanteBAL As New CLS_ComprobanteBAL
                        Dim dataSource As DataSet = comprbobanteBAL.GetReportDataSource(componentInfo, serieInfo)

                        Dim rptName As String = ""
                        Dim fileName As String
                        Dim prms As Hashtable

                        If Not customPrintRuleInfo Is Nothing Then
                            Dim customPrintRuleBal As CLS_PrintTemplateBAL
                            customPrintRuleBal = New CLS_PrintTemplateBAL

                            rptName = String.Concat(gSystemConfig.TempDirectory, customPrintRuleBal.LookForRPTPublished(customPrintRuleInfo))

                        Else

                            rptName = String.Concat(gSystemConfig.TempDirectory, comprbobanteBAL.LookForRPTPublished(componentInfo))
                        End If

                        fileName = ""

                        If comprbobanteBAL.FaltanValoresEnComprobante(componentInfo) Then
                            MessageBox.Show("Falta campos")
                        End If

                        prms = New Hashtable
                        prms.Add("@NUM_DOC", DBId)

                        ' As in the other export, the previous document is disposed before LoadRPT
                        ' returns the next one.
                        Report.Dispose()
                        Report = CLS_Report.LoadRPT(rptName, prms)

                        comprobanteBal.LoadQRCodeParameters(Report, componentInfo)

                        If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                            fileName = String.Format("{0}.PDF", comprbobanteBAL.GetComprobanteOutputFileName(componentInfo))
                        Else
                            fileName = String.Format("{0}{1}.PDF", componentInfo.FolioSeries, componentInfo.FolioNumber)
                        End If

                        DestOpt = New DiskFileDestinationOptions

                        DestOpt.DiskFileName = String.Format("{0}\{1}", strPath, fileName)

                        Report.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                        Report.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                        Report.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                        Report.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat

                        Report.ExportOptions.DestinationOptions = DestOpt
                        Report.Export()

                        DestOpt = Nothing

                        okP = okP + 1
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Exportar a PDF {0}", ex.Message))
                    End Try
                End If
            Next
            Report.Dispose()

            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en " & strPath & ": " & CStr(okP) & vbNewLine & " Archivo(s) PDF no guardado(s): " & CStr(conP), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Exports the XML of each selected payment found by number and date, and counts results. A
    ''' result that CStr turns into an empty string, Nothing included, counts as not saved (conX),
    ''' anything else as saved (okX). Exceptions are not caught here.
    ''' </summary>
    Public Sub Export2XML(ByVal idRet As String, ByVal FechaAlta As Date)

        If MessageBox.Show("¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            Dim conX As Integer = 0
            Dim okX As Integer = 0
            Dim retXML As String = String.Empty
            Dim regs As Integer()

            Dim Dialogo As New FolderBrowserDialog
            If Dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim strPath As String = Dialogo.SelectedPath

            If idRet.Contains(",") = True Then
                Dim arr() As String
                arr = idRet.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next
            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idRet)
            End If

            Dim RB As New CLS_ReportBAL
            Dim RecP2 As New CLS_RecepcionPagosBAL

            For n2 As Integer = 0 To regs.Length - 1
                retXML = CStr(RecP2.ExportToXML2(regs(n2), strPath, FechaAlta))
                If String.IsNullOrEmpty(retXML) Then
                    conX = conX + 1
                Else
                    okX = okX + 1
                End If
            Next

            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en " & strPath & ": " & CStr(okX) & vbNewLine & " Archivo(s) xml no guardado(s): " & CStr(conX), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the other SuprimirPago; FechaAlta is passed on to the business layer together
    ''' with the key and Pregunta.
    ''' </summary>
    Public Sub SuprimirPago(ByVal idPAG As String, ByVal Pregunta As Boolean, ByVal FechaAlta As Date)

        Dim result As DialogResult = System.Windows.Forms.DialogResult.Yes

        If idPAG.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para suprimir,{0}Debe seleccionar únicamente un pago para suprimir.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Pregunta Then
                result = MessageBox.Show(String.Format("¿Desea suprimir el pago [{0}]?", idPAG), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If

        Else

            If result = System.Windows.Forms.DialogResult.Yes Then
                Dim id As Integer = CInt(idPAG)
                Dim RB As New CLS_ReportBAL

                Dim RecP3 As New CLS_RecepcionPagosBAL

                RecP3.SuprimirPago(id, Pregunta, FechaAlta)

            Else
                If Pregunta Then
                    MsgBox("Suprimir Cancelado")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses the selection first so the confirmation shows a count: "3,7,9" asks about 3 receipts.
    ''' Mail goes out only when the company's SMTP login is set and differs from a fixed default;
    ''' otherwise a configuration message is shown and nothing is sent.
    ''' </summary>
    Public Sub EvioPagoF(ByVal idPAG As String, ByVal FechaAlta As Date)

        Try
            Dim regs As Integer()
            Dim resp As Integer
            Dim noEnviados As Integer = 0
            Dim enviados As Integer = 0

            If idPAG.Contains(",") = True Then
                Dim arr() As String = idPAG.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next
            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idPAG)
            End If

            If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] factura(s) seleccionada(s)?", regs.Length), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim unSoloPago As Boolean = False
                Dim RB As New CLS_ReportBAL
                Dim RecP As New CLS_RecepcionPagosBAL
                Dim cmp As New CLS_ComprobanteInfo
                Dim compBal As New CLS_ComprobanteBAL
                Dim estuderConfig As New CLS_EstuderConfigurationInfo
                Dim clientConfig As New CLS_ClientConfiguration

                estuderConfig = clientConfig.GetConfig()

                ' The test uses And, so both sides are evaluated; a Nothing login compares like an
                ' empty string in the <> test and is also stopped by IsNullOrEmpty.
                If estuderConfig.SmtpLogin <> "remitente@correo.example" And Not String.IsNullOrEmpty(estuderConfig.SmtpLogin) Then
                    For n2 As Integer = 0 To regs.Length - 1
                        cmp = compBal.GetComprobanteByNum_DocFecha(CStr(regs(n2)), FechaAlta)
                        ' A receipt without UUID counts as not sent without calling the mailer.
                        ' unSoloPago is True only when exactly one key was selected and goes out
                        ' as the fifth argument.
                        If String.IsNullOrEmpty(cmp.UUID) Then
                            noEnviados = noEnviados + 1
                        Else
                            If regs.Length = 1 Then
                                unSoloPago = True
                            Else
                                unSoloPago = False
                            End If

                            Dim DBId As Object = RecP.GetComplementoByNumDocP(regs(n2), cmp.ComprobanteBookId)
                            ' The complement key, not the selection key, goes to EnvioCorreoPago.
                            ' Only a return of exactly 1 counts as sent; any other value counts as
                            ' not sent.
                            resp = RecP.EnvioCorreoPago(CInt(DBId), "", False, False, unSoloPago, "", "")
                            If resp = 1 Then
                                enviados = enviados + 1
                            Else
                                noEnviados = noEnviados + 1
                            End If
                        End If
                    Next

                    MessageBox.Show("Proceso Terminado" & vbNewLine & "Correos Enviados: " & CStr(enviados) & vbNewLine & "Correos no Enviados: " & CStr(noEnviados), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' Cancels one payment found by number and date. Unlike the other overload it checks the SAT
    ''' status first, stops receipts already under cancellation, records the related invoices in
    ''' TableAux and books the reversing entry whenever GetSeCancelo is True, without looking at
    ''' CxCContabilizaAutomatica.
    ''' </summary>
    Public Sub CancelarPago(ByVal Num_Doc As String, ByVal Pregunta As Boolean, ByVal FechaAlta As Date)

        Dim instanceDetail As Boolean = False

        Dim cmp As New CLS_ComprobanteInfo

        If Num_Doc.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para Cancelar,{0}solo se puede Cancelar de uno por uno.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim comprobanteBAL As New CLS_ComprobanteBAL
            Dim pagoBAL As New CLS_RecepcionPagosBAL
            Dim pagoListInfo As New List(Of CLS_Pago)
            Dim ClienteID As Integer = 0
            Dim result As DialogResult = DialogResult.Yes

            ' Every later step works on this receipt, including the SAT query just below, which
            ' runs before any user prompt.
            cmp = comprobanteBAL.GetComprobanteByNum_DocFecha(Num_Doc, FechaAlta)

            Dim newStatusInfo As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(cmp.EmisorRFC, cmp.ReceptorRfc, cmp.Total, cmp.UUID)
            Dim myEstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion = CLS_CancelacionCFDI.GetEnumEstatusCancelacion(newStatusInfo.EstatusCancelacion)
            Dim myEsCancelable As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(newStatusInfo.EsCancelable)

            ' A status of "No Encontrado" blocks cancellation only when CFDIEnProduccion is on;
            ' outside production the flow continues. gGeneralConfig is read here without a null
            ' test, so it has to be loaded beforehand.
            If newStatusInfo.Estado = "No Encontrado" AndAlso gGeneralConfig.CFDIEnProduccion Then
                MessageBox.Show(String.Format("El pago Serie: {0} Folio: {1} no se Puede Cancelar, porque no se encuentra en el SAT.", cmp.FolioSeries, cmp.FolioNumber), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                ' CancelableBySust means the SAT accepts only cancellation by substitution; the
                ' user must agree here before going on, and the reason form opens in
                ' substitution-only mode later.
                If myEsCancelable = CLS_ComprobanteInfo.eEsCancelable.CancelableBySust Then
                    result = MessageBox.Show(String.Format("La factura Serie: {0} Folio: {1} solo se puede Cancelar por un motivo 01 'Comprobantes emitidos con errores con relación' relacionando el UUID que sustituye (nuevo), esto al tener un estatus de No Cancelable.¿Desea continuar?", cmp.FolioSeries, cmp.FolioNumber), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If result <> DialogResult.Yes Then
                        Exit Sub
                    End If
                End If

                ' EnProceso is read from the stored receipt, not from the fresh SAT status, and
                ' stops a receipt already sent for cancellation from being sent again.
                If cmp.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                    MessageBox.Show(String.Format("El pago Serie: {0} Folio: {1} ya se encuentra en proceso de cancelación.", cmp.FolioSeries, cmp.FolioNumber), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else

                    ' TableAux is replaced with an empty table before the related invoices are
                    ' added, so rows from an earlier call do not carry over.
                    createTableAuxPago()

                    ' A receipt without UUID is not cancelled here; the message ties this to a
                    ' payment related to an invoice with the PUE payment method.
                    If String.IsNullOrEmpty(cmp.UUID) Then
                        MessageBox.Show("El pago: " & cmp.FolioSeries & " - " & cmp.FolioNumber & " no se puede cancelar porque está relacionado a una Factura con método de pago PUE.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Else
                        ' Each related document of the first complement is looked up by series and
                        ' folio, and its folio, series, operation book and operation id become one
                        ' TableAux row. Setting itemDocRel to Nothing clears only the loop
                        ' variable; the list itself is unchanged.
                        pagoListInfo = pagoBAL.GetComplementoByNumDocMulti(cmp.Id, cmp.ComprobanteBookId)
                        For Each itemDocRel As CLS_DoctoRelacionado In pagoListInfo(0).Documentos
                            Dim componentInfoAux As New CLS_ComprobanteInfo

                            componentInfoAux = comprobanteBAL.GetComprobanteBySerieFolio(itemDocRel.Serie, itemDocRel.Folio)
                            itemDocRel = Nothing

                            AddFactAux(componentInfoAux)

                        Next

                        ' result may already be Yes from the substitution prompt; with Pregunta
                        ' False it stays Yes and the flow goes on without asking.
                        If Pregunta Then
                            result = MessageBox.Show(String.Format("¿Desea Cancelar la Factura (PAGO), Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " ?"), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        End If

                        If result = DialogResult.Yes Then
                            Dim pagoResp As Integer = 0
                            Dim motivoCancelacion As String
                            Dim uuidSustituto As String
                            Using frm As New xFEC830010
                                ' The reason form must close with OK. Any other result exits
                                ' before the SAT, the accounting or the storage project is
                                ' touched. OnlyBySustitution is set when the SAT allows only substitution.
                                frm.OnlyBySustitution = (myEsCancelable = CLS_ComprobanteInfo.eEsCancelable.CancelableBySust)
                                If frm.ShowDialog() <> DialogResult.OK Then
                                    MessageBox.Show("Proceso cancelado al no especificar un motivo de cancelación", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                motivoCancelacion = frm.MotivoCancelacion
                                uuidSustituto = frm.UUID
                            End Using

                            If cmp.IsCancelled Then
                                ' Same version rule as in the other CancelarPago: only "3.0",
                                ' "3.2", "3.3" and "4.0" reach the CFDI branch. Every other
                                ' Version ends at the CFD message with pagoResp still 0, so the
                                ' acuse mail further down is not sent.
                                If Not (cmp.Version <> "3.2" AndAlso cmp.Version <> "3.0") OrElse cmp.Version = "3.3" OrElse cmp.Version = "4.0" Then
                                    If cmp.isCancelledSAT Then
                                        If Pregunta Then
                                            MessageBox.Show("El Comprobante CFDI, Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                        CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                    Else
                                        If Pregunta Then
                                            MessageBox.Show("El Comprobante CFDI, Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                        CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                        pagoResp = comprobanteBAL.CancelaCFDIRetry(cmp, motivoCancelacion, uuidSustituto, True)
                                        If pagoResp > 0 AndAlso Pregunta Then
                                            MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If

                                        If pagoResp = 0 AndAlso String.IsNullOrEmpty(cmp.UUID) AndAlso Pregunta Then
                                            MessageBox.Show("Factura(PAGO) Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " cancelada correctamente en sl Sistema", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                Else
                                    If Pregunta Then
                                        MessageBox.Show("El Comprobante CFD, Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            Else
                                ' An active receipt is cancelled through CancelaComprobante; its
                                ' result drives the messages and the acuse mail exactly as in the
                                ' other overload.
                                pagoResp = comprobanteBAL.CancelaComprobante(cmp, motivoCancelacion, uuidSustituto, True)
                                If pagoResp > 0 AndAlso Pregunta Then
                                    MessageBox.Show("Factura(PAGO) Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                If pagoResp = 0 AndAlso String.IsNullOrEmpty(cmp.UUID) AndAlso Pregunta Then
                                    MessageBox.Show("Factura(PAGO) Serie: " & cmp.FolioSeries & " Folio: " & cmp.FolioNumber & " cancelada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If

                            Dim seGeneroPoliza As Boolean

                            ' ClienteID stays 0 unless the receipt carries a client id; it goes to
                            ' the PagoAntCor entry together with TableAux and the current time.
                            If cmp.IDCliente > 0 Then
                                ClienteID = cmp.IDCliente
                            End If

                            Dim cf As New CLS_Invoices
                            seGeneroPoliza = cf.GetSeCancelo()

                            Dim configBAL As New CLS_GeneralConfigBAL
                            Dim configInfo As CLS_GeneralConfigInfo = configBAL.LoadGeneralConfiguracion()

                            ' Unlike the other overload, the reversing entry depends only on
                            ' GetSeCancelo here; CxCContabilizaAutomatica is not consulted.
                            If seGeneroPoliza Then
                                Dim strSerieAux As String
                                Dim serieAuxInfo As New CLS_SerieInfo

                                strSerieAux = cmp.FolioSeries

                                Dim serieAuxBAL As New CLS_SerieBAL
                                serieAuxInfo = serieAuxBAL.GetSeriesBySerie(strSerieAux)

                                If configInfo Is Nothing Then
                                    configInfo = configBAL.LoadGeneralConfiguracion()
                                End If

                                Dim operationBAL As New CLS_OperacionBAL
                                Dim operationInfo As CLS_OperacionInfo
                                Dim result21 As String

                                If cmp.UUID = "" Then
                                    operationInfo = operationBAL.GetOperacionByComprobante(serieAuxInfo, serieAuxInfo.BookId, pagoListInfo(0).OperacionId)
                                Else
                                    operationInfo = operationBAL.GetOperacionPolizaCXCByUUID(serieAuxInfo, cmp.UUID)
                                End If

                                If Not operationInfo Is Nothing Then
                                    result21 = ""

                                    ' Only an empty cancellation folio counts as not booked here;
                                    ' a stored "0" takes the already-booked branch, unlike the
                                    ' other overload.
                                    If String.IsNullOrEmpty(operationInfo.cxcFolioPolizaCanc) Then
                                        ' PagoAntCor makes one entry for all payments through
                                        ' GenerarPolizaPagoMulti with ClienteID, TableAux and
                                        ' Date.Now. Aldevia makes one entry per payment and saves
                                        ' each folio at once, so the operation ends holding the
                                        ' last one. Processes not listed in the Select Case
                                        ' generate nothing.
                                        If configInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eProcesoContabilizado.PagoAntCor Then
                                            result21 = pagoBAL.GenerarPolizaPagoMulti(pagoListInfo, True, ClienteID, TableAux, Date.Now)
                                            operationInfo.cxcFolioPolizaCanc = result21
                                            operationBAL.UpdateFolioPolizaCXC(operationInfo, True)
                                        Else
                                            Select Case configInfo.idCxCProcesoDeContabilizacion

                                                Case CLS_GeneralConfigInfo.eProcesoContabilizado.Aldevia
                                                    For Each newPago As CLS_Pago In pagoListInfo
                                                        result21 = pagoBAL.GenerarPolizaPago_Aldevia(newPago, True)
                                                        operationInfo.cxcFolioPolizaCanc = result21
                                                        operationBAL.UpdateFolioPolizaCXC(operationInfo, True)
                                                    Next

                                                Case CLS_GeneralConfigInfo.eProcesoContabilizado.DorlaTix
                                                    ' DorlaTix builds the reversing entry from the
                                                    ' original entry's folio. The stored cancellation
                                                    ' folio becomes that original folio, not result21.
                                                    result21 = pagoBAL.GenerarPolizaPagoCancela_DorlaTix(operationInfo.cxcFolioPoliza)
                                                    operationInfo.cxcFolioPolizaCanc = operationInfo.cxcFolioPoliza
                                                    operationBAL.UpdateFolioPolizaCXC(operationInfo, True)
                                            End Select
                                        End If
                                    Else
                                        If Pregunta Then
                                            MessageBox.Show("La Cancelación del PAGO ya está Contabilizado: " & operationInfo.cxcFolioPolizaCanc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                Else
                                    If Pregunta Then
                                        MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If

                            End If

                            ' Same storage-project step as the other overload: runs only with a
                            ' UUID and a configured project with automatic sending, and any
                            ' exception in it is dropped.
                            If seGeneroPoliza AndAlso Not String.IsNullOrEmpty(cmp.UUID) Then
                                If Not configInfo Is Nothing AndAlso configInfo.IdZalrevikProject > 0 AndAlso configInfo.IsAutomaticSending2Zalrevik Then
                                    Dim ServiceProxy As New CLS_LicenseServiceProxy
                                    ServiceProxy.LicenseServiceActive()

                                    Dim projInfo As CLS_ProjectInfo
                                    Dim ProjectBal As New CLS_Project
                                    projInfo = ProjectBal.GetProjectFromSys(configInfo.IdZalrevikProject)

                                    If projInfo Is Nothing Then
                                        projInfo = ServiceProxy.GetProject(configInfo.IdZalrevikProject)
                                    End If

                                    Dim connString As String = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase)

                                    Dim cfdiClass As New CLS_Interface2ZalrevikCore
                                    Dim oZalrevikClass As New CLS_Interface2Zalrevik
                                    Dim ttSoloBorrar As Integer = 0
                                    Try
                                        Dim scrManager As New DevExpress.XtraSplashScreen.SplashScreenManager
                                        Dim ht As Hashtable = oZalrevikClass.StartCancelacion(cmp.UUID, connString, scrManager, "Clientes", ttSoloBorrar)
                                    Catch exs As Exception

                                    End Try

                                End If
                            End If

                            ' The acuse mail follows the same rules as in the other overload and
                            ' is sent for Num_Doc converted with CInt.
                            If pagoResp > 0 Then
                                'Envio Mail
                                If configInfo.IsAutoSendAcuse Then
                                    If Not cmp Is Nothing AndAlso cmp.Id > 0 Then
                                        cmp = comprobanteBAL.GetComprobante(cmp)
                                        Dim retAcuse As String = ""
                                        If IsDBNull(cmp.AcuseCancelado) Then retAcuse = "" Else retAcuse = cmp.AcuseCancelado

                                        If Not retAcuse = "" Then
                                            Dim RecP As New CLS_RecepcionPagosBAL
                                            RecP.EnvioCorreoPago(CInt(Num_Doc), "", False, False, False, "", "")
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True when the license serial equals a fixed value or the project code converts to a
    ''' fixed number; both sides of Or are evaluated. When reading or converting fails, the message
    ''' is shown and the function runs past its end, returning False, the Boolean default.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim licenseCode As String = PROCNASA.GLOBAL.CONFIG.LicenseCode
            Dim licenseSerial As String = PROCNASA.GLOBAL.CONFIG.LicenseSerial

            If licenseSerial = "LICENSE-SERIAL-PLACEHOLDER" Or CDbl(PROCNASA.GLOBAL.CONFIG.ProjectCode) = 94646 Then
                Return True
            End If

            Return False
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Stamping by number and date. A receipt that already has a UUID stops with a message before
    ''' the configuration is reloaded. The complement key from GetComplementoByNumDocP, converted
    ''' with CInt, is what GetOperations and the stamping routine receive.
    ''' </summary>
    Public Sub TimbradoPagos(ByVal idPAG As String, ByVal FechaAlta As Date)

        If idPAG.Contains(",") Then
            MsgBox("Solamente se puede Timbrar un Pago ala vez")
        Else

            If MessageBox.Show(String.Format("¿Desea Timbrar la factura [{0}] seleccionada?", idPAG), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim ID As Integer = CInt(idPAG)
                Try
                    Dim pago As Integer

                    Dim rcBal As New CLS_RecepcionPagosBAL
                    Dim compBal As New CLS_ComprobanteBAL
                    Dim cmp As New CLS_ComprobanteInfo
                    cmp = compBal.GetComprobanteByNum_DocFecha(CStr(ID), FechaAlta)

                    Dim DBId As Object = rcBal.GetComplementoByNumDocP(ID, cmp.ComprobanteBookId)

                    ' Return inside the Try leaves right away; the empty Finally runs and the
                    ' remaining steps are skipped.
                    If Not String.IsNullOrEmpty(cmp.UUID) Then
                        MsgBox("Pago ya Timbrado")
                        Return
                    End If

                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                    If Not gGeneralConfig Is Nothing Then
                        If String.IsNullOrEmpty(gSinfConnectionString) Then
                            GetSinfConnectionString()
                        End If
                    Else
                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                    End If

                    pago = CInt(DBId)
                    Dim rec As New CLS_RecepcionPagos
                    Dim lst As List(Of CLS_OperacionInfo) = GetOperations(pago)
                    Dim Operacion As CLS_OperacionInfo = Nothing

                    If CBool(gGeneralConfig.TipoPagoClientes) Then
                        If Not lst Is Nothing AndAlso lst.Count > 0 AndAlso rec.TimbrarPagoOASIS(lst, Operacion, pago) Then
                            Dim mySer As String = If(Operacion Is Nothing = False, String.Format(" y el comprobante [{0}-{1}]", Operacion.FolioSerie, Operacion.FolioNumber), "")
                            MessageBox.Show(String.Format("Pago generado correctamente el Pago {0}.", mySer), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not lst Is Nothing AndAlso lst.Count > 0 AndAlso rec.TimbrarPago(lst, Operacion, pago) Then
                            Dim mySer As String = If(Operacion Is Nothing = False, String.Format(" y el comprobante [{0}-{1}]", Operacion.FolioSerie, Operacion.FolioNumber), "")
                            MessageBox.Show(String.Format("Pago generado correctamente el Pago {0}.", mySer), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show(If(ex.Message, ""))
                Finally
                End Try
            Else
                MsgBox("Timbrado Cancelado")
            End If

        End If
    End Sub


#End Region

#Region "Grid Invoices Options"


    ''' <summary>
    ''' Replaces TableAux with a new empty table of four String columns, so operation book and id
    ''' are held as text. It must run before AddFactAux, which appends to whatever table TableAux
    ''' holds.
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
    ''' Adds one row in the column order Folio, Serie, OperBookId, OperId. When TableAux has not
    ''' been created, the exception is caught inside and no row is added.
    ''' </summary>
    Public Sub AddFactAux(ByVal Comp As CLS_ComprobanteInfo)
        Try
            TableAux.Rows.Add(Comp.FolioNumber, Comp.FolioSeries, Comp.OperationBookId, Comp.OperationId)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sends payments to the project database. NumDoc and UUID are parallel comma lists matched by
    ''' position: NumDoc "10,11" with UUID "A," sends 10 and counts 11 as without UUID. A non-empty
    ''' RFC different from the company's selects the side "Proveedores", anything else "Clientes".
    ''' </summary>
    Public Sub Export2Zalrevik(ByVal NumDoc As String, UUID As String, RFC As String)

        Dim msg As String = ""
        Dim ttExistentes As Integer = 0
        Dim ttSinUUID As Integer = 0
        Dim strMsg As String
        Dim regs() As String
        Dim regs2() As String
        Dim compBal As New CLS_CompaniaBAL
        Dim compInfo As New CLS_CompaniaInfo

        Try

            Dim configBAL As New CLS_GeneralConfigBAL
            Dim configInfo As CLS_GeneralConfigInfo = configBAL.LoadGeneralConfiguracion

            compInfo = compBal.GetCompaniaInfo()

            If Not configInfo Is Nothing AndAlso configInfo.Id > 0 Then

                If configInfo.IdZalrevikProject > 0 Then
                    ' ConnectionString and IdZalrevikProject are instance fields, and every send
                    ' overwrites them.
                    IdZalrevikProject = configInfo.IdZalrevikProject

                    'ZALREVIK
                    Dim ServiceProxy As New CLS_LicenseServiceProxy
                    ServiceProxy.LicenseServiceActive()

                    Dim projInfo As CLS_ProjectInfo
                    Dim ProjectBal As New CLS_Project
                    ' The project is looked up in the local system first and fetched through the
                    ' license service proxy only when not found.
                    projInfo = ProjectBal.GetProjectFromSys(IdZalrevikProject)

                    If projInfo Is Nothing Then
                        projInfo = ServiceProxy.GetProject(IdZalrevikProject)
                    End If

                    ' The result is kept in the ConnectionString field and handed to every
                    ' Save_Pago call below.
                    ConnectionString = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase)

                    Dim cfdiClass As New CLS_Interface2Zalrevik

                    ' A project whose Id is zero or less ends the method without the summary
                    ' message.
                    If Not projInfo Is Nothing AndAlso projInfo.Id > 0 Then

                        If NumDoc.Contains(",") = True Then

                            regs2 = NumDoc.Split(",")
                            regs = UUID.Split(",")


                            strMsg = String.Format("¿Desea enviar al proyecto de zalrevik los [{0}] pagos seleccionados?", regs2.Length)

                            If MessageBox.Show(strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then

                                For n As Integer = 0 To regs2.Length - 1
                                    Try
                                        ' An empty UUID at that position, or a UUID list shorter
                                        ' than the key list (IndexOutOfRangeException), counts as
                                        ' without UUID. ttExistentes adds up the Integer returned
                                        ' by Save_Pago, so the summary reports what Save_Pago
                                        ' counted rather than the number of keys.
                                        If Not String.IsNullOrEmpty(regs(n)) Then

                                            ttExistentes += cfdiClass.Save_Pago(IIf(Not String.IsNullOrEmpty(RFC) AndAlso Not RFC = compInfo.Rfc, "Proveedores", "Clientes"), ConnectionString, regs2(n),
                                                                    regs(n))

                                        Else
                                            ttSinUUID += 1
                                        End If


                                    Catch ex As IndexOutOfRangeException
                                        ttSinUUID += 1
                                    End Try

                                Next
                            End If
                        Else
                            strMsg = "¿Desea enviar al proyecto de zalrevik el pago seleccionado?"

                            If MessageBox.Show(strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then

                                If Not String.IsNullOrEmpty(UUID) Then
                                    ttExistentes += cfdiClass.Save_Pago(IIf(Not String.IsNullOrEmpty(RFC) AndAlso Not RFC = compInfo.Rfc, "Proveedores", "Clientes"), ConnectionString, NumDoc,
                                    UUID)
                                Else
                                    ttSinUUID += 1
                                End If
                            End If
                        End If

                        If ttSinUUID > 0 Then
                            msg = String.Format("Se encontraron {0} pagos sin UUID los cuales no se enviaron.", ttSinUUID)
                        End If

                        ' Summary: for example 4 sent and 1 without UUID gives the count line
                        ' followed by the line about the 1 payment not sent.
                        MessageBox.Show(String.Format("{0} pagos enviados correctamente. {1}{2}", ttExistentes, vbNewLine, msg), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                Else
                    ' Caught by the handler at the end of this method and shown with the
                    ' VerifyExtraModulesConfiguration prefix. A configuration that is missing or
                    ' has Id 0 skips the whole send without any message.
                    Throw New Exception("No tiene configurado ningún proyecto de Zalrevik en la configuración general de Facturak.")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraModulesConfiguration: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Same as Export2Zalrevik, but each receipt is found by number and date and the UUID is read
    ''' from the receipt itself.
    ''' </summary>
    Public Sub Export2Zalrevik2(ByVal NumDoc As String, ByVal FechaAlta As Date)

        Dim msg As String = ""
        Dim ttExistentes As Integer = 0
        Dim ttSinUUID As Integer = 0
        Dim strMsg As String
        Dim regs() As String
        Dim compBal As New CLS_CompaniaBAL
        Dim compInfo As New CLS_CompaniaInfo
        Dim ComprobanteBAL As New CLS_ComprobanteBAL
        Dim cmp As New CLS_ComprobanteInfo
        Dim RecP As New CLS_RecepcionPagosBAL

        Try
            Dim configBAL As New CLS_GeneralConfigBAL
            Dim configInfo As CLS_GeneralConfigInfo = configBAL.LoadGeneralConfiguracion
            compInfo = compBal.GetCompaniaInfo()
            If Not configInfo Is Nothing AndAlso configInfo.Id > 0 Then
                If configInfo.IdZalrevikProject > 0 Then
                    IdZalrevikProject = configInfo.IdZalrevikProject
                    'ZALREVIK
                    Dim ServiceProxy As New CLS_LicenseServiceProxy
                    ServiceProxy.LicenseServiceActive()

                    Dim projInfo As CLS_ProjectInfo
                    Dim ProjectBal As New CLS_Project
                    projInfo = ProjectBal.GetProjectFromSys(IdZalrevikProject)

                    If projInfo Is Nothing Then
                        projInfo = ServiceProxy.GetProject(IdZalrevikProject)
                    End If

                    ConnectionString = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase)

                    Dim cfdiClass As New CLS_Interface2Zalrevik
                    If Not projInfo Is Nothing AndAlso projInfo.Id > 0 Then
                        If NumDoc.Contains(",") = True Then
                            regs = NumDoc.Split(",")
                            strMsg = String.Format("¿Desea enviar al proyecto de zalrevik los [{0}] pagos seleccionados?", regs.Length)
                            If MessageBox.Show(strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                                For n As Integer = 0 To regs.Length - 1
                                    Try
                                        ' Each key is resolved by number and date; the complement
                                        ' key from GetComplementoByNumDocP is sent instead of the
                                        ' selection key, and the side comes from the receipt's
                                        ' EmisorRFC: an issuer other than the company gives
                                        ' "Proveedores".
                                        cmp = ComprobanteBAL.GetComprobanteByNum_DocFecha(regs(n), FechaAlta)
                                        Dim DBId As Object = RecP.GetComplementoByNumDocP(CInt(regs(n)), cmp.ComprobanteBookId)
                                        If Not String.IsNullOrEmpty(cmp.UUID) Then
                                            ttExistentes += cfdiClass.Save_Pago(IIf(Not String.IsNullOrEmpty(CStr(cmp.EmisorRFC)) AndAlso cmp.EmisorRFC <> compInfo.Rfc, "Proveedores", "Clientes"), ConnectionString, DBId,
                                                                    cmp.UUID)
                                        Else
                                            ttSinUUID += 1
                                        End If
                                    Catch ex As IndexOutOfRangeException
                                        ttSinUUID += 1
                                    End Try
                                Next
                            End If
                        Else
                            strMsg = "¿Desea enviar al proyecto de zalrevik el pago seleccionado?"
                            If MessageBox.Show(strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                                cmp = ComprobanteBAL.GetComprobanteByNum_DocFecha(NumDoc, FechaAlta)
                                Dim DBId As Object = RecP.GetComplementoByNumDocP(CInt(NumDoc), cmp.ComprobanteBookId)
                                If Not String.IsNullOrEmpty(cmp.UUID) Then
                                    ttExistentes += cfdiClass.Save_Pago(IIf(Not String.IsNullOrEmpty(CStr(cmp.EmisorRFC)) AndAlso cmp.EmisorRFC <> compInfo.Rfc, "Proveedores", "Clientes"), ConnectionString, DBId,
                                    cmp.UUID)
                                Else
                                    ttSinUUID += 1
                                End If
                            End If
                        End If

                        If ttSinUUID > 0 Then
                            msg = String.Format("Se encontraron {0} pagos sin UUID los cuales no se enviaron.", ttSinUUID)
                        End If

                        MessageBox.Show(String.Format("{0} pagos enviados correctamente. {1}{2}", ttExistentes, vbNewLine, msg), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                Else
                    Throw New Exception("No tiene configurado ningún proyecto de Zalrevik en la configuración general de Facturak.")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Shows the XML of a received payment. The book named "eFact_ReceivedCFD" is read through a
    ''' CLS_Book on the system connection string, and the receipt is found by that book's id and the
    ''' key, both passed as text.
    ''' </summary>
    Public Sub ViewXMLREC(ByVal idRet As String)
        If idRet.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de un Pago para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim id As Object = Integer.Parse(idRet)
        If id > 0 Then

            Dim d As New CLS_RecepcionPagosDAO
            Dim cmp As New CLS_ComprobanteBAL

            Dim oBookBal As New CLS_Book With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}

            Dim oBook As CLS_BookInfo = oBookBal.GetBook("eFact_ReceivedCFD")
            Dim oComp As New CLS_ComprobanteInfo

            Dim HeaderTableName As String = oBook.HeaderTableName
            Dim BOOKID As Integer = oBook.Id
            oComp = cmp.GetComprobanteByBookIdNum_Doc(CStr(id), CStr(BOOKID))

            If Not oComp Is Nothing AndAlso Not String.IsNullOrEmpty(oComp.CFDXML) Then
                Using frm As New xFEC750010(oComp)
                    frm.ShowDialog()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the first Export2XML but calls ExportToXMLRECPAG for each key; results are not
    ''' checked, so the closing message claims success for every key that did not throw.
    ''' </summary>
    Public Sub Export2XMLRECPAG(ByVal idRet As String)
        If MessageBox.Show("¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            Dim Dialogo As New FolderBrowserDialog
            If Dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim strPath As String = Dialogo.SelectedPath
            Dim regs As Integer()

            If idRet.Contains(",") = True Then
                Dim arr() As String
                arr = idRet.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next
            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idRet)
            End If

            Dim RB As New CLS_ReportBAL
            Dim RecP2 As New CLS_RecepcionPagosBAL

            For n2 As Integer = 0 To regs.Length - 1
                RecP2.ExportToXMLRECPAG(regs(n2), strPath)
            Next

            MessageBox.Show("Archivo(s) xml guardado(s) correctamente en: " & strPath, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Preview of a received payment, found in the received book. An unstamped receipt only gets a
    ''' warning. When the receipt's operation has an attachment named in the PDFFile field, that PDF
    ''' is shown; otherwise the report preview is built from the complement key.
    ''' </summary>
    Public Sub ViewReportRECPAG(ByVal idPAG As Integer)

        Dim compBal As New CLS_CompaniaBAL
        Dim compInfo As New CLS_CompaniaInfo
        Dim cmp As New CLS_ComprobanteInfo
        Dim comprobanteBal As New CLS_ComprobanteBAL
        Dim pBal As New CLS_RecepcionPagosBAL

        Dim ids As ArrayList
        ids = New ArrayList
        ids.Add(idPAG)


        Dim oBookBal As New CLS_Book With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}

        Dim oBook As CLS_BookInfo = oBookBal.GetBook("eFact_ReceivedCFD")


        Dim HeaderTableName As String = oBook.HeaderTableName
        Dim BOOKID As Integer = oBook.Id

        cmp = comprobanteBal.GetComprobanteByBookIdNum_Doc(CStr(idPAG), CStr(BOOKID))

        If String.IsNullOrEmpty(cmp.UUID) Then
            MessageBox.Show(String.Format("El Pago Seleccionado no esta Timbrado.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        Dim DB_ID As Object = pBal.GetComplementoByNumDocP(idPAG, cmp.ComprobanteBookId)

        compInfo = compBal.GetCompaniaInfo()
        If cmp.ReceptorRfc = compInfo.Rfc Then
            cmp.FolioSeries = "RECPAG"
        End If

        Dim filefieldbal As New CLS_FileFieldAttachmentBAL
        ' The attachment is looked up by operation book, "E", operation id and the field
        ' "PDFFile"; a blank name selects the report preview.
        If filefieldbal.GetFileName(cmp.OperationBookId, "E", cmp.OperationId, "PDFFile").Trim = "" Then
            CLS_FacturaPreview.ShowPreviewSelector(cmp, DB_ID)
        Else
            CLS_FacturaPreview.ShowPreviewPDF(cmp, False)
        End If

    End Sub

    ''' <summary>
    ''' Exports received payments as PDF. A receipt addressed to the company that has a stored PDF
    ''' attachment is copied as is; other stamped receipts are rendered from the template with the
    ''' DataSet built by GetReportDataSource. Unstamped receipts count as not saved.
    ''' </summary>
    Public Sub Export2PDFRECPAG(ByVal idPAG As String)

        If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim Report As ReportDocument
            Dim regs As Integer()
            Report = New ReportDocument

            Dim DestOpt As DiskFileDestinationOptions = Nothing
            Dim FolderDialog As New FolderBrowserDialog
            If FolderDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim strPath As String = FolderDialog.SelectedPath
            Dim compBal As New CLS_CompaniaBAL
            Dim compInfo As New CLS_CompaniaInfo
            Dim ids As ArrayList

            Dim conP As Integer = 0
            Dim okP As Integer = 0

            Dim rutaPDF As String = String.Empty


            If idPAG.Contains(",") = True Then
                Dim arr() As String
                arr = idPAG.Split(",")
                ReDim regs(arr.Length - 1)
                For n As Integer = 0 To arr.Length - 1
                    regs(n) = Integer.Parse(arr(n))
                Next
            Else
                ReDim regs(0)
                regs(0) = Integer.Parse(idPAG)
            End If

            Dim componentInfo As New CLS_ComprobanteInfo
            Dim comprobanteBal As New CLS_ComprobanteBAL
            Dim recepcionP As New CLS_RecepcionPagosBAL
            Dim pago As New CLS_Pago

            For n2 As Integer = 0 To regs.Length - 1
                ids = New ArrayList

                ' The received book is looked up again on every pass of the loop.
                Dim oBookBal As New CLS_Book With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}

                Dim oBook As CLS_BookInfo = oBookBal.GetBook("eFact_ReceivedCFD")


                Dim HeaderTableName As String = oBook.HeaderTableName
                Dim BOOKID As Integer = oBook.Id

                componentInfo = comprobanteBal.GetComprobanteByBookIdNum_Doc(CStr(regs(n2)), CStr(BOOKID))
                If String.IsNullOrEmpty(componentInfo.UUID) Then
                    conP = conP + 1
                Else

                    Dim DBId As Object = recepcionP.GetComplementoByNumDocP(regs(n2), componentInfo.ComprobanteBookId)

                    compInfo = compBal.GetCompaniaInfo()
                    ' FolioSeries is changed before any file name is built, so both the attachment
                    ' copy and the rendered file are named from the changed object.
                    If componentInfo.ReceptorRfc = compInfo.Rfc Then
                        componentInfo.FolioSeries = "RECPAG"
                    End If

                    If componentInfo.ReceptorRfc = compInfo.Rfc Then
                        Dim filefieldbal As New CLS_FileFieldAttachmentBAL
                        Dim archivo As String = filefieldbal.GetFileName(componentInfo.OperationBookId, "E", componentInfo.OperationId, "PDFFile")
                        ' An attachment name without stored data adds to neither count, and
                        ' Continue For still skips rendering for that key.
                        If Not String.IsNullOrEmpty(archivo) Then
                            Dim DBFormatData As Byte() = filefieldbal.GetFileData(componentInfo.OperationBookId, "E", componentInfo.OperationId, "PDFFile")
                            If Not DBFormatData Is Nothing Then
                                Dim FileNamePDF As String
                                FileNamePDF = String.Format("{0}.pdf", comprobanteBal.GetComprobanteOutputFileName(componentInfo))
                                CLS_FileAccess.WriteFile(String.Format("{0}\{1}", strPath, FileNamePDF), DBFormatData)
                                okP = okP + 1
                            End If

                            Continue For
                        End If
                    End If

                    Try
                        Dim customPrintRuleInfo As CLS_PrintTemplateInfo
                        Dim serieBAL As New CLS_SerieBAL
                        Dim serieInfo As CLS_SerieInfo
                        Dim tipoInfo As CLS_TipoComprobanteInfo

                        customPrintRuleInfo = comprobanteBal.GetComprobantePrintRule(componentInfo)
                        serieInfo = serieBAL.GetSeriesBySerie(componentInfo.FolioSeries)

                        Dim tipoBal As New CLS_TipoComprobanteBAL
                        tipoInfo = tipoBal.GetTipoComprobante(componentInfo.OperationType)

                        Dim rptTypeStr As String = ""
                        If Not tipoInfo Is Nothing Then
                            rptTypeStr = tipoInfo.ReportType
                        End If

                        If Not customPrintRuleInfo Is Nothing Then
                            rptTypeStr = customPrintRuleInfo.ReportType
                        End If

                        Dim comprbobanteBAL As New CLS_ComprobanteBAL
                        Dim dataSource As DataSet = comprbobanteBAL.GetReportDataSource(componentInfo, serieInfo)

                        Dim rptName As String = ""
                        Dim fileName As String
                        Dim prms As Hashtable

                        If Not customPrintRuleInfo Is Nothing Then
                            Dim customPrintRuleBal As CLS_PrintTemplateBAL
                            customPrintRuleBal = New CLS_PrintTemplateBAL

                            rptName = String.Concat(gSystemConfig.TempDirectory, customPrintRuleBal.LookForRPTPublished(customPrintRuleInfo))

                        Else

                            rptName = String.Concat(gSystemConfig.TempDirectory, comprbobanteBAL.LookForRPTPublished(componentInfo))
                        End If

                        fileName = ""

                        ' Unlike the other PDF exports, missing values are saved here rather than
                        ' only warned about; dataSource was built before this save.
                        If comprbobanteBAL.FaltanValoresEnComprobante(componentInfo) Then
                            comprobanteBal.Save(componentInfo, Date.MinValue)
                        End If

                        prms = New Hashtable
                        prms.Add("@NUM_DOC", DBId)

                        ' Report.Load replaces the template in the same ReportDocument on each
                        ' pass, and SetDataSource feeds it the DataSet built above.
                        Report.Load(rptName)

                        Report.SetDataSource(dataSource)

                        comprobanteBal.LoadQRCodeParameters(Report, componentInfo)

                        If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                            fileName = String.Format("{0}.PDF", comprbobanteBAL.GetComprobanteOutputFileName(componentInfo))
                        Else
                            fileName = String.Format("{0}{1}.PDF", componentInfo.FolioSeries, componentInfo.FolioNumber)
                        End If

                        DestOpt = New DiskFileDestinationOptions

                        DestOpt.DiskFileName = String.Format("{0}\{1}", strPath, fileName)

                        Report.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                        Report.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                        Report.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                        Report.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat

                        Report.ExportOptions.DestinationOptions = DestOpt

                        Report.Export()

                        DestOpt = Nothing

                        okP = okP + 1
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Exportar a PDF {0}", ex.Message))
                    End Try
                End If
            Next
            Report.Dispose()
            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en " & strPath & ": " & CStr(okP) & vbNewLine & " Archivo(s) PDF no guardado(s): " & CStr(conP), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Same as Export2Zalrevik2, but receipts are found in the received book.
    ''' </summary>
    Public Sub Export2ZalrevikRECPAG(ByVal NumDoc As String)

        Dim msg As String = ""
        Dim ttExistentes As Integer = 0
        Dim ttSinUUID As Integer = 0
        Dim strMsg As String
        Dim regs() As String
        Dim compBal As New CLS_CompaniaBAL
        Dim compInfo As New CLS_CompaniaInfo
        Dim ComprobanteBAL As New CLS_ComprobanteBAL
        Dim cmp As New CLS_ComprobanteInfo
        Dim RecP As New CLS_RecepcionPagosBAL

        Try

            Dim configBAL As New CLS_GeneralConfigBAL
            Dim configInfo As CLS_GeneralConfigInfo = configBAL.LoadGeneralConfiguracion

            compInfo = compBal.GetCompaniaInfo()

            If Not configInfo Is Nothing AndAlso configInfo.Id > 0 Then

                If configInfo.IdZalrevikProject > 0 Then
                    IdZalrevikProject = configInfo.IdZalrevikProject

                    'ZALREVIK
                    Dim ServiceProxy As New CLS_LicenseServiceProxy
                    ServiceProxy.LicenseServiceActive()

                    Dim projInfo As CLS_ProjectInfo
                    Dim ProjectBal As New CLS_Project
                    projInfo = ProjectBal.GetProjectFromSys(IdZalrevikProject)

                    If projInfo Is Nothing Then
                        projInfo = ServiceProxy.GetProject(IdZalrevikProject)
                    End If

                    ConnectionString = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase)

                    ' The received book is read once before the loop; its id locates every receipt
                    ' below.
                    Dim oBookBal As New CLS_Book

                    Dim oBook As CLS_BookInfo = oBookBal.GetBook("eFact_ReceivedCFD")

                    Dim HeaderTableName As String = oBook.HeaderTableName
                    Dim BOOKID As Integer = oBook.Id

                    Dim cfdiClass As New CLS_Interface2Zalrevik

                    If Not projInfo Is Nothing AndAlso projInfo.Id > 0 Then

                        If NumDoc.Contains(",") = True Then

                            regs = NumDoc.Split(",")
                            strMsg = String.Format("¿Desea enviar al proyecto de zalrevik los [{0}] pagos seleccionados?", regs.Length)

                            If MessageBox.Show(strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then

                                For n As Integer = 0 To regs.Length - 1
                                    Try
                                        ' Keys resolve in the received book by id; the complement
                                        ' key, the EmisorRFC side rule and the per-key
                                        ' IndexOutOfRangeException handling mirror
                                        ' Export2Zalrevik2.
                                        cmp = ComprobanteBAL.GetComprobanteByBookIdNum_Doc(regs(n), CStr(BOOKID))
                                        Dim DBId As Object = RecP.GetComplementoByNumDocP(CInt(regs(n)), cmp.ComprobanteBookId)
                                        If Not String.IsNullOrEmpty(cmp.UUID) Then
                                            ttExistentes += cfdiClass.Save_Pago(IIf(Not String.IsNullOrEmpty(CStr(cmp.EmisorRFC)) AndAlso cmp.EmisorRFC <> compInfo.Rfc, "Proveedores", "Clientes"), ConnectionString, DBId,
                                                                    cmp.UUID)

                                        Else
                                            ttSinUUID += 1
                                        End If


                                    Catch ex As IndexOutOfRangeException
                                        ttSinUUID += 1
                                    End Try

                                Next
                            End If
                        Else
                            strMsg = "¿Desea enviar al proyecto de zalrevik el pago seleccionado?"

                            If MessageBox.Show(strMsg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                                cmp = ComprobanteBAL.GetComprobanteByBookIdNum_Doc(NumDoc, CStr(BOOKID))
                                Dim DBId As Object = RecP.GetComplementoByNumDocP(CInt(NumDoc), cmp.ComprobanteBookId)
                                If Not String.IsNullOrEmpty(cmp.UUID) Then
                                    ttExistentes += cfdiClass.Save_Pago(IIf(Not String.IsNullOrEmpty(CStr(cmp.EmisorRFC)) AndAlso cmp.EmisorRFC <> compInfo.Rfc, "Proveedores", "Clientes"), ConnectionString, DBId,
                                    cmp.UUID)
                                Else
                                    ttSinUUID += 1
                                End If
                            End If
                        End If

                        If ttSinUUID > 0 Then
                            msg = String.Format("Se encontraron {0} pagos sin UUID los cuales no se enviaron.", ttSinUUID)
                        End If

                        MessageBox.Show(String.Format("{0} pagos enviados correctamente. {1}{2}", ttExistentes, vbNewLine, msg), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                Else
                    Throw New Exception("No tiene configurado ningún proyecto de Zalrevik en la configuración general de Facturak.")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyExtraModulesConfiguration: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
