' Lets the user choose a year and a Spanish month name, loads that month's invoice records into a
' grid, and exports them as a monthly SAT text file or as an Excel file. The Consultar click
' stores the chosen year and month in m_anio and m_mes. The file button reads those fields, not
' the editors, so it depends on a query having filled the grid. Rows whose isCancelled value is
' true are shaded, and their check column shows an image. Print preview and the find panel act on
' the same grid view.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayerFactories
Imports LORVAVEX.MINETRA.CoreFoundation.Generics
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports System.IO

Public Class xFEC560010

    ''' <summary>
    ''' Only bbtnConsultar_Click sets these fields, and it does so before validating them. The grid
    ''' is cleared at the same time, so after a rejected query the file button shows its prompt
    ''' instead of using the rejected values.
    ''' </summary>
    Private m_mes As Integer
    Private m_anio As Integer

    Dim InvoiceFunctions As CLS_Invoices

    Private Sub xFEC560010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' INICIALIZAR CAPTION
        FormNameBarStaticItem.Caption = Me.Name

        ' CONFIGURACION DE IMAGENES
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

            If CType(GridControl1.DataSource, DataView) IsNot Nothing Then

                Dim CompanyInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

                ' Default file name: "1", the trimmed RFC, a two-digit month and a four-digit
                ' year. For March 2015 this gives "1" & RFC & "032015.txt".
                Dim strFilePath As String = "1" & CompanyInfo.Rfc.Trim() & m_mes.ToString().PadLeft(2, "0") & m_anio.ToString().PadLeft(4, "0") & ".txt"

                SaveFileDialog1.FileName = strFilePath
                SaveFileDialog1.Filter = "Archivo SAT(*.txt)|*.txt"

                ' Any dialog result other than Cancel continues, using whatever name the user
                ' chose in the dialog.
                If SaveFileDialog1.ShowDialog <> DialogResult.Cancel Then

                    strFilePath = SaveFileDialog1.FileName

                    ' The view's underlying table is passed on, so the FolioSeries,FolioNumber
                    ' sort and any grid-side filtering do not carry over into the file.
                    Dim m_Dt As DataTable = CType(GridControl1.DataSource, DataView).Table
                    Dim FEBroker As New BusinessLayer.CLS_ComprobanteBAL()
                    FEBroker.CreateMonthlySatReport(m_Dt, strFilePath, m_anio, m_mes)

                    ' The file is opened with its associated program only if it now exists on
                    ' disk.
                    If IO.File.Exists(strFilePath) Then
                        Process.Start(strFilePath)
                    End If

                End If
            Else
                MessageBox.Show("Seleccione un mes a consultar.")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    Private Sub bbtnExportarExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick

        ' bEnableEvents guards against re-entry, so clicks during a running export return at once.
        ' Finally restores the flag and the cursor even if the export fails.
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try
            CLS_Excel.ExportAndOpenExcelFile(GridControl1)
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
        Finally
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub bbtnConsultar_Click(sender As System.Object, e As System.EventArgs) Handles bbtnConsultar.Click
        Try

            Dim BlComprobante As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL()

            ' If EditValue is empty or not numeric, the conversion throws, and the catch below
            ' shows the message.
            m_anio = CType(benumAnio.EditValue, Integer)
            m_mes = GetMesNumber(becmbMes.EditValue.ToString())
            ' The grid is cleared before validating, so a failed check or a query error leaves no
            ' stale month to export.
            GridControl1.DataSource = Nothing

            Me.Text = String.Format("Reporte mensual SAT [{0}]", becmbMes.EditValue.ToString())

            ' Only the lower bound is checked here. For example, 2008 is rejected and 2009 passes.
            If m_anio <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' GetMesNumber returns 0 for any text it does not recognise.
            If m_mes <= 0 Then
                MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            Dim Dt As DataTable = BlComprobante.GetComprobantesToReportTable(m_anio, m_mes)
            Dim vw As DataView = New DataView(Dt)
            ' The grid shows rows ordered by series and then by folio number within each series.
            vw.Sort = "FolioSeries,FolioNumber"

            GridControl1.DataSource = vw

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle

        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        ' Only data rows, whose handles are zero or greater, have their isCancelled value read.
        If (e.RowHandle >= 0) Then
            ' TRUE = RENGLON CANCELADO
            Dim m_estadofrutas As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns.Item("isCancelled")))
            If m_estadofrutas = True Then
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

    Private Function GetMesNumber(ByVal MesName As String) As Integer

        ' Matching ignores case, so "Marzo" gives 3. Any other spelling, such as an English name
        ' or "setiembre", gives 0.
        Select Case MesName.ToLower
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

#Region " UTILIDADES"


    Private Sub CreateImageColumn()

        Dim iCheck As Image = My.Resources.Deleted

        ' The repository item shows the Deleted image when its value is checked. Style16 makes the
        ' check box draw that picture instead of a tick.
        Dim repCheckBox As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        repCheckBox.PictureChecked = iCheck
        repCheckBox.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16

        ' This ties the image editor to the same isCancelled column that RowStyle reads to shade
        ' cancelled rows.
        Dim gcImages As DevExpress.XtraGrid.Columns.GridColumn = GridView1.Columns.Item("isCancelled")
        gcImages.ColumnEdit = repCheckBox
        gcImages.Caption &= ""
    End Sub

#End Region
End Class
