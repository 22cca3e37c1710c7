' Hosts a grid of series with their folio ranges, plus actions that open folio dialogs, download
' registered folios from the SAT site and save a folio for a series. InitData builds a DataSet
' whose Series and Folios tables are linked on num_doc and binds the grid to Series, so folios
' show as child rows. InitData also loads the document-type table, which the display-text handler
' uses to turn numeric OperationType codes into descriptions. The Listados and
' GenerarArchivoDeFolio actions rerun InitData after their dialog closes so the grid reflects
' changes.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Export
Imports DevExpress.XtraPrinting
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA
Namespace Controls
Public Class xFolios

    ''' <summary>
    ''' Stays Nothing until InitData succeeds; until then every type lookup yields an empty string.
    ''' </summary>
    Private dtTIPOS As DataTable
    ''' <summary>
    ''' Replaced with a new DataSet on every successful InitData call.
    ''' </summary>
    Public ds As DataSet

    Private Sub xFolios_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As Views.Base.CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        If e.Column.FieldName = "OperationType" Then
            ' Only the shown text changes; the cell value and sorting still use the numeric code.
            e.DisplayText = GetTipoDocumentoDescription(CInt(e.Value))
        End If
    End Sub

    Sub SolicitarFolios()
        Try

            Dim F As New xFEC240110
            ' No InitData call follows this dialog, so the grid is not refreshed here.
            F.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnSolicitar_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Sub FoliosSAT()
        Try
            ' The download is allowed only when the configured database server is this machine;
            ' otherwise the warning below is shown.
            If CLS_SQL.MachineIsDatabaseServer([GLOBAL].CONFIG.Server, [GLOBAL].CONFIG.Username, [GLOBAL].CONFIG.Password, [GLOBAL].CONFIG.DbSystem) Then
                If MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Folios dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim SerieBAL As New CLS_SerieBAL
                    ' The success message appears only on True; a False result ends silently.
                    If SerieBAL.DownloadFoliosFromSAT Then
                        MessageBox.Show("Consulta de Folios del FTP SAT descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            Else
                MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("btnFoliosSAT_ItemClick: {0}", ex.Message))
        Finally
            ' Restores the cursor on every path, including when the user answers No or an
            ' exception occurs.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Sub Listados()
        Try

            Dim F As New xFEC240310
            F.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("BarLargeButtonItemListadoSAT_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Sub Export2Excel()
        CLS_Excel.ExportAndOpenExcelFile(FoliosGridControl)
    End Sub

    Sub GenerarArchivoDeFolio()
        Try

            Dim F As New xFEC240410
            F.ShowDialog(Me)
            InitData()

        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemGenerarArchivo_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Builds one folio from the series' own approval number, year, range, key and XML, appends it
    ''' to the series and saves. Returns True when Save reports a positive count; after an exception
    ''' the function falls through and returns False.
    ''' </summary>
    Function ActivateFolioSerie(SerieInfo As CLS_SerieInfo) As Boolean
        Try
            Dim SerieBAL As New CLS_SerieBAL
            Dim folio As New CLS_FoliosInfo
            folio.ApprovalNumber = SerieInfo.ApprovalNumber
            folio.ApprovalYear = SerieInfo.ApprovalYear
            folio.FirstFolio = SerieInfo.FirstFolio
            folio.LastFolio = SerieInfo.LastFolio
            folio.SerialKey = SerieInfo.SerialKey
            folio.XmlFolios = SerieInfo.XmlFolios

            ' The folio stays in the collection even if the save below fails.
            SerieInfo.Folios.Add(folio)

            If SerieBAL.Save(SerieInfo, False) > 0 Then
                Return True
            End If

            Return False

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function

    Sub InitData()

        Try
            ' If the configuration or connection string is missing, nothing is rebound and the
            ' previous ds stays in place.
            If [GLOBAL].CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                    Dim SerieBAL As New CLS_SerieBAL
                    Dim dtSERIES As DataTable = SerieBAL.GetSeriesTable
                    Dim dtFOLIOS As DataTable = SerieBAL.GetSeriesDetailsTable
                    dtSERIES.TableName = "Series"
                    dtFOLIOS.TableName = "Folios"

                    ds = New DataSet("SERIE")
                    ds.Tables.Add(dtSERIES)
                    ds.Tables.Add(dtFOLIOS)


                    ' The last argument False creates no constraints, so folio rows whose num_doc
                    ' has no matching series do not raise an error.
                    Dim dr As New System.Data.DataRelation("Folios", dtSERIES.Columns("num_doc"), dtFOLIOS.Columns("num_doc"), False)
                    ds.Relations.Add(dr)

                    FoliosGridControl.DataSource = ds.Tables("Series")

                    Dim TiposBAL As New CLS_TipoComprobanteBAL
                    dtTIPOS = TiposBAL.GetTiposComprobanteTable

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("InitData: {0}", ex.Message))
        End Try

    End Sub

    Private Function GetTipoDocumentoDescription(ByVal TipoOperacion As Integer) As String
        Dim tx As String = Nothing
        Try
            If dtTIPOS Is Nothing Then Return ""
            ' For code 5 the filter is "num_doc=5"; only the first match is used, and no match
            ' yields an empty string. After an exception the function returns Nothing.
            Dim drArray As DataRow() = dtTIPOS.Select("num_doc=" + TipoOperacion.ToString)
            If drArray IsNot Nothing AndAlso drArray.Length > 0 Then
                tx = CStr(drArray(0).Item("TypeDescription"))
            Else
                tx = ""
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetTipoDocumentoDescription: {0}", ex.Message))
        End Try
        Return tx
    End Function

End Class
End Namespace
