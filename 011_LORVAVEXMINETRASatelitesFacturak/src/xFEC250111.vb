' Edit form for one mail template object. On its first activation it creates a template if the
' caller supplied none, binds each editor control to one of the template's properties, and fills
' the operation-type lookup from a table of document types. Saving commits pending control edits,
' copies the HTML body explicitly, and validates the required fields and the address format. It
' then passes the template to the business layer, stores the returned integer, and closes with an
' OK result. The bEnableEvents flag guards both the activation and save handlers against re-entry,
' and Finally blocks reset it on every exit path.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC250111

#Region "Global Scoope Vars"
    ''' <summary>
    ''' Receives the integer returned by the business layer's Save and stays 0 if no save succeeds,
    ''' so a caller can read it after the form closes.
    ''' </summary>
    Public m_nIdtemplate As Integer = 0
#End Region

#Region "Properties"

    Public Property EmailTemplate As CLS_MailTemplateInfo

    Public Property dtOperationsType As DataTable

#End Region

    Private Sub xFEC250111_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated fires every time the form regains focus, and adding a second binding for the
        ' same control property would throw, so bStart limits the setup to the first activation.
        If (bStart) Then
            bStart = False
            If (bEnableEvents) Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name

                Try
                    ' A template set by the caller before activation is edited in place; otherwise
                    ' a blank one gives the bindings a target.
                    If (EmailTemplate Is Nothing) Then
                        EmailTemplate = New CLS_MailTemplateInfo()
                    End If

                    OperationTypeLookUpEdit.DataBindings.Add("EditValue", EmailTemplate, "OperationType")
                    DisplayNameTextEdit.DataBindings.Add("Text", EmailTemplate, "DisplayName")
                    EmailTextEdit.DataBindings.Add("Text", EmailTemplate, "Email")
                    SubjectTextEdit.DataBindings.Add("Text", EmailTemplate, "Subject")
                    SendPDFFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendPdfFile")
                    SendXMLFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendXmlFile")
                    BodyHtmlEditor.DataBindings.Add("BodyInnerHTML", EmailTemplate, "Body")
                    SendByWebServiceCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByWebService")
                    SendByOutlookCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByOutlook")

                    ' The table is fetched from the business layer only when the caller has not
                    ' already assigned one.
                    If (dtOperationsType Is Nothing) Then
                        Dim oTiposComprobante = New CLS_TipoComprobanteBAL()
                        dtOperationsType = oTiposComprobante.GetTiposComprobanteTable()
                    End If

                    ' The lookup shows the TypeDescription column and puts the NUM_DOC value of
                    ' the chosen row into EditValue, which the earlier binding carries to
                    ' OperationType.
                    With OperationTypeLookUpEdit.Properties
                        .DataSource = dtOperationsType
                        .DisplayMember = "TypeDescription"
                        .ValueMember = "NUM_DOC"
                    End With

                Catch ex As Exception
                    MessageBox.Show($"xFEC250011_Activated: {ex.Message}")
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try

                ' Pending edits must reach EmailTemplate before the save; otherwise a value still
                ' being typed in the focused control could be lost.
                EndCurrentEdit()

                ' Exit Sub inside Try still runs the Finally block, so the guard flag and cursor
                ' are restored and the form stays open for correction.
                If Not FormIsValid() Then Exit Sub

                Dim EmailTemplateBAL = New CLS_MailTemplateBAL()
                m_nIdtemplate = EmailTemplateBAL.Save(EmailTemplate)

                MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' A caller that opened the form with ShowDialog reads OK only after a successful
                ' save, because any failure skips this line.
                DialogResult = DialogResult.OK

                Close()
            Catch ex As Exception
                MessageBox.Show($"SaveBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarLargeButtonItemCampos_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItemCampos.ItemClick
        Dim frmCampos = New xFEC250012()

        ' Opens as a non-modal MDI child when this form is an MDI child, otherwise as a modal dialog.
        If (Me.MdiParent IsNot Nothing) Then
            frmCampos.MdiParent = Me.MdiParent
            frmCampos.Show()
        Else
            ' ShowDialog returns only after the dialog closes, so the form can be disposed here;
            ' Show returns at once, so the other branch does not dispose.
            frmCampos.ShowDialog()
            frmCampos.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Errors are rethrown to the caller, which shows them, so the save stops after a failure.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            ' Each lookup uses the property name given in the Activated handler; a name with no
            ' binding makes this line throw, which stops the save.
            OperationTypeLookUpEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            DisplayNameTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            EmailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            SubjectTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            SendPDFFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            SendXMLFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            BodyHtmlEditor.DataBindings("BodyInnerHTML").BindingManagerBase.EndCurrentEdit()
            SendByWebServiceCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            SendByOutlookCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            ' The body is also copied straight from the editor, so the template holds the editor's
            ' current HTML whether or not the binding pushed it.
            EmailTemplate.Body = BodyHtmlEditor.BodyInnerHTML

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Function FormIsValid() As Boolean
        Try
            ' Checks run in field order and stop at the first failure, focusing that control.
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

            ' The format check comes after the empty check, so an empty address gets the more
            ' specific message.
            If Not LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(EmailTextEdit.Text) Then
                MessageBox.Show("Debe escribir un correo electrónica válido.")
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
            MessageBox.Show($"FormIsValid: {ex.Message}")
            Return False
        End Try
    End Function
End Class
