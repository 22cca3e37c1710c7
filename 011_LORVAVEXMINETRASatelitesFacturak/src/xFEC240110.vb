' Drives a wizard for requesting invoice folios, either for a new series or as extra folios for an
' existing one. A radio choice on the first page routes navigation to one of two data-entry pages.
' Their values are copied into a shared series object on the validation page. Leaving the send
' page forward checks that object and asks the series business layer to send the request. Setup in
' the load handler must succeed before any page handler can use that object.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraWizard

Public Class xFEC240110

    Private m_SerieBAL As Facturak.BusinessLayer.CLS_SerieBAL
    Private m_CompaniaBAL As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
    Private m_SerieInfo As CLS_SerieInfo = Nothing
    ''' <summary>
    ''' Set only by the Finish button, so a finished wizard closes without the exit prompt while
    ''' Cancel or the window's close box still asks.
    ''' </summary>
    Private finish As Boolean = False

    Private Sub xFEC240110_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not finish Then
            ' Answering No cancels the close and keeps the wizard open; Yes lets it close with
            ' nothing sent.
            If (XtraMessageBox.Show("¿Desea salir del asistente?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No) Then
                finish = False
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub xFEC240110_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        InitData()
    End Sub

    Private Sub WizardControl1_CancelClick(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardControl1.CancelClick
        Me.Close()
    End Sub

    Private Sub WizardControl1_FinishClick(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardControl1.FinishClick
        finish = True
        Me.Close()
    End Sub

    Private Sub WizardControl1_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageChangedEventArgs) Handles WizardControl1.SelectedPageChanged
        Dim value As Integer

        ' The radio index picks which page's controls feed the object. Val turns empty text into
        ' 0, so a blank approval number fails the check on the send page.
        If e.Page Is wpValidacion Then
            If RadioGroup1.SelectedIndex = 0 Then
                m_SerieInfo.Rfc = cmbRfc1.SelectedValue
                m_SerieInfo.Serie = txtSerie1.Text
                m_SerieInfo.ApprovalNumber = Val(txtNoAprobacion1.Text)
                m_SerieInfo.ApprovalYear = Val(txtAnio1.Text)
                m_SerieInfo.FirstFolio = Val(txtFolioInicio1.Text)
                m_SerieInfo.LastFolio = Val(txtFolioFin1.Text)
            Else
                m_SerieInfo.Rfc = txtRfc2.Text
                m_SerieInfo.Serie = cmbSerie2.SelectedValue
                m_SerieInfo.ApprovalNumber = Val(txtNoAprobacion2.Text)
                m_SerieInfo.ApprovalYear = Val(txtAnio2.Text)
                m_SerieInfo.FirstFolio = Val(txtFolioInicial2.Text)
                m_SerieInfo.LastFolio = Val(txtFolioFinal2.Text)
            End If
            lblInformacion.Text = "Informacion" & vbNewLine
            lblInformacion.Text &= vbTab & "RFC: " & m_SerieInfo.Rfc & vbNewLine
            lblInformacion.Text &= vbTab & "Serie: " & m_SerieInfo.Serie & vbNewLine
            lblInformacion.Text &= vbTab & "No. Aprobacion: " & m_SerieInfo.ApprovalNumber.ToString & vbNewLine
            lblInformacion.Text &= vbTab & "Año Aprobacion: " & m_SerieInfo.ApprovalYear.ToString & vbNewLine
            lblInformacion.Text &= vbTab & "Folio Inicial: " & m_SerieInfo.FirstFolio.ToString & vbNewLine
            lblInformacion.Text &= vbTab & "Folio Final: " & m_SerieInfo.LastFolio.ToString & vbNewLine
        End If

        ' Only forward arrival triggers the send, so stepping back onto this page does not repeat
        ' the request.
        If e.Page Is wpEnvio AndAlso e.Direction = Direction.Forward Then
            ' Navigation is locked while the request runs and unlocked afterwards, so a zero
            ' result leaves the user on this page free to retry or go back.
            wpEnvio.AllowNext = False
            wpEnvio.AllowBack = False
            ' For example, approval 12, year 2010 and folios 1 to 100 pass; folios 1 to 1 fail
            ' because the last folio must exceed the first, and the wizard returns to the
            ' operation choice.
            If m_SerieInfo.ApprovalNumber > 0 And _
                m_SerieInfo.ApprovalYear > 0 And _
                m_SerieInfo.FirstFolio.ToString IsNot Nothing And _
                m_SerieInfo.LastFolio.ToString IsNot Nothing And _
                m_SerieInfo.LastFolio > m_SerieInfo.FirstFolio Then
                ' Enviar correo
                value = SendMailRequest(m_SerieInfo)
                wpEnvio.AllowNext = True
                wpEnvio.AllowBack = True
                If value > 0 Then
                    ' A positive result jumps to the final page with Back and Cancel disabled, so
                    ' the finished request cannot be re-entered from there.
                    wpFinalizar.AllowBack = False
                    wpFinalizar.AllowCancel = False
                    WizardControl1.SelectedPage = wpFinalizar
                End If
            Else
                MessageBox.Show("Verifique que se hayan capturado todos los datos de manera correcta, regrese y capture correctamente su información.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                WizardControl1.SelectedPage = Me.wpSelectOperacion
            End If
        End If

    End Sub

    Private Sub WizardControl1_SelectedPageChanging(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles WizardControl1.SelectedPageChanging
        ' Overrides the default page order: index 0 goes through the new-series page, and any
        ' other index goes to the additional-folios page.
        If e.PrevPage Is wpSelectOperacion AndAlso e.Direction = Direction.Forward Then
            If RadioGroup1.SelectedIndex = 0 Then
                e.Page = wpNuevaSerie
            Else
                e.Page = wpFoliosAdicionales
            End If
        End If

        ' Skips any pages between the new-series page and validation.
        If e.PrevPage Is wpNuevaSerie AndAlso e.Direction = Direction.Forward Then
            e.Page = wpValidacion
        End If
        If e.PrevPage Is wpFoliosAdicionales AndAlso e.Direction = Direction.Backward Then
            e.Page = wpSelectOperacion
        End If
        ' Only the new-series path is redirected backward here; otherwise the control's default
        ' previous page is used.
        If e.PrevPage Is wpValidacion AndAlso e.Direction = Direction.Backward Then
            If RadioGroup1.SelectedIndex = 0 Then
                e.Page = wpNuevaSerie
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rejects any typed key that is neither a digit nor a control key such as Backspace, so the
    ''' numeric fields only gain digits from typing.
    ''' </summary>
    Private Sub txtNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFolioFin1.KeyPress, txtFolioInicio1.KeyPress, txtNoAprobacion1.KeyPress, txtAnio1.KeyPress, txtNoAprobacion2.KeyPress, txtFolioInicial2.KeyPress, txtFolioFinal2.KeyPress, txtAnio2.KeyPress
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub InitData()
        Try
            m_SerieBAL = New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim dta As DataTable = m_SerieBAL.GetSeriesTable()
            cmbSerie2.DataSource = dta
            cmbSerie2.DisplayMember = "series"
            cmbSerie2.ValueMember = "series"
            m_CompaniaBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            ' The company table fills the RFC combo on the new-series page. Its first row's RFC
            ' also fills the additional-folios text box, which is then locked and skipped by Tab.
            dta = m_CompaniaBAL.GetCompaniaInfoAsTable
            cmbRfc1.DataSource = dta
            cmbRfc1.DisplayMember = "rfc"
            cmbRfc1.ValueMember = "rfc"
            If Not dta Is Nothing AndAlso dta.Rows.Count > 0 Then
                txtRfc2.Text = dta.Rows(0).Item("rfc")
                txtRfc2.Enabled = False
                txtRfc2.TabStop = False
            End If
            ' Created last, so if any earlier load step throws, the catch disables the wizard and
            ' the page handlers cannot reach this object while it is still unset.
            m_SerieInfo = New CLS_SerieInfo
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            WizardControl1.Enabled = False
        End Try


    End Sub

    ''' <summary>
    ''' Returns 0 when the chosen page's fields are not filled or the call throws.
    ''' </summary>
    Private Function SendMailRequest(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Try
            ' Both checks repeat the radio test, so at most one send runs. A non-null EditValue is
            ' required on each field of the chosen page before sending.
            If RadioGroup1.SelectedIndex = 0 And _
                txtNoAprobacion1.EditValue IsNot Nothing And _
                txtAnio1.EditValue IsNot Nothing And _
                txtFolioInicio1.EditValue IsNot Nothing And _
                txtFolioFin1.EditValue IsNot Nothing Then
                SendMailRequest = m_SerieBAL.SendFoliosRequest(SerieInfo)
            End If

            If RadioGroup1.SelectedIndex <> 0 And _
                txtNoAprobacion2.EditValue IsNot Nothing And _
                txtAnio2.EditValue IsNot Nothing And _
                txtFolioInicial2.EditValue IsNot Nothing And _
                txtFolioFinal2.EditValue IsNot Nothing Then
                SendMailRequest = m_SerieBAL.SendFoliosRequest(SerieInfo)
            End If
        Catch ex As Exception
            ' An exception is shown to the user instead of being raised, and the function then
            ' returns 0, leaving the caller on the send page.
            MessageBox.Show(ex.Message & "")
        End Try
    End Function

    Private Sub WizardControl1_Click(sender As Object, e As EventArgs) Handles WizardControl1.Click

    End Sub
End Class
