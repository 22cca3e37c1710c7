' Lists certificates in a grid and lets the user add, delete, export, print-preview, search and
' download the certificate list published by the SAT. InitData is the shared refresh: it rebinds
' the grid from CLS_CertificadoBAL and runs on Load and again after each modal dialog closes, so
' the grid reflects whatever that dialog changed. When the SAT certificate table is absent,
' InitData offers to start the download by clicking btnCertfSAT in code. Each handler catches its
' own exceptions and shows the message instead of letting them escape.
Imports System.Data
Imports LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel
Imports LORVAVEX.MINETRA.eBook
Imports LORVAVEX.MINETRA.eFacturas

Public Class xFEC230011

    Private Sub bbtnAgregar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAgregar.ItemClick
        Try
            ' The dialog is modal, so InitData runs only once it closes and the rebuilt grid then
            ' includes any record it added.
            Dim loForm As New xFEC230110
            loForm.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnActivar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnActivar.ItemClick
        Try
            ' Requires a bound source and at least one row, so the focused-row reads below have a
            ' row to read.
            If GridControl1.DataSource Is Nothing = False AndAlso GridView1.DataRowCount > 0 Then
                If (MessageBox.Show("¿Desea cambiar estado del Certificado seleccionado?",
                            "Seleccione una opción para continuar",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    ' NUM_DOC is converted implicitly to Integer; an empty or non-numeric cell
                    ' throws and ends up in the Catch message.
                    Dim lnID As Integer = GridView1.GetFocusedRowCellValue("NUM_DOC")
                    Dim lcSerial As String = GridView1.GetFocusedRowCellValue("SerialNumber")
                    Dim objBAL As New CLS_CertificadoBAL
                    Dim objCertificadoInfo As CLS_CertificadoInfo
                    objCertificadoInfo = objBAL.GetCertificado(lnID)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    Private Sub bbtnEliminar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEliminar.ItemClick
        Try
            ' Same guard as the state-change handler: nothing happens on an unbound or empty grid.
            If GridControl1.DataSource Is Nothing = False AndAlso GridView1.DataRowCount > 0 Then
                If (MessageBox.Show("¿Desea eliminar el registro seleccionado?",
                            "Seleccione una opción para continuar",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    Dim lnID As Integer = GridView1.GetFocusedRowCellValue("NUM_DOC")
                    Dim lcSerial As String = GridView1.GetFocusedRowCellValue("SerialNumber")
                    Dim objBAL As New CLS_CertificadoBAL
                    Dim objCertificadoInfo As CLS_CertificadoInfo
                    ' The record is loaded by its NUM_DOC first and passed whole to Delete rather
                    ' than deleting by key.
                    objCertificadoInfo = objBAL.GetCertificado(lnID)
                    objBAL.Delete(objCertificadoInfo)

                    ' Removes only the focused row from the view instead of calling InitData, so
                    ' the grid updates without re-querying.
                    Me.GridView1.DeleteRow(GridView1.FocusedRowHandle)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub btnCertfSAT_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnCertfSAT.ItemClick
        Try
            If (MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Sellos Digitales dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?",
                                "Aviso",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then

                ' The download can take up to a minute; Finally restores the default cursor even
                ' when the call throws.
                Cursor = Cursors.WaitCursor
                Dim objBAL As CLS_CertificadoBAL = New CLS_CertificadoBAL()

                ' Success is reported only on True; a False result shows no message.
                If objBAL.DownloadCertificatesFromSAT() Then
                    MessageBox.Show("Consulta de Sellos del FTP SAT descargados correctamente.",
                                "Informacion",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"btnCertfSAT_ItemClick: {ex.Message}")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub BarLargeButtonItemListadoSAT_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemListadoSAT.ItemClick
        Try
            ' Same modal-then-refresh pattern as the add button.
            Dim loForm As New xFEC230210
            loForm.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnExportar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportar.ItemClick
        ' Exports the grid's current contents through the shared Excel helper.
        ExportAndOpenExcelFile(GridControl1)
    End Sub


    Private Sub xFEC230011_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ' Data is bound before the find panel is shown, so searching works on loaded rows.
            InitData()
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show($"xFEC230011_Load: {ex.Message}")
        End Try
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridControl1.ShowPrintPreview()
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub


    Public Sub InitData()
        Try
            Dim objBAL As New CLS_CertificadoBAL
            ' A new BAL and table are fetched on every call and replace the previous data source
            ' entirely.
            Dim oDataTable As DataTable = objBAL.GetCertificadosTable
            Dim oDataView As DataView
            oDataView = New DataView(oDataTable)
            GridControl1.DataSource = oDataView

            ' Checked after binding, so the grid is already filled while the prompt is open.
            If (Not objBAL.SatCertificateTableExists()) Then
                If (MessageBox.Show("La tabla de certificados publicado por el SAT no se ha descargado en este proyecto. ¿Desea descargar la tabla de certificados publicado por el SAT?",
                                "Pregunta",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    ' Reuses the download handler, including its own confirmation, so the user
                    ' confirms twice; that handler never calls InitData, so this cannot loop.
                    btnCertfSAT.PerformClick()
                End If

            End If
        Catch ex As Exception
            ' Load calls InitData inside its own Try, but failures here are caught and shown
            ' first.
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

End Class
