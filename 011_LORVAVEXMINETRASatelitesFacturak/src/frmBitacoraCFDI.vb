' Lets the user pick a date range, loads the log records for that range into a grid, and exports
' the grid to an .xls file. The two date editors keep each other in order: moving the start past
' the end pushes the end forward, and the reverse. The search handler saves the chosen dates in
' fields. The export handler reuses those saved dates for the default file name, so the name
' reflects the last search, not the editors' current values. Each handler catches its own
' exceptions and shows them in a message box.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Core.toolbox
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Clientes.ValroNor
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Satelites

Public Class frmBitacoraCFDI
    ''' <summary>
    ''' Declared As Object, so the GetByDateRange call is resolved at run time, and a wrong member
    ''' name only fails when Search is clicked.
    ''' </summary>
    Private m_BitacoraCFDIBAL As Object = New CLS_Bitacora_CFDI_BAL()
    Private dsBitacora As Object = New CLS_BookDataset("BitacoraCFDI", "")

    ''' <summary>
    ''' Set only by a successful search; export reads them only when the grid has rows, which needs
    ''' a prior search.
    ''' </summary>
    Private m_StartDate As DateTime
    Private m_EndDate As DateTime

    Private Sub frmBitacoraCFDI_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Name

            ' Both editors start on today, so the first search covers a single day.
            StartDateEdit.DateTime = Now.Date
            EndDateEdit.DateTime = Now.Date
        Catch ex As Exception
            MessageBox.Show(String.Format("frmBitacoraCFDI_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        Try
            ' Date drops the time part, so the comparison and the query work on whole days.
            m_StartDate = StartDateEdit.DateTime.Date
            m_EndDate = EndDateEdit.DateTime.Date
            If m_EndDate < m_StartDate Then
                MessageBox.Show("La fecha final no puede ser inferior a la fecha inicial", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            BitacoraGridControl.DataSource = m_BitacoraCFDIBAL.GetByDateRange(m_StartDate, m_EndDate)
            ' An empty result still replaces the grid's previous data before this notice appears.
            If BitacoraGridView.RowCount <= 0 Then
                MessageBox.Show("No existen registros en el rango de fechas seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            BitacoraGridView.BestFitColumns()
        Catch ex As Exception
            MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        Try
            If BitacoraGridView.RowCount > 0 Then
                Dim sdExport As New SaveFileDialog() With {.Filter = "Excel|*.xls"}
                ' Equal short-date strings mean a one-day range, which gets a single date in the
                ' name. Slashes are removed because they are not allowed in file names, so a
                ' dd/MM/yyyy date becomes ddMMyyyy.
                If m_StartDate.ToString("d") = m_EndDate.ToString("d") Then
                    sdExport.FileName = String.Format("Bitácora [{0}]", m_StartDate.ToShortDateString().Replace("/", ""))
                Else
                    sdExport.FileName = String.Format("Bitácora [{0}-{1}]", _
                                                      m_StartDate.ToShortDateString().Replace("/", ""), _
                                                      m_EndDate.ToShortDateString().Replace("/", ""))
                End If
                If sdExport.ShowDialog() = DialogResult.OK Then
                    ' Text mode writes each cell's displayed text instead of its raw typed value.
                    Dim exportOptions As New DevExpress.XtraPrinting.XlsExportOptions With {.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Text}
                    BitacoraGridControl.ExportToXls(sdExport.FileName, exportOptions)
                End If
            Else
                MessageBox.Show("No hay registros a exportar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub StartDateEdit_EditValueChanged(sender As Object, e As EventArgs) Handles StartDateEdit.EditValueChanged
        Dim dateEdit As DateEdit = TryCast(sender, DateEdit)
        If dateEdit IsNot Nothing Then
            ' Assigning EndDateEdit raises its own handler, but that handler's check is then
            ' false, so the two handlers do not loop.
            If dateEdit.DateTime > EndDateEdit.DateTime Then
                EndDateEdit.DateTime = dateEdit.DateTime
            End If
        End If
    End Sub

    Private Sub EndDateEdit_EditValueChanged(sender As Object, e As EventArgs) Handles EndDateEdit.EditValueChanged
        Dim dateEdit As DateEdit = TryCast(sender, DateEdit)
        If dateEdit IsNot Nothing Then
            If dateEdit.DateTime < StartDateEdit.DateTime Then
                StartDateEdit.DateTime = dateEdit.DateTime
            End If
        End If
    End Sub
End Class
