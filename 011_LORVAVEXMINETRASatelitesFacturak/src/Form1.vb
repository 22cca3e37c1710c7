' Two button handlers share one OpenFileDialog. One picks an XML comprobante file and creates a
' comprobante business object. The other picks a .pfx file, encodes its bytes as Base64, and asks
' the certificate business layer for the certificate active at the current time. Both handlers
' report any exception in a message box.
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class Form1


    Private Sub XMLButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles XMLButtonEdit.ButtonClick
        Try
            Dim cfd As String

            ' The dialog is shared, so each handler sets DefaultExt, Filter and Title again before
            ' showing it.
            OpenFileDialog1.DefaultExt = "xml"
            OpenFileDialog1.Filter = "Comprobante Fiscal Digital (*.xml)|*.xml"
            OpenFileDialog1.Title = "Selecciona un CFD"
            OpenFileDialog1.ShowDialog()
            cfd = OpenFileDialog1.FileName

            Dim comprobanteBAL As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEdit1.ButtonClick
        Try
            Dim filePfx As String

            OpenFileDialog1.DefaultExt = "pfx"
            OpenFileDialog1.Filter = "Certificado Personal Informaction NoseQue (*.pfx)|*.pfx"
            OpenFileDialog1.Title = "Selecciona un Certificado PFX"
            ' filePfx is set only when the user confirms with OK; otherwise it stays Nothing and
            ' the check below skips all work.
            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then filePfx = OpenFileDialog1.FileName

            If String.IsNullOrEmpty(filePfx) = False Then
                Dim certificadoPem As String

                ' The whole file is read into memory and Base64-encoded, where every 3 bytes
                ' become 4 characters.
                certificadoPem = Convert.ToBase64String(System.IO.File.ReadAllBytes(filePfx))

                Dim certificadoBAL As CLS_CertificadoBAL = New CLS_CertificadoBAL
                Dim certificadoActivo As CLS_CertificadoInfo
                ' Now passes the current local date and time as the moment the certificate must be
                ' active.
                certificadoActivo = certificadoBAL.GetCertificadoActivo(Now)
                If certificadoActivo IsNot Nothing Then

                End If

            End If

        Catch ex As Exception
            ' The handler name is prefixed so the message shows which button failed.
            MessageBox.Show(String.Format("ButtonEdit1_ButtonClick: {0}", ex.Message))
        End Try
    End Sub
End Class
