' Shows billing series and their folio ranges in a master-detail grid, and offers actions for a
' host to call: opening the request, listing and file-generation dialogs, downloading folio data
' from the SAT site, exporting to Excel, and adding a folio range to a series. InitData builds the
' shared DataSet and the document-type lookup. It runs on load and again after each dialog that
' can change data. The grid's display handler reads that lookup to turn numeric operation types
' into text, so the column stays blank until InitData has filled it. Each method catches its own
' errors and shows them in a message box instead of passing them up.
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors

Namespace Controls
Public Class xFolios
    ''' <summary>
    ''' Document-type lookup keyed by num_doc, with a TypeDescription column. It stays Nothing until
    ''' InitData succeeds.
    ''' </summary>
    Dim dtTIPOS As DataTable

    ''' <summary>
    ''' Public so callers can read the current Series and Folios tables. Every successful InitData
    ''' replaces it with a new instance.
    ''' </summary>
    Public ds As DataSet

    Private Sub xFolios_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        If e.Column.FieldName = "OperationType" Then
            ' Turns the stored integer code into text. For example, 3 shows the TypeDescription of
            ' the row whose num_doc is 3, or an empty string when no row matches.
            e.DisplayText = GetTipoDocumentoDescription(CInt(e.Value))
        End If
    End Sub

    Public Sub SolicitarFolios()
        Try
            Dim frm As New xFEC240110
            frm.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnSolicitar_ItemClick: {0}", ex.Message))
        End Try
    End Sub


    Public Sub FoliosSAT()
        Try
            ' The download is offered only when this machine hosts the configured database,
            ' checked with the global connection settings.
            If Common.BusinessLayer.CLS_SQL.MachineIsDatabaseServer([GLOBAL].CONFIG.Server, [GLOBAL].CONFIG.Username, [GLOBAL].CONFIG.Password, [GLOBAL].CONFIG.DbSystem) Then
                If MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Folios dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim bl As CLS_SerieBAL = New CLS_SerieBAL()
                    If bl.DownloadFoliosFromSAT() Then
                        MessageBox.Show("Consulta de Folios del FTP SAT descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Else
                MessageBox.Show("Esta opción solo puede ejecutarse en el servidor de base de datos.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("btnFoliosSAT_ItemClick: {0}", ex.Message))
        Finally
            ' Puts the cursor back whether the download succeeded, failed or was declined.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub Listados()
        Try
            Dim frm As New xFEC240310
            frm.ShowDialog(Me)
            ' Reloads the grid after the dialog closes so that changes made there appear.
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("BarLargeButtonItemListadoSAT_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub Export2Excel()
        CLS_Excel.ExportAndOpenExcelFile(FoliosGridControl)
    End Sub

    Public Sub GenerarArchivoDeFolio()
        Try
            Dim frm As New xFEC240410
            frm.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemGenerarArchivo_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the series' approval data and folio bounds into a new folio entry, adds it to the
    ''' series' Folios and saves. It returns True when Save reports more than zero. If an exception
    ''' occurs, the message is shown and the function returns its default, False.
    ''' </summary>
    Public Function ActivateFolioSerie(SerieInfo As CLS_SerieInfo) As Boolean
        Try
            Dim blSerie As CLS_SerieBAL = New CLS_SerieBAL()
            Dim newFolio As CLS_FoliosInfo = New CLS_FoliosInfo()
            Dim intRes As Integer
            newFolio.ApprovalNumber = SerieInfo.ApprovalNumber
            newFolio.ApprovalYear = SerieInfo.ApprovalYear
            newFolio.FirstFolio = SerieInfo.FirstFolio
            newFolio.LastFolio = SerieInfo.LastFolio
            newFolio.SerialKey = SerieInfo.SerialKey
            newFolio.XmlFolios = SerieInfo.XmlFolios
            SerieInfo.Folios.Add(newFolio)

            intRes = blSerie.Save(SerieInfo, False)

            If intRes > 0 Then
                ActivateFolioSerie = True
            Else
                ActivateFolioSerie = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    Public Sub InitData()
        Try
            ' Without a configuration or connection string nothing loads, and the grid and lookup
            ' keep their previous state.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then


                Dim BL As New CLS_SerieBAL
                Dim dtSeries As DataTable = BL.GetSeriesTable
                Dim dtFolios As DataTable = BL.GetSeriesDetailsTable
                dtSeries.TableName = "Series"
                dtFolios.TableName = "Folios"

                ds = New DataSet("SERIE")
                ds.Tables.Add(dtSeries)
                ds.Tables.Add(dtFolios)

                ' Links each series row to its folio rows by num_doc, which gives the grid its
                ' detail level. Constraints are not created, so folio rows need no matching parent
                ' and num_doc values need not be unique.
                Dim rel As DataRelation = New DataRelation("Folios", dtSeries.Columns("num_doc"), dtFolios.Columns("num_doc"), False)
                ds.Relations.Add(rel)

                ' Binding to the parent table lets the grid show the Folios relation as child
                ' rows.
                FoliosGridControl.DataSource = ds.Tables("Series")

                Dim blTipo As New CLS_TipoComprobanteBAL
                dtTIPOS = blTipo.GetTiposComprobanteTable()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("InitData: {0}", ex.Message))
        End Try
    End Sub

    Private Function GetTipoDocumentoDescription(TipoOperacion As Integer) As String
        Try
            If dtTIPOS Is Nothing Then Return ""
            ' Builds a filter such as "num_doc=5". The integer argument keeps the expression
            ' numeric.
            Dim rows() As DataRow = dtTIPOS.Select("num_doc=" & TipoOperacion.ToString)
            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                ' If several rows share the code, only the first is used. If the lookup throws,
                ' the message is shown and the function returns Nothing.
                GetTipoDocumentoDescription = CStr(rows(0).Item("TypeDescription"))
            Else
                GetTipoDocumentoDescription = ""
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetTipoDocumentoDescription: {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
