' Drives the user-facing actions on withholding receipts: exporting them to PDF or XML, viewing
' their XML or printed report, generating the CFD and cancelling them, plus a small text-input
' dialog. The selection arrives either as an integer id or as a comma-separated id string. The
' batch exports accept several ids, while the string-based viewing and cancelling routines refuse
' any string that contains a comma. Each routine talks to the user through message boxes and
' creates a fresh business-layer object for the work. The only state kept between calls is the
' general configuration in MOD_General, which Commit loads when it is still empty.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_InvoicesRetencion
    ''' <summary>
    ''' Asks for confirmation and a target folder, then writes one PDF per id into that folder using
    ''' the report registered as RetencionEmitida. Declining either prompt returns without
    ''' exporting. A string such as "12,15" becomes the ids 12 and 15, and "7" becomes the single id
    ''' 7. Integer.Parse throws on any piece that is not a whole number, and nothing in this routine
    ''' catches it.
    ''' </summary>
    Public Sub Export2PDF(ByVal idRet As String)
        Dim dr As New DialogResult
        Dim idsInvoices() As Integer
        Dim ids() As String
        Dim bal As CLS_ReportBAL
        Dim _result As CLS_ReportInfo
        Dim i As Integer


        dr = MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dr = DialogResult.Yes Then
            Dim open = New FolderBrowserDialog

            If open.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim ruta = open.SelectedPath

            If idRet.Contains(",") Then
                ids = idRet.Split(","c)
                ReDim idsInvoices(ids.Length - 1)
                For i = 0 To ids.Length - 1
                    idsInvoices(i) = Integer.Parse(ids(i))
                Next
            Else
                ReDim idsInvoices(0)
                idsInvoices(0) = Integer.Parse(idRet)
            End If

            bal = New CLS_ReportBAL()
            For i = 0 To idsInvoices.Length - 1
                Dim parametersValue As New ArrayList
                parametersValue.Add(idsInvoices(i))

                ' The report definition is looked up again on each pass. An id is exported only
                ' when a definition with a positive Id comes back, and the closing success message
                ' is shown either way.
                _result = bal.GetReport("RetencionEmitida")
                If _result IsNot Nothing AndAlso _result.Id > 0 Then
                    Dim _reportWin As New WinForms.eBook.CLS_Report
                    ' The export receives the report's Name, a one-item parameter list holding the
                    ' current id, and the chosen folder.
                    _reportWin.ExportReportToPDF(_result.Name, parametersValue, ruta)
                End If

            Next

            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & ruta, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Uses the same confirmation, folder choice and id parsing as Export2PDF. Each id is then
    ''' written as XML by the retention business layer straight into the chosen folder, with no
    ''' report lookup.
    ''' </summary>
    Public Sub Export2XML(ByVal idRet As String)
        Dim dr As New DialogResult
        Dim idsInvoices() As Integer
        Dim ids() As String
        Dim bal As CLS_RetencionesBAL
        Dim _result As CLS_ReportBAL
        Dim i As Integer

        dr = MessageBox.Show("¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dr = DialogResult.Yes Then
            Dim open = New FolderBrowserDialog

            If open.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim ruta = open.SelectedPath

            If idRet.Contains(",") Then
                ids = idRet.Split(","c)
                ReDim idsInvoices(ids.Length - 1)
                For i = 0 To ids.Length - 1
                    idsInvoices(i) = Integer.Parse(ids(i))
                Next
            Else
                ReDim idsInvoices(0)
                idsInvoices(0) = Integer.Parse(idRet)
            End If

            _result = New CLS_ReportBAL()
            bal = New CLS_RetencionesBAL()

            For i = 0 To idsInvoices.Length - 1
                bal.ExportToXML(idsInvoices(i), ruta)

            Next

            MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & ruta, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Exit Sub
        End If
    End Sub
    Public Sub ViewXML(ByVal idRet As String)
        Dim bal As CLS_RetencionesBAL
        Dim _result As CLS_ComprobanteInfo
        Dim idRetData As Object

        ' Only one receipt can be shown at a time, so any comma ends the routine after a notice.
        ' An id of zero or less is ignored, and nothing appears when no XML text is stored for the
        ' receipt.
        If idRet.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de una Retencion para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", System.Environment.NewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            idRetData = Integer.Parse(idRet)
            If idRetData > 0 Then
                bal = New CLS_RetencionesBAL()
                _result = bal.GetComprobanteXML(idRetData)
                If _result IsNot Nothing AndAlso Not String.IsNullOrEmpty(_result.CFDXML) Then
                    ' The Using block disposes the viewer form once its modal dialog closes.
                    Using _info As New xFEC750010(_result)
                        _info.ShowDialog()
                    End Using
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cancels one receipt by loading its entity and passing it to the business layer. Any
    ''' exception, including a parse failure or an error while cancelling, is caught and shown with
    ''' its message text. The success message therefore appears only when CancelarRetencion returns
    ''' normally.
    ''' </summary>
    Public Sub CancelarRetencion(ByVal idRet As String)
        Dim bal As CLS_RetencionesBAL
        Dim _result As CFDLib.Entities.Retenciones.RetencionesEntity
        Try
            If idRet.Contains(",") Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Retencion para cancelar,{0}Debe seleccionar únicamente una retencion para cancelar.{0}No se realizará ninguna acción.", System.Environment.NewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If (Integer.Parse(idRet) > 0) Then
                    bal = New CLS_RetencionesBAL()
                    _result = bal.GetRetencion(CInt(idRet))

                    bal.CancelarRetencion(_result)
                    MessageBox.Show("Retencion cancelada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the RetencionEmitida report for one id. Unlike the PDF export, it passes the
    ''' definition's Id rather than its Name. It shows an error when no definition with a positive
    ''' Id is found.
    ''' </summary>
    Public Sub ViewReport(ByVal idRet As Integer)
        Dim ids As ArrayList
        Dim bal As CLS_ReportBAL
        Dim _result As CLS_ReportInfo

        ids = New ArrayList()
        ids.Add(idRet)

        bal = New CLS_ReportBAL()
        _result = bal.GetReport("RetencionEmitida")

        If _result IsNot Nothing AndAlso _result.Id > 0 Then
            Dim y As New WinForms.eBook.CLS_Report
            y.PerformReport(_result.Id, ids, 0)
        Else
            MessageBox.Show(String.Format("No ha sido posible crear el reporte.{0}No se realizará ninguna acción.", System.Environment.NewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Loads the receipt in the shape that the configured CFD version needs and hands it to
    ''' CreateCfdWithLorvavexLibrary2. The success message appears only when that call returns
    ''' something, and any exception is turned into an error box.
    ''' </summary>
    Public Sub Commit(ByVal id As Integer)
        Dim bal As CLS_RetencionesBAL
        Dim item As CFDLib.Entities.Retenciones.RetencionesEntity

        bal = New Satelites.Facturak.BusinessLayer.CLS_RetencionesBAL()
        ' The connection string is set on the business object before any of its data calls below.
        bal.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

        Try

            ' The general configuration is shared through MOD_General and is loaded here only when
            ' no earlier call has filled it, so later calls reuse it.
            If (MOD_General.gGeneralConfig Is Nothing) Then
                Dim bgc As New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                MOD_General.gGeneralConfig = bgc.LoadGeneralConfiguracion
            End If

            item = Nothing
            ' The configured CFD version picks the loader (CFDI 4.0's retention is built as 2.0). For any
            ' version other than these three, item stays Nothing.
            If MOD_General.gGeneralConfig.CFDVersion = eCFDVersion.CFDI33 OrElse MOD_General.gGeneralConfig.CFDVersion = eCFDVersion.CFDI40 Then item = bal.GetRetencion20(id)
            If MOD_General.gGeneralConfig.CFDVersion = eCFDVersion.CFDI22 Then item = bal.GetRetencion(id)

            If bal.CreateCfdWithLorvavexLibrary2(item, True) IsNot Nothing Then
                MessageBox.Show("Proceso realizado correctamente")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Zero is treated as no selection. The receipt is loaded before the question is asked so the
    ''' confirmation can show its Serie and Folio.
    ''' </summary>
    Public Sub Cancel(ByVal idRet As Integer)
        If idRet = 0 Then
            MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
            Exit Sub
        End If

        Dim balR As New Satelites.Facturak.BusinessLayer.CLS_RetencionesBAL()
        Dim f As CFDLib.Entities.Retenciones.RetencionesEntity
        f = balR.GetRetencion(idRet)

        Select Case MessageBox.Show(String.Format("¿Desea Cancelar la Factura, Serie: " & f.Retenciones.Serie & " Folio: " & f.Retenciones.FolioInt & " ?", idRet), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Case DialogResult.Yes
                ' Receipts already cancelled in the system produce a message whose text
                ' differs by whether the SAT also shows it cancelled; the rest are cancelled.
                If f.Retenciones.IsCancelled Then
                    If f.Retenciones.IsCancelledSAT Then
                        MessageBox.Show("El Comprobante CFDI de Retenciones, Serie: " & f.Retenciones.Serie & " Folio: " & f.Retenciones.FolioInt & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("El Comprobante CFDI de Retenciones, Serie: " & f.Retenciones.Serie & " Folio: " & f.Retenciones.FolioInt & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        balR.CancelarRetencion(f)
                    End If
                Else
                    balR.CancelarRetencion(f)
                    MessageBox.Show("Retencion cancelada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
        End Select

    End Sub
    Public Sub sendByMail(ParamArray ids() As String)

    End Sub

End Class
''' <summary>
''' Builds a modal one-field text prompt in code. The private constructor means it is used only
''' through the shared Show function.
''' </summary>
Public Class CLS_Prompt
    Private Sub New()
    End Sub
    ''' <summary>
    ''' The value parameter is ByRef: it seeds the text box and, once the dialog closes by either
    ''' button, receives whatever text is there. Callers must check the returned DialogResult before
    ''' trusting it. OK comes from Aceptar or Enter, and Cancel comes from Cancel or Esc.
    ''' </summary>
    Public Shared Function Show(ByVal title As String, ByVal promptText As String, ByRef value As String) As DialogResult
        Dim form As New Form()
        Dim label As New Label()
        Dim textBox As New TextBox()
        Dim buttonOk As New Button()
        Dim buttonCancel As New Button()

        form.Text = title
        label.Text = promptText
        textBox.Text = value
        buttonOk.Text = "Aceptar"
        buttonCancel.Text = "Cancel"

        buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        label.SetBounds(9, 20, 372, 13)
        textBox.SetBounds(12, 36, 372, 20)
        buttonOk.SetBounds(228, 72, 75, 23)
        buttonCancel.SetBounds(309, 72, 75, 23)

        label.AutoSize = True
        textBox.Anchor = textBox.Anchor Or AnchorStyles.Right
        buttonOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        buttonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        form.ClientSize = New Size(396, 107)
        form.Controls.AddRange(New Control() {label, textBox, buttonOk, buttonCancel})
        ' The width is recomputed after the auto-sized label is added, as Math.Max(300,
        ' label.Right + 10). A label ending at x=200 gives a width of 300, and one ending at x=450
        ' gives 460.
        form.ClientSize = New Size(Math.Max(300, label.Right + 10), form.ClientSize.Height)
        form.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        form.StartPosition = FormStartPosition.CenterScreen
        form.MinimizeBox = False
        form.MaximizeBox = False
        form.AcceptButton = buttonOk
        form.CancelButton = buttonCancel

        Dim dialogResult As DialogResult = form.ShowDialog()
        ' The text is read before Dispose because the text box is disposed together with the form.
        value = textBox.Text
        form.Dispose()
        Return dialogResult
    End Function
End Class
