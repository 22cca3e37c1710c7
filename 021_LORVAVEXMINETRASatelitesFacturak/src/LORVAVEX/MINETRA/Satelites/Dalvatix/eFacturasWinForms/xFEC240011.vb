' Shows document series in a master-detail grid, each series row holding its folio detail rows,
' and opens the dialogs that request, import, list and generate folios. InitData gets both tables
' from CLS_SerieBAL, relates them on num_doc, binds the series table and then adds a Folios
' percentage column taken from a hashtable keyed by series. The grid events then use dtTIPOS to
' show OperationType as text, and the Folios value to flag rows at 80 or above. Most dialog
' handlers call InitData after their modal dialog closes so the grid shows any changes.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Dalvatix.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Namespace Global.LORVAVEX.MINETRA.Satelites.Dalvatix.eFacturasWinForms
Public Class xFEC240011
#Region "Variables Globales"
    ''' <summary>
    ''' Reloaded by every InitData call; GetTipoDocumentoDescription searches it by num_doc to turn
    ''' the OperationType code into its description.
    ''' </summary>
    Private dtTIPOS As DataTable 'Tabla de tipos de documento fiscal (Facturas, Notas Crédito, etc)
#End Region

#Region "Events"

    Private Sub xFEC240011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' The status bar caption shows the form's Name.
            FormNameBarStaticItem.Caption = Name

            'Inicializar Grids
            InitData()

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC240011_Load: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the import, list and generate handlers, this one does not call InitData after the
    ''' dialog closes, so the grid is not reloaded.
    ''' </summary>
    Private Sub bbtnSolicitar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSolicitar.ItemClick
        Try
            Dim frmSolicitud As New xFEC240110
            frmSolicitud.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnSolicitar_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub bbtnImportar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportar.ItemClick
        Try
            Dim frmImportar As New xFEC240210
            frmImportar.ShowDialog(Me)

            ' Reload so that series or folios added by the import appear in the grid.
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnImportar_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub btnFoliosSAT_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnFoliosSAT.ItemClick
        Try
            ' The SAT download runs only when the connection settings in the global config show
            ' that this machine is the database server; on any other machine only the warning
            ' below is shown.
            If CLS_SQL.MachineIsDatabaseServer(Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server, Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username, Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.Password, Global.LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem) Then
                If (MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Folios dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes) Then
                    ' The wait cursor is set only after the user confirms, and the Finally block
                    ' restores the default cursor on every path, including a No answer and
                    ' exceptions.
                    Cursor = Cursors.WaitCursor

                    'Descargar Lista de Folios
                    If (New CLS_SerieBAL().DownloadFoliosFromSAT()) Then
                        ' Shown only when DownloadFoliosFromSAT returns True; a False result ends
                        ' the handler with no message.
                        MessageBox.Show("Consulta de Folios del FTP SAT descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("btnFoliosSAT_ItemClick: {0}", ex.Message))

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub BarLargeButtonItemListadoSAT_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemListadoSAT.ItemClick
        Try
            Dim frmListadoFoliosSAT As New xFEC240310()
            frmListadoFoliosSAT.ShowDialog(Me)

            'Reinicia grid de Foliso
            InitData()

        Catch ex As Exception
            MessageBox.Show(String.Format("BarLargeButtonItemListadoSAT_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub bbtnExportar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportar.ItemClick
        ' Does the same as Export2ExcelBarButtonItem: the whole grid control is exported and
        ' opened.
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub BarButtonItemGenerarArchivo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemGenerarArchivo.ItemClick
        Try
            'Asistente
            Dim frmCreacionFoliosV33 As New xFEC240410
            frmCreacionFoliosV33.ShowDialog(Me)

            InitData()

        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemGenerarArchivo_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        ' Only OperationType cells are changed: the stored code is replaced by its description,
        ' for example a value of 5 shows the TypeDescription of the dtTIPOS row whose num_doc is
        ' 5, and an empty text when there is no such row.
        If (e.Column.FieldName = "OperationType") Then e.DisplayText = GetTipoDocumentoDescription(e.Value)
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

    ''' <summary>
    ''' This event fires once for each cell, so ValidateRow colours every cell of a flagged row.
    ''' </summary>
    Private Sub GridView1_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridView1.RowCellStyle
        'Validaciones
        ValidateRow(e)
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Each call builds a new DataSet, so the Folios column added by CargaFoliosConsumidosColumn
    ''' always goes into a fresh table and is never added twice.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim blSerie As New CLS_SerieBAL
            Dim tblSeries As DataTable = blSerie.GetSeriesTable
            Dim tblFoliosDetails As DataTable = blSerie.GetSeriesDetailsTable

            'Relaciona ambos DataTable
            tblSeries.TableName = "Series"
            tblFoliosDetails.TableName = "Folios"

            Dim dsSeries As New DataSet("SERIE")
            dsSeries.Tables.Add(tblSeries)
            dsSeries.Tables.Add(tblFoliosDetails)

            ' With createConstraints set to False, no unique or foreign-key constraint is added,
            ' so num_doc may repeat in Series and detail rows need no parent.
            Dim Relation As DataRelation = New DataRelation("Folios", tblSeries.Columns("num_doc"), tblFoliosDetails.Columns("num_doc"), False)
            dsSeries.Relations.Add(Relation)
            ' Binding the parent table makes the relation named Folios the grid's detail level.
            GridControl1.DataSource = dsSeries.Tables("Series")

            'Carga Columna de Consumo
            Dim blTipoComprobante As New CLS_TipoComprobanteBAL
            dtTIPOS = blTipoComprobante.GetTiposComprobanteTable

            CargaFoliosConsumidosColumn(dsSeries)

        Catch ex As Exception
            MessageBox.Show(String.Format("InitData: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Tables(0) and Tables(1) depend on InitData adding Series first and Folios second.
    ''' </summary>
    Private Sub CargaFoliosConsumidosColumn(dsSeries As DataSet)
        Dim tbSeries As DataTable = dsSeries.Tables(0)
        Dim tbFoliosDetails As DataTable = dsSeries.Tables(1)
        tbSeries.Columns.Add("Folios", GetType(System.Int32))

        'Carga DataTable de porcentajes de asginados por cada serie
        Dim blSerie As New CLS_SerieBAL
        ' Each key is a series value and each value is the share of that series' folios already
        ' used.
        Dim htblPorcentajes As Hashtable = blSerie.GetPorcentajeFoliosConsumidos()

        If (Not tbSeries Is Nothing AndAlso tbSeries.Rows.Count > 0) Then
            For Each dr As DataRow In tbSeries.Rows
                ' The row's series value is the lookup key, or 0 when that value is DBNull.
                dr.Item("Folios") = htblPorcentajes(IIf(IsDBNull(dr.Item(GridColumnSerie.FieldName)), 0, dr.Item(GridColumnSerie.FieldName)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the description, an empty string when no row matches, or Nothing if the lookup
    ''' throws.
    ''' </summary>
    Private Function GetTipoDocumentoDescription(ByVal TipoOperacion As Integer) As String
        Dim rtn As String = Nothing
        Try
            ' The filter is built from the integer, for example 12 gives "num_doc=12"; only the
            ' first matching row is used.
            Dim rows As DataRow() = dtTIPOS.Select("num_doc=" & TipoOperacion.ToString)
            If (Not rows Is Nothing AndAlso rows.Length > 0) Then
                rtn = rows(0).Item("TypeDescription")
            Else
                rtn = ""
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("GetTipoDocumentoDescription: {0}", ex.Message))
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Negative row handles, which the grid uses for non-data rows such as group rows, are skipped
    ''' because they have no DataRow to mark.
    ''' </summary>
    Private Sub ValidateRow(e As RowCellStyleEventArgs)
        If (e.RowHandle >= 0) Then
            Dim FoliosValue As Object = GridView1.GetRowCellValue(e.RowHandle, FoliosGridColumn)
            ' At 80 or more, 20% or less is left: a value of 85 marks the row and 79 does not;
            ' Nothing and DBNull are never flagged.
            If (Not FoliosValue Is Nothing AndAlso Not IsDBNull(FoliosValue) AndAlso CInt(FoliosValue) >= 80) Then
                ' The error is set on the underlying DataRow, so the grid shows an error icon in
                ' the Folios cell.
                GridView1.GetDataRow(e.RowHandle).SetColumnError(FoliosGridColumn.FieldName, "Ya le queda menos del 20% de folios, debe solicitar cuanto antes")
                e.Appearance.BackColor = Color.Tomato 'colora el fondo de la fila si queda menos del 20% de folios
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
