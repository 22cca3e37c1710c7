' Form that collects a certificate file, a key file and a password, then processes and stores them
' as a certificate. Both browse buttons share one file dialog and write the chosen path into their
' own editor. The accept handler reads those editors, processes the pair, checks the result
' against the company's Rfc and saves it. The form closes by disposing itself after a save or on
' cancel.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Public Class xFEC230110
  Private Sub xFEC230110_Load(sender As Object, e As EventArgs) Handles Me.Load
    FormNameBarStaticItem.Caption = Name
  End Sub
  Private Sub ebtnCertificateFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ebtnCertificateFile.ButtonClick
    Try
      ' Clearing FileName stops the previous pick, possibly from the other button, from being
      ' preselected.
      ofdFile.FileName = ""
      ofdFile.Filter = "(*.cer)|*.cer"
      If ofdFile.ShowDialog = DialogResult.OK Then
        ebtnCertificateFile.Text = ofdFile.FileName
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(ex.Message & "")
    End Try
  End Sub
  Private Sub ebtnKeyFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ebtnKeyFile.ButtonClick
    Try
      ofdFile.FileName = ""
      ofdFile.Filter = "(*.key)|*.key"
      If ofdFile.ShowDialog = DialogResult.OK Then
        ebtnKeyFile.Text = ofdFile.FileName
      End If
    Catch ex As Exception
      Windows.Forms.MessageBox.Show(ex.Message & "")
    End Try
  End Sub
  Private Sub chkHide_CheckedChanged(sender As Object, e As EventArgs) Handles chkHide.CheckedChanged
    ' CChar turns String.Empty into the null character, which is the value used when the box is
    ' unchecked.
    txtPassword.Properties.PasswordChar = CChar(IIf(chkHide.Checked, "*", String.Empty))
  End Sub
  Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
    Try
      Cursor = Cursors.WaitCursor
      Dim oCertificadoBAL As New CLS_CertificadoBAL
      Dim oCertificadoInfo As New CLS_CertificadoInfo
      oCertificadoInfo.KeyFile = ebtnKeyFile.Text
      oCertificadoInfo.CetificateFile = ebtnCertificateFile.Text
      oCertificadoInfo.Password = txtPassword.Text
      ' The processed info replaces the input, and Nothing skips everything below without any
      ' message.
      oCertificadoInfo = oCertificadoBAL.ProcessCertificatePrivateFile(oCertificadoInfo)
      If Not oCertificadoInfo Is Nothing Then
          Dim oCompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
          Dim ErrorMessage As String = ""
        Try
          ' An empty message means the check passed, and any exception becomes the advice to
          ' refresh the SAT certificate list.
          ErrorMessage = oCertificadoBAL.CertificateIsValidForSAT(oCompaniaInfo.Rfc, oCertificadoInfo.SerialNumber, Now)
        Catch e1 As Exception
          ErrorMessage = "El certificado no ha sido validado con el archivo de certificados publicado por el SAT. Es recomendable que primero actualice la lista de certificados SAT con el botón [Certificados SAT] de la pantalla anterior."
        End Try
        ' OrElse skips the question for a certificate that passed, while a failed one is saved
        ' only if the user answers Yes.
        If String.IsNullOrEmpty(ErrorMessage) OrElse MessageBox.Show($"{ErrorMessage} ¿Desea registrar el certificado sin haber sido validado?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
          ' Only a result above zero counts as saved; otherwise the form stays open with no
          ' message.
          If oCertificadoBAL.Save(oCertificadoInfo) > 0 Then
            MessageBox.Show("Certificado registrado correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Dispose(True)
          End If
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message & "")
    Finally
      ' The Finally restores the cursor even when processing or saving throws.
      Cursor = Cursors.Default
    End Try
  End Sub
  Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
    Dispose(True)
  End Sub

End Class
