' Shows a DataTable in a DevExpress grid and lets the user close the form, preview printing,
' toggle the search panel, or export the grid to Excel or PDF. Both export buttons ask for a path
' in a save dialog and pass it to one shared routine. That routine sets print options on the grid
' view, picks the exporter from the file extension, opens the written file with the shell and
' reports the outcome in message boxes.
Imports DevExpress.XtraPrinting
Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC790010

    Public Sub SetDataSource(ByVal dt As DataTable)
        ParamGridControl.DataSource = dt
    End Sub

    Private Sub AceptarXMLBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AceptarXMLBarButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub VPreviaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VPreviaBarButtonItem.ItemClick
        ParamGridControl.ShowPrintPreview()
    End Sub

    Private Sub BuscarBarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarBarButtonItem1.ItemClick
        ' The branch reads the panel's current state, so each click flips it through
        ' AlwaysVisible.
        If ParametrosGridView.IsFindPanelVisible Then
            ParametrosGridView.OptionsFind.AlwaysVisible = False
        Else
            ParametrosGridView.OptionsFind.AlwaysVisible = True
        End If
    End Sub

    Private Sub ExportToExelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportToExelBarButtonItem.ItemClick
        Using SaveFileDialog1 As New SaveFileDialog
            SaveFileDialog1.Filter = "Exel (2010) (.xlsx)|*.xlsx"
            ' Only Cancel stops here; any other dialog result goes on to export under the chosen
            ' name.
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Else
                ' Passing True makes the printed columns fit the page width.
                ExportToExceltoPdf(SaveFileDialog1.FileName, ParametrosGridView, ParamGridControl, True)
            End If
        End Using
    End Sub

    Private Sub ExportToPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportToPDFBarButtonItem.ItemClick
        Using SaveFileDialog1 As New SaveFileDialog
            SaveFileDialog1.Filter = "PDF (.pdf)|*.pdf"
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Else
                ' The extension, not the button, picks the exporter, so a typed .xlsx name still
                ' exports Excel.
                ExportToExceltoPdf(SaveFileDialog1.FileName, ParametrosGridView, ParamGridControl, True)
            End If
        End Using
    End Sub
    Private Sub ExportToExceltoPdf(ByVal FileName As String, ByVal DataView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal GridC As DevExpress.XtraGrid.GridControl, ByVal AutoSize As Boolean)
        ' The extension keeps its leading dot, so "Report.XLSX" gives ".XLSX" and matches ".xlsx"
        ' below.
        Dim ext As String = New System.IO.FileInfo(FileName).Extension
        ' These settings and the column best-fit are applied to the live view and stay after the
        ' export.
        DataView.OptionsPrint.PrintFooter = False
        DataView.OptionsPrint.UsePrintStyles = False
        DataView.OptionsPrint.AutoWidth = AutoSize
        DataView.OptionsPrint.ExpandAllDetails = True
        DataView.OptionsPrint.ExpandAllGroups = True
        DataView.OptionsBehavior.AutoPopulateColumns = True
        DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        DataView.BestFitColumns()
        ' Text mode writes cells as their displayed text; these options are used only for .xlsx.
        Dim options As New XlsxExportOptions(TextExportMode.Text)
        options.ExportMode = XlsxExportMode.SingleFile
        ' The match ignores case, but a name with no extension exports nothing, and the
        ' check below only finds a file already at that path.
        Select Case ext.ToLowerInvariant()
            Case ".xls"
                GridC.ExportToXls(FileName)
            Case ".xlsx"
                GridC.ExportToXlsx(FileName, options)
            Case ".pdf"
                GridC.ExportToPdf(FileName)
        End Select
        If System.IO.File.Exists(FileName) Then
            Try
                ' Starting a file path opens it in the program registered for its extension.
                System.Diagnostics.Process.Start(FileName)
            Catch
                MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returning here skips the completion message.
            Return
        End If

        ' This shows whenever the file was written, also when it could not be opened.
        MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK)
    End Sub
End Class
