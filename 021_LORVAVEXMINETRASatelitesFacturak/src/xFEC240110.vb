' Runs a DevExpress wizard that collects an RFC, a series, an approval number and year, and a
' first and last folio, then passes them to CLS_SerieBAL.SendFoliosRequest. The form's Load event
' fills the combo boxes. SelectedPageChanging sends the user down one of two branches, chosen by
' RadioGroup1. SelectedPageChanged copies that branch's editors into the shared m_SerieInfo on
' wpValidacion, and on entering wpEnvio forward it checks those values and sends them. The finish
' flag, set only by the Finish button, lets the form close without asking for confirmation.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
Public Class xFEC240110
#Region "Declaraciones"
    Private m_SerieBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
    Private m_CompaniaBAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
    ''' <summary>
    ''' InitData creates this object, and every later visit to wpValidacion overwrites its fields.
    ''' It is the only data passed to SendMailRequest.
    ''' </summary>
    Private m_SerieInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo
    ''' <summary>
    ''' While this is False, FormClosing asks for confirmation. Cancel and the window close button
    ''' both leave it False, so they both ask.
    ''' </summary>
    Private finish As Boolean = False
#End Region
#Region "Constructor"
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
#End Region
#Region "Funciones"
#End Region
#Region "Eventos"

    Private Sub xFEC240110_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If finish = False Then
            ' Answering No cancels the close and keeps the wizard open. The default button is No,
            ' so pressing Enter does not close the form by accident.
            If XtraMessageBox.Show("¿Desea salir del asistente?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                finish = False
                e.Cancel = True
            End If
        End If
    End Sub
    Private Sub xFEC240110_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitData()
    End Sub
    Private Sub WizardControl1_CancelClick(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WizardControl1.CancelClick
        Me.Close()
    End Sub

    Private Sub WizardControl1_FinishClick(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WizardControl1.FinishClick
        finish = True
        Me.Close()
    End Sub

    Private Sub WizardControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraWizard.WizardPageChangedEventArgs) Handles WizardControl1.SelectedPageChanged
        ' Runs on every arrival at the validation page, whether moving forward or back. The
        ' summary therefore always matches the editors of the branch currently selected.
        If e.Page Is Me.wpValidacion Then
            'Se capturaron los datos
            If RadioGroup1.SelectedIndex = 0 Then
                'Nueva serie
                m_SerieInfo.Rfc = cmbRfc1.SelectedValue
                m_SerieInfo.Serie = txtSerie1.Text
                ' Val returns 0 for empty text. For example, if txtAnio1 is left blank,
                ' ApprovalYear becomes 0, and the check at the send page rejects it.
                m_SerieInfo.ApprovalNumber = Val(txtNoAprobacion1.Text)
                m_SerieInfo.ApprovalYear = Val(txtAnio1.Text)
                m_SerieInfo.FirstFolio = Val(txtFolioInicio1.Text)
                m_SerieInfo.LastFolio = Val(txtFolioFin1.Text)
            Else
                'Series adicionales
                m_SerieInfo.Rfc = txtRfc2.Text
                m_SerieInfo.Serie = cmbSerie2.SelectedValue
                m_SerieInfo.ApprovalNumber = Val(txtNoAprobacion2.Text)
                m_SerieInfo.ApprovalYear = Val(txtAnio2.Text)
                m_SerieInfo.FirstFolio = Val(txtFolioInicial2.Text)
                m_SerieInfo.LastFolio = Val(txtFolioFinal2.Text)
            End If
            ' Builds a read-only summary of the values the user is about to send, one tab-indented
            ' line per field.
            lblInformacion.Text = "Informacion" & vbCrLf
            lblInformacion.Text &= vbTab & "RFC: " & m_SerieInfo.Rfc & vbCrLf
            lblInformacion.Text &= vbTab & "Serie: " & m_SerieInfo.Serie & vbCrLf
            lblInformacion.Text &= vbTab & "No. Aprobacion: " & m_SerieInfo.ApprovalNumber.ToString & vbCrLf
            lblInformacion.Text &= vbTab & "Año Aprobacion: " & m_SerieInfo.ApprovalYear.ToString & vbCrLf
            lblInformacion.Text &= vbTab & "Folio Inicial: " & m_SerieInfo.FirstFolio.ToString & vbCrLf
            lblInformacion.Text &= vbTab & "Folio Final: " & m_SerieInfo.LastFolio.ToString & vbCrLf
        End If
        If e.Page Is Me.wpEnvio Then
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                'Se van enviar los datos, esta seguro?
                wpEnvio.AllowNext = False
                wpEnvio.AllowBack = False
                ' Requires a positive approval number and year, and a strictly increasing folio
                ' range. For example, folios 100 to 100 fail, while 1 to 500 pass. Because And
                ' does not short-circuit, every term is evaluated.
                If m_SerieInfo.ApprovalNumber > 0 And m_SerieInfo.ApprovalYear > 0 And Not m_SerieInfo.FirstFolio.ToString Is Nothing And Not m_SerieInfo.LastFolio.ToString Is Nothing And m_SerieInfo.LastFolio > m_SerieInfo.FirstFolio Then
                    Dim response As Integer = SendMailRequest(m_SerieInfo)
                    wpEnvio.AllowNext = True
                    wpEnvio.AllowBack = True
                    ' The send counts as successful only when the returned value is positive. On
                    ' success the wizard jumps to wpFinalizar with Back and Cancel turned off, so
                    ' the request cannot be revisited or sent again.
                    If response > 0 Then
                        wpFinalizar.AllowBack = False
                        wpFinalizar.AllowCancel = False
                        WizardControl1.SelectedPage = wpFinalizar
                    End If
                Else
                    MessageBox.Show("Verifique que se hayan capturado todos los datos de manera correcta, regrese y capture correctamente su información.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Sends the user back to the operation choice so they can pick a branch and
                    ' re-enter the data.
                    WizardControl1.SelectedPage = wpSelectOperacion
                End If

            End If
        End If
    End Sub

    Private Sub WizardControl1_SelectedPageChanging(sender As Object, e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles WizardControl1.SelectedPageChanging
        ' Overrides the wizard's default page order. Choice 0 goes to wpNuevaSerie and any other
        ' choice goes to wpFoliosAdicionales.
        If e.PrevPage Is Me.wpSelectOperacion Then
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                If RadioGroup1.SelectedIndex = 0 Then
                    'Nueva serie
                    e.Page = wpNuevaSerie
                Else
                    'Series adicionales
                    e.Page = wpFoliosAdicionales
                End If
            End If
        End If
        If e.PrevPage Is Me.wpNuevaSerie Then
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                ' Going forward from the new-series page goes straight to validation, whatever
                ' page order the designer set.
                e.Page = wpValidacion
            End If
        End If
        If e.PrevPage Is Me.wpFoliosAdicionales Then
            If e.Direction = DevExpress.XtraWizard.Direction.Backward Then
                ' Going back from the additional-folios page returns to the choice page, skipping
                ' the new-series page.
                e.Page = wpSelectOperacion
            End If
        End If
        If e.PrevPage Is Me.wpValidacion Then
            If e.Direction = DevExpress.XtraWizard.Direction.Backward Then
                ' Going back from validation returns to the page that collected the data. For the
                ' other branch, the wizard's default previous page is kept.
                If RadioGroup1.SelectedIndex = 0 Then
                    'Nueva serie
                    e.Page = wpNuevaSerie
                End If
            End If
        End If
    End Sub
    Private Sub txtNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNoAprobacion1.KeyPress, txtNoAprobacion2.KeyPress, txtFolioInicio1.KeyPress, txtFolioFin1.KeyPress, txtFolioInicial2.KeyPress, txtFolioFinal2.KeyPress, txtAnio1.KeyPress, txtAnio2.KeyPress
        ' Lets digits and control keys such as Backspace through, and drops every other key. All
        ' eight numeric editors share this handler.
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Metodos"
    Private Sub InitData()
        Try
            m_SerieBAL = New BusinessLayer.CLS_SerieBAL
            Dim dt As DataTable = m_SerieBAL.GetSeriesTable
            cmbSerie2.DataSource = dt
            cmbSerie2.DisplayMember = "series"
            cmbSerie2.ValueMember = "series"
            m_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            dt = m_CompaniaBAL.GetCompaniaInfoAsTable
            cmbRfc1.DataSource = dt
            cmbRfc1.DisplayMember = "rfc"
            cmbRfc1.ValueMember = "rfc"
            ' The company table's first row supplies a fixed RFC for the additional-folios branch.
            ' The RFC box is disabled and removed from the tab order so it cannot be edited.
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    'default
                    txtRfc2.Text = dt.Rows(0).Item("rfc")
                    txtRfc2.Enabled = False
                    txtRfc2.TabStop = False
                End If
            End If

            m_SerieInfo = New CLS_SerieInfo
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            ' If loading fails, the wizard is disabled, so no page handler runs against an
            ' m_SerieInfo that was never created.
            WizardControl1.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Returns 0 when the chosen set of editors is not filled or the call throws, because the
    ''' function value is never assigned on those paths.
    ''' </summary>
    Private Function SendMailRequest(SerieInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo) As Integer
        Try
            ' Sends only when every numeric editor of the selected branch has a value. Both
            ' conditions test RadioGroup1 in opposite ways, so at most one of them can send.
            If RadioGroup1.SelectedIndex = 0 And txtNoAprobacion1.EditValue IsNot Nothing And txtAnio1.EditValue IsNot Nothing And txtFolioInicio1.EditValue IsNot Nothing And txtFolioFin1.EditValue IsNot Nothing Then
                SendMailRequest = m_SerieBAL.SendFoliosRequest(SerieInfo)
            End If
            If RadioGroup1.SelectedIndex <> 0 And txtNoAprobacion2.EditValue IsNot Nothing And txtAnio2.EditValue IsNot Nothing And txtFolioInicial2.EditValue IsNot Nothing And txtFolioFinal2.EditValue IsNot Nothing Then
                SendMailRequest = m_SerieBAL.SendFoliosRequest(SerieInfo)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Function
#End Region

    Private Sub WizardControl1_Click(sender As Object, e As EventArgs) Handles WizardControl1.Click

    End Sub
End Class
