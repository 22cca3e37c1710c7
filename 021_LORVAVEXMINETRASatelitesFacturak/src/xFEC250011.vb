' An editing form for a single mail template object, whose controls are two-way data-bound to its
' properties. The first activation creates the bindings and fills the operation-type lookup.
' Saving then commits pending control edits, validates the required fields, and persists the
' object through the business layer. The bStart and bEnableEvents flags keep setup from running
' twice and block re-entry while a handler is busy.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC250011
    ''' <summary>
    ''' The caller may assign a template before the form is first activated to edit it; if none is
    ''' set, activation binds a new empty one.
    ''' </summary>
    Public Property EmailTemplate As CLS_MailTemplateInfo
        Get
            Return Me.m_EmailTemplate
        End Get
        Set(value As CLS_MailTemplateInfo)
            Me.m_EmailTemplate = value
        End Set
    End Property
    Private m_EmailTemplate As CLS_MailTemplateInfo
    Private m_dtOperationTypes As DataTable
    ''' <summary>
    ''' The caller may preload this table to skip the database query at activation.
    ''' </summary>
    Public Property dtOperationsType() As DataTable
        Get
            Return m_dtOperationTypes
        End Get
        Set(ByVal value As DataTable)
            m_dtOperationTypes = value
        End Set
    End Property

    ''' <summary>
    ''' Activated fires each time the form regains focus, but bStart limits setup to the first time.
    ''' This matters because binding the same control property twice throws.
    ''' </summary>
    Private Sub xFEC250011_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name
                Try
                    If (EmailTemplate Is Nothing) Then EmailTemplate = New CLS_MailTemplateInfo()
                    ' Each binding maps a control property to the template property of the given
                    ' name, so edits flow into EmailTemplate without copying code.
                    OperationTypeLookUpEdit.DataBindings.Add("EditValue", EmailTemplate, "OperationType")
                    DisplayNameTextEdit.DataBindings.Add("Text", EmailTemplate, "DisplayName")
                    EmailTextEdit.DataBindings.Add("Text", EmailTemplate, "Email")
                    SubjectTextEdit.DataBindings.Add("Text", EmailTemplate, "Subject")
                    SendPDFFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendPdfFile")
                    SendXMLFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendXmlFile")
                    BodyHtmlEditor.DataBindings.Add("BodyInnerHTML", EmailTemplate, "Body")
                    SendByWebServiceCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByWebService")
                    SendByOutlookCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByOutlook")
                    ' The operation types are fetched only when the caller has not supplied them.
                    If (dtOperationsType Is Nothing) Then
                        Dim BusinessObject As New CLS_TipoComprobanteBAL
                        dtOperationsType = BusinessObject.GetTiposComprobanteTable()
                    End If
                    ' The lookup shows TypeDescription, but the NUM_DOC value becomes EditValue
                    ' and so reaches OperationType through the binding above.
                    With Me.OperationTypeLookUpEdit.Properties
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

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub SaveBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Edits must be committed before saving, or a value still being typed in a focused
                ' control would not yet be in EmailTemplate.
                EndCurrentEdit()
                If FormIsValid() Then
                    Dim bo As New BusinessLayer.CLS_MailTemplateBAL()
                    bo.Save(EmailTemplate)
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting OK lets a caller that opened the form modally tell a successful save
                    ' from a plain close.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show($"SaveBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub BarLargeButtonItemCampos_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemCampos.ItemClick
        Dim frm As New xFEC250012()
        ' With an MDI parent the field list opens beside this form; otherwise it is modal.
        If Me.MdiParent IsNot Nothing Then
            frm.MdiParent = Me.MdiParent
            frm.Show()
        Else
            frm.ShowDialog()
            ' Unlike a modeless form, a form shown with ShowDialog is not disposed when it closes,
            ' so it is disposed here.
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Forces each binding to write its control's current value into EmailTemplate. An exception
    ''' propagates to the save handler, which reports it.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            OperationTypeLookUpEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            DisplayNameTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            EmailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            SubjectTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            SendPDFFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            SendXMLFileCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            BodyHtmlEditor.DataBindings("BodyInnerHTML").BindingManagerBase.EndCurrentEdit()
            SendByWebServiceCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            SendByOutlookCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            ' The body is also copied directly, so the template holds the editor's current HTML
            ' even if the binding did not push it.
            EmailTemplate.Body = BodyHtmlEditor.BodyInnerHTML
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Checks the required fields in order and focuses the first empty one. It reads the controls
    ''' rather than the template. If an exception occurs, it shows a message and the function
    ''' returns False by default, so nothing is saved.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If (OperationTypeLookUpEdit.EditValue Is Nothing) Then
                MessageBox.Show("Debe indicar el tipo de operación a utilizar.")
                OperationTypeLookUpEdit.Focus()
                Return False
            End If
            If (String.IsNullOrEmpty(DisplayNameTextEdit.Text)) Then
                MessageBox.Show("Debe indicar el nombre a desplegar.")
                DisplayNameTextEdit.Focus()
                Return False
            End If
            If (String.IsNullOrEmpty(EmailTextEdit.Text)) Then
                MessageBox.Show("Debe indicar el correo a utilizar para enviar el correo.")
                EmailTextEdit.Focus()
                Return False
            End If
            If (String.IsNullOrEmpty(SubjectTextEdit.Text)) Then
                MessageBox.Show("Debe indicar el asunto a utilizar para enviar el correo.")
                SubjectTextEdit.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show($"FormIsValid: {ex.Message}")
        End Try
    End Function

End Class
