''' <summary>
''' Dialog that edits the IdContabilidad column of a DataRow supplied by the caller. On load it
''' copies the row's value into the text box. On save it checks that the box is non-empty, writes
''' the text back into the same row and closes with DialogResult OK. EditingRow must be set before
''' Save is clicked.
''' </summary>
Public Class xFEC1010010

    Public Property EditingRow As DataRow

    Private Sub xFEC1010010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' With no row, the box stays empty, so saving will be refused until a value is typed.
            If EditingRow IsNot Nothing Then
                IdContabilidadTextEdit.Text = EditingRow("IdContabilidad").ToString()
            End If
            Me.FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            If Me.FormIsValid Then
                ' Reached only after FormIsValid has confirmed the text is non-empty; if
                ' EditingRow is Nothing, this line throws and the catch below shows the message.
                If Not String.IsNullOrEmpty(IdContabilidadTextEdit.Text) Then EditingRow("IdContabilidad") = IdContabilidadTextEdit.Text
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(IdContabilidadTextEdit.Text) Then
                IdContabilidadTextEdit.Focus()
                ' Focus moves first so the user lands on the empty field; the Save handler's catch
                ' displays this message.
                Throw New Exception("El campo Id Contabilidad es obligatorio.")
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
