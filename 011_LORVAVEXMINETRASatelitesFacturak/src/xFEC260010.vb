' Shows the folio balance: on load it fetches one control record from the business layer, displays
' purchased, consumed and available counts, and binds its folio list to the grid. Toolbar buttons
' preview, export or search the grid, open a purchase web page, or open the xFEC270010 dialog in
' download or return mode, after which the screen reloads so the counts match.
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA
Imports DevExpress.XtraNavBar

Public Class xFEC260010


#Region "Variables Privadas"

    Private dtTIPOS As DataTable

#End Region

#Region "Funciones Privadas"

    ''' <summary>
    ''' Any load failure is shown in a message box rather than thrown, so the form still opens.
    ''' </summary>
    Private Sub xFEC240012_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC240012_Load: {0}", ex.Message))
        End Try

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

    ''' <summary>
    ''' Runs at load and again after each dialog closes, rebuilding every displayed value from a
    ''' fresh record.
    ''' </summary>
    Private Sub InitData()
        Dim objBL As New CLS_FoliosControlBAL
        Dim objInfo As New CLS_FoliosControlInfo

        objInfo = objBL.GetEntityObject()

        ' "###,##0" adds group separators and forces at least one digit, so 1234567 shows as
        ' "1,234,567" and zero as "0".
        CompradosTextEdit.Text = objInfo.FoliosComprados.ToString("###,##0")
        ConsumidosTextEdit.Text = objInfo.FolioConsumidos.ToString("###,##0")
        ' Available is derived, not stored: 1,000 bought minus 250 consumed shows "750".
        DisponiblesTextEdit.Text = (objInfo.FoliosComprados - objInfo.FolioConsumidos).ToString("###,##0")

        GridControl1.DataSource = objInfo.Folios

        GridColumnFechaCompra.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        ' "G" shows the short date plus long time in the current culture.
        GridColumnFechaCompra.DisplayFormat.FormatString = "G"
    End Sub

    Private Sub DescargarFoliosBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescargarFoliosBarButtonItem.ItemClick
        Dim xForm As New xFEC270010()
        xForm.IsDownload = True

        ' ShowDialog blocks until the dialog closes, so the refresh below sees its changes.
        xForm.ShowDialog()
        xForm.Dispose()

        InitData()
    End Sub

    Private Sub ComprarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ComprarBarButtonItem.ItemClick
        ' Opens the purchase page in the default handler, passing the license serial as a query
        ' value.
        Process.Start(String.Format("https://www.folios.example/generafolios33/ComprarFolios.aspx?il={0}", [GLOBAL].CONFIG.LicenseSerial))
    End Sub

    Private Sub DevolverFoliosBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DevolverFoliosBarButtonItem.ItemClick
        Dim xForm As New xFEC270010()
        xForm.IsDownload = False

        xForm.ShowDialog()
        xForm.Dispose()

        InitData()
    End Sub

#End Region


End Class
