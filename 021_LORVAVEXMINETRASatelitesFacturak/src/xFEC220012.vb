' Shows the configured email templates in a grid and lets the user add, edit, delete, export,
' print-preview and search them from ribbon buttons. The add, edit, delete and export handlers,
' and the first load, share one guard: they run only while bEnableEvents is True, clear it and
' show a wait cursor during the work, then in Finally restore the flag, clear the program message
' and reset the cursor, so clicks made during the work are ignored. LoadDatasource rebinds both
' the operation-type lookup and the template list, and runs after the first load, after an editor
' dialog returns OK, or after a delete is saved.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC220012
    Private Sub xFEC220012_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart is cleared before anything else, so the load body runs only once even if Load
        ' fires again.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                Try
                    LoadDatasource()
                    ' The find panel is opened after the data is bound, so the user can start
                    ' filtering straight away.
                    EmailTemplatesGridView.ShowFindPanel()
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC230012_Activated: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#Region "RibbonButtons"
    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Using xfec250111Form As New xFEC250111
                    If xfec250111Form.ShowDialog() = DialogResult.OK Then
                        LoadDatasource()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("AddBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' With no bound data or no focused row the click does nothing apart from the guard
                ' and cursor reset.
                If EmailTemplatesGridControl.DataSource IsNot Nothing AndAlso EmailTemplatesGridView.GetFocusedRow IsNot Nothing Then
                    Using xfec250111Form As New xFEC250111
                        ' CType throws if the focused row is not a CLS_MailTemplateInfo; the Catch
                        ' below reports it in a message box.
                        xfec250111Form.EmailTemplate = CType(EmailTemplatesGridView.GetFocusedRow, CLS_MailTemplateInfo)
                        If xfec250111Form.ShowDialog() = DialogResult.OK Then
                            LoadDatasource()
                        End If
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("EditBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If EmailTemplatesGridControl.DataSource IsNot Nothing AndAlso EmailTemplatesGridView.GetFocusedRow IsNot Nothing Then
                    ' TryCast returns Nothing instead of throwing, which leads to the Else branch
                    ' message.
                    Dim oTemplate As CLS_MailTemplateInfo =
                            TryCast(EmailTemplatesGridView.GetFocusedRow, CLS_MailTemplateInfo)

                    If oTemplate IsNot Nothing Then
                        If MessageBox.Show(
                        "¿Confirma que desea eliminar la plantilla de correo seleccionada?",
                        "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) =
                    Windows.Forms.DialogResult.Yes Then
                            ' The Id is negated before Save, so for example Id 7 is saved as -7.
                            oTemplate.Id *= -1
                            Dim oMailTemplatesBAL As New CLS_MailTemplateBAL
                            Try
                                oMailTemplatesBAL.Save(oTemplate)
                            Catch
                                ' If Save throws, the Id is negated back (-7 becomes 7) so the row
                                ' in the grid keeps its original Id. The exception is then
                                ' rethrown to the outer Catch, which skips both the reload and the
                                ' success message.
                                oTemplate.Id *= -1
                                Throw
                            End Try
                            LoadDatasource()
                            MessageBox.Show(
                            "Plantilla de correo eliminada correctamente.",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("No es posible eliminar la plantilla seleccionada.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("DeleteBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Passes the whole grid control to the shared helper, which exports it to Excel
                ' and opens the file.
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(EmailTemplatesGridControl)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EmailTemplatesGridControl_DoubleClick(sender As Object, e As EventArgs) Handles EmailTemplatesGridControl.DoubleClick
        ' Raising the Edit button's click reuses its handler, so a double-click gets the same
        ' guard and focused-row checks.
        EditBarButtonItem.PerformClick()
    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        ' Print preview and search run without the bEnableEvents guard or the wait cursor.
        EmailTemplatesGridControl.ShowPrintPreview()
    End Sub
#End Region

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        EmailTemplatesGridView.ShowFindPanel()
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        ' The dialog's result is not checked and the grid is not reloaded afterwards.
        Using rulesForm As New xFEC840010
            rulesForm.ShowDialog()
        End Using

    End Sub

#Region "Procedures"
    ''' <summary>
    ''' Errors are caught here and shown in this method's own message box, so a failed load never
    ''' reaches the callers' Catch blocks. The status messages set here are cleared by the callers'
    ''' Finally blocks.
    ''' </summary>
    Private Sub LoadDatasource()
        Try
            SetProgramMessage("Obteniendo los tipos de operación existentes...")
            Dim oTiposComprobante As DataTable = New CLS_TipoComprobanteBAL().GetTiposComprobanteTable
            ' The lookup is bound before the templates so it can turn each row's NUM_DOC value
            ' into its TypeDescription text when the grid rebinds.
            OperationTypeRepositoryItemLookUpEdit.DataSource = oTiposComprobante
            OperationTypeRepositoryItemLookUpEdit.DisplayMember = "TypeDescription"
            OperationTypeRepositoryItemLookUpEdit.ValueMember = "NUM_DOC"
            SetProgramMessage("Obteniendo las plantillas de correo configuradas...")
            Dim oMailTemplatesBAL As CLS_MailTemplateBAL = New CLS_MailTemplateBAL
            ' Each call binds a freshly fetched list, replacing whatever was shown before.
            EmailTemplatesGridControl.DataSource = oMailTemplatesBAL.GetMailTemplates
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadDatasource: {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
