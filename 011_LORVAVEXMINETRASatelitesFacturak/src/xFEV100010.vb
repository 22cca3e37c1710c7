' A configuration form that hosts a multi-company settings control on its second tab page. On
' load, the control is created, loads its configuration and fills the tab. The Save toolbar button
' then writes that configuration back, so saving relies on Load having created the control.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.eBook.GridComboBox
Imports LORVAVEX.PROCNASA.BusinessLayer


Public Class xFEV100010

    Private CtrlMultiCompany As CTRL_MultiCompany

#Region "PROPIEDADES"


#End Region

#Region "MÉTODOS"


#End Region

    Private Sub xFEV100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' A new control is created on every load and is docked to fill the page after its
            ' configuration is read.
            CtrlMultiCompany = New CTRL_MultiCompany

            CtrlMultiCompany.LoadConfig()
            CtrlMultiCompany.Dock = DockStyle.Fill
            XtraTabPage2.Controls.Add(CtrlMultiCompany)

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEV100010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The success message appears only when SaveConfig returns without throwing; otherwise the
    ''' error text is shown instead.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            CtrlMultiCompany.SaveConfig()
            MessageBox.Show(String.Format("Configuración guardada correctamente"), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub
End Class
