' Form handlers that show the form's name in a bar caption on load and respond to the Add bar
' button. Both handlers are gated by the shared bEnableEvents flag, which they clear while working
' and restore in Finally. Errors are shown in a message box rather than raised.
Imports DevExpress.XtraBars

Imports LORVAVEX.BaseDeDatos.SQLServer
Imports LORVAVEX.MINETRA.WebServicesClientes.cfdiClienteRest

Namespace Forms
Public Class xFEC870010

#Region "Form control"
    Private Sub xFEC870010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart is cleared during the load so a reentrant Load does nothing, and Finally sets it
        ' back to True even if setting the caption throws.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    'Nombre de la forma.
                    FormNameBarStaticItem.Caption = Name
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
#End Region

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            ' The wait cursor is reset in Finally, so it does not stay on after an exception.
            Cursor = Cursors.WaitCursor
            Try
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
End Namespace
