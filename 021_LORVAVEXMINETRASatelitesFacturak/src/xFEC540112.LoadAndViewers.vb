' Handles loading, row colouring, file viewing and Excel export for the issued invoices form. On
' first load it attaches a checkbox selection helper to the invoices grid and loads the shared
' general configuration if it is not loaded yet. It then applies permissions and column setup,
' sets the year and month filters, and restores the saved grid layout. The ribbon buttons pass
' that checked-row selection to the CLS_Invoices helper to show XML or PDF, or export the grid to
' Excel. The load and button handlers clear the shared bEnableEvents flag while they work and
' restore it in Finally, so a click that arrives meanwhile is ignored.
Imports LORVAVEX.MINETRA.CoreFoundation.Entities.Facturak
Imports LORVAVEX.MINETRA.Satelites.CoreFoundation.Entities

Partial Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ' La variable TempGridCheckMarksSelection se declara con "Private" sólo cuando la pantalla tiene un solo Grid, de lo contrario se debe declarar con "Public"

    Public Property IsReciboNet As Boolean
        Get
            ' Only Load reads this value, to choose the window title, so it must be set before the
            ' form loads for the title to match.
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

    Public Property ViewSeries As String
    Public Property FieldOperation As String

#Region "Controles"
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#End Region


    Private Sub xFEC540011_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart makes the setup below run only once per form instance.
        If Not bStart Then Exit Sub
        bStart = False
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name

        Try

            'Activamos los filtros en el GridView.
            InvoicesGridView.ShowFindPanel()

            'Aqui se crea un objeto TempGridCheckMarksSelection de tipo GridCheckMarksSelection que renombramos como TempGridCheckMarksSelection
            'El resto del código toca o se refiere exclusivamente a TempGridCheckMarksSelection(). Ver abajo
            TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(InvoicesGridView)

            ' The configuration is shared and is loaded only when nothing has loaded it yet, so
            ' other forms can reuse it. It must exist before SavePDFInDB is read further down.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If

            LoadUserPermissions()
            VerifyExtraColumnsAndModulesConfiguration()
            VerifyExtraColumnsOfOperation()
            SetCxcColumns()

            ' The year filter starts at the current year.
            YearSpinEdit.Value = Year(Now)


            ' Month names come from the Spanish culture no matter what the user's culture is. They
            ' are lower case there, so March gives "marzo", and ToTitleCase turns it into "Marzo"
            ' to match the combo items.
            Dim dtfi = New System.Globalization.CultureInfo("es-ES", False).DateTimeFormat
            MonthComboBoxEdit.Text = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(dtfi.GetMonthName(Month(Now)))

            ' Each column's auto-filter row matches text anywhere in the cell instead of only at
            ' its start.
            For i = 0 To Convert.ToInt32(InvoicesGridView.Columns.Count) - 1
                InvoicesGridView.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
            Next

            ' InvoiceFunctions is created only here. If an exception stops Load earlier, it stays
            ' Nothing, which is why FormClosing checks it before saving the layout.
            InvoiceFunctions = New CLS_Invoices
            InvoiceFunctions.RestoreDevexpressLayout(Me, InvoicesGridView)

            Text = IIf(m_IsReciboNet, "Recibos Emitidos", "Facturas Emitidas")
            ' The PDF viewer button appears only when the configuration stores PDFs in the
            ' database.
            VerPDFFileBarButtonItem.Visibility = IIf(gGeneralConfig.SavePDFInDB, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC540011_Load: {0}", ex.Message))
        Finally
            ' This runs on success and on error, so the status message, event flag and cursor are
            ' always reset.
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub xFEC540010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The grid layout restored in Load is saved back here, so column changes persist between
        ' sessions.
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, InvoicesGridView)
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        ' Only data rows have non-negative handles. Group rows and the new-item row have negative
        ' handles and are skipped.
        If e.RowHandle >= 0 Then
            Dim IsCancelled As Boolean = View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))

            ' Cancelled rows get the salmon gradient. Otherwise a cancellation status of 6 gets an
            ' orange-to-yellow gradient, and any other status keeps the default look.
            If IsCancelled Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            Else
                ' The DBNull check comes first because CInt on a DBNull value throws. AndAlso
                ' keeps the conversion from running when the cell is empty.
                If Not IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) AndAlso CInt(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) = 6 Then
                    e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                    e.Appearance.BackColor2 = Color.LightYellow
                End If
            End If
        End If
    End Sub

    Private Sub PagosGridView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        If e.RowHandle >= 0 Then
            ' The payments grid uses only the cancelled colouring and has no cancellation-status
            ' case.
            Dim IsCancelled As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled")))
            If (IsCancelled) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    ' Evento ItemClick del menú XMLViewerBarButtonItem.ItemClick
    Private Sub XMLViewerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        ' If another handler is running, bEnableEvents is False and the click is dropped without a
        ' message.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando visualizar el XML de la factura...")
            InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me) ' Se le envía a TempGridCheckMarksSelection al método ShowXml de la clase CLS_Invoice
        Catch ex As Exception
            MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    ' Evento ItemClick del menú VerPDFFileBarButtonItem.ItemClick
    Private Sub VerPDFFileBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando visualizar el PDF de la factura...")
            ' The selection helper is passed so that ShowPDF acts on the checked rows, not on the
            ' focused row.
            InvoiceFunctions.ShowPDF(TempGridCheckMarksSelection, Me) ' Se le envía a TempGridCheckMarksSelection al método ShowPDF de la clase CLS_Invoice
        Catch ex As Exception
            MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ' Evento ItemClick del menú ExportExcelBarButtonItem.ItemClick
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            ' Nothing happens, and no message is shown, when the grid is empty. The whole grid
            ' control is what gets exported, so no row needs to be checked.
            If InvoicesGridView.RowCount > 0 Then
                SetProgramMessage("Intentando exportar la vista actual a Excel...")
                ' The grid control is exported as currently displayed, including the find-panel
                ' filter and column layout, and the resulting file is then opened.
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(InvoicesGridControl)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
