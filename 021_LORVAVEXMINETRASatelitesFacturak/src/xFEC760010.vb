' Loads invoice and payment records from the interface tables for a date range, merges them into
' one table and shows them in a grid. Loading runs once on form load for today and again on each
' search click using the two date editors. Two check boxes toggle the grid's find panel and a
' filter on the FacturakError column.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase

Public Class xFEC760010

    Private Sub xFEC760010_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitData()
    End Sub
    Private Sub bbtnBuscar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnBuscar.ItemClick
        RetriveDataFromInterfaz(CDate(beFechaInicial.EditValue), CDate(beFechaFinal.EditValue))
    End Sub
    Private Sub bbtnSalir_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnSalir.ItemClick
        Me.Close()
    End Sub
    Private Sub chkbFiltro_CheckedChanged(sender As Object, e As EventArgs) Handles chkbFiltro.CheckedChanged
        If chkbFiltro.Checked Then
            MonitorGridView.ShowFindPanel()
        Else
            MonitorGridView.HideFindPanel()
        End If
    End Sub
#Region "Funciones y Rutinas"
    Private Sub InitData()
        beFechaInicial.EditValue = DateTime.Now
        beFechaFinal.EditValue = DateTime.Now
        chkbErrores.Checked = False
        chkbFiltro.Checked = False

        FormNameBarStaticItem.Caption = Me.Name
        VersionBarStaticItem.Caption = String.Format("v{0}", My.Application.Info.Version.ToString())
        UserNameBarStaticItem.Caption = PROCNASA.[GLOBAL].gUsuario.Nombre
        ' Uses the current time directly rather than reading the date editors, so the first load
        ' covers only today.
        RetriveDataFromInterfaz(DateTime.Now, DateTime.Now)
    End Sub

    Private Sub RetriveDataFromInterfaz(FechaInicial As Date, FechaFinal As Date)
        Dim oFacturak_InterfaseScriptGenerator As CLS_InterfaseGenericSQLBAL = New CLS_InterfaseGenericSQLBAL()
        Dim oFacturasDataTable As DataTable = New DataTable()
        Dim oPagosDataTable As DataTable = New DataTable()

        Try
            oFacturasDataTable = oFacturak_InterfaseScriptGenerator.GetRecordsFromInterfazTable(FechaInicial, FechaFinal)
            oPagosDataTable = oFacturak_InterfaseScriptGenerator.GetRecordsFromInterfazPagoTable(FechaInicial, FechaFinal)

            ' DataTable.Merge appends the payment rows into the invoice table, adding any columns
            ' the invoice table lacks; rows with a matching primary key are updated instead of
            ' added.
            oFacturasDataTable.Merge(oPagosDataTable)
            ' Each search replaces the grid's data with a newly built table.
            MonitorGridControl.DataSource = oFacturasDataTable

        Catch ex As Exception
            ' The grid keeps its previous data on any failure, because the data source is assigned
            ' only after both queries succeed.
            MessageBox.Show("RetriveDataFromInterfaz: " & ex.Message)
        End Try
    End Sub

    Private Sub chkbErrores_CheckedChanged(sender As Object, e As EventArgs) Handles chkbErrores.CheckedChanged
        If chkbErrores.Checked = True Then
            ' Setting ActiveFilterString replaces any filter already active, and unchecking clears
            ' every filter, not just this one.
            MonitorGridView.ActiveFilterString = "[FacturakError]=True"
        Else
            MonitorGridView.ActiveFilterString = ""
        End If
    End Sub
#End Region

End Class
