' Shows interface records for a date range in a grid. On load, both date editors are set to now,
' the check boxes are cleared, the status bar is filled and the current day's rows are loaded. The
' search button reloads the grid using the editors' dates. The check boxes only search or filter
' rows that are already loaded.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.PROCNASA.[GLOBAL]


Public Class xFEC760010

    Private Sub xFEC760010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call InitData()
    End Sub

    Private Sub bbtnBuscar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnBuscar.ItemClick
        Call RetriveDataFromInterfaz(CDate(beFechaInicial.EditValue), CDate(beFechaFinal.EditValue))
    End Sub

    Private Sub bbtnSalir_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub chkbFiltro_CheckedChanged(sender As Object, e As EventArgs) Handles chkbFiltro.CheckedChanged
        If chkbFiltro.Checked Then
            Call MonitorGridView.ShowFindPanel()
        Else
            Call MonitorGridView.HideFindPanel()
        End If
    End Sub


    Private Sub InitData()
        beFechaInicial.EditValue = DateTime.Now
        beFechaFinal.EditValue = DateTime.Now
        
        chkbErrores.Checked = False
        chkbFiltro.Checked = False

        FormNameBarStaticItem.Caption = Me.Name
        VersionBarStaticItem.Caption = $"v{My.Application.Info.Version.ToString()}"
        UserNameBarStaticItem.Caption = gUsuario.Nombre

        ' Uses the current moment for both bounds, the same values just placed in the editors.
        Call RetriveDataFromInterfaz(DateTime.Now, DateTime.Now)
    End Sub

    Private Sub RetriveDataFromInterfaz(FechaInicial As DateTime, FechaFinal As DateTime)
        Dim blnInterfase As New CLS_InterfaseGenericSQLBAL
        Dim dtMonitor As New DataTable
        Dim dtMonitorPago As New DataTable
        Try
            dtMonitor = blnInterfase.GetRecordsFromInterfazTable(FechaInicial, FechaFinal)
            dtMonitorPago = blnInterfase.GetRecordsFromInterfazPagoTable(FechaInicial, FechaFinal)

            ' Appends the payment rows to the main table, so both sets appear in one grid; by
            ' default, columns that only the payment table has are added.
            dtMonitor.Merge(dtMonitorPago)

            MonitorGridControl.DataSource = dtMonitor
        Catch ex As Exception
            ' On any failure the grid keeps its previous data source.
            MessageBox.Show($"RetriveDataFromInterfaz: {ex.Message}")
        End Try
    End Sub

    Private Sub chkbErrores_CheckedChanged(sender As Object, e As EventArgs) Handles chkbErrores.CheckedChanged
        If chkbErrores.Checked Then
            ' Filters only the loaded rows, without querying again; clearing the string shows them
            ' all.
            Me.MonitorGridView.ActiveFilterString = "[FacturakError]=True"
        Else
            Me.MonitorGridView.ActiveFilterString = ""
        End If
    End Sub
End Class
