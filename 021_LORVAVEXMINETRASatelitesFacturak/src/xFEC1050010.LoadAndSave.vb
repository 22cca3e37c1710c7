Imports DevExpress.XtraBars

' The related-document edit dialog that xFEC1040010 opens on a new or focused row (Agregar/Editar):
' it shows the row's IdDocumento, MonedaDR and MetodoDePagoDR, and on Guardar writes them back and closes with OK.
Partial Public Class xFEC1050010

    Public Property EditingRow As DataRow

    Private Sub xFEC1050010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If EditingRow IsNot Nothing Then
                IdDocumentoTextEdit.Text = EditingRow("IdDocumento").ToString
                MonedaDRTextEdit.Text = EditingRow("MonedaDR").ToString
                MetodoDePagoDRTextEdit.Text = EditingRow("MetodoDePagoDR").ToString
            End If

            FormNameBarStaticItem.Caption = Name

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            If FormIsValid() Then
                EditingRow("IdDocumento") = IdDocumentoTextEdit.Text
                EditingRow("MonedaDR") = MonedaDRTextEdit.Text
                EditingRow("MetodoDePagoDR") = MetodoDePagoDRTextEdit.Text

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
