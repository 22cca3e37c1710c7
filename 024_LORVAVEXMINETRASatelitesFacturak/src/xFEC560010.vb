' A form that looks up one month's invoice records for a chosen year and month, shows them in a
' grid sorted by folio, highlights cancelled rows and can export the grid to Excel or write a
' monthly SAT text file. Load sets the editors to the current year and month. Consultar turns the
' editor values into m_anio and m_mes and binds the grid to a sorted view. Generar Archivo reads
' those same fields and the grid's table, so a query must run before a file can be written.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Public Class xFEC560010

    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Set only by Consultar and read by file generation, so the file always uses the last queried
    ''' period even if the editors have changed since.
    ''' </summary>
    Private m_mes As Integer
    Private m_anio As Integer
    ''' <summary>
    ''' Re-entry guard for the Excel export so a second click during a running export is ignored.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    Private InvoiceFunctions As CLS_Invoices

    Private Sub xFEC560010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Needs GridView1 to already have an "isCancelled" column, so it runs before any data is
        ' bound.
        CreateImageColumn()
        benumAnio.EditValue = Now.Year
        ' The month name is taken in Spanish whatever the current culture is, because
        ' GetMesNumber only recognises Spanish names.
        becmbMes.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

        sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
        InvoiceFunctions = New CLS_Invoices
    End Sub

    Private Sub bbtnGenerarArchivo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGenerarArchivo.ItemClick
        Try

            ' Year and month are those of the last query that filled the grid.
            ' DataSource stays empty until Consultar has run, so this is the test for a finished
            ' query.
            If CType(GridControl1.DataSource, DataView) IsNot Nothing Then
                'Obtener filename
                Dim companiaBAL As New CLS_CompaniaBAL()
                Dim datosCompania As CLS_CompaniaInfo = companiaBAL.GetCompaniaInfo()

                ' Name is "1", the trimmed RFC, the two-digit month and the four-digit year; for
                ' example, RFC "ABC010101XYZ" for March 2015 gives "1ABC010101XYZ032015.txt".
                Dim filename As String = "1" & datosCompania.Rfc.Trim & m_mes.ToString.PadLeft(2, "0"c) & m_anio.ToString.PadLeft(4, "0"c) & ".txt"

                SaveFileDialog1.FileName = filename
                SaveFileDialog1.Filter = "Archivo SAT(*.txt)|*.txt"
                ' Any result other than Cancel proceeds, and the path the user chose replaces the
                ' suggested name.
                If SaveFileDialog1.ShowDialog <> DialogResult.Cancel Then
                    filename = SaveFileDialog1.FileName

                    ' The view's table is passed, and the folio sort belongs to the view rather
                    ' than to the table.
                    Dim table As DataTable = CType(GridControl1.DataSource, DataView).Table
                    Dim BAL As New CLS_ComprobanteBAL
                    BAL.CreateMonthlySatReport(table, filename, m_anio, m_mes)

                    ' The file is opened with its default program only if the report actually
                    ' produced it.
                    If System.IO.File.Exists(filename) Then
                        Process.Start(filename)
                    End If
                End If
            Else
                MessageBox.Show("Seleccione un mes a consultar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Reset in Finally so that a failed export does not leave the button disabled for
                ' good.
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnConsultar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnConsultar.ItemClick
        Try
            Dim BAL As New CLS_ComprobanteBAL

            m_anio = CInt(benumAnio.EditValue)
            m_mes = GetMesNumber(becmbMes.EditValue.ToString)
            ' Cleared before validation, so invalid input leaves no data source and Generar
            ' Archivo then asks for a month. The period fields have already been overwritten by
            ' this point.
            GridControl1.DataSource = Nothing

            Me.Text = String.Format("Reporte mensual SAT [{0}]", becmbMes.EditValue.ToString)

            ' Years of 2008 or earlier stop here; for example, 2008 is rejected and 2009 passes
            ' this check.
            If m_anio <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If


            ' GetMesNumber returns 0 for any name it does not recognise.
            If m_mes <= 0 Then
                MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If


            Dim t_ComprobantesSAT As DataTable = BAL.GetComprobantesToReportTable(m_anio, m_mes)

            Dim v_ComprobantesSAT As New DataView(t_ComprobantesSAT)
            ' Sorted by series and then by number within each series, so rows from the same series
            ' stay together.
            v_ComprobantesSAT.Sort = "FolioSeries,FolioNumber"
            GridControl1.DataSource = v_ComprobantesSAT

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' Negative handles are not data rows, so they have no cell value to read.
        If e.RowHandle >= 0 Then
            Dim isCancelled As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If isCancelled Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Dim mes As Integer
        ' Lowercased so "Marzo" matches "marzo", but there is no trimming, so " marzo" falls to 0.
        Select Case MesName.ToLower
            Case "enero"
                mes = 1
            Case "febrero"
                mes = 2
            Case "marzo"
                mes = 3
            Case "abril"
                mes = 4
            Case "mayo"
                mes = 5
            Case "junio"
                mes = 6
            Case "julio"
                mes = 7
            Case "agosto"
                mes = 8
            Case "septiembre"
                mes = 9
            Case "octubre"
                mes = 10
            Case "noviembre"
                mes = 11
            Case "diciembre"
                mes = 12
            Case Else
                mes = 0
        End Select
        Return mes
    End Function

    Private Sub CreateImageColumn()
        ' Checked cells in the cancelled column show the Deleted image in place of a standard
        ' checkbox.
        Dim checkEdit As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        checkEdit.PictureChecked = My.Resources.Deleted
        checkEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With GridView1.Columns("isCancelled")
            .ColumnEdit = checkEdit
            .Caption &= ""
        End With
    End Sub

    Private Sub BarLargeButtonItemSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        ' Opens an external help page with the system's default handler.
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=4uGs4XlkqyU")
    End Sub

End Class
