''' <summary>
''' Registers a signing certificate from a .cer file, a .key file and a password entered on this
''' form. Both file buttons share one file dialog. Accepting sends the three values to
''' CLS_CertificadoBAL, which processes the private file. If that yields a certificate, its serial
''' number is checked against the company RFC. The certificate is saved when the check returns no
''' message or when the user agrees to save it unvalidated. A successful save or Cancel disposes the
''' form.
''' </summary>
Public Class xFEC230110
    Private Sub xFEC230110_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.FormNameBarStaticItem.Caption = Me.Name
    End Sub

#Region " Eventos "

    Private Sub ebtnCertificateFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ebtnCertificateFile.ButtonClick
        Try
            ' Both buttons share ofdFile, so clearing FileName stops the other button's last pick
            ' from showing up here.
            Me.ofdFile.FileName = ""
            Me.ofdFile.Filter = "(*.cer)|*.cer"
            If Me.ofdFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.ebtnCertificateFile.Text = Me.ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub ebtnKeyFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ebtnKeyFile.ButtonClick
        Try
            Me.ofdFile.FileName = ""
            Me.ofdFile.Filter = "(*.key)|*.key"
            If Me.ofdFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.ebtnKeyFile.Text = Me.ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
    Private Sub chkHide_CheckedChanged(sender As Object, e As EventArgs) Handles chkHide.CheckedChanged
        ' IIf returns Object, so CType turns the chosen string into the single Char that
        ' PasswordChar needs.
        Me.txtPassword.Properties.PasswordChar = CType(IIf(Me.chkHide.Checked, "*", String.Empty), Char)
    End Sub
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim count As Int32
            Dim bal As New CLS_CertificadoBAL
            Dim cert As CLS_CertificadoInfo

            cert = New CLS_CertificadoInfo
            cert.KeyFile = Me.ebtnKeyFile.Text
            cert.CetificateFile = Me.ebtnCertificateFile.Text
            cert.Password = Me.txtPassword.Text

            ' cert is reused for the processed result; if that result is Nothing, the handler ends
            ' without a message or a save.
            cert = bal.ProcessCertificatePrivateFile(cert)
            If Not cert Is Nothing Then
                Dim compBal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim compInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = compBal.GetCompaniaInfo
                Dim msg As String = ""
                Try
                    ' Any exception from the check is replaced by fixed advice text, so a failed
                    ' check asks the user rather than stopping the save.
                    msg = bal.CertificateIsValidForSAT(compInfo.Rfc, cert.SerialNumber, Now)
                Catch
                    msg = "El certificado no ha sido validado con el archivo de certificados publicado por el SAT. Es recomendable que primero actualice la lista de certificados SAT con el botón [Certificados SAT] de la pantalla anterior."
                End Try
                ' OrElse means an empty message saves at once, and any other message needs a Yes
                ' answer.
                If String.IsNullOrEmpty(msg) OrElse MessageBox.Show($"{msg} ¿Desea registrar el certificado sin haber sido validado?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    count = bal.Save(cert)

                    ' Only a positive count confirms and closes; a zero count leaves the form open
                    ' silently.
                    If count > 0 Then
                        MessageBox.Show("Certificado registrado correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Dispose(True)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Dispose(True)
    End Sub
#End Region

End Class
