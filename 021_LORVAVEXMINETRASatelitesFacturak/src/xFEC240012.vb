' Shows the series in a grid that the user can preview, export to Excel, search, or add to. On
' load, InitData fetches the series table from the business layer and binds it to the grid. It
' also caches the receipt-type table, which the display-text handler uses to turn numeric
' OperationType codes into descriptions. Adding a series opens a modal dialog and then reruns
' InitData so the grid rebinds to fresh data.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC240012
    ''' <summary>
    ''' Receipt-type rows loaded by InitData and read for every OperationType cell that is drawn.
    ''' </summary>
    Private dtTIPOS As DataTable

    Private Sub xFEC240012_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name   'Identificador
            InitData()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("xFEC240012_Load: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Only the shown text changes, so the cell value stays the numeric code that sorting and
    ''' filtering use.
    ''' </summary>
    Private Sub GridView1_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        If e.Column.FieldName = "OperationType" Then
            e.DisplayText = GetTipoDocumentoDescription(e.Value)
        End If
    End Sub
    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub
    Private Sub Export2ExcelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub
    Private Sub SearchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub
    Private Sub InitData()
        Dim serieTable As DataTable
        Try
            serieTable = (New CLS_SerieBAL).GetSeriesTable
            ' The table is renamed before it goes into the DataSet so that the lookup by "Series"
            ' below finds it.
            serieTable.TableName = "Series"

            Dim lds As New DataSet("SERIE")
            lds.Tables.Add(serieTable)

            GridControl1.DataSource = lds.Tables("Series")

            Dim TiposBAL As New CLS_TipoComprobanteBAL()
            ' Each reload replaces the cached types, so later descriptions come from the latest
            ' fetch.
            dtTIPOS = TiposBAL.GetTiposComprobanteTable()

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("InitData: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Takes the first table of the set and adds an integer Folios column to it. Each row is filled
    ''' from the consumed-folio hashtable, keyed by the row's series value, or by 0 when that value
    ''' is DBNull.
    ''' </summary>
    Private Sub CargaFoliosConsumidosColumn(ByVal dsSeries As DataSet)
        Dim dtSeries As DataTable = dsSeries.Tables(0)
        Dim dtLibros As DataTable = dsSeries.Tables(1)

        dtSeries.Columns.Add("Folios", GetType(Integer))
        Dim FoliosConsumidos As Hashtable

        FoliosConsumidos = (New CLS_SerieBAL).GetPorcentajeFoliosConsumidos()

        If dtSeries IsNot Nothing AndAlso dtSeries.Rows.Count > 0 Then

            For Each rowSerie As DataRow In dtSeries.Rows
                rowSerie.Item("Folios") = FoliosConsumidos(IIf(IsDBNull(rowSerie.Item(GridColumnSerie.FieldName)), 0, rowSerie.Item(GridColumnSerie.FieldName)))
            Next

        End If

    End Sub
    Private Function GetTipoDocumentoDescription(ByVal TipoOperacion As Integer) As String
        Dim TipoDocumento As String = Nothing
        Try
            ' For example, code 3 builds the filter "num_doc=3". The first matching row's
            ' TypeDescription is used, and no match gives "".
            Dim rowsTipos() As DataRow = dtTIPOS.Select("num_doc=" & TipoOperacion.ToString)
            If rowsTipos IsNot Nothing AndAlso rowsTipos.Length > 0 Then
                TipoDocumento = rowsTipos(0)("TypeDescription")
            Else
                TipoDocumento = ""
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("GetTipoDocumentoDescription: {0}", ex.Message))
        End Try
        Return TipoDocumento
    End Function
    Private Sub AgregarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Try
            Using f As New xFEC240112
                f.Text = "Alta de Serie"
                f.ShowDialog(Me)
            End Using
            ' The grid is reloaded whatever the dialog returns, because its result is not checked.
            InitData()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("AgregarBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
End Class
