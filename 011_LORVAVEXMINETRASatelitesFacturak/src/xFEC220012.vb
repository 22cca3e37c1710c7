' Shows the configured mail templates in a grid and lets the user add, edit, delete, export, print
' and search them. Every data change ends in LoadDatasource, which rebinds the operation-type
' lookup and then the template list. The handlers that change data or export share the
' bEnableEvents flag and the wait cursor: each clears the flag on entry and restores it in
' Finally, so a second click made while one is running is ignored. bStart limits the Load work to
' the form's first Load event.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Public Class xFEC220012
    Private Sub xFEC220012_Load(sender As Object, e As EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            ' The Finally block resets the status message, the flag and the cursor even if loading
            ' fails.
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name
                Try
                    LoadDatasource()
                    EmailTemplatesGridView.ShowFindPanel()
                Catch ex As Exception
                    MessageBox.Show($"xFEC230012_Activated: {ex.Message}")
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' The dialog is opened with no template set, which is the add path; the grid
                ' reloads only when the dialog returns OK.
                Using frm = New xFEC250111
                    If frm.ShowDialog() = DialogResult.OK Then
                        LoadDatasource()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show($"AddBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            ' A Return inside Try still runs Finally, so bEnableEvents is restored when there is
            ' no data or no focused row.
            If EmailTemplatesGridControl.DataSource Is Nothing OrElse EmailTemplatesGridView.GetFocusedRow Is Nothing Then Return
            Using frm = New xFEC250111
                ' CType throws if the focused row is not a CLS_MailTemplateInfo, and the outer
                ' Catch reports that error. Delete uses TryCast instead and shows its own message.
                frm.EmailTemplate = CType(EmailTemplatesGridView.GetFocusedRow, CLS_MailTemplateInfo)
                If frm.ShowDialog() = DialogResult.OK Then
                    LoadDatasource()
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show($"EditBarLargeButtonItem_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            If EmailTemplatesGridControl.DataSource Is Nothing OrElse EmailTemplatesGridView.GetFocusedRow Is Nothing Then Return
            Dim template = TryCast(EmailTemplatesGridView.GetFocusedRow(), CLS_MailTemplateInfo)
            If template Is Nothing Then
                MessageBox.Show("No es posible eliminar la plantilla seleccionada.")
            Else
                If MessageBox.Show("¿Confirma que desea eliminar la plantilla de correo seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Delete is done by negating the Id and passing the template to Save. For
                    ' example, Id 7 is saved as -7.
                    template.Id *= -1
                    Dim mailTemplateBal As New CLS_MailTemplateBAL()
                    Try
                        mailTemplateBal.Save(template)
                    Catch
                        ' If Save fails, the Id is set back, for example from -7 to 7, so the
                        ' object in the grid keeps its key. The error is then rethrown to the
                        ' outer Catch.
                        template.Id *= -1
                        Throw
                    End Try
                    ' Reloading happens before the success message, so the deleted row is already
                    ' gone when the message appears.
                    LoadDatasource()
                    MessageBox.Show("Plantilla de correo eliminada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"DeleteBarLargeButtonItem_ItemClick: {ex.Message}")
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExportBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                CLS_Excel.ExportAndOpenExcelFile(EmailTemplatesGridControl)
            Catch ex As Exception
                MessageBox.Show($"ExportExcelBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EmailTemplatesGridControl_DoubleClick(sender As Object, e As EventArgs) Handles EmailTemplatesGridControl.DoubleClick
        ' Double-click goes through the Edit handler, so it gets the same bEnableEvents guard and
        ' focused-row checks.
        EditBarButtonItem.PerformClick()
    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        EmailTemplatesGridControl.ShowPrintPreview()
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        EmailTemplatesGridView.ShowFindPanel()
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        ' Unlike the other dialogs, this one is not guarded by bEnableEvents and is not followed
        ' by a reload.
        Using frm As New xFEC840010
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Called on first load and after each successful add, edit or delete. It catches and shows its
    ''' own errors, so callers' Catch blocks never see failures from here.
    ''' </summary>
    Private Sub LoadDatasource()
        Try
            SetProgramMessage("Obteniendo los tipos de operación existentes...")
            Dim tipoComprobanteBal = New CLS_TipoComprobanteBAL()
            Dim tipoComprobanteTable = tipoComprobanteBal.GetTiposComprobanteTable
            ' The lookup is bound before the grid data, so when rows are shown the editor can map
            ' NUM_DOC values to their TypeDescription text.
            CType(OperationTypeRepositoryItemLookUpEdit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DataSource = tipoComprobanteTable
            CType(OperationTypeRepositoryItemLookUpEdit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DisplayMember = "TypeDescription"
            CType(OperationTypeRepositoryItemLookUpEdit, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).ValueMember = "NUM_DOC"

            SetProgramMessage("Obteniendo las plantillas de correo configuradas...")
            Dim emailTemplateBAl = New CLS_MailTemplateBAL()
            ' A fresh list replaces the grid's DataSource on each call, and this is the property
            ' the Edit and Delete handlers test for Nothing.
            EmailTemplatesGridControl.DataSource = emailTemplateBAl.GetMailTemplates()

        Catch ex As Exception
            MessageBox.Show($"LoadDatasource: {ex.Message}")
        End Try
    End Sub

End Class
