' Modal dialog whose save button closes it with an OK result for the caller.
Imports DevExpress.XtraEditors

Public Class xFEC500013

    Private Sub xFEC750010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try
            ' Set before closing so ShowDialog returns OK rather than Cancel.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnGuardar_ItemClick: {0}", ex.Message))
        End Try

    End Sub

End Class
