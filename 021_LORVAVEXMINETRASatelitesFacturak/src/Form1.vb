' Lets the user pick a CFD XML file or a PFX certificate through one shared OpenFileDialog from
' DevExpress button clicks. For a PFX, it reads the file as Base64 and asks the certificate
' business layer for the certificate active now. Either handler shows any exception in a message
' box.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DTOLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.PresentationLayer

Public Class Form1

	Private Sub XMLButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles XMLButtonEdit.ButtonClick
		Try
			' Both handlers reuse OpenFileDialog1, so the extension, filter and title are set
			' again on every click.
			OpenFileDialog1.DefaultExt = "xml"
			OpenFileDialog1.Filter = "Comprobante Fiscal Digital (*.xml)|*.xml"
			OpenFileDialog1.Title = "Selecciona un CFD"
			OpenFileDialog1.ShowDialog()
			Dim XMLFileName As String
			XMLFileName = OpenFileDialog1.FileName
			Dim ObjDTO_Comprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
		Catch ex As Exception
			MessageBox.Show(ex.Message)
		End Try
	End Sub
	Private Sub ButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEdit1.ButtonClick
		Try

			OpenFileDialog1.DefaultExt = "pfx"
			OpenFileDialog1.Filter = "Certificado Personal Informaction NoseQue (*.pfx)|*.pfx"
			OpenFileDialog1.Title = "Selecciona un Certificado PFX"
			' Cancel or close returns before any file is read.
			If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
				Exit Sub
			End If
			Dim PFXFilename As String = OpenFileDialog1.FileName
			If Not String.IsNullOrEmpty(PFXFilename) Then
				' The whole PFX file is loaded into memory and Base64-encoded in one step.
				Dim filecontent AS string = Convert.ToBase64String(System.IO.File.ReadAllBytes(PFXFilename))
				Dim CertificadoBAL AS CLS_CertificadoBAL = New CLS_CertificadoBAL()
				Dim Certificado AS CLS_CertificadoInfo = CertificadoBAL.GetCertificadoActivo(Now())
			end if          
		Catch ex As Exception
			MessageBox.Show(string.Format("ButtonEdit1_ButtonClick: {0}", ex.Message))
		End Try
	End Sub
End Class
