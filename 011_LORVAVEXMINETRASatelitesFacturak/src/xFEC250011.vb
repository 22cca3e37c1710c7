' Edits a mail template object (sender name, address, subject, HTML body, attachment flags,
' delivery-channel flags and operation type) through WinForms data bindings, and saves it through
' the business layer. On its first activation the form binds each control to a property of
' EmailTemplate and fills the operation-type lookup from a table. Saving pushes pending control
' edits into the template, checks four required fields, then saves and closes with
' DialogResult.OK. While either handler is busy, bEnableEvents is False, which blocks re-entry; a
' Finally block restores it afterwards.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC250011

    ''' <summary>
    ''' A caller can set this before the form is first activated so an existing template is edited;
    ''' if it is left as Nothing, a blank one is created at activation.
    ''' </summary>
    Public Property EmailTemplate As CLS_MailTemplateInfo

    ''' <summary>
    ''' If a caller supplies this table, it is used as is; otherwise it is loaded once at
    ''' activation.
    ''' </summary>
    Public Property dtOperationsType As DataTable


    Private Sub xFEC250011_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' bStart is cleared before the setup runs, so the bindings are added only on the first
        ' activation. Adding them again would throw, because a control property can be bound only
        ' once.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                ' Actualiza la barra de estado en todos los formularios `
                ' que asi lo requieran.
                StatusMinetraXtraStatusBar.FormName = Me.Name

                Try
                    ' The bindings below need a non-null data source, so a new empty template
                    ' stands in when none was supplied.
                    If EmailTemplate Is Nothing Then
                        EmailTemplate = New CLS_MailTemplateInfo
                    End If

                    'Carga de Datos
                    OperationTypeLookUpEdit.DataBindings.Add("EditValue", EmailTemplate, "OperationType")
                    DisplayNameTextEdit.DataBindings.Add("Text", EmailTemplate, "DisplayName")
                    EmailTextEdit.DataBindings.Add("Text", EmailTemplate, "Email")
                    SubjectTextEdit.DataBindings.Add("Text", EmailTemplate, "Subject")
                    SendPDFFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendPdfFile")
                    SendXMLFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendXmlFile")
                    BodyHtmlEditor.DataBindings.Add("BodyInnerHTML", EmailTemplate, "Body")
                    SendByWebServiceCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByWebService")
                    SendByOutlookCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByOutlook")

                    If dtOperationsType Is Nothing Then
                        Dim brTipoComprobante As New CLS_TipoComprobanteBAL
                        dtOperationsType = brTipoComprobante.GetTiposComprobanteTable
                    End If

                    ' The lookup shows TypeDescription but writes the row's NUM_DOC value into
                    ' OperationType through the EditValue binding.
                    With OperationTypeLookUpEdit.Properties
                        .DataSource = dtOperationsType
                        .DisplayMember = "TypeDescription"
                        .ValueMember = "NUM_DOC"
                    End With
                Catch ex As Exception
                    ' Any failure during setup is only shown to the user, so the form stays open
                    ' with whatever bindings were added before the error.
                    MessageBox.Show(String.Format("xFEC250011_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub


    Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Pending edits are pushed into EmailTemplate before validating, or the value in
                ' the focused field could be left out of the save. EndCurrentEdit rethrows its
                ' errors to the Catch below, so nothing is saved after a failure.
                EndCurrentEdit()

                If FormIsValid() Then
                    Dim brMailTemplate As New CLS_MailTemplateBAL
                    brMailTemplate.Save(EmailTemplate)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' This lets a caller that opened the form with ShowDialog tell a completed
                    ' save apart from closing with Exit.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                ' Errors thrown by EndCurrentEdit or Save land here. The form then stays open with
                ' the user's edits intact.
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarLargeButtonItemCampos_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemCampos.ItemClick
        Dim frm As New xFEC250012
        ' Without an MDI parent, the form is shown modally and disposed once it closes. Otherwise
        ' it opens as a non-blocking MDI child, which WinForms disposes when it is closed.
        If Me.MdiParent Is Nothing Then
            frm.ShowDialog()
            frm.Dispose()
        Else
            frm.MdiParent = Me.MdiParent
            frm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Each binding manager commits its control's value into EmailTemplate, so FormIsValid and Save
    ''' see what is on screen and not the last value committed when focus left a field.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            Me.OperationTypeLookUpEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            Me.DisplayNameTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.EmailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.SubjectTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.SendPDFFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.SendXMLFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.BodyHtmlEditor.DataBindings("BodyInnerHTML").BindingManagerBase.EndCurrentEdit()
            Me.SendByWebServiceCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.SendByOutlookCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

            ' The HTML is also copied directly, so Body matches the editor's current markup even
            ' if the binding did not push it.
            EmailTemplate.Body = BodyHtmlEditor.BodyInnerHTML
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order, and only the first failure is reported. For example, with
    ''' an empty display name and subject, only the display-name message appears, and focus moves to
    ''' that field. The checks read the controls' Text, not the template. Any exception counts as
    ''' invalid.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If OperationTypeLookUpEdit.EditValue Is Nothing Then
                MessageBox.Show("Debe indicar el tipo de operación a utilizar.")
                OperationTypeLookUpEdit.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(DisplayNameTextEdit.Text) Then
                MessageBox.Show("Debe indicar el nombre a desplegar.")
                DisplayNameTextEdit.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(EmailTextEdit.Text) Then
                MessageBox.Show("Debe indicar el correo a utilizar para enviar el correo.")
                EmailTextEdit.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(SubjectTextEdit.Text) Then
                MessageBox.Show("Debe indicar el asunto a utilizar para enviar el correo.")
                SubjectTextEdit.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
        Return False
    End Function

End Class
