' A configuration form that hosts a multi-company settings control on its second tab. When the
' form loads, the control is created and filled from stored settings, and the save button writes
' them back. The CtrlMultiCompany field links the two handlers, so the form's Load must have run
' before a save.
Imports DevExpress.XtraBars
Public Class xFEV100010
    Private CtrlMultiCompany As CTRL_MultiCompany

    Private Sub xFEV100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            CtrlMultiCompany = New CTRL_MultiCompany
            CtrlMultiCompany.LoadConfig()
            CtrlMultiCompany.Dock = DockStyle.Fill
            XtraTabPage2.Controls.Add(CtrlMultiCompany)
        Catch ex As Exception
            MessageBox.Show($"xFEV100010_Load: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick

        Try
            ' Success is reported only if SaveConfig returns without throwing. Otherwise the error
            ' is shown with the handler name.
            CtrlMultiCompany.SaveConfig()
            MessageBox.Show(String.Format("Configuración guardada correctamente"), "Informacion", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
        End Try
    End Sub
End Class
