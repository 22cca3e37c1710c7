' Drives the actions of an invoice grid screen. Nearly every public method reads num_doc, BookId
' and FolioSeries from the rows checked in a GridCheckMarksSelection and reloads each full record
' through CLS_ComprobanteBAL.GetComprobante. It then previews, mails, copies, schedules, cancels,
' exports or prints that record, and reports to the user through message boxes. The senders share
' one report-type choice (operation type first, then print rule), and the cancel paths ask the SAT
' for the status before opening the reason form. The three ValidarContraElSAT methods take the
' amount from the stored XML of received invoices, apply the SAT answer to the cancelled flags and
' pass the result on to Zalrevik. State is shared through the globals gSystemConfig and CONFIG,
' which several methods rewrite, and through the Shared m_ErrorMessage; ChangeConfig99Connection,
' which VerFormato calls once per module, rewrites the CONFIG connection strings.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
''' <summary>
''' The class has no instance fields, so one instance per screen or one per call behaves the same;
''' the only class-level state is the Shared text behind ErrorMessage.
''' </summary>
Public Class CLS_Invoices

    ''' <summary>
    ''' Shared, so every instance reads and writes the same text. A message stored by
    ''' SendByMailSelectorRequestForCancellation through one instance shows through ErrorMessage on
    ''' any other, and the next failure overwrites it. Nothing in this class resets it after a
    ''' success, so a caller should read it only after a 0 result.
    ''' </summary>
    Public Shared m_ErrorMessage As String

    Public Property ErrorMessage As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal Value As String)
            m_ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' The numeric values 0 to 3 are also the keys VerFormato looks up in its ProjectsIds
    ''' dictionary: Zalrevik uses key 0, AuditaNet 1, ValidaNet 2 and Facturak 3. Renumbering the
    ''' members changes which project connection each module is searched with.
    ''' </summary>
    Enum eCFDModules
        Zalrevik = 0
        AuditaNet
        ValidaNet
        Facturak
    End Enum


    ''' <summary>
    ''' Opens the preview for the first checked row only. Unlike PrintPreview, it does not stop on a
    ''' multi-row selection and does not save missing values first. An empty selection leaves
    ''' through Exit Try, which jumps past Return True to End Function, so the result is False.
    ''' </summary>
    Public Function PrintPreview33(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try
            ' These globals are process-wide, so the values set here stay in force for later
            ' calls; ExportPDF, ExportWord and PrintPDF build their template paths from
            ' gSystemConfig.TempDirectory. ApplicationDirectory comes from the executable's folder
            ' but TempDirectory comes from the current working directory, so the two differ
            ' whenever the process started in another folder.
            gSystemConfig.ModuleName = "eFact"
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
            gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    ' The row object is cast to DataRowView, so the grid has to be bound to data
                    ' that has num_doc, BookId and FolioSeries columns. A missing column, or a
                    ' DBNull in num_doc or BookId, throws during the implicit Integer conversion.
                    ' The Catch reports it and clears the checks.
                    Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                    Dim TempFacturasBAL As New CLS_ComprobanteBAL
                    Dim TempInvoiceInfo As New CLS_ComprobanteInfo

                    ' Only the key fields are set; the object GetComprobante returns replaces this
                    ' local, so every later step works on what the BAL loaded.
                    TempInvoiceInfo.Id = TempComprobanteId
                    TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                    TempInvoiceInfo.FolioSeries = TempFolioSeries

                    TempInvoiceInfo = TempFacturasBAL.GetComprobante(TempInvoiceInfo)

                    CLS_FacturaPreview.ShowPreviewSelector(TempInvoiceInfo, FormsWindowState.Normal)
                End If
            End If
            Return True

        Catch ex As Exception
            ' Shows the raw message, clears the checks so the user starts again, and gives False.
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Previews a single invoice from the grid. Zero rows shows a message; more than one row shows
    ''' a warning and clears the checks. Both cases leave through Exit Try past Return True, so the
    ''' result is False. With one row, the invoice is loaded and saved first if
    ''' FaltanValoresEnComprobante reports gaps; the preview selector then opens and the result is
    ''' True.
    ''' </summary>
    Public Function PrintPreview(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try
            ' The same global setup as PrintPreview33. It runs before the selection is checked, so
            ' it takes effect even when nothing is selected.
            gSystemConfig.ModuleName = "eFact"
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
            gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try
            Else
                ' Validamos que solo se escoga una factura.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}" &
                                                  "Debe seleccionar únicamente una factura a visualizar.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf),
                                                  "Aviso",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The checks are cleared so the user picks a single invoice again.
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try
                Else

                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim TempFacturasBAL As New CLS_ComprobanteBAL
                        Dim TempInvoiceInfo As New CLS_ComprobanteInfo

                        TempInvoiceInfo.Id = TempComprobanteId
                        TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                        TempInvoiceInfo.FolioSeries = TempFolioSeries

                        TempInvoiceInfo = TempFacturasBAL.GetComprobante(TempInvoiceInfo)
                        ' When the BAL reports missing values, the record is written back before
                        ' the preview opens, with DateTime.MinValue as the date argument.
                        ' ExportPDF (emitted invoices only) and PrintPDF run the same
                        ' check-then-save pair. PrintPreview33, the DataRow overload and
                        ' ExportWord do not.
                        If TempFacturasBAL.FaltanValoresEnComprobante(TempInvoiceInfo) Then
                            TempFacturasBAL.Save(TempInvoiceInfo, DateTime.MinValue)
                        End If

                        CLS_FacturaPreview.ShowPreviewSelector(TempInvoiceInfo, FormsWindowState.Normal)
                    End If
                End If
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Overload for a caller that already holds a DataRow. Nothing gives True without a message.
    ''' The row is read by column name directly, there is no missing-value save, and there is no
    ''' selection to clear on error.
    ''' </summary>
    Public Function PrintPreview(ByVal InvoiceRow As DataRow) As Boolean

        Try
            If InvoiceRow Is Nothing Then
                Return True
            End If

            ' The DataRow indexer returns Object, and the implicit conversion to Integer throws
            ' for DBNull or non-numeric text. The Catch turns that into a message and False.
            Dim TempComprobanteId As Integer = InvoiceRow("num_doc")
            Dim TempComprobanteBookId As Integer = InvoiceRow("BookId")
            Dim TempFolioSeries As String = InvoiceRow("FolioSeries").ToString()

            Dim TempFacturasBAL As New CLS_ComprobanteBAL
            Dim TempInvoiceInfo As New CLS_ComprobanteInfo

            TempInvoiceInfo.Id = TempComprobanteId
            TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
            TempInvoiceInfo.FolioSeries = TempFolioSeries

            TempInvoiceInfo = TempFacturasBAL.GetComprobante(TempInvoiceInfo)

            CLS_FacturaPreview.ShowPreviewSelector(TempInvoiceInfo, FormsWindowState.Normal)
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Mails every checked invoice after one Yes/No question, calling SendByMailSelector for each
    ''' row. With IsRefact True the progress control is never touched, not even in Finally. An empty
    ''' selection returns False at once, and answering No reaches Return True with nothing sent.
    ''' Finally clears the checks on every exit.
    ''' </summary>
    Public Function ReSendByEmail(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl, Optional ByVal IsRefact As Boolean = False) As Boolean
        ' Declared outside the loop, so afterwards it holds only the last row's result, and that
        ' value alone picks the closing message. Example: three rows returning 1, 0, 1 show the
        ' success message; 1, 1, 0 show the error message. Each row's own result still decides
        ' that row's IsSent flag.
        Dim ResultadoEnvio As Integer
        Try

            Dim MyInvoiceBAL As New CLS_ComprobanteBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Reenviar.")
                Return False
            Else

                ' The question shows SelectedCount, e.g. "¿Desea enviar la(s) [3] factura(s)
                ' seleccionada(s)?" for three checked rows.
                If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    If IsRefact = False Then
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        ' MaxValue is the row count and PerformStep runs once per row, so the bar
                        ' reaches its end as the last row finishes.
                        XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                        ' DoEvents lets the progress control repaint during this synchronous loop.
                        ' It also handles any other pending window messages, so clicks on the form
                        ' are processed while rows are still being sent.
                        Application.DoEvents()
                    End If

                    For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()
                        ' The Email column is read from the grid and assigned after
                        ' GetComprobante, so the address in the row replaces the one loaded with
                        ' the record. Assigning it before the reload would lose it.
                        Dim TempEmail As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("Email").ToString()

                        Dim TempInvoiceInfo As New CLS_ComprobanteInfo
                        TempInvoiceInfo.Id = TempComprobanteId
                        TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                        TempInvoiceInfo.FolioSeries = TempFolioSeries
                        TempInvoiceInfo = MyInvoiceBAL.GetComprobante(TempInvoiceInfo)
                        TempInvoiceInfo.Email = TempEmail

                        ' SendByMailSelector rethrows failures, so the first failing row ends the
                        ' loop in the Catch. Rows sent before it keep IsSent = 1, and Finally
                        ' still hides the progress and clears the checks.
                        ResultadoEnvio = SendByMailSelector(TempInvoiceInfo)
                        If ResultadoEnvio > 0 Then
                            ' Sets the IsSent column of the bound row; nothing in this method
                            ' writes that value back to the database.
                            CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("IsSent") = 1
                        End If

                        If IsRefact = False Then
                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        End If
                    Next
                    If IsRefact = False Then
                        XtraProgressControl1.Visible = False
                    End If
                    If ResultadoEnvio > 0 Then
                        MessageBox.Show("Proceso de envío terminado correctamente.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Proceso de envío con errores.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Finally runs on every exit, including the early Return False for an empty selection
            ' and the Return True after a No answer, so the checks are cleared in all cases.
            If IsRefact = False Then
                XtraProgressControl1.Visible = False
            End If
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Function

    ''' <summary>
    ''' Picks the report engine the same way SendByMailSelector does, but handles a failure itself
    ''' by asking whether to continue. With either answer the function ends without a Return, so the
    ''' caller gets 0, the Integer default; the answer does not change the result.
    ''' </summary>
    Public Function SendAcuseByMailSelector(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim TempComprobantesBAL As New CLS_ComprobanteBAL
            ' The print rule is fetched first because its ReportType, when not empty, overrides
            ' the one from the operation type below.
            Dim TempPrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobantesBAL.GetComprobantePrintRule(ComprobanteInfo)

            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempTipoComprobanteInfo2 As CLS_TipoComprobanteInfo
            TempTipoComprobanteInfo2 = TempTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

            ' Buscamos el reporte
            ' ------------------------------------
            Dim TipoDeReporte As String = ""
            ' The operation type's ReportType is taken first, and the print rule's overwrites it
            ' when non-empty. Example: an operation type of "Rpt" with a rule of "X" ends as "X"
            ' and takes the XtraReportFactura branch. An empty rule keeps "Rpt" and takes the Rpt
            ' branch, as "rpt" would, because String.Compare is told to ignore case.
            If TempTipoComprobanteInfo2 IsNot Nothing AndAlso Not String.IsNullOrEmpty(TempTipoComprobanteInfo2.ReportType) Then
                TipoDeReporte = TempTipoComprobanteInfo2.ReportType
            End If
            If TempPrintTemplateInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(TempPrintTemplateInfo.ReportType) Then
                TipoDeReporte = TempPrintTemplateInfo.ReportType
            End If
            If String.Compare(TipoDeReporte, "Rpt", True) = 0 Then

                ' The Rpt branch needs the client configuration from the Estuder layer, loaded
                ' fresh on each call. It passes that configuration, with the print rule, to
                ' SendByMail.
                Dim TempEstuderConfigurationInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
                Dim ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                TempEstuderConfigurationInfo = ClientConfiguration.GetConfig
                Return TempComprobantesBAL.SendByMail(ComprobanteInfo, TempEstuderConfigurationInfo, TempPrintTemplateInfo)

            Else
                ' Every other value, including the empty string left when neither source has a
                ' ReportType, goes to SendByMailEx with a new XtraReportFactura instance.
                Return TempComprobantesBAL.SendByMailEx(ComprobanteInfo, New XtraReportFactura, TempPrintTemplateInfo)

            End If
        Catch ex As Exception
            If MessageBox.Show(String.Format("Se produjo un problema en el envio de la factura [{0}]. ¿Desea continuar?{1}{2}", ComprobanteInfo.FolioNumber, vbCrLf, ex.Message), "Seleccione una opcion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the BAL's send result, which ReSendByEmail counts as sent when it is above 0. A
    ''' failure is rethrown as a new Exception carrying only the message text, so the caller sees
    ''' neither the original exception type nor its stack trace.
    ''' </summary>
    Public Function SendByMailSelector(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim TempComprobantesBAL As New CLS_ComprobanteBAL
            Dim TempPrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobantesBAL.GetComprobantePrintRule(ComprobanteInfo)

            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempTipoComprobanteInfo2 As CLS_TipoComprobanteInfo
            TempTipoComprobanteInfo2 = TempTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

            ' Buscamos el reporte
            ' ------------------------------------
            Dim TipoDeReporte As String = ""
            ' The same choice as in SendAcuseByMailSelector: the print rule's ReportType overrides
            ' the operation type's, and only a case-insensitive "Rpt" selects SendByMail.
            If TempTipoComprobanteInfo2 IsNot Nothing AndAlso Not String.IsNullOrEmpty(TempTipoComprobanteInfo2.ReportType) Then
                TipoDeReporte = TempTipoComprobanteInfo2.ReportType
            End If
            If TempPrintTemplateInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(TempPrintTemplateInfo.ReportType) Then
                TipoDeReporte = TempPrintTemplateInfo.ReportType
            End If
            If String.Compare(TipoDeReporte, "Rpt", True) = 0 Then

                Dim TempEstuderConfigurationInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
                Dim ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                TempEstuderConfigurationInfo = ClientConfiguration.GetConfig
                Return TempComprobantesBAL.SendByMail(ComprobanteInfo, TempEstuderConfigurationInfo, TempPrintTemplateInfo)

            Else
                Return TempComprobantesBAL.SendByMailEx(ComprobanteInfo, New XtraReportFactura, TempPrintTemplateInfo)

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Variant for cancellation requests. The BAL is created with EsSolicitudCancelacion set. A
    ''' failure is not thrown; it is stored in the Shared ErrorMessage with a result of 0, so a
    ''' caller tests for 0 and then reads ErrorMessage.
    ''' </summary>
    Public Function SendByMailSelectorRequestForCancellation(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            ' The flag is set in the object initializer, before GetComprobantePrintRule and the
            ' send calls run on this same instance, so every call below sees it.
            Dim TempComprobantesBAL As New CLS_ComprobanteBAL With {.EsSolicitudCancelacion = True}
            Dim TempPrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobantesBAL.GetComprobantePrintRule(ComprobanteInfo)

            Dim TempTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TempTipoComprobanteInfo2 As CLS_TipoComprobanteInfo
            TempTipoComprobanteInfo2 = TempTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

            ' Buscamos el reporte
            ' ------------------------------------
            Dim TipoDeReporte As String = ""
            If TempTipoComprobanteInfo2 IsNot Nothing AndAlso Not String.IsNullOrEmpty(TempTipoComprobanteInfo2.ReportType) Then
                TipoDeReporte = TempTipoComprobanteInfo2.ReportType
            End If
            If TempPrintTemplateInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(TempPrintTemplateInfo.ReportType) Then
                TipoDeReporte = TempPrintTemplateInfo.ReportType
            End If
            ' The same report-type choice as the other two senders; only the BAL flag and the
            ' error handling differ.
            If String.Compare(TipoDeReporte, "Rpt", True) = 0 Then

                Dim TempEstuderConfigurationInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
                Dim ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                TempEstuderConfigurationInfo = ClientConfiguration.GetConfig
                Return TempComprobantesBAL.SendByMail(ComprobanteInfo, TempEstuderConfigurationInfo, TempPrintTemplateInfo)

            Else
                Return TempComprobantesBAL.SendByMailEx(ComprobanteInfo, New XtraReportFactura, TempPrintTemplateInfo)

            End If
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Copies each checked invoice into a new operation through
    ''' CopyAndCreateOperationFromComprobante, using one new BAL and one progress step per row. The
    ''' closing message points the user to the pending-invoices option to find the copies. A failure
    ''' on any row shows its message and ends the run with False, and nothing here undoes the copies
    ''' made before it. An empty selection gives False through Exit Try.
    ''' </summary>
    Public Function CopyOperation(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl) As Boolean
        Dim TempFacturasBAL As CLS_ComprobanteBAL
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Copiar.")
                Exit Try
            Else

                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                        ' Only this method trims FolioSeries before passing it on; the other
                        ' methods pass the column text as read.
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString().Trim()

                        TempFacturasBAL = New CLS_ComprobanteBAL
                        TempFacturasBAL.CopyAndCreateOperationFromComprobante(TempComprobanteId, TempComprobanteBookId, TempFolioSeries)
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    ' Hidden here and again in Finally, so the control disappears whether the loop
                    ' ends normally or through an exception.
                    XtraProgressControl1.Visible = False

                    MessageBox.Show("Prefacturas copiadas y generadas correctamente. Puede verificarlas en la opción Facturas pendientes por emitir.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
            Return False
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Function

    ''' <summary>
    ''' Returns the id the BAL gives for the new copy. On an exception the message is shown and the
    ''' function reaches End Function with no Return, so the caller gets 0 and can test for it. No
    ''' progress control or grid selection is involved.
    ''' </summary>
    Public Function CopyOperationRefacturacion(ByVal SelectedCount As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal Serie As String, ByVal TipoRelacion As String, ByVal UUIDRelacionado As String, ByVal FHAFacturaOriginalRefact As DateTime) As Integer
        Dim TempFacturasBAL As CLS_ComprobanteBAL
        Dim ComprobanteIdResult As Integer = 0
        Try
            TempFacturasBAL = New CLS_ComprobanteBAL
            ComprobanteIdResult = TempFacturasBAL.CopyAndCreateOperationFromComprobanteRefacturacion(ComprobanteId, ComprobanteBookId, Serie, "04", UUIDRelacionado, FHAFacturaOriginalRefact)
            Return ComprobanteIdResult

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Schedules each checked invoice through SendOperationToFacturasFijas with a single date. An
    ''' empty selection gives False through Exit Try. A failure on any row ends the run with False,
    ''' after the rows before it have been sent. Finally hides the progress and clears the checks on
    ''' every exit.
    ''' </summary>
    Public Function SendInvoiceToFacturasFijas(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl) As Boolean
        Dim TempFacturasBAL As CLS_ComprobanteBAL

        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
                Exit Try
            End If

            ' The date is asked once, before the progress control appears, and the same value is
            ' passed for every row.
            Dim Fecha As DateTime = CLS_OpenCommonDialogs.PerformDateParameterDialog("Seleccione la fecha de programación de la factura.", "Fecha:")

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                XtraProgressControl1.Visible = True
                XtraProgressControl1.BringToFront()
                XtraProgressControl1.Reset()
                XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                Application.DoEvents()

                For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                    Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                    Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()

                    TempFacturasBAL = New CLS_ComprobanteBAL
                    ' The last argument is an empty string for every row.
                    TempFacturasBAL.SendOperationToFacturasFijas(TempComprobanteId, TempComprobanteBookId, TempFolioSeries, Fecha, "")
                    XtraProgressControl1.PerformStep()
                    Application.DoEvents()
                Next
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
            Return False
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Function

    ''' <summary>
    ''' Pre-invoice variant. It reads the NUM_DOC and Serie columns instead of num_doc and
    ''' FolioSeries, calls SendOperationToFacturasFijas2 and shows no progress. An empty selection
    ''' gives False through Exit Try, and Finally clears the checks.
    ''' </summary>
    Public Function SendPreFacToFacturasFijas(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Dim TempFacturasBAL As CLS_ComprobanteBAL

        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
                Exit Try
            End If

            Dim Fecha As DateTime = CLS_OpenCommonDialogs.PerformDateParameterDialog("Seleccione la fecha de programación de la factura.", "Fecha:")

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("NUM_DOC")
                    Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                    Dim TempSerie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("Serie").ToString()

                    TempFacturasBAL = New CLS_ComprobanteBAL
                    TempFacturasBAL.SendOperationToFacturasFijas2(TempComprobanteId, TempComprobanteBookId, TempSerie, Fecha, "")
                Next
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
            Return False
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Function

    ''' <summary>
    ''' Creates a BAL only to read CanceloDocumento. In this class,
    ''' CLS_ComprobanteBAL.SetCanceloDocumento is called in Cancel (for an invoice already cancelled
    ''' both in the system and at the SAT) and in CancelarFacturaImportada.
    ''' </summary>
    Public Function GetSeCancelo() As Boolean
        Dim TempFacturasBAL As New CLS_ComprobanteBAL
        Return TempFacturasBAL.CanceloDocumento
    End Function

    ''' <summary>
    ''' Cancels a single checked invoice. The SAT status is fetched first and decides whether the
    ''' reason form allows cancellation by substitution only. Then one of three paths runs. An
    ''' invoice already cancelled with a CFDI version gets a message, or CancelaCFDIRetry if the SAT
    ''' has not cancelled it. An invoice already cancelled with any other version gets a message
    ''' only. An invoice not yet cancelled goes through CancelaComprobante, and its grid row is
    ''' updated. Only the last path sets Cancelado, so the other two return False.
    ''' </summary>
    Public Function Cancel(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl, Optional ByVal SeCancelaPago As Boolean = False, Optional ByVal IsRefact As Boolean = False) As Boolean
        Dim TempFacturasBAL As CLS_ComprobanteBAL
        Dim ResultadoProceso As Integer
        Try
            ' The method's outcome flag. Only a positive result from CancelaComprobante sets it;
            ' without it the method returns False.
            Dim Cancelado As Boolean = False
            TempFacturasBAL = New CLS_ComprobanteBAL

            ' An empty selection only shows a message and then reaches Return True. The multi-row
            ' case below leaves through Exit Try and gives False.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
            Else
                ' Starts as Yes, so when SeCancelaPago or IsRefact is True no question is asked
                ' and the cancellation goes ahead.
                Dim mResponse As DialogResult = DialogResult.Yes

                ' Validamos que solo se escoga una factura.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura a Cancelar,{0}" &
                                                  "solo se puede Cancelar de una por una.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf),
                                                  "Aviso",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try
                End If

                Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                ' Only Id and ComprobanteBookId are passed to GetComprobante here. The series and
                ' folio shown in the question come from the record it returns.
                Dim TempInvoiceInfo As New CLS_ComprobanteInfo
                TempInvoiceInfo.Id = TempComprobanteId
                TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                TempInvoiceInfo = TempFacturasBAL.GetComprobante(TempInvoiceInfo)

                ' Revisamos si se pregunta o no se
                If SeCancelaPago = False Then
                    If IsRefact = False Then
                        ' The question names the loaded series and folio, e.g. "¿Desea Cancelar la
                        ' Factura, Serie: A Folio: 123 ?" for series A and folio 123.
                        mResponse = MessageBox.Show(String.Format("¿Desea Cancelar la Factura, " &
                                "Serie: " & TempInvoiceInfo.FolioSeries &
                                " Folio: " & TempInvoiceInfo.FolioNumber & " ?", TempGridCheckMarksSelection.SelectedCount),
                                "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    End If
                End If

                If mResponse = DialogResult.Yes Then
                    If IsRefact = False Then
                        ' For the single invoice the progress shows one step and is hidden after
                        ' it, unless IsRefact is True.
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                        Application.DoEvents()
                    End If
                    Dim MotivoCancelacion As String
                    Dim UUID As String
                    ' Queries the SAT status with the issuer RFC, the receiver RFC, the total
                    ' converted to Double and the UUID, before the reason form opens. If this
                    ' lookup throws, the Catch shows the message and the method gives False
                    ' without showing the form.
                    Dim TempCfdiStatus As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(TempInvoiceInfo.EmisorRFC, TempInvoiceInfo.ReceptorRfc, CDbl(TempInvoiceInfo.Total), TempInvoiceInfo.UUID)
                    Dim EsCancelable As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(TempCfdiStatus.EsCancelable)

                    Using TempForm = New Forms.xFEC830010()
                        ' The form allows substitution only when the status maps to
                        ' SoloPorSUstitucion; for any other mapped value the property is False.
                        TempForm.OnlyBySustitution = EsCancelable = CLS_ComprobanteInfo.eEsCancelable.SoloPorSUstitucion
                        ' Closing the form without OK leaves through Exit Try, so the result is
                        ' False. The Using block still disposes the form, and Finally hides the
                        ' progress.
                        If TempForm.ShowDialog <> DialogResult.OK Then
                            MessageBox.Show("Proceso de cancelación de comprobante cancelado por el usuario", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Try
                        End If
                        ' Both values come from the form. UUID here is the form's value, not
                        ' TempInvoiceInfo.UUID, and both are passed to whichever cancel call runs
                        ' below.
                        MotivoCancelacion = TempForm.MotivoCancelacion
                        UUID = TempForm.UUID
                    End Using

                    If TempInvoiceInfo.IsCancelled Then
                        ' Versions are matched as exact strings, so only "3.0", "3.2", "3.3" and
                        ' "4.0" take the CFDI path; any other value, such as "2.2", gets only the
                        ' CFD message.
                        If TempInvoiceInfo.Version = "3.2" OrElse TempInvoiceInfo.Version = "3.0" OrElse TempInvoiceInfo.Version = "3.3" OrElse TempInvoiceInfo.Version = "4.0" Then
                            If TempInvoiceInfo.isCancelledSAT Then
                                MessageBox.Show("El Comprobante CFDI, " &
                                                "Serie: " & TempInvoiceInfo.FolioSeries &
                                                " Folio: " & TempInvoiceInfo.FolioNumber & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                ' Within Cancel, SetCanceloDocumento is called only on this path;
                                ' the retry path and the new-cancellation path do not call it.
                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                            Else
                                ' En CancelaCFDIRetry, si ya esta cancelada no hace nada. El retry solo es para que se vuelva
                                ' procesar la cancelacion
                                MessageBox.Show("El Comprobante CFDI, " &
                                                "Serie: " & TempInvoiceInfo.FolioSeries &
                                                " Folio: " & TempInvoiceInfo.FolioNumber & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' A positive result only shows the success message. Cancelado
                                ' stays False, so the method still returns False after a
                                ' successful retry.
                                ResultadoProceso = TempFacturasBAL.CancelaCFDIRetry(TempInvoiceInfo, MotivoCancelacion, UUID, False)

                                If ResultadoProceso > 0 Then
                                    MessageBox.Show("Comprobante CFDI Cancelado correctamente en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        Else
                            ' facturas cancelada en sistema , no hay necesidad de enviarlas al SAT
                            MessageBox.Show("El Comprobante CFD, " &
                                    "Serie: " & TempInvoiceInfo.FolioSeries &
                                    " Folio: " & TempInvoiceInfo.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        ' A new cancellation. The grid flags are read from TempInvoiceInfo after
                        ' the call returns, so the row shows whatever the object holds at that
                        ' point; CancelMany writes 1 to both instead.
                        ResultadoProceso = TempFacturasBAL.CancelaComprobante(TempInvoiceInfo, MotivoCancelacion, UUID, False)
                        If ResultadoProceso > 0 Then
                            CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelled") = If(TempInvoiceInfo.IsCancelled, 1, 0)
                            CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT") = If(TempInvoiceInfo.isCancelledSAT, 1, 0)

                            Cancelado = True
                        End If
                    End If
                    If IsRefact = False Then
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                        XtraProgressControl1.Visible = False
                    End If

                    ' The closing text follows the configured CFDVersion, not the invoice's own
                    ' Version. Example: a 4.0 invoice with the configuration set to CFDI40 gets
                    ' "...en el sistema y en el SAT"; the same invoice with any other configured
                    ' version gets "...en el sistema." ResultadoProceso is already above 0
                    ' whenever Cancelado is True.
                    If Cancelado Then
                        Dim TempGeneralConfigBAL As New CLS_GeneralConfigBAL
                        Dim TempGeneralConfigInfo As GeneralConfigInfo = TempGeneralConfigBAL.LoadGeneralConfiguracion
                        If (TempGeneralConfigInfo.CFDVersion = GeneralConfigInfo.eCFDVersion.CFDI32 OrElse TempGeneralConfigInfo.CFDVersion = GeneralConfigInfo.eCFDVersion.CFDI33 OrElse TempGeneralConfigInfo.CFDVersion = GeneralConfigInfo.eCFDVersion.CFDI40) AndAlso ResultadoProceso > 0 Then
                            MessageBox.Show("Comprobante CFDI Cancelado correctamente en el sistema y en el SAT", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Comprobante Cancelado correctamente en el sistema.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        ' Nothing new was cancelled, either because the invoice was already
                        ' cancelled or because the result was 0 or less, so the method gives False
                        ' after its messages.
                        Return False
                    End If
                Else
                    ' The user answered No to the question.
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
            Return False
        Finally
            ' Hides the progress on every exit unless IsRefact is True. The checks are cleared
            ' only in the multi-row case, not here.
            If IsRefact = False Then
                XtraProgressControl1.Visible = False
            End If
        End Try

    End Function

    ''' <summary>
    ''' Cancels an imported invoice found by UUID and date. Whether the BAL result was non-zero is
    ''' passed to the Shared SetCanceloDocumento instead of being returned, so callers learn the
    ''' outcome through GetSeCancelo. Failures are rethrown with the message text only.
    ''' </summary>
    Public Sub CancelarFacturaImportada(ByVal uuid As String, ByVal fecha As DateTime)
        Dim TempFacturasBAL As CLS_ComprobanteBAL
        Try

            TempFacturasBAL = New CLS_ComprobanteBAL
            Dim TempInvoiceInfo As New CLS_ComprobanteInfo
            TempInvoiceInfo = TempFacturasBAL.GetComprobanteByUuidFecha(uuid, fecha)
            Dim result As Integer = TempFacturasBAL.CancelaComprobanteImportado(TempInvoiceInfo)
            CLS_ComprobanteBAL.SetCanceloDocumento(result <> 0)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Cancels each selected invoice in turn and asks for a reason for each one. Cancelling the
    ''' reason dialog stops the whole run; invoices already processed stay cancelled, and the
    ''' function returns False. As in Cancel, versions 3.0, 3.2, 3.3 and 4.0 already cancelled in the
    ''' system are sent to the PAC again. The closing message appears whatever each result was.
    ''' </summary>
    Public Function CancelMany(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl) As Boolean
        Dim TempFacturasBAL As CLS_ComprobanteBAL
        Dim ResultadoProceso As Integer
        Try
            Dim Cancelado As Boolean = False
            TempFacturasBAL = New CLS_ComprobanteBAL

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
            Else

                ' The confirmation shows the count, e.g. "¿Confirma que desea cancelar 3
                ' comprobantes?". Answering No leaves the checks as they are, and the method gives
                ' True.
                If MessageBox.Show(String.Format("¿Confirma que desea cancelar {0} comprobantes?", TempGridCheckMarksSelection.SelectedCount),
                                   "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()

                        Dim TempInvoiceInfo As New CLS_ComprobanteInfo
                        TempInvoiceInfo.Id = TempComprobanteId
                        TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                        ' As in Cancel, only Id and ComprobanteBookId go to GetComprobante.
                        TempInvoiceInfo = TempFacturasBAL.GetComprobante(TempInvoiceInfo)

                        ' The control is reset inside the loop and hidden at the end of each pass,
                        ' so it shows one step of the total per invoice. Example: with three rows,
                        ' each pass shows 1 of 3 and then hides.
                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()
                        XtraProgressControl1.Reset()
                        XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                        Application.DoEvents()

                        Dim MotivoCancelacion As String
                        Dim UUID As String
                        ' Each invoice gets its own SAT status query and its own reason form, so
                        ' three checked invoices mean three forms.
                        Dim TempCfdiStatus As CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(TempInvoiceInfo.EmisorRFC, TempInvoiceInfo.ReceptorRfc, CDbl(TempInvoiceInfo.Total), TempInvoiceInfo.UUID)
                        Dim EsCancelable As CLS_ComprobanteInfo.eEsCancelable = CLS_CancelacionCFDI.GetEnumEsCancelable(TempCfdiStatus.EsCancelable)

                        Using TempForm = New Forms.xFEC830010()
                            TempForm.OnlyBySustitution = EsCancelable = CLS_ComprobanteInfo.eEsCancelable.SoloPorSUstitucion
                            If TempForm.ShowDialog <> DialogResult.OK Then
                                MessageBox.Show("Proceso de cancelación de comprobante cancelado por el usuario", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Try
                            End If
                            MotivoCancelacion = TempForm.MotivoCancelacion
                            UUID = TempForm.UUID
                        End Using

                        If TempInvoiceInfo.IsCancelled Then
                            If TempInvoiceInfo.Version = "3.2" OrElse TempInvoiceInfo.Version = "3.0" OrElse TempInvoiceInfo.Version = "3.3" OrElse TempInvoiceInfo.Version = "4.0" Then
                                ' facturas cancelada en sistema , envio de acuse al sistema segun lo convcluido
                                ' En CancelaCFDIRetry, si ya esta cancelada no hace nada. El retry solo es para que se vuelva
                                ' procesar la cancelacion
                                ResultadoProceso = TempFacturasBAL.CancelaCFDIRetry(TempInvoiceInfo, MotivoCancelacion, UUID, False)
                                If ResultadoProceso > 0 Then
                                    Cancelado = True
                                End If
                            Else
                                ' facturas cancelada en sistema , no hay necesidad de enviarlas al SAT
                                MessageBox.Show("El Comprobante CFD, " &
                                        "Serie: " & TempInvoiceInfo.FolioSeries &
                                        " Folio: " & TempInvoiceInfo.FolioNumber & " ya está Cancelado. El comprobante es un CFD, no será necesario enviarse al PAC.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            ResultadoProceso = TempFacturasBAL.CancelaComprobante(TempInvoiceInfo, MotivoCancelacion, UUID, False)
                            If ResultadoProceso > 0 Then
                                ' A positive result sets both grid flags to 1, whatever the object
                                ' holds after CancelaComprobante.
                                CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("IsCancelled") = 1
                                CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("IsCancelledSAT") = 1
                                Cancelado = True
                            End If
                        End If

                        ' Runs for every row that got past the reason form, whichever path that
                        ' row took.
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                        XtraProgressControl1.Visible = False
                    Next
                    MessageBox.Show("Proceso de cancelacion terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
            Return False
        Finally
            XtraProgressControl1.Visible = False
        End Try

    End Function

    ''' <summary>
    ''' Opens xFEC750010 for a single checked invoice, as a modal dialog owned by ParentForm. Zero
    ''' or several checked rows leave through Exit Try, so the result is False; several rows also
    ''' clear the checks. An exception shows its message, clears the checks and gives False.
    ''' </summary>
    Public Function ShowXML(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal ParentForm As Windows.Forms.Form) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try
            Else
                ' Validamos que solo se escoga una factura.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}" &
                                                  "Debe seleccionar únicamente una factura a visualizar.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf),
                                                  "Aviso",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try
                Else

                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim MyInvoiceBAL As New CLS_ComprobanteBAL
                        Dim TempInvoiceInfo As New CLS_ComprobanteInfo
                        TempInvoiceInfo.Id = TempComprobanteId
                        TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                        TempInvoiceInfo.FolioSeries = TempFolioSeries
                        TempInvoiceInfo = MyInvoiceBAL.GetComprobante(TempInvoiceInfo)

                        Dim TempXtraForm As New xFEC750010(TempInvoiceInfo)
                        ' ShowDialog blocks until the form closes, so True is returned only after
                        ' the user has closed it.
                        TempXtraForm.ShowDialog(ParentForm)
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Uses the same single-row checks and results as ShowXML. The loaded invoice goes to
    ''' CLS_FacturaPreview.ShowPreviewPDF with True as the second argument, while VerFormato passes
    ''' False.
    ''' </summary>
    Public Function ShowPDF(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal ParentForm As Windows.Forms.Form) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try
            Else
                ' Validamos que solo se escoga una factura.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}" &
                                                  "Debe seleccionar únicamente una factura a visualizar.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf),
                                                  "Aviso",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try
                Else

                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim MyInvoiceBAL As New CLS_ComprobanteBAL
                        Dim TempInvoiceInfo As New CLS_ComprobanteInfo
                        TempInvoiceInfo.Id = TempComprobanteId
                        TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                        TempInvoiceInfo.FolioSeries = TempFolioSeries
                        TempInvoiceInfo = MyInvoiceBAL.GetComprobante(TempInvoiceInfo)

                        CLS_FacturaPreview.ShowPreviewPDF(TempInvoiceInfo, True)
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shows the cancellation receipt of a single checked invoice in xFEC770010. The grid's
    ''' IsCancelledSAT column is checked before the record is loaded; a row not marked cancelled at
    ''' the SAT stops with a message, cleared checks and False. A record without AcuseCancelado
    ''' shows a message and clears the checks but still reaches Return True.
    ''' </summary>
    Public Function ShowAcuse(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal ParentForm As Windows.Forms.Form) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Mostrar Acuse.")
                Exit Try
            Else
                ' Validamos que solo se escoga una factura.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}" &
                                                  "Debe seleccionar únicamente una factura a visualizar.{0}" &
                                                  "No se realizará ninguna acción.", vbCrLf),
                                                  "Aviso",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try
                Else

                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        ' The column value is converted implicitly to Boolean: 1 or True passes, 0
                        ' or False stops, and DBNull throws into the Catch. The 1 written by
                        ' Cancel and CancelMany counts as True here.
                        Dim TempIsCancelledSAT As Boolean = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")

                        If Not TempIsCancelledSAT Then
                            MessageBox.Show("Debe seleccionar una factura cancelada (en el SAT) para poder visualizar el Acuse", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TempGridCheckMarksSelection.ClearSelection()
                            Exit Try
                        End If

                        Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                        Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                        Dim MyInvoiceBAL As New CLS_ComprobanteBAL
                        Dim MyInvoiceInfo As New CLS_ComprobanteInfo
                        MyInvoiceInfo.Id = TempComprobanteId
                        MyInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                        MyInvoiceInfo.FolioSeries = TempFolioSeries
                        MyInvoiceInfo = MyInvoiceBAL.GetComprobante(MyInvoiceInfo)

                        If MyInvoiceInfo.AcuseCancelado IsNot Nothing Then
                            Dim TempXtraForm As New xFEC770010(MyInvoiceInfo)
                            TempXtraForm.ShowDialog(ParentForm)
                        Else
                            MessageBox.Show("El comprobante seleccionado no tiene Acuse de Cancelación", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TempGridCheckMarksSelection.ClearSelection()
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies CLS_Addenda.VerifyAddenda to the first checked invoice and ignores any further
    ''' checked rows. The success message appears whenever VerifyAddenda returns without an
    ''' exception. An empty selection gives False through Exit Try. Errors show with an
    ''' "AddAddenda:" prefix and give False, without clearing the checks.
    ''' </summary>
    Public Function AddAddenda(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try
            Else

                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()

                    Dim TempFacturasBAL As New CLS_ComprobanteBAL
                    Dim TempInvoiceInfo As New CLS_ComprobanteInfo

                    TempInvoiceInfo.Id = TempComprobanteId
                    TempInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                    TempInvoiceInfo.FolioSeries = TempFolioSeries

                    TempInvoiceInfo = TempFacturasBAL.GetComprobante(TempInvoiceInfo)

                    CLS_Addenda.VerifyAddenda(TempInvoiceInfo)
                    MessageBox.Show("Addenda agregada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("AddAddenda: {0}", ex.Message))
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the stored XML of each checked invoice into a folder the user picks. An empty
    ''' selection or no folder leaves through Exit Try and gives False; answering No gives True.
    ''' </summary>
    Public Function ExportXML(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                Exit Try
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar los XML seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Dim fbd As New FolderBrowserDialog()
                        fbd.ShowDialog()
                        ' The dialog's result is not read. A new dialog's SelectedPath is an empty
                        ' string, so a cancel is caught by the empty test below.
                        Dim mFolder As String = fbd.SelectedPath
                        If mFolder = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Exit Try
                        Else
                            ' The separator is added so each file name can be joined by plain
                            ' concatenation.
                            mFolder = mFolder & "\"

                            For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                                Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                                Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()

                                Dim MyInvoiceInfo As CLS_ComprobanteInfo
                                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                                MyInvoiceInfo = New CLS_ComprobanteInfo
                                MyInvoiceInfo.Id = TempComprobanteId
                                MyInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                                MyInvoiceInfo.FolioSeries = TempFolioSeries
                                MyInvoiceInfo = TempComprobanteBAL.GetComprobante(MyInvoiceInfo)

                                ' Rows with Version "CBB" are skipped without a message, and the
                                ' closing message reports the folder all the same.
                                If Not MyInvoiceInfo.Version = "CBB" Then

                                    Dim TempXmlDocument As New Xml.XmlDocument
                                    ' CFDXML is trimmed before parsing. Text that is not
                                    ' well-formed XML makes LoadXml throw, which ends the export
                                    ' with False; files already written stay in the folder.
                                    TempXmlDocument.LoadXml(MyInvoiceInfo.CFDXML.Trim)
                                    Dim TempXmlFileToTransform As String = ""
                                    ' The name is GetComprobanteOutputFileName plus ".xml". An
                                    ' existing file with that name is kept, so exporting twice
                                    ' into the same folder writes nothing new and still shows the
                                    ' success message.
                                    TempXmlFileToTransform = String.Format("{0}.xml", TempComprobanteBAL.GetComprobanteOutputFileName(MyInvoiceInfo))
                                    If Not IO.File.Exists(mFolder & TempXmlFileToTransform) Then
                                        TempXmlDocument.Save(mFolder & TempXmlFileToTransform)
                                    End If
                                End If

                            Next
                            MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & mFolder, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the cancellation receipt of each checked invoice as an AC_ prefixed .XML file. A row
    ''' not marked cancelled at the SAT in the grid, or without AcuseCancelado, gets its own message
    ''' and is skipped; its record is still loaded because the message uses the series and folio. An
    ''' empty selection or no folder gives False; answering No gives True.
    ''' </summary>
    Public Function ExportAcuseCancelado(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Mostrar Acuse.")
                Exit Try
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar los Acuses de Cancelación de los comprobantes seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Dim fbd As New FolderBrowserDialog()
                        fbd.ShowDialog()
                        Dim mFolder As String = fbd.SelectedPath
                        If mFolder = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Exit Try
                        Else
                            mFolder = mFolder & "\"

                            For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                ' Read from the grid row rather than from the loaded record, so
                                ' flags written into the grid by Cancel or CancelMany earlier in
                                ' the session count here.
                                Dim TempIsCancelledSAT As Boolean = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("IsCancelledSAT")
                                Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                                Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                                Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()

                                Dim MyInvoiceInfo As CLS_ComprobanteInfo
                                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                                MyInvoiceInfo = New CLS_ComprobanteInfo
                                MyInvoiceInfo.Id = TempComprobanteId
                                MyInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                                MyInvoiceInfo.FolioSeries = TempFolioSeries
                                MyInvoiceInfo = TempComprobanteBAL.GetComprobante(MyInvoiceInfo)

                                If TempIsCancelledSAT Then
                                    If MyInvoiceInfo.AcuseCancelado IsNot Nothing Then
                                        If Not MyInvoiceInfo.Version = "CBB" Then
                                            Dim TempXmlDocument As New Xml.XmlDocument
                                            TempXmlDocument.LoadXml(MyInvoiceInfo.AcuseCancelado)
                                            Dim TempXmlFileToTransform As String = ""
                                            ' Example: an output name of "A123" gives
                                            ' "AC_A123.XML". As in ExportXML, an existing file is
                                            ' not overwritten.
                                            TempXmlFileToTransform = String.Format("AC_{0}.XML", TempComprobanteBAL.GetComprobanteOutputFileName(MyInvoiceInfo))
                                            If Not IO.File.Exists(mFolder & TempXmlFileToTransform) Then
                                                TempXmlDocument.Save(mFolder & TempXmlFileToTransform)
                                            End If
                                        End If
                                    Else
                                        ' Series and folio are joined with no separator, e.g.
                                        ' series "A" and folio 123 appear as "A123".
                                        MessageBox.Show("El comprobante " & MyInvoiceInfo.FolioSeries.ToString() & MyInvoiceInfo.FolioNumber & " no tiene Acuse de Cancelación, no pudo descargarse.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                Else
                                    MessageBox.Show("El comprobante " & MyInvoiceInfo.FolioSeries.ToString() & MyInvoiceInfo.FolioNumber & " no está cancelado (en el SAT), no se pudo exportar el acuse.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Next
                            MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & mFolder, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shortcut that exports the rows as emitted invoices.
    ''' </summary>
    Public Function ExportPDF(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Return ExportPDF(TempGridCheckMarksSelection, CLS_ComprobanteInfo.eCFDDirection.Emitidos)

    End Function

    ''' <summary>
    ''' Exports one PDF per checked invoice into a chosen folder. Emitted invoices use the series
    ''' named in the row. Received ones use the "Recibidas" series and, when a stored PDF attachment
    ''' exists, get its bytes copied instead of a rendered report. Rendering loads the report data,
    ''' picks the template from the print rule or the BAL, saves missing values (emitted only),
    ''' binds the data and QR parameters, then exports. One ReportDocument serves every row.
    ''' </summary>
    Public Function ExportPDF(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection, ByVal CfdDirection As CLS_ComprobanteInfo.eCFDDirection) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                Exit Try
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' The Using encloses both the folder choice and the loop, so an Exit Try
                        ' inside it still disposes the report.
                        Using RptInvoice As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                        Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing
                        Dim fbd As New FolderBrowserDialog()
                        fbd.ShowDialog()

                        Dim mFolder As String = fbd.SelectedPath

                        If mFolder = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Exit Try
                        Else
                            mFolder = mFolder & "\"

                            For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                                Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                                Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()

                                Dim MyInvoiceInfo As CLS_ComprobanteInfo
                                Dim SerieInfo As CLS_SerieInfo


                                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                                MyInvoiceInfo = New CLS_ComprobanteInfo
                                MyInvoiceInfo.Id = TempComprobanteId
                                MyInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                                MyInvoiceInfo.FolioSeries = TempFolioSeries
                                MyInvoiceInfo = TempComprobanteBAL.GetComprobante(MyInvoiceInfo)

                                If Not MyInvoiceInfo.Version = "CBB" Then

                                    Dim TempSerieBAL As New CLS_SerieBAL
                                    SerieInfo = New CLS_SerieInfo

                                    ' Example: an emitted row with FolioSeries "A" looks up series
                                    ' "A". A received row looks up "Recibidas" whatever its own
                                    ' series, the same name VerFormato assigns to received
                                    ' invoices.
                                    If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.Emitidos Then
                                        SerieInfo = TempSerieBAL.GetSeriesBySerie(TempFolioSeries)
                                    Else
                                        SerieInfo = TempSerieBAL.GetSeriesBySerie("Recibidas")
                                    End If

                                    If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.Recibidos Then
                                        Dim TempSBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                                        ' A stored attachment (book OperationBookId, kind "E",
                                        ' field PDFFile) replaces rendering. Once a file name
                                        ' exists, Continue For skips the report for that row. This
                                        ' happens even when GetFileData gives Nothing, and then no
                                        ' file is written for the row.
                                        If Not String.IsNullOrEmpty(TempSBAL.GetFileName(MyInvoiceInfo.OperationBookId, "E", MyInvoiceInfo.OperationId, "PDFFile")) Then
                                            Dim StorageFileData As Byte() = TempSBAL.GetFileData(MyInvoiceInfo.OperationBookId, "E", MyInvoiceInfo.OperationId, "PDFFile")
                                            If StorageFileData IsNot Nothing Then
                                                Dim PDFRecibidoFileName As String = String.Format("{0}.pdf", TempComprobanteBAL.GetComprobanteOutputFileName(MyInvoiceInfo))
                                                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(String.Format("{0}{1}", mFolder, PDFRecibidoFileName), StorageFileData)
                                            End If
                                            Continue For
                                        End If
                                    End If

                                    Dim DsReporte As DataSet = TempComprobanteBAL.GetReportDataSource(MyInvoiceInfo, SerieInfo)
                                    ' Rows without report data are skipped without a message, and
                                    ' the closing message still appears.
                                    If DsReporte IsNot Nothing AndAlso DsReporte.Tables.Count > 0 Then
                                        Dim TempPrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(MyInvoiceInfo, SerieInfo, DsReporte)

                                        Dim TempRptFileToTransform As String = ""
                                        ' Both template paths are joined to
                                        ' gSystemConfig.TempDirectory, so they point to the right
                                        ' folder only once that global has been set, as
                                        ' PrintPreview and the layout methods do.
                                        If TempPrintTemplateInfo IsNot Nothing Then
                                            Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                            TempRptFileToTransform = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempPrintTemplateInfo)
                                        Else
                                            TempRptFileToTransform = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(MyInvoiceInfo)
                                        End If

                                        If TempComprobanteBAL.FaltanValoresEnComprobante(MyInvoiceInfo) Then
                                            If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.Emitidos Then
                                                TempComprobanteBAL.Save(MyInvoiceInfo, DateTime.MinValue)
                                            End If
                                        End If

                                        ' The template is loaded before SetDataSource binds the
                                        ' data to it; the same ReportDocument is reloaded with
                                        ' each row's template.
                                        RptInvoice.Load(TempRptFileToTransform)
                                        RptInvoice.SetDataSource(DsReporte)

                                        ' QR parameters are set on the loaded report by a separate
                                        ' BAL instance, after the data has been bound.
                                        Dim TempReportQrCode As New BusinessLayer.CLS_ComprobanteBAL
                                        TempReportQrCode.LoadQRCodeParameters(RptInvoice, MyInvoiceInfo)

                                        Dim PDFFileName As String = ""
                                        PDFFileName = String.Format("{0}.PDF",
                                                                        TempComprobanteBAL.GetComprobanteOutputFileName(MyInvoiceInfo))

                                        DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
                                        ' The file goes to the chosen folder under the output name
                                        ' plus ".PDF", e.g. "A123.PDF". No File.Exists check runs
                                        ' first, unlike ExportXML.
                                        DiskOpts.DiskFileName = String.Format("{0}{1}", mFolder, PDFFileName)

                                        ' The format is set to WordForWindows and then to
                                        ' PortableDocFormat before Export, so only the later value
                                        ' counts and the file written is a PDF.
                                        RptInvoice.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                        RptInvoice.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows

                                        RptInvoice.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                        RptInvoice.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat

                                        RptInvoice.ExportOptions.DestinationOptions = DiskOpts

                                        RptInvoice.Export()

                                        DiskOpts = Nothing

                                        Dim TempQRCodeBAL As New BusinessLayer.CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}

                                    End If
                                End If
                            Next
                            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & mFolder, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        End Using
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Function

    ''' <summary>
    ''' Exports each checked invoice to Word. It follows ExportPDF's emitted-invoice path with the
    ''' row's series, but has no received-invoice branch and no missing-value save. Files are named
    ''' from series and folio, and the QR code record is deleted after each export.
    ''' </summary>
    Public Function ExportWord(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                Exit Try
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea exportar las facturas seleccionadas a Word?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Using RptInvoice As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                        Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing

                        Dim fbd As New FolderBrowserDialog()
                        fbd.ShowDialog()
                        Dim mFolder As String = fbd.SelectedPath
                        If mFolder = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Exit Try
                        Else
                            mFolder = mFolder & "\"

                            For row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                                Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("num_doc")
                                Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("BookId")
                                Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(row), DataRowView)("FolioSeries").ToString()

                                Dim MyInvoiceInfo As CLS_ComprobanteInfo
                                Dim SerieInfo As CLS_SerieInfo

                                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                                MyInvoiceInfo = New CLS_ComprobanteInfo
                                MyInvoiceInfo.Id = TempComprobanteId
                                MyInvoiceInfo.ComprobanteBookId = TempComprobanteBookId
                                MyInvoiceInfo.FolioSeries = TempFolioSeries
                                MyInvoiceInfo = TempComprobanteBAL.GetComprobante(MyInvoiceInfo)

                                Dim TempSerieBAL As New CLS_SerieBAL
                                SerieInfo = New CLS_SerieInfo
                                SerieInfo = TempSerieBAL.GetSeriesBySerie(TempFolioSeries)

                                Dim DsReporte As DataSet = TempComprobanteBAL.GetReportDataSource(MyInvoiceInfo, SerieInfo)
                                If DsReporte IsNot Nothing AndAlso DsReporte.Tables.Count > 0 Then
                                    Dim TempPrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(MyInvoiceInfo, SerieInfo, DsReporte)

                                    Dim TempRptFileToTransform As String = ""
                                    If TempPrintTemplateInfo IsNot Nothing Then
                                        Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                        TempRptFileToTransform = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempPrintTemplateInfo)
                                    Else
                                        TempRptFileToTransform = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(MyInvoiceInfo)
                                    End If

                                    RptInvoice.Load(TempRptFileToTransform)
                                    RptInvoice.SetDataSource(DsReporte)

                                    Dim TempReportQrCode As New BusinessLayer.CLS_ComprobanteBAL
                                    TempReportQrCode.LoadQRCodeParameters(RptInvoice, MyInvoiceInfo)

                                    Dim WordFileName As String = ""
                                    ' Example: series " A " and folio 123 give "A123.doc" in the
                                    ' chosen folder, since both parts are trimmed.
                                    WordFileName = String.Format("{0}{1}.doc", MyInvoiceInfo.FolioSeries.ToString().Trim(), MyInvoiceInfo.FolioNumber.ToString().Trim())

                                    DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions
                                    DiskOpts.DiskFileName = String.Format("{0}{1}", mFolder, WordFileName)

                                    RptInvoice.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                    RptInvoice.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows

                                    RptInvoice.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                    ' Both assignments give WordForWindows, the format of the
                                    ' written file.
                                    RptInvoice.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows

                                    RptInvoice.ExportOptions.DestinationOptions = DiskOpts

                                    Dim TempConected As Boolean = CONFIG.VerifyConnectionToDatabases()
                                    RptInvoice.Export()

                                    DiskOpts = Nothing

                                    Dim TempQRCodeBAL As New BusinessLayer.CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                    ' Runs through a BAL bound to CONFIG.SystemConnectionString
                                    ' after each export; ExportPDF and PrintPDF do not make this
                                    ' call.
                                    TempQRCodeBAL.DeleteQRCode(MyInvoiceInfo)

                                End If
                            Next
                            MessageBox.Show("Archivo(s) guardado(s) correctamente en: " & mFolder, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        End Using
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Prints each checked invoice's report. After a Yes answer the copy count is asked once, and
    ''' it has to be non-empty, numeric and above 0 after CInt. An invalid count only shows a
    ''' message, and the method still gives True. An empty selection gives False through Exit Try.
    ''' </summary>
    Public Function PrintPDF(ByVal TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection) As Boolean
        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para imprimir.")
                Exit Try
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    If MessageBox.Show("¿Desea imprimir los PDFs seleccionados?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Using RptInvoice As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                        Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing

                        Dim TempNoCopias As String = CLS_OpenCommonDialogs.PerformTextParameterDialog("Indique el numero de copias", "No. de Copias", 5, Nothing)
                        ' CInt rounds, so "1.5" passes and prints 2 copies, while "0.4" rounds to
                        ' 0 and is rejected.
                        If Not String.IsNullOrEmpty(TempNoCopias) AndAlso IsNumeric(TempNoCopias) AndAlso CInt(TempNoCopias) > 0 Then
                            For Row As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim TempComprobanteId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Row), DataRowView)("num_doc")
                                Dim TempComprobanteBookId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(Row), DataRowView)("BookId")
                                Dim TempFolioSeries As String = CType(TempGridCheckMarksSelection.GetSelectedRow(Row), DataRowView)("FolioSeries").ToString()

                                Dim TempComprobanteBAL As New CLS_ComprobanteBAL
                                Dim TempComprobanteInfo As New CLS_ComprobanteInfo
                                TempComprobanteInfo.Id = TempComprobanteId
                                TempComprobanteInfo.ComprobanteBookId = TempComprobanteBookId
                                TempComprobanteInfo.FolioSeries = TempFolioSeries
                                TempComprobanteInfo = TempComprobanteBAL.GetComprobante(TempComprobanteInfo)

                                Dim TempSerieBAL As New CLS_SerieBAL
                                Dim TempSerieInfo As New CLS_SerieInfo
                                TempSerieInfo = TempSerieBAL.GetSeriesBySerie(TempFolioSeries)

                                Dim TempReportDataSet As DataSet = TempComprobanteBAL.GetReportDataSource(TempComprobanteInfo, TempSerieInfo)
                                If TempReportDataSet IsNot Nothing AndAlso TempReportDataSet.Tables.Count > 0 Then
                                    Dim TempPrintTemplateInfo As CLS_PrintTemplateInfo = TempComprobanteBAL.GetComprobantePrintRule(TempComprobanteInfo, TempSerieInfo, TempReportDataSet)

                                    Dim TempRptFileToTransform As String = ""
                                    If TempPrintTemplateInfo IsNot Nothing Then
                                        Dim TempPrintTemplateBAL As New CLS_PrintTemplateBAL
                                        TempRptFileToTransform = gSystemConfig.TempDirectory & TempPrintTemplateBAL.LookForRPTPublished(TempPrintTemplateInfo)
                                    ElseIf TempComprobanteInfo.OperationType = CLS_ComprobanteInfo.eOperationType.reciboNomina Then
                                        Dim TempReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                        Dim TempReportInfo = TempReportBAL.GetReport("ReciboNomina")
                                        If TempReportInfo Is Nothing Then
                                            Throw New Exception("No se ha encontrado el reporte.")
                                        End If

                                        Dim SubDirectory As String = String.Format("{0}\eFactTMP\", Environment.CurrentDirectory)
                                        TempRptFileToTransform = TempReportBAL.GetRPTFilePath(SubDirectory, TempReportInfo.Id)
                                    Else
                                        TempRptFileToTransform = gSystemConfig.TempDirectory & TempComprobanteBAL.LookForRPTPublished(TempComprobanteInfo)
                                    End If

                                    If TempComprobanteBAL.FaltanValoresEnComprobante(TempComprobanteInfo) Then
                                        TempComprobanteBAL.Save(TempComprobanteInfo, DateTime.MinValue)
                                    End If

                                    RptInvoice.Load(TempRptFileToTransform)
                                    RptInvoice.SetDataSource(TempReportDataSet)

                                    Dim TempReportQrCode As New BusinessLayer.CLS_ComprobanteBAL
                                    TempReportQrCode.LoadQRCodeParameters(RptInvoice, TempComprobanteInfo)

                                    Dim PDFFileName As String = ""
                                    PDFFileName = String.Format("{0}{1}.pdf", TempComprobanteInfo.FolioSeries.ToString().Trim(), TempComprobanteInfo.FolioNumber.ToString().Trim())

                                    RptInvoice.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                                    RptInvoice.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows

                                    RptInvoice.ExportOptions.ExportFormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                                    RptInvoice.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat

                                    RptInvoice.ExportOptions.DestinationOptions = DiskOpts
                                    ' A new PrinterSettings starts on the Windows default printer,
                                    ' so every invoice is printed there.
                                    Dim TempPrinterSettings = New Drawing.Printing.PrinterSettings()

                                    RptInvoice.PrintOptions.PrinterName = TempPrinterSettings.PrinterName
                                    ' The copy count comes from the dialog and collation is off; a
                                    ' start and end page of 0 and 0 prints every page.
                                    RptInvoice.PrintToPrinter(CInt(TempNoCopias), False, 0, 0)

                                    DiskOpts = Nothing

                                    Dim TempQRCodeBAL As New BusinessLayer.CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                End If
                            Next
                            ' Shown after the loop even when some rows were skipped for lack of
                            ' report data.
                            MessageBox.Show("Archivo(s) PDF impresos correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Debe especificar el número de copias a imprimir.")
                        End If
                        End Using
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Concat("PrintPDF: ", ex.Message))
            TempGridCheckMarksSelection.ClearSelection()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Restores a grid's saved layout for a form, from a file named after the lowercased form name;
    ''' when that file exists it is loaded and the result is True. Otherwise the current layout is
    ''' written to a "v1" default file and the result is False. The default captured on first open
    ''' is what ClearDevexpressLayout later goes back to. An exception shows a message and gives
    ''' False.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ByVal ParentForm As Windows.Forms.Form, ByVal gv As Views.Grid.GridView) As Boolean
        Try

            ' Both globals are rebuilt from the working directory. TempDirectory ends up as the
            ' same folder PrintPreview sets, while ApplicationDirectory here comes from the
            ' working directory rather than the executable's folder.
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Environment.CurrentDirectory)
            gSystemConfig.TempDirectory = gSystemConfig.ApplicationDirectory & "eFactTMP\"


            ' TempDirectory already ends with a separator, so the format adds a second one.
            ' Example: working folder C:\App and form FrmList give C:\App\eFactTMP\\vfrmlist.xml.
            Dim PathFile As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())
            If IO.File.Exists(PathFile) Then
                gv.RestoreLayoutFromXml(PathFile)
                Return True
            Else
                IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                ' The default file carries an extra "1", e.g. v1frmlist.xml, which keeps it apart
                ' from the user layout file. It is rewritten on each open for as long as no user
                ' layout exists.
                PathFile = String.Format("{0}\v1{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())
                gv.SaveLayoutToXml(PathFile)
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Saves the grid's current layout to the user file that RestoreDevexpressLayout loads,
    ''' creating the folder if needed, and leaves the v1 default alone. An exception shows a message
    ''' and gives False.
    ''' </summary>
    Public Function SaveDevexpressLayout(ByVal ParentForm As Windows.Forms.Form, ByVal gv As Views.Grid.GridView) As Boolean
        Try
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Environment.CurrentDirectory)
            gSystemConfig.TempDirectory = gSystemConfig.ApplicationDirectory & "eFactTMP\"
            If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
            Dim PathFile As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())
            gv.SaveLayoutToXml(PathFile)
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("SaveDevexpressLayout: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Drops the user layout and goes back to the v1 default. It uses gSystemConfig.TempDirectory
    ''' as already set, so the paths match only after Restore or Save has set that global. Returns
    ''' True only when a user layout file existed; otherwise nothing changes and the result is
    ''' False.
    ''' </summary>
    Public Function ClearDevexpressLayout(ByVal ParentForm As Windows.Forms.Form, ByVal gv As Views.Grid.GridView) As Boolean
        Try

            Dim PathFile As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())
            If IO.File.Exists(PathFile) Then
                ' The user file is deleted before the default is loaded, so if loading then fails
                ' the grid stays as it is but the saved layout is gone.
                IO.File.Delete(PathFile)
                PathFile = String.Format("{0}\v1{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())

                gv.RestoreLayoutFromXml(PathFile)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks each received invoice in the id list against the SAT and aligns its cancelled flags
    ''' and dates with the answer. It then passes the status on to Zalrevik and shows a count
    ''' summary. No Return statement runs, so the result is always False. Errors are shown and end
    ''' the run.
    ''' </summary>
    Public Function ValidarContraElSAT(ByVal IdComprobantesRecibidos As String) As Boolean
        Dim _ComprobantesCanceladosEnSAT = 0
        Dim _ComprobantesCanceladosNoControlada = 0
        Dim _ComprobantesCanceladosEnSistema = 0
        Dim bCancelado As Boolean = False
        Dim aCancelado As Boolean = False
        Try
            If String.IsNullOrEmpty(IdComprobantesRecibidos) Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                Exit Try
            End If

            If Not (String.IsNullOrEmpty(IdComprobantesRecibidos)) Then
                ' The ids arrive as one comma-separated string, e.g. "12,15,20" gives three ids.
                ' Each is converted to Integer implicitly, so a non-numeric item throws and the
                ' Catch ends the run.
                Dim ArrayComprobantesID As String() = IdComprobantesRecibidos.Split(",")
                For i As Integer = 0 To ArrayComprobantesID.Length - 1
                    Application.DoEvents()
                    Dim _ComprobanteId As Integer = ArrayComprobantesID(i)
                    Dim ComprobanteBookId As Integer
                    Dim _BookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    ' The received-invoices book id is looked up again on every pass and gives the
                    ' same value each time.
                    ComprobanteBookId = _BookBAL.GetId("eFact_ReceivedCFD")
                    Dim TempFacturasBAL As New CLS_ComprobanteBAL
                    Dim _ComprobanteInfo As New CLS_ComprobanteInfo
                    _ComprobanteInfo.Id = _ComprobanteId
                    _ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                    _ComprobanteInfo = TempFacturasBAL.GetComprobanteRecibido(_ComprobanteId)
                    ' Ids with no record, or with a record whose Id is 0 or less, are skipped and
                    ' counted nowhere.
                    If IsNothing(_ComprobanteInfo) = False AndAlso _ComprobanteInfo.Id > 0 Then
                        bCancelado = _ComprobanteInfo.IsCancelled

                        If _ComprobanteInfo.IsCancelled Then
                            ' Counts records already cancelled in the system, before the SAT
                            ' answer is applied.
                            _ComprobantesCanceladosEnSistema = _ComprobantesCanceladosEnSistema + 1
                        End If

                        Dim _vigente As Boolean = True
                        Dim op_found_sat As Boolean = False
                        ' Reads the amount from the stored XML text, lowercased with CR/LF pairs
                        ' made spaces, so 'total="' (CFD 2/3.2) and 'Total="' (CFDI 3.3/4.0) are
                        ' both found. The leading space skips 'subtotal="' and + 8 steps over the
                        ' space, the word and the quote; the next 50 characters are cut at the
                        ' next quote. Example: '... Total="1160.00" Moneda=...' gives "1160.00".
                        ' If fewer than 50 characters follow that point, Substring throws, and the
                        ' Catch below ends the whole loop.
                        Dim _cadenacomp As String = _ComprobanteInfo.CFDXML.ToLower().Replace(vbCrLf, " ").Substring(_ComprobanteInfo.CFDXML.ToLower().Replace(vbCrLf, " ").IndexOf(" total=""") + 8, 50)
                        Dim _total As String = _cadenacomp.Substring(0, _cadenacomp.IndexOf(""""))
                        Dim _cantidad As Decimal = CType(_total, Decimal)
                        ' The SAT is queried with the issuer RFC, the receiver RFC, the parsed
                        ' amount and the UUID. Only the exact upper-case answers "VIGENTE" and
                        ' "CANCELADO" count as found.
                        Dim estatus_factura As String = TempFacturasBAL.EstatusAnteSAT(_ComprobanteInfo.EmisorRFC, _ComprobanteInfo.ReceptorRfc, _cantidad, _ComprobanteInfo.UUID)
                        If (estatus_factura = "VIGENTE") Or (estatus_factura = "CANCELADO") Then
                            op_found_sat = True
                            If estatus_factura = "VIGENTE" Then
                                _vigente = True
                            End If
                            If estatus_factura = "CANCELADO" Then
                                _vigente = False
                            End If
                            _ComprobanteInfo.EstatusSAT = estatus_factura
                        Else
                            ' Any other answer is stored on the object as "NO ENCONTRADO". Because
                            ' op_found_sat stays False, the record is counted as not found and is
                            ' not saved.
                            _ComprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                        End If
                        ' Dates are set only on the first change to cancelled, so a flag that was
                        ' already set keeps its earlier date. Example: a record with IsCancelled
                        ' True and isCancelledSAT False, found CANCELADO, keeps its CancelledOn
                        ' and gets CancelledOnSAT = now.
                        If op_found_sat = True Then
                            If _vigente = False Then
                                _ComprobantesCanceladosEnSAT = _ComprobantesCanceladosEnSAT + 1
                                If _ComprobanteInfo.isCancelledSAT = False Then
                                    _ComprobanteInfo.CancelledOnSAT = DateTime.Now()
                                End If
                                If _ComprobanteInfo.IsCancelled = False Then
                                    _ComprobanteInfo.CancelledOn = DateTime.Now()
                                End If
                                _ComprobanteInfo.IsCancelled = True
                                _ComprobanteInfo.isCancelledSAT = True
                            Else
                                ' VIGENTE clears both flags, so an invoice cancelled only in the
                                ' system is set back to active; its dates are left as they were.
                                _ComprobanteInfo.IsCancelled = False
                                _ComprobanteInfo.isCancelledSAT = False
                            End If

                            Dim myresultado As Integer = 0
                            ' The updated object goes to SetComprobanteVigente; only a result
                            ' above 0 leads to the reload and the Zalrevik status update.
                            myresultado = TempFacturasBAL.SetComprobanteVigente(_ComprobanteInfo)
                            If myresultado > 0 Then
                                ' The record is read again by UUID from the received book, so the
                                ' Zalrevik status update works from the record as stored by
                                ' SetComprobanteVigente.
                                _ComprobanteInfo = TempFacturasBAL.GetComprobante(_ComprobanteInfo.UUID, "eFact_ReceivedCFD")
                                aCancelado = _ComprobanteInfo.IsCancelled

                                Dim myresultado2 As Integer = TempFacturasBAL.SetEstatusDeComprobanteRespectoAZalrevik(_ComprobanteInfo)

                            End If
                        Else
                            _ComprobantesCanceladosNoControlada = _ComprobantesCanceladosNoControlada + 1
                        End If

                    End If
                Next
                Dim msg As String
                ' The summary lists the three counters, then a second block that gives
                ' _ComprobantesCanceladosEnSAT for both of its lines, since each record found
                ' cancelled at the SAT is also set cancelled in the system. Example: 2 cancelled
                ' at the SAT, 1 cancelled in the system beforehand and 3 not found give 2, 1, 3,
                ' then 2 and 2.
                msg = "El proceso de validación ha finalizado, se encontraron: " & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSAT.ToString() & " comprobantes cancelados en SAT." & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSistema.ToString() & " comprobantes cancelados en el Sistema." & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosNoControlada.ToString() & " comprobantes NO encontrados en el SAT." & ControlChars.NewLine
                msg = msg + "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSAT.ToString() & " comprobantes cancelados en SAT." & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSAT.ToString() & " comprobantes cancelados en el Sistema." & ControlChars.NewLine
                MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Works like ValidarContraElSAT but shows nothing. An answer other than "VIGENTE" or
    ''' "CANCELADO" clears op_found_sat, so the record is counted as not found and not saved. The
    ''' summary text is built but never shown. Exceptions are swallowed and give False; a finished
    ''' run gives True.
    ''' </summary>
    Public Function ValidarContraElSATSinMsj(ByVal IdComprobantesRecibidos As String) As Boolean
        Dim _ComprobantesCanceladosEnSAT = 0
        Dim _ComprobantesCanceladosNoControlada = 0
        Dim _ComprobantesCanceladosEnSistema = 0
        Dim bCancelado As Boolean = False
        Dim aCancelado As Boolean = False
        Try

            ' An empty id list skips everything and falls through to End Function, so the result
            ' is False.
            If Not (String.IsNullOrEmpty(IdComprobantesRecibidos)) Then
                Dim ArrayComprobantesID As String() = IdComprobantesRecibidos.Split(",")
                For i As Integer = 0 To ArrayComprobantesID.Length - 1
                    Application.DoEvents()
                    Dim _ComprobanteId As Integer = ArrayComprobantesID(i)
                    Dim ComprobanteBookId As Integer
                    Dim _BookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    ComprobanteBookId = _BookBAL.GetId("eFact_ReceivedCFD")
                    Dim TempFacturasBAL As New CLS_ComprobanteBAL
                    Dim _ComprobanteInfo As New CLS_ComprobanteInfo
                    _ComprobanteInfo.Id = _ComprobanteId
                    _ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                    _ComprobanteInfo = TempFacturasBAL.GetComprobanteRecibido(_ComprobanteId)
                    If IsNothing(_ComprobanteInfo) = False AndAlso _ComprobanteInfo.Id > 0 Then
                        bCancelado = _ComprobanteInfo.IsCancelled

                        If _ComprobanteInfo.IsCancelled Then
                            _ComprobantesCanceladosEnSistema = _ComprobantesCanceladosEnSistema + 1
                        End If

                        Dim _vigente As Boolean = True
                        ' Cleared when the SAT does not find the invoice, so only a VIGENTE or
                        ' CANCELADO answer goes on to SetComprobanteVigente.
                        Dim op_found_sat As Boolean = True
                        ' The same amount parse as ValidarContraElSAT, split into two steps. When
                        ' ' total="' is absent, IndexOf gives -1, so the cut starts at index 7 of
                        ' the lowered XML instead of at an amount.
                        Dim _cadenacomp As String = _ComprobanteInfo.CFDXML.ToLower().Replace(vbCrLf, " ")
                        Dim _total As String = _cadenacomp.Substring(_cadenacomp.IndexOf(" total=""") + 8, 50)
                        Dim _cantidad As Decimal = CType(_total.Substring(0, _total.IndexOf("""")), Decimal)
                        Dim estatus_factura As String = TempFacturasBAL.EstatusAnteSAT(_ComprobanteInfo.EmisorRFC.ToString(), _ComprobanteInfo.ReceptorRfc.ToString(), _cantidad, _ComprobanteInfo.UUID)
                        If estatus_factura = "VIGENTE" Or estatus_factura = "CANCELADO" Then
                            If estatus_factura = "VIGENTE" Then
                                _vigente = True
                            End If
                            If estatus_factura = "CANCELADO" Then
                                _vigente = False
                            End If
                            _ComprobanteInfo.EstatusSAT = estatus_factura

                        Else
                            _ComprobanteInfo.EstatusSAT = "NO ENCONTRADO"
                            op_found_sat = False
                        End If
                        If (op_found_sat = True) Then
                            If (_vigente = False) Then
                                _ComprobantesCanceladosEnSAT = _ComprobantesCanceladosEnSAT + 1
                                If _ComprobanteInfo.isCancelledSAT = False Then
                                    _ComprobanteInfo.CancelledOnSAT = DateTime.Now()
                                End If
                                If _ComprobanteInfo.IsCancelled = False Then
                                    _ComprobanteInfo.CancelledOn = DateTime.Now()
                                End If
                                _ComprobanteInfo.IsCancelled = True
                                _ComprobanteInfo.isCancelledSAT = True
                            Else
                                _ComprobanteInfo.IsCancelled = False
                                _ComprobanteInfo.isCancelledSAT = False
                            End If

                            Dim myresultado As Integer = 0
                            myresultado = TempFacturasBAL.SetComprobanteVigente(_ComprobanteInfo)
                            If myresultado > 0 Then
                                _ComprobanteInfo = TempFacturasBAL.GetComprobante(_ComprobanteInfo.UUID, "eFact_ReceivedCFD")
                                aCancelado = _ComprobanteInfo.IsCancelled

                                Dim myresultado2 As Integer = TempFacturasBAL.SetEstatusDeComprobanteRespectoAZalrevik(_ComprobanteInfo)

                            End If
                        Else
                            _ComprobantesCanceladosNoControlada = _ComprobantesCanceladosNoControlada + 1
                        End If

                    End If
                Next


                Dim msg As String
                msg = "El proceso de validación ha finalizado, se encontraron: " & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSAT.ToString() & " comprobantes cancelados en SAT." & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSistema.ToString() & " comprobantes cancelados en el Sistema." & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosNoControlada.ToString() & " comprobantes NO encontrados en el SAT." & ControlChars.NewLine
                msg = msg + "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSAT.ToString() & " comprobantes cancelados en SAT." & ControlChars.NewLine
                msg = msg & _ComprobantesCanceladosEnSAT.ToString() & " comprobantes cancelados en el Sistema." & ControlChars.NewLine
                ' True comes only from here, once the whole list has been processed; the counters
                ' are not passed back.
                Return True

            End If
        Catch ex As Exception

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Applies the same update to a single received invoice, but the status comes from the
    ''' CFDIStatus text instead of EstatusAnteSAT. An id of 0 or less, a missing record or any
    ''' exception gives False. Otherwise the result is True, whether or not the save succeeded.
    ''' </summary>
    Public Function ValidarContraElSATSinMsj(ByVal ComprobanteId As Integer, ByVal CFDIStatus As String) As Boolean
        Try

            If ComprobanteId <= 0 Then
                Return False
            End If

            Application.DoEvents()

            Dim ComprobanteBookId As Integer
            Dim BookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
            ComprobanteBookId = BookBAL.GetId("eFact_ReceivedCFD")

            Dim TempFacturasBAL As New CLS_ComprobanteBAL
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId

            ComprobanteInfo = TempFacturasBAL.GetComprobanteRecibido(ComprobanteId)

            If ComprobanteInfo Is Nothing OrElse ComprobanteInfo.Id <= 0 Then
                Return False
            End If

            Dim EstatusVigente As Boolean = True
            Dim _cadenacomp As String = ComprobanteInfo.CFDXML.ToLower().Replace(vbCrLf, " ")
            ' The amount is parsed the same way as in the list overload; a failed parse ends the
            ' call with False.
            Dim _total As String = _cadenacomp.Substring(_cadenacomp.IndexOf(" total=""") + 8, 50)
            Dim _cantidad As Decimal = CType(_total.Substring(0, _total.IndexOf("""")), Decimal)

            'Buscar esta linea '<p>VALIDEZ DEL COMPROBANTE: COMPROBANTE  VIGENTE EN EL SAT</p>'
            Dim RegexEstatus As New Text.RegularExpressions.Regex("COMPROBANTE\s([\sA-Z]{1,})\sEN", Text.RegularExpressions.RegexOptions.Multiline)
            ' The pattern needs "COMPROBANTE", one whitespace, then capital letters and whitespace
            ' up to a whitespace before "EN". The group is greedy, so it ends at the last such "
            ' EN" before a character outside that set. Example: "COMPROBANTE VIGENTE EN EL
            ' SAT</p>" gives "VIGENTE". A failed match gives Group.Value as an empty string rather
            ' than Nothing, so it passes through this If and the next line turns it into "NO
            ' ENCONTRADO".
            Dim EstatusComprobante = If(RegexEstatus.Match(CFDIStatus).Groups.Item(1).Value, "NO ENCONTRADO")
            EstatusComprobante = If(String.IsNullOrEmpty(EstatusComprobante), "NO ENCONTRADO", EstatusComprobante)

            ' Only "CANCELADO" marks the invoice as cancelled. "VIGENTE", "NO ENCONTRADO" and any
            ' other text leave EstatusVigente True, so both cancelled flags are cleared and the
            ' record is saved. The list overload, by contrast, skips records the SAT did not find.
            If EstatusComprobante = "VIGENTE" Then
                EstatusVigente = True
            End If
            If EstatusComprobante = "CANCELADO" Then
                EstatusVigente = False
            End If


            ' The extracted text is stored as it is, e.g. "VIGENTE" or "NO ENCONTRADO".
            ComprobanteInfo.EstatusSAT = EstatusComprobante



            If EstatusVigente = False Then


                If ComprobanteInfo.isCancelledSAT = False Then
                    ComprobanteInfo.CancelledOnSAT = DateTime.Now()
                End If
                If ComprobanteInfo.IsCancelled = False Then
                    ComprobanteInfo.CancelledOn = DateTime.Now()
                End If
                ComprobanteInfo.IsCancelled = True
                ComprobanteInfo.isCancelledSAT = True
            Else
                ComprobanteInfo.IsCancelled = False
                ComprobanteInfo.isCancelledSAT = False
            End If

            Dim myresultado As Integer = 0
            myresultado = TempFacturasBAL.SetComprobanteVigente(ComprobanteInfo)
            If myresultado > 0 Then
                ComprobanteInfo = TempFacturasBAL.GetComprobante(ComprobanteInfo.UUID, "eFact_ReceivedCFD")
                Dim myresultado2 As Integer = TempFacturasBAL.SetEstatusDeComprobanteRespectoAZalrevik(ComprobanteInfo)

            End If

        Catch
            Return False
        End Try
        ' Reached whenever no exception occurred, whether or not SetComprobanteVigente reported
        ' success.
        Return True
    End Function

    ''' <summary>
    ''' Points the global CONFIG at another project's databases. The project is read from the local
    ''' store first, and from the licence service when that gives Nothing. A project found with Id
    ''' above 0 fills CONFIG and gives True. A ProjectId of 0 or less, no project, or any exception
    ''' gives False. An exception inside the With block leaves the fields already assigned changed.
    ''' </summary>
    Public Function ChangeConfig99Connection(ByVal ProjectId As Integer) As Boolean
        Try
            If ProjectId > 0 Then
                Dim LicenseService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                ' LicenseServiceActive is called before either lookup, even when the local store
                ' has the project.
                LicenseService.LicenseServiceActive()

                Dim projectinfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

                Dim projectBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                projectinfo = projectBal.GetProjectFromSys(ProjectId)

                If projectinfo Is Nothing Then
                    projectinfo = LicenseService.GetProject(ProjectId)
                End If

                Dim MensajeEstado As String = String.Empty
                If projectinfo IsNot Nothing AndAlso projectinfo.Id > 0 Then

                    ' From here on, every later call in this class that reads CONFIG uses these
                    ' values; VerFormato relies on this to search each module in its own project.
                    With CONFIG
                        .ProjectName = projectinfo.ConfigurationName
                        .LicenseSerial = projectinfo.LicenseSerial
                        .LicenseObjectId = projectinfo.LicenseObjectId
                        .ProjectCode = projectinfo.Id


                        ' The three connection strings are built from the project's ebook, Estuder
                        ' and password fields (server, user, password and database for each).
                        .SystemConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectinfo.EbookServer, projectinfo.EbookUser, projectinfo.EbookPassword, projectinfo.EbookDatabase)

                        .EstuderConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectinfo.EstuderServer, projectinfo.EstuderUser, projectinfo.EstuderPassword, projectinfo.EstuderDatabase)
                        .PassConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectinfo.PasswordServer, projectinfo.PasswordUser, projectinfo.PasswordPassword, projectinfo.PasswordDatabase)

                        ' The CONN_STRING_ fields are kept in step: CONN_STRING_SIST takes the
                        ' Estuder string, CONN_STRING_PASS the password string and
                        ' CONN_STRING_BOOK the system string.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString

                    End With

                    Return True
                End If

            End If

        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Finds an invoice by UUID across the modules and opens its format from the first module that
    ''' has it. For each module in the list, CONFIG is switched to that module's project through
    ''' ChangeConfig99Connection, and the module is skipped when GetSatelliteAlert returns
    ''' something. Otherwise it either runs a report (Zalrevik, AuditaNet) or opens a preview
    ''' (ValidaNet, Facturak). CONFIG is not switched back, so after the call it holds the
    ''' connection of the last module tried.
    ''' </summary>
    Public Function VerFormato(ByVal ProjectsIds As Dictionary(Of Integer, Integer), ByVal UUID As String, ByVal BookId As Integer, ByVal CfdModule As eCFDModules, Optional ByVal FindOnAllModules As Boolean = True) As Boolean
        Try

            ' A blank UUID throws into the outer Catch, which shows "VerFormato: ..." and gives
            ' False.
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("No se recibió el UUID del comprobante")
            End If

            Dim TempCfdModules As New Generic.List(Of String)
            ' Each module appears in the list once. Example: CfdModule = ValidaNet with
            ' FindOnAllModules gives ValidaNet, Zalrevik, AuditaNet, Facturak.
            TempCfdModules.Add(CfdModule)

            If FindOnAllModules Then

                If Not (TempCfdModules.Contains(eCFDModules.Zalrevik)) Then
                    TempCfdModules.Add(eCFDModules.Zalrevik)
                End If
                If Not (TempCfdModules.Contains(eCFDModules.AuditaNet)) Then
                    TempCfdModules.Add(eCFDModules.AuditaNet)
                End If
                If Not (TempCfdModules.Contains(eCFDModules.ValidaNet)) Then
                    TempCfdModules.Add(eCFDModules.ValidaNet)
                End If
                If Not (TempCfdModules.Contains(eCFDModules.Facturak)) Then
                    TempCfdModules.Add(eCFDModules.Facturak)
                End If
            End If

            ' Read once, before any switch. A module with no entry in ProjectsIds is therefore
            ' searched on the project that was current when the call began, not on one a previous
            ' module switched to.
            Dim CurrenctConfigCode As Integer = CInt(CONFIG.ProjectCode)
            Dim FacturaEncontrada As Boolean = False
            For Each itm In TempCfdModules
                Try
                    Select Case itm
                        Case eCFDModules.Zalrevik
                            ' Key 0 selects Zalrevik's project; a Nothing dictionary or a missing
                            ' key falls back to the starting project.
                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(0), ProjectsIds(0), CurrenctConfigCode))

                            ' A non-Nothing alert for the module skips it without any message.
                            If MOD_Funciones.GetSatelliteAlert(CONFIG.SystemConnectionString, "Zalrevik") Is Nothing Then

                                Dim gMaestraBAL As New Business.CLS_gMaestraBAL
                                Dim gMaestraInfo As Entity.CLS_gMaestraInfo
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID)
                                If gMaestraInfo IsNot Nothing Then

                                    Dim TempReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                    Dim TempReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

                                    ' Origen is compared exactly after trimming, so "Recibos de
                                    ' Nómina" picks the receipts report and any other origin the
                                    ' general one; AuditaNet does the same with the SAT variants
                                    ' of both reports.
                                    If String.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()) Then
                                        TempReportInfo = TempReportBAL.GetReport("GetRecibos")
                                    Else
                                        TempReportInfo = TempReportBAL.GetReport("GetComprobantes")
                                    End If

                                    Dim TempParameterList As New ArrayList()
                                    Dim TipoComparasionArgument As String = String.Empty
                                    ' The argument starts empty, so the list holds just the
                                    ' matched record's ID as text, e.g. "345".
                                    If String.IsNullOrEmpty(TipoComparasionArgument) Then
                                        TipoComparasionArgument = gMaestraInfo.ID.ToString()
                                    Else
                                        TipoComparasionArgument = String.Format("{0},{1}", TipoComparasionArgument, gMaestraInfo.ID)
                                    End If
                                    TempParameterList.Add(TipoComparasionArgument)

                                    Dim TempReportWinBAL As New WinForms.eBook.CLS_Report
                                    TempReportWinBAL.PerformReport(TempReportInfo.Id, TempParameterList, FormsWindowState.Normal)
                                    FacturaEncontrada = True
                                    ' Exit For ends the module loop at the first module that shows
                                    ' the invoice, so the modules after it are not contacted.
                                    Exit For
                                End If
                            End If
                        Case eCFDModules.AuditaNet
                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(1), ProjectsIds(1), CurrenctConfigCode))

                            If MOD_Funciones.GetSatelliteAlert(CONFIG.SystemConnectionString, "AuditaNet") Is Nothing Then
                                Dim gMaestraBAL As New Business.CLS_gMaestraBAL
                                Dim gMaestraInfo As Entity.CLS_gMaestraInfo
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID)
                                If gMaestraInfo IsNot Nothing Then
                                    Dim TempReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                    Dim TempReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                                    If String.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()) Then
                                        TempReportInfo = TempReportBAL.GetReport("GetRecibosSAT")
                                    Else
                                        TempReportInfo = TempReportBAL.GetReport("GetComprobantesSAT")
                                    End If
                                    ' In AuditaNet a missing report moves on to the next module.
                                    ' In Zalrevik the same case throws inside the per-module Try
                                    ' and also moves on.
                                    If TempReportInfo Is Nothing Then Continue For
                                    Dim TempParameterList As New ArrayList()
                                    Dim TipoComparasionArgument As String = String.Empty
                                    If String.IsNullOrEmpty(TipoComparasionArgument) Then
                                        TipoComparasionArgument = gMaestraInfo.ID.ToString()
                                    Else
                                        TipoComparasionArgument = String.Format("{0},{1}", TipoComparasionArgument, gMaestraInfo.ID)
                                    End If
                                    TempParameterList.Add(TipoComparasionArgument)
                                    Dim TempReportWinBAL As New WinForms.eBook.CLS_Report
                                    TempReportWinBAL.PerformReport(TempReportInfo.Id, TempParameterList, FormsWindowState.Normal)
                                    FacturaEncontrada = True
                                    Exit For
                                End If
                            End If
                        Case eCFDModules.ValidaNet
                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(2), ProjectsIds(2), CurrenctConfigCode))

                            If MOD_Funciones.GetSatelliteAlert(CONFIG.SystemConnectionString, "ValidaNet") Is Nothing Then
                                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                                Dim ComprobanteInfo As EntityObjects.CLS_ComprobanteInfo = Nothing
                                Dim TempBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                                ' A received book id of 0 or less leaves ComprobanteInfo as
                                ' Nothing, and the search moves on to the next module.
                                Dim TempBookId As Integer = TempBAL.GetBookId("eFact_ReceivedCFD")
                                If TempBookId > 0 Then
                                    Dim ReceivedComprobanteBAL As New BusinessLayer.CLS_ReceivedComprobanteBAL
                                    ComprobanteInfo = ComprobanteBAL.GetComprobante2(UUID, TempBookId)

                                End If
                                If ComprobanteInfo IsNot Nothing Then
                                    ' Set to "Recibidas" before the preview, the same series name
                                    ' ExportPDF uses for received invoices.
                                    ComprobanteInfo.FolioSeries = "Recibidas"

                                    ' Records with Version "CBB" use the CBB preview. Others open
                                    ' their stored PDF when the attachment has a file name, and
                                    ' the generated preview otherwise. A Nothing file name would
                                    ' make Trim throw into the per-module Catch.
                                    If Not (ComprobanteInfo.Version = "CBB") Then
                                        Dim _FileFieldAttachmentBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                                        Dim _FileName As String = _FileFieldAttachmentBAL.GetFileName(ComprobanteInfo.OperationBookId, "E", ComprobanteInfo.OperationId, "PDFFile").Trim()
                                        If String.IsNullOrWhiteSpace(_FileName) Then
                                            CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, FormsWindowState.Normal)
                                        Else
                                            CLS_FacturaPreview.ShowPreviewPDF(ComprobanteInfo, False)
                                        End If
                                    Else
                                        CLS_FacturaPreview.ShowPreviewCBB(ComprobanteInfo)
                                    End If
                                    FacturaEncontrada = True
                                    Exit For
                                End If
                            End If
                        Case eCFDModules.Facturak
                            ChangeConfig99Connection(If(ProjectsIds IsNot Nothing AndAlso ProjectsIds.ContainsKey(3), ProjectsIds(3), CurrenctConfigCode))

                            If MOD_Funciones.GetSatelliteAlert(CONFIG.SystemConnectionString, "Facturak") Is Nothing Then


                                Dim TempFacturasBAL As New BusinessLayer.CLS_ComprobanteBAL
                                Dim TempInvoiceInfo As CLS_ComprobanteInfo = Nothing
                                ' A positive BookId limits the lookup to that book; 0 or less
                                ' searches by UUID alone.
                                If BookId > 0 Then
                                    TempInvoiceInfo = TempFacturasBAL.GetComprobante2(UUID, BookId)
                                Else
                                    TempInvoiceInfo = TempFacturasBAL.GetComprobanteByUUID(UUID)
                                End If

                                If TempInvoiceInfo IsNot Nothing Then
                                    If TempInvoiceInfo.Version <> "CBB" Then

                                        Dim _FileFieldAttachmentBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL

                                        Dim _FileName As String = _FileFieldAttachmentBAL.GetFileName(TempInvoiceInfo.OperationBookId, "E", TempInvoiceInfo.OperationId, "PDFFile").Trim()

                                        If String.IsNullOrWhiteSpace(_FileName) Then
                                            CLS_FacturaPreview.ShowPreviewSelector(TempInvoiceInfo, FormsWindowState.Normal)
                                        Else
                                            CLS_FacturaPreview.ShowPreviewPDF(TempInvoiceInfo, False)
                                        End If

                                    Else
                                        CLS_FacturaPreview.ShowPreviewCBB(TempInvoiceInfo)
                                    End If
                                    FacturaEncontrada = True
                                    Exit For
                                End If
                            End If
                    End Select
                Catch ex As Exception
                    ' Only the console sees these errors. The user gets the single message below,
                    ' and only if no module showed the invoice.
                    Console.WriteLine(String.Format("{0}: {1}", itm, ex.Message))
                End Try
            Next

            If Not (FacturaEncontrada) Then
                MessageBox.Show("No fue posible abrir el formato para visualizar el comprobante.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Return FacturaEncontrada

        Catch ex As Exception
            ' Exit Try leaves the Catch for End Function, so after this message the result is
            ' False.
            MessageBox.Show(String.Format("VerFormato: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Try
        End Try

    End Function

End Class
