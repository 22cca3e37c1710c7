' Shows invoice series in a DevExpress grid, with toolbar buttons for print preview, Excel export,
' the find panel and adding a series. On load, InitData binds the series table to the grid and
' fills dtTIPOS with document types. The grid's display-text handler then looks up dtTIPOS to show
' a description instead of the numeric OperationType. Adding a series opens a modal dialog, then
' reruns InitData.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Public Class xFEC240012
    ' Datos
    Private dtTIPOS As DataTable

    Private Sub xFEC240012_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Name
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC240012_Load: {0}", ex.Message))
        End Try
    End Sub
    Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        If e.Column.FieldName = "OperationType" Then
            ' Only the shown text changes; the cell value stays the numeric type code.
            e.DisplayText = GetTipoDocumentoDescription(CInt(e.Value))
        End If
    End Sub
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub
    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub
    ' eFACTURAS
    Private Sub InitData()
        Try
            Dim bs As New CLS_SerieBAL
            Dim dts = bs.GetSeriesTable()
            dts.TableName = "Series"
            ' The table is wrapped in a DataSet and read back by the name just assigned, so the
            ' grid gets that same table.
            Dim ds = New DataSet("SERIE")
            ds.Tables.Add(dts)
            GridControl1.DataSource = ds.Tables("Series")
            ' Apoyo
            Dim bst As New CLS_TipoComprobanteBAL
            dtTIPOS = bst.GetTiposComprobanteTable()
        Catch ex As Exception
            MessageBox.Show(String.Format("InitData: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adds an integer Folios column to the first table and fills each row from the map returned by
    ''' GetPorcentajeFoliosConsumidos, keyed by the row's series value, or by 0 when that value is
    ''' null.
    ''' </summary>
    Private Sub CargaFoliosConsumidosColumn(ByVal dsSeries As DataSet)
        Dim dtReporte = dsSeries.Tables(0)
        Dim dtInfoCorporativa = dsSeries.Tables(1)
        dtReporte.Columns.Add("Folios", GetType(Integer))
        Dim bs As New CLS_SerieBAL
        Dim hs = bs.GetPorcentajeFoliosConsumidos()
        If Not (dtReporte Is Nothing) AndAlso dtReporte.Rows.Count > 0 Then
            For Each rwD As DataRow In dtReporte.Rows
                rwD("Folios") = hs(IIf(IsDBNull(rwD.Item(GridColumnSerie.FieldName)), 0, rwD.Item(GridColumnSerie.FieldName)))
            Next
        End If
    End Sub
    Private Function GetTipoDocumentoDescription(TipoOperacion As Integer) As String
        ' Stays Nothing only when the lookup throws, such as when InitData failed before filling
        ' dtTIPOS.
        GetTipoDocumentoDescription = Nothing
        Try
            ' For type 5 the filter is num_doc=5; the first match supplies TypeDescription, and no
            ' match gives an empty string.
            Dim rw = dtTIPOS.Select("num_doc=" + TipoOperacion.ToString())
            If (Not rw Is Nothing) AndAlso (rw.Length > 0) Then
                GetTipoDocumentoDescription = CStr(rw(0)("TypeDescription"))
            Else
                GetTipoDocumentoDescription = ""
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetTipoDocumentoDescription: {0}", ex.Message))
        End Try
    End Function

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Try
            Using frmSerie = New xFEC240112
                frmSerie.Text = "Alta de Serie"
                frmSerie.ShowDialog(Me)
            End Using
            ' Runs after the dialog closes, whatever its result, refetching both the series and
            ' dtTIPOS.
            Call InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("AgregarBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
End Class
