' Lets the user pick a .cer certificate and a .key file through one shared open-file dialog, and
' toggles password masking. Each picker resets the dialog's file name and filter first, so one
' picker's settings don't carry into the other.
Imports DevExpress.XtraEditors
Public Class AgregarCertificados

    Private Sub ebtnCertificateFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CertificateFileButtonEdit.ButtonClick
        Try
            ofdFile.FileName = ""
            ofdFile.Filter = "(*.cer)|*.cer"
            ' The default folder under the working directory is set only while the dialog has no
            ' initial directory.
            If String.IsNullOrEmpty(ofdFile.InitialDirectory) Then
                ofdFile.InitialDirectory = IO.Path.Combine(Environment.CurrentDirectory, "efacturasDemo")
            End If
            ' Cancelling leaves the editor's current path unchanged.
            If ofdFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                CertificateFileButtonEdit.Text = ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub ebtnKeyFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles KeyFileButtonEdit.ButtonClick
        Try
            ofdFile.FileName = ""
            ofdFile.Filter = "(*.key)|*.key"
            If String.IsNullOrEmpty(ofdFile.InitialDirectory) Then
                ofdFile.InitialDirectory = IO.Path.Combine(Environment.CurrentDirectory, "efacturasDemo")
            End If
            If ofdFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                KeyFileButtonEdit.Text = ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub


    Private Sub chkHide_CheckedChanged(sender As Object, e As EventArgs) Handles HideChekEdit.CheckedChanged
        ' Checked masks each character with an asterisk; unchecked sets an empty mask so the text
        ' shows plainly.
        PasswordTextBox.Properties.PasswordChar = IIf(HideChekEdit.Checked = True, "*", String.Empty)
    End Sub
End Class
