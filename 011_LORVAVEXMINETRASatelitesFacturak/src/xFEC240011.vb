' Lists invoice series in a master-detail grid, with each series' folios as the detail rows, and
' shows a consumed-folio figure for each series. InitData builds the DataSet, binds the grid,
' loads the document-type table and then adds the consumption column. Most toolbar buttons open a
' modal dialog and then call InitData again, so the grid is rebuilt after the dialog closes. The
' SAT folio download runs only on the database server. Cell styling marks series whose consumed
' figure is 80 or more.
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPivotGrid.Data
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.GeneralModel
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Common.Controls
Imports LORVAVEX.MINETRA.WinForms.Forms.Common
Imports LORVAVEX.MINETRA.WinForms.Forms.Common.eBookGeneralForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.SATModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWebServicesInvt.WebServices

Public Class xFEC240011

    ''' <summary>
    ''' Shows the form's own name in the status bar, then loads the grid; any exception is shown in
    ''' a message box instead of stopping the form.
    ''' </summary>
    Private Sub xFEC240011_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            '<<<<<<< Inicializaciones del Form >>>>>>>>>>
            'DATA

            FormNameBarStaticItem.Caption = Me.Name

            InitData()

        Catch ex As Exception
            MessageBox.Show("xFEC240011_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnSolicitar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSolicitar.ItemClick
        Try
            ' The grid is not reloaded after this dialog, unlike the import, SAT listing and
            ' file-generation dialogs.
            Dim formmid As New xFEC240110
            formmid.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show("bbtnSolicitar_ItemClick: " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnImportar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportar.ItemClick
        Try
            Dim formmid As New xFEC240210
            formmid.ShowDialog(Me)
            ' Runs after ShowDialog returns, so the grid is rebuilt once the user closes the
            ' import dialog.
            InitData()
        Catch ex As Exception
            MessageBox.Show("bbtnImportar_ItemClick: " & ex.Message)
        End Try
    End Sub

    Private Sub btnFoliosSAT_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnFoliosSAT.ItemClick
        Try
            ' The download is offered only when CLS_SQL reports that this machine is the
            ' configured database server; otherwise the user gets a warning and nothing runs.
            If CLS_SQL.MachineIsDatabaseServer(LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server, LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username, LORVAVEX.PROCNASA.GLOBAL.CONFIG.Password, LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem) Then
                If (MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Folios dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    ' The Finally block restores the default cursor on every path, including a No
                    ' answer or an exception.
                    Cursor = Cursors.WaitCursor

                    Dim bal As CLS_SerieBAL = New CLS_SerieBAL

                    ' A confirmation appears only when the download returns True; on False nothing
                    ' is shown, and the grid is not refreshed either way.
                    If bal.DownloadFoliosFromSAT() Then
                        MessageBox.Show("Consulta de Folios del FTP SAT descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("btnFoliosSAT_ItemClick: " & ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub BarLargeButtonItemListadoSAT_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemListadoSAT.ItemClick
        Try
            Dim formmid As New xFEC240310
            formmid.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show("BarLargeButtonItemListadoSAT_ItemClick: " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnExportar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportar.ItemClick
        Call CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub BarButtonItemGenerarArchivo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemGenerarArchivo.ItemClick
        Try
            Dim formmid As New xFEC240410
            formmid.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show("BarButtonItemGenerarArchivo_ItemClick: " & ex.Message)
        End Try
    End Sub

    Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        ' Replaces the numeric OperationType with its description from dtTIPOS, which InitData
        ' fills.
        If (e.Column.FieldName = "OperationType") Then e.DisplayText = GetTipoDocumentoDescription(CInt(e.Value))
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        Call CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

    Private Sub GridView1_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles GridView1.RowCellStyle
        ' Called for every painted cell, so the row check below runs once for each cell in a row.
        ValidateRow(e)
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Each call builds a new DataSet and new tables. This lets CargaFoliosConsumidosColumn add its
    ''' column without finding one already there.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim bal As CLS_SerieBAL = New CLS_SerieBAL
            Dim tableSeries As DataTable = bal.GetSeriesTable
            Dim tableSeriesDetails As DataTable = bal.GetSeriesDetailsTable

            ' The names matter: the grid is bound through ds.Tables("Series"), and the relation is
            ' also named Folios.
            tableSeries.TableName = "Series"
            tableSeriesDetails.TableName = "Folios"

            'Crear objeto DataSet
            Dim ds As New DataSet("SERIE")

            'Asignar las tablas al dataSet
            ds.Tables.Add(tableSeries)
            ' Both tables must belong to the same DataSet before the relation is added. The
            ' relation is created without constraints, so a folio whose num_doc has no series does
            ' not cause an error.
            ds.Tables.Add(tableSeriesDetails)

            'Definir la relacion entre las tablas
            Dim Rel1 As New DataRelation("Folios", tableSeries.Columns("num_doc"), tableSeriesDetails.Columns("num_doc"), False)

            'Asignar la relación entre tablas al dataset
            ds.Relations.Add(Rel1)


            'Asignar la tabla de series a la cuadrícula
            GridControl1.DataSource = ds.Tables("Series")

            Dim tiposbal As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL
            ' Must be loaded here, because GetTipoDocumentoDescription reads dtTIPOS when the grid
            ' draws the OperationType column.
            dtTIPOS = tiposbal.GetTiposComprobanteTable


            ' Runs after binding, so the new Folios column is added to the table the grid already
            ' shows.
            CargaFoliosConsumidosColumn(ds)

        Catch ex As Exception
            MessageBox.Show("InitData: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the tables by position: index 0 is Series and index 1 is Folios, following the order
    ''' they were added in InitData.
    ''' </summary>
    Private Sub CargaFoliosConsumidosColumn(ByVal dsSeries As DataSet)
        Dim dtSeries As DataTable = dsSeries.Tables(0)
        Dim dtSeriesDet As DataTable = dsSeries.Tables(1)
        ' Adding a column whose name already exists throws, which is why it relies on InitData
        ' supplying a fresh DataSet each time.
        dtSeries.Columns.Add("Folios", GetType(Int32))

        Dim bal As CLS_SerieBAL = New CLS_SerieBAL
        ' A Hashtable keyed by series value, giving that series' consumed figure.
        Dim dtFolios As Hashtable = bal.GetPorcentajeFoliosConsumidos
        'Recorrer filas de series
        Dim dataRowSeries As DataRow
        If ((Not dtSeries Is Nothing) AndAlso (dtSeries.Rows.Count > 0)) Then
            ' Example: if the Hashtable maps series "A" to 85, the row for "A" gets 85 in Folios.
            ' A DBNull series is looked up with the Integer key 0.
            For Each dataRowSeries In dtSeries.Rows
                'Por cada fila obtener el valor de %
                dataRowSeries("Folios") = dtFolios(IIf(IsDBNull(dataRowSeries(GridColumnSerie.FieldName)), 0, dataRowSeries(GridColumnSerie.FieldName)))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Filters dtTIPOS with an expression such as "num_doc=5" and returns TypeDescription from the
    ''' first match. It returns "" when there is no match, and Nothing if the lookup throws.
    ''' </summary>
    Private Function GetTipoDocumentoDescription(ByVal TipoOperacion As Integer) As String
        Dim tipoDescripcion As String = Nothing
        Try
            Dim rowTipo As DataRow() = dtTIPOS.Select("num_doc=" & TipoOperacion.ToString)
            If Not rowTipo Is Nothing AndAlso rowTipo.Length > 0 Then
                tipoDescripcion = CStr(rowTipo(0)("TypeDescription"))
            Else
                tipoDescripcion = ""
            End If
        Catch ex As Exception
            MessageBox.Show("GetTipoDocumentoDescription: " & ex.Message)
        End Try
        Return tipoDescripcion
    End Function

    Private Sub ValidateRow(e As RowCellStyleEventArgs)
        ' Negative handles belong to rows that are not data rows, such as group rows, so they are
        ' skipped.
        If (e.RowHandle >= 0) Then
            Dim dato As Object = GridView1.GetRowCellValue(e.RowHandle, FoliosGridColumn)
            If (Not dato Is Nothing AndAlso Not IsDBNull(dato)) Then
                Dim foliosValue As Integer = CInt(dato)
                ' A value of 80 or more means no more than 20% remains. For example, 85 turns the
                ' cell tomato and sets the row error, while 79 leaves both unchanged.
                If (foliosValue >= 80) Then
                    GridView1.GetDataRow(e.RowHandle).SetColumnError(FoliosGridColumn.FieldName, "Ya le queda menos del 20% de folios, debe solicitar cuanto antes")
                    e.Appearance.BackColor = Color.Tomato
                End If
            End If

        End If
    End Sub

#End Region

#Region "Members"
    ''' <summary>
    ''' Filled on each InitData and read only by GetTipoDocumentoDescription.
    ''' </summary>
    Private dtTIPOS As DataTable


#End Region


End Class
