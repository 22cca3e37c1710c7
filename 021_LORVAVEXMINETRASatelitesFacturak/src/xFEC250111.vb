' A Windows form for editing one mail template object, the one that invoice emails use. On its
' first activation it binds each editor control to a property of EmailTemplate and fills the
' operation-type lookup. Save pushes pending control edits into that object and validates the
' required fields. It then passes the object to the business layer and closes with DialogResult
' OK. A ribbon button opens a separate form that lists the template's special fields.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports mshtml
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Email
Imports System.Net.Mail
Imports System.Windows.Forms

Public Class xFEC250111


#Region "Propiedades"
    ''' <summary>
    ''' Holds the value returned by the business-layer Save; it stays 0 until a save succeeds, and a
    ''' caller can read it after the form closes with DialogResult OK.
    ''' </summary>
    Public m_nIdtemplate As Integer = 0
    ''' <summary>
    ''' PlantillaCorreo que se edita desde esta form.
    ''' </summary>
    ''' <value>The mail template.</value>
    ''' <returns>The m_ email template.</returns>
    ''' <remarks></remarks>
    Public Property EmailTemplate As CLS_MailTemplateInfo
        Get
            Return m_EmailTemplate
        End Get
        Set(value As CLS_MailTemplateInfo)
            m_EmailTemplate = value
        End Set
    End Property
    Private m_EmailTemplate As CLS_MailTemplateInfo

    Public Property dtOperationsType() As DataTable
        Get
            Return m_dtOperationTypes
        End Get
        Set(value As DataTable)
            m_dtOperationTypes = value
        End Set
    End Property
    Private m_dtOperationTypes As DataTable
#End Region

#Region "Init Form"
    'InitForm
    Private Sub xFEC250111_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        ' Resetting bStart makes the binding setup run once. Adding a second binding for the same
        ' control property raises an exception in WinForms, so a later activation must not repeat
        ' it.
        If bStart = True Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name

                Try

                    ' When the caller assigns no template, the form edits a new empty one, and
                    ' Save then stores that new object.
                    If EmailTemplate Is Nothing Then
                        EmailTemplate = New CLS_MailTemplateInfo
                    End If

                    ' Each binding copies values both ways between the control and the named
                    ' EmailTemplate property. EndCurrentEdit relies on these exact property names
                    ' ("EditValue", "Text", "Checked", "BodyInnerHTML") to find them again.
                    Me.OperationTypeLookUpEdit.DataBindings.Add("EditValue", EmailTemplate, "OperationType")
                    Me.DisplayNameTextEdit.DataBindings.Add("Text", EmailTemplate, "DisplayName")
                    Me.EmailTextEdit.DataBindings.Add("Text", EmailTemplate, "Email")
                    Me.SubjectTextEdit.DataBindings.Add("Text", EmailTemplate, "Subject")
                    Me.SendPDFFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendPdfFile")
                    Me.SendXMLFileCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendXmlFile")
                    Me.BodyHtmlEditor.DataBindings.Add("BodyInnerHTML", EmailTemplate, "Body")
                    Me.SendByWebServiceCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByWebService")
                    Me.SendByOutlookCheckEdit.DataBindings.Add("Checked", EmailTemplate, "SendByOutlook")
                    'load combos
                    If (dtOperationsType Is Nothing) Then
                        Dim bl As New CLS_TipoComprobanteBAL
                        ' The table is queried only when the caller has not already supplied one
                        ' through dtOperationsType, so a preset table skips this call.
                        dtOperationsType = bl.GetTiposComprobanteTable()
                    End If

                    With Me.OperationTypeLookUpEdit.Properties
                        .DataSource = dtOperationsType
                        .DisplayMember = "TypeDescription"
                        ' The lookup shows TypeDescription but stores NUM_DOC as its EditValue.
                        ' Through the binding above, that NUM_DOC value becomes
                        ' EmailTemplate.OperationType.
                        .ValueMember = "NUM_DOC"
                    End With

                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC250011_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End Try
            End If
        End If
    End Sub
#End Region

#Region "Barras"

#Region "Ribbon PageGroup Principal"

#Region "Save"
    ''' <summary>
    ''' Save changes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SaveBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        ' bEnableEvents is cleared for the whole save and restored in Finally, so a second click
        ' during the save does nothing.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' Control values reach EmailTemplate only after their bindings are committed.
                ' Committing them before validation and Save makes both work on the values
                ' currently on screen.
                EndCurrentEdit()
                If (FormIsValid()) Then

                    Dim bl As New CLS_MailTemplateBAL
                    ' Save runs only after every check in FormIsValid passes. Any exception skips
                    ' the success message and the close and is shown by the Catch below.
                    m_nIdtemplate = bl.Save(EmailTemplate)

                    System.Windows.Forms.MessageBox.Show("Configuración guardada correctamente.",
                    "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                    ' Setting DialogResult before Close tells a caller that used ShowDialog that
                    ' the template was saved.
                    Me.DialogResult = DialogResult.OK
                    'close form
                    Me.Close()

                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "CamposEspeciales"
    ''' <summary>
    ''' Muestra los campos especiales que admite una plantilla de correo a utilizar
    ''' para enviar facturas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BarLargeButtonItemCampos_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemCampos.ItemClick
        ' As an MDI child this form opens the field list as a non-modal MDI child; otherwise it
        ' opens as a modal dialog.
        Dim formTpl As New xFEC250012
        If (Not Me.MdiParent Is Nothing) Then
            formTpl.MdiParent = Me.MdiParent
            formTpl.Show()
        Else
            formTpl.ShowDialog()
            ' ShowDialog returns only after the dialog closes, so disposing here is immediate
            ' cleanup. The MDI branch must not dispose, because Show returns while the form is
            ' still open.
            formTpl.Dispose()
        End If
    End Sub
#End Region

#End Region

#End Region


    ''' <summary>
    ''' To endcurrent edits.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            ' Each binding's BindingManagerBase pushes its control's pending value into the
            ' matching EmailTemplate property.
            Me.OperationTypeLookUpEdit.DataBindings.Item("EditValue").BindingManagerBase.EndCurrentEdit()
            Me.DisplayNameTextEdit.DataBindings.Item("Text").BindingManagerBase.EndCurrentEdit()
            Me.EmailTextEdit.DataBindings.Item("Text").BindingManagerBase.EndCurrentEdit()
            Me.SubjectTextEdit.DataBindings.Item("Text").BindingManagerBase.EndCurrentEdit()
            Me.SendPDFFileCheckEdit.DataBindings.Item("Checked").BindingManagerBase.EndCurrentEdit()
            Me.SendXMLFileCheckEdit.DataBindings.Item("Checked").BindingManagerBase.EndCurrentEdit()
            Me.BodyHtmlEditor.DataBindings.Item("BodyInnerHTML").BindingManagerBase.EndCurrentEdit()
            Me.SendByWebServiceCheckEdit.DataBindings.Item("Checked").BindingManagerBase.EndCurrentEdit()
            Me.SendByOutlookCheckEdit.DataBindings.Item("Checked").BindingManagerBase.EndCurrentEdit()
            ' Body is also assigned directly from the editor's inner HTML, so the saved body
            ' matches what the editor holds whether or not the binding commit pushed it.
            EmailTemplate.Body = Me.BodyHtmlEditor.BodyInnerHTML
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Validate the current form.
    ''' </summary>
    ''' <returns>if true the form is valid (ok to save)</returns>
    Private Function FormIsValid() As Boolean
        Try
            ' The checks run in a fixed order and stop at the first failure, which focuses its
            ' control. For example, an empty email reports the missing address, and the format
            ' check runs only on non-empty text.
            If (Me.OperationTypeLookUpEdit.EditValue Is Nothing) Then
                MessageBox.Show("Debe indicar el tipo de operación a utilizar.")
                Me.OperationTypeLookUpEdit.Focus()
                Return False
            ElseIf (String.IsNullOrEmpty(Me.DisplayNameTextEdit.Text)) Then
                MessageBox.Show("Debe indicar el nombre a desplegar.")
                Me.DisplayNameTextEdit.Focus()
                Return False
            ElseIf (String.IsNullOrEmpty(Me.EmailTextEdit.Text)) Then
                MessageBox.Show("Debe indicar el correo a utilizar para enviar el correo.")
                Me.EmailTextEdit.Focus()
                Return False
            ElseIf (Not IsValidEmailAddress(Me.EmailTextEdit.Text)) Then
                MessageBox.Show("Debe escribir un correo electrónica válido.")
                Me.EmailTextEdit.Focus()
                Return False
            ElseIf (String.IsNullOrEmpty(Me.SubjectTextEdit.Text)) Then
                MessageBox.Show("Debe indicar el asunto a utilizar para enviar el correo.")
                Me.SubjectTextEdit.Focus()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' After an exception the function reaches its end without a Return, so it yields the
            ' Boolean default False and the save is skipped.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function
End Class
