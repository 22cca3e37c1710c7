' Lists certificate records in a DevExpress grid and lets the user add, delete, export, preview
' and search them. InitData pulls a table from CLS_CertificadoBAL, wraps it in a DataView and
' binds it to GridControl1. It runs on load and again after each modal child form closes, so the
' grid shows changes made there. Deletion reads the focused row's NUM_DOC, removes the record
' through the BAL, then drops only that grid row instead of reloading. Handlers other than export,
' preview and search catch exceptions and show the message in a box.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Public Class xFEC230011
    Private Sub bbtnAgregar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnAgregar.ItemClick
        Try
            Dim childform As New xFEC230110()
            ' ShowDialog blocks until the child form closes, so the InitData call that follows
            ' reloads the grid with whatever the child saved.
            childform.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnActivar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnActivar.ItemClick
        Try
            ' The guard keeps GetFocusedRowCellValue from being read when nothing is bound or the
            ' grid has no rows.
            If (GridControl1.DataSource IsNot Nothing) AndAlso GridView1.DataRowCount > 0 Then
                If MessageBox.Show("¿Desea cambiar estado del Certificado seleccionado?", "Seleccione una opción para continuar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim num_doc = CInt(GridView1.GetFocusedRowCellValue("NUM_DOC"))
                    Dim serial = CStr(GridView1.GetFocusedRowCellValue("SerialNumber"))
                    Dim bal As New CLS_CertificadoBAL
                    Dim infoCert = bal.GetCertificado(num_doc)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnEliminar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnEliminar.ItemClick
        Try
            ' With no bound data or no rows there is no focused record, so nothing is asked or
            ' deleted.
            If (GridControl1.DataSource IsNot Nothing) AndAlso GridView1.DataRowCount > 0 Then
                If MessageBox.Show("¿Desea eliminar el registro seleccionado?", "Seleccione una opción para continuar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    Dim num_doc = CInt(GridView1.GetFocusedRowCellValue("NUM_DOC"))
                    Dim serial = CStr(GridView1.GetFocusedRowCellValue("SerialNumber"))
                    Dim bal As New CLS_CertificadoBAL
                    Dim infoCert = bal.GetCertificado(num_doc)
                    ' The record is deleted through the BAL first; if that throws, the catch skips
                    ' DeleteRow and the grid keeps the row.
                    bal.Delete(infoCert)
                    GridView1.DeleteRow(GridView1.FocusedRowHandle)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub BarLargeButtonItemListadoSAT_ItemClick(sender As Object, e As ItemClickEventArgs) _
        Handles BarLargeButtonItemListadoSAT.ItemClick
        Try
            Dim childform As New xFEC230210()
            ' As with adding, the grid is reloaded once the modal list form closes.
            childform.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnExportar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnExportar.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub xFEC230011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' These SAT items and the ribbon group are hidden on every load, before any data is
            ' bound.
            btnCertfSAT.Visibility = BarItemVisibility.Never
            BarLargeButtonItemListadoSAT.Visibility = BarItemVisibility.Never
            RibbonPageGroup2.Visible = False
            FormNameBarStaticItem.Caption = Name
            InitData()
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show($"xFEC230011_Load: {ex.Message}")
        End Try
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) _
        Handles PreviewBarButtonItem.ItemClick
        GridControl1.ShowPrintPreview()
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) _
        Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

    Sub InitData()
        Try
            '********************
            ' Consultando datos
            '********************
            Dim dt = (New CLS_CertificadoBAL).GetCertificadosTable()
            Dim dv As New DataView(dt)
            ' Assigning a new DataView replaces the previous binding, so each call fully reloads
            ' the grid rather than merging rows.
            GridControl1.DataSource = dv
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
End Class
