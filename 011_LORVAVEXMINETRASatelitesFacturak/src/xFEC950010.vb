' Edits four text columns of a DataRow in a dialog: Load copies Marca, Modelo, SubModelo and
' NumeroSerie into the editors, and Save writes them back only after FormIsValid passes, then
' closes with DialogResult.OK.
Imports DevExpress.XtraBars
Public Class xFEC950010
    ''' <summary>
    ''' Row edited in place; set it before Load, which skips filling the editors when it is Nothing.
    ''' </summary>
    Public Property EditingRow As DataRow
    Private Sub xFEC950010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If EditingRow IsNot Nothing Then
                MarcaTextEdit.Text = EditingRow("Marca").ToString()
                ModeloTextEdit.Text = EditingRow("Modelo").ToString()
                SubModeloTextEdit.Text = EditingRow("SubModelo").ToString()
                NumeroSerieTextEdit.Text = EditingRow("NumeroSerie").ToString()
            End If
            FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' Validation failures arrive as exceptions, so the Catch shows their message and the
            ' form stays open with the row unchanged.
            If FormIsValid() Then
                EditingRow("Marca") = MarcaTextEdit.Text
                EditingRow("Modelo") = ModeloTextEdit.Text
                EditingRow("SubModelo") = SubModeloTextEdit.Text
                EditingRow("NumeroSerie") = NumeroSerieTextEdit.Text

                DialogResult = DialogResult.OK
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Function FormIsValid() As Boolean
        Try
            ' Only Marca is required; when it is empty its editor gets focus before the throw.
            If String.IsNullOrEmpty(MarcaTextEdit.Text) Then
                MarcaTextEdit.Focus()
                Throw New Exception("El campo Marca es obligatorio.")
            End If
            Return True
        Catch ex As Exception
            ' Rethrows with only the message, which SaveBarButtonItem_ItemClick displays.
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
