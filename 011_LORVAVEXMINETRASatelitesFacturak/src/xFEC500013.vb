' Dialog form whose save bar button closes it with an OK result for the caller; loading it does
' nothing.
Imports eFacturasCore.LORVAVEX.MINETRA.Satelites.Facturak
Imports MinetraLogic.LORVAVEX.MINETRA

Public Class xFEC500013

    Private Sub xFEC750010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try
            ' ShowDialog returns this value to the caller, so it must be set before Close.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show($"bbtnGuardar_ItemClick: {ex.Message}")
        End Try
    End Sub
End Class
