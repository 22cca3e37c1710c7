' Lets the user choose a year and month, loads the records returned by
' GetComprobantesToReportTable for that period into a grid, and exports them either as a text file
' or as an Excel workbook. The query handler stores the chosen month and year in fields. The file
' generator reads those fields together with the grid's DataView, so a query has to run before a
' file can be produced. Rows flagged isCancelled show a picture check box and a salmon background.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports System.IO
Imports System.Diagnostics
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel.DefaultLookAndFeel
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid

Public Class xFEC560010

#Region "PRIVATE VARIABLES"

    ''' <summary>
    ''' Set only by the query handler, before validation, and read later by file generation; both
    ''' stay 0 until the first query.
    ''' </summary>
    Private m_mes As Integer
    Private m_anio As Integer

    Private InvoiceFunctions As CLS_Invoices

#End Region

#Region "EVENT HANDLERS"

    Private Sub xFEC560010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name
        ' Runs before any data is bound, so the isCancelled column already has its picture editor
        ' when the first query fills the grid.
        CreateImageColumn()
        benumAnio.EditValue = Now.Year
        ' The month name is taken from a Spanish culture so that GetMesNumber, which knows only
        ' Spanish names, matches it under any regional setting.
        becmbMes.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)
        InvoiceFunctions = New CLS_Invoices()
    End Sub

    Private Sub bbtnGenerarArchivo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGenerarArchivo.ItemClick
        Try
            ' Year and month are those of the last query that filled the grid.
            Dim strPath As String
            Dim dtComprobantes As DataTable
            Dim ds As DataView = CType(GridControl1.DataSource, DataView)
            ' A missing DataView means no query has succeeded, because the query handler clears
            ' the grid before it validates or loads anything.
            If Not ds Is Nothing Then
                Dim objComprobanleBAL As CLS_ComprobanteBAL
                Dim Compania As New CLS_CompaniaBAL
                Dim cf As CLS_CompaniaInfo = Compania.GetCompaniaInfo()
                ' The name is "1", the trimmed Rfc, the month padded to two digits, then the year
                ' padded to four digits; month 3 contributes "03".
                strPath = "1" + cf.Rfc.Trim + m_mes.ToString.PadLeft(2, "0"c) _
                & m_anio.ToString.PadLeft(4, "0"c) & ".txt"
                SaveFileDialog1.FileName = strPath
                SaveFileDialog1.Filter = "Archivo SAT(*.txt)|*.txt"
                'Nos muestra el cuadro de dialogo del archivo
                If SaveFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                    strPath = SaveFileDialog1.FileName
                    ds = CType(GridControl1.DataSource, DataView)
                    ' DataView.Table is the underlying table, not the view, so the report gets the
                    ' rows unaffected by the view's FolioSeries,FolioNumber sort.
                    dtComprobantes = ds.Table
                    objComprobanleBAL = New CLS_ComprobanteBAL

                    'Creamos el archivo del periodo especificado.
                    objComprobanleBAL.CreateMonthlySatReport(dtComprobantes, strPath, m_anio, m_mes)

                    ' Opens the new file with whatever program the shell associates with .txt.
                    If File.Exists(strPath) Then Process.Start(strPath)
                End If
            Else
                MessageBox.Show("Seleccione un mes a consultar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        ' The flag blocks a second export while one is running; the Finally restores the flag and
        ' the cursor even when the export throws.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Try
                    CLS_Excel.ExportAndOpenExcelFile(GridControl1)
                Catch ex As Exception
                    MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
                End Try
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnConsultar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bbtnConsultar.Click
        Try
            Dim dtComprobantes As DataTable
            Dim ds As DataView
            Dim objComprobanleBAL As New CLS_ComprobanteBAL

            ' A blank or non-numeric year makes CInt throw, and the Catch below reports that as a
            ' message.
            m_anio = CInt(benumAnio.EditValue)
            ' Unknown month text becomes 0, which the month check below rejects.
            m_mes = GetMesNumber(becmbMes.EditValue.ToString())
            ' The grid is cleared before validation, so a rejected period leaves no DataView and
            ' the file button then asks for a month.
            GridControl1.DataSource = Nothing

            Text = String.Format("Reporte mensual SAT [{0}]", becmbMes.EditValue.ToString)

            ' Only years from 2009 onward pass this check; this method tests no upper limit.
            If m_anio <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If m_mes <= 0 Then
                MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            dtComprobantes = objComprobanleBAL.GetComprobantesToReportTable(m_anio, m_mes)
            ds = New DataView(dtComprobantes)
            ' Rows are ordered by series first and then by number within each series.
            ds.Sort = "FolioSeries,FolioNumber"
            GridControl1.DataSource = ds
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = CType(sender, GridView)
        ' Negative row handles belong to non-data rows, which have no isCancelled value to read.
        If e.RowHandle >= 0 Then
            Dim category As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If category Then
                ' BackColor2 gives the row a Salmon to SeaShell gradient.
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

#End Region

#Region "PRIVATE METHODS"

    ''' <summary>
    ''' The comparison ignores case because of ToLower, so "Marzo" returns 3; any name not in the
    ''' list returns 0, which callers treat as invalid.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As [String]) As Integer
        Select Case MesName.ToLower()
            Case "enero"
                Return 1
            Case "febrero"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    Private Sub CreateImageColumn()
        Dim gridColupmn As DevExpress.XtraGrid.Columns.GridColumn
        Dim imageEditCancelado As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        ' The check edit is registered on the grid control and then attached to the isCancelled
        ' column, so a true value is drawn with the Deleted image instead of a check mark.
        imageEditCancelado = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        imageEditCancelado.PictureChecked = My.Resources.Deleted
        imageEditCancelado.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined

        gridColupmn = GridView1.Columns("isCancelled")
        gridColupmn.ColumnEdit = imageEditCancelado
        gridColupmn.Caption &= ""
    End Sub

#End Region

End Class
