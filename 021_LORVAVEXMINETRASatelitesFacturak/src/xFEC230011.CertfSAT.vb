' 011's handler for the "Certificados SAT" button, which 021's designer holds with nothing joined to it.
Partial Public Class xFEC230011

    Private Sub btnCertfSAT_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnCertfSAT.ItemClick
        Try
            ' Nothing is downloaded unless the user answers Yes.
            If (MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Sellos Digitales dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?",
                                "Aviso",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then

                Cursor = Cursors.WaitCursor
                Dim objBAL As CLS_CertificadoBAL = New CLS_CertificadoBAL()

                ' A False result shows no message; only True is reported. An exception from the
                ' download lands in the Catch below, prefixed with the handler's name.
                If objBAL.DownloadCertificatesFromSAT() Then
                    MessageBox.Show("Consulta de Sellos del FTP SAT descargados correctamente.",
                                "Informacion",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"btnCertfSAT_ItemClick: {ex.Message}")
        Finally
            ' Runs on every path, including a No answer and errors, so the wait cursor set above
            ' is always put back.
            Cursor = Cursors.Default
        End Try

    End Sub
End Class
