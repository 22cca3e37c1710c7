' Adds a note to a checked pre-invoice from a ribbon button, then reloads the form's data. The
' grid row's serie and document number lead to the operation, whose BookId gives the header table
' for the note dialog. The note is saved only when that modal dialog returns OK.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CommonFoundation.Utility
Imports LORVAVEX.MINETRA.CoreFoundation.Export
Imports LORVAVEX.MINETRA.CoreFoundation.PresentationLayer.Admin
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.PresentationLayer
Imports DevExpress.XtraCharts
Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub NotasFacturaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotasFacturaBarButtonItem.ItemClick
        Try

            ' With nothing checked the handler stops here, so the GetSelectedRow(0) calls below
            ' always have a row.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Me.SetProgramMessage("Ejecutando el formulario para agregar una nota...")

            Dim lvl_Num_Doc As Integer
            Dim lvl_Serie As String
            ' Only index 0 is read, so with three pre-invoices checked the note goes to the first
            ' one alone.
            lvl_Num_Doc = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
            lvl_Serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

            Dim lvl_SeriaBAL As New CLS_SerieBAL
            Dim lvl_SerieInfo As CLS_SerieInfo = lvl_SeriaBAL.GetSeriesBySerie(lvl_Serie)
            ' Declared as Object, so the GetOperacion call below is bound at run time.
            Dim lvl_OperacionBAL As Object = New CLS_OperacionBAL
            Dim lvl_OperacionInfo As CLS_OperacionInfo = lvl_OperacionBAL.GetOperacion(lvl_SerieInfo, lvl_Num_Doc)
            Dim lvl_MAESTRA As New CLS_MAESTRA

            ' The table name depends on the operation's book, which ties the note to that book's
            ' header table and this document number.
            Dim lvl_Table_Operation_Header As String = lvl_MAESTRA.GetHeaderTableName(lvl_OperacionInfo.BookId)
            Dim lvl_Form As New LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBN180021(lvl_Table_Operation_Header, lvl_Num_Doc)
            lvl_Form.ShowDialog(Me)
            If Not lvl_Form Is Nothing Then
                If lvl_Form.DialogResult = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    ' Sets the document number again before SaveNote, so the save uses the number
                    ' read from the grid.
                    lvl_Form.Num_Doc = lvl_Num_Doc
                    lvl_Form.SaveNote()
                End If
                lvl_Form.Dispose()
                lvl_Form = Nothing
            End If


            ' Runs whether the dialog was accepted or cancelled.
            Me.InitData()
        Catch ex As Exception
            ' Any failure in the lookups, the dialog or the save ends here as a message box and is
            ' not rethrown.
            MessageBox.Show(String.Format("NotasFacturaBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
