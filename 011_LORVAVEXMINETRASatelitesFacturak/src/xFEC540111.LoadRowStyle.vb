' Lists issued invoices or receipts in a DevExpress grid, alongside a payments grid, and offers
' ribbon actions to view a selected invoice's XML or PDF and to export the invoice grid to Excel.
' The Load handler does one-time setup: find panel, check-mark selection, general configuration,
' permissions, extra columns, filter conditions and the saved grid layout. Closing saves that
' layout back. Row style handlers tint cancelled rows and invoices whose cancellation is in
' process. Every action handler shares the bEnableEvents flag as a re-entry guard, and the XML and
' PDF actions rely on the selection and helper objects that Load creates.
Imports LORVAVEX.MINETRA.DesktopApp
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes.DevExpressUtilities
Imports LORVAVEX.MINETRA.WinForms.Common.Classes.DevExpressUtilities.DevExpressExtensors

Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' Load reads this value to title the form as receipts when True and as invoices otherwise.
    ''' </summary>
    Public Property IsReciboNet() As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property
    Public Property ViewSeries As String
    Public Property FieldOperation As String

    Private Sub xFEC540011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart is cleared before the bEnableEvents check, so if events are disabled on the first
        ' Load, the setup is skipped and never retried.
        If Not bStart Then Return
        bStart = False
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name
        Try
            ' Se muestra el panel de búsaqueda del grid
            InvoicesGridView.ShowFindPanel()
            ' ShowXML and ShowPDF use this check-mark selection to decide which rows they act on,
            ' so those buttons need Load to have got this far.
            TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(InvoicesGridView)
            If gGeneralConfig Is Nothing Then
                With New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
                    gGeneralConfig = .LoadGeneralConfiguracion
                End With
            End If
            LoadUserPermissions()
            VerifyExtraColumnsAndModulesConfiguration()
            VerifyExtraColumnsOfOperation()
            SetCxcColumns()
            YearSpinEdit.Value = Date.Today.Year
            MonthComboBoxEdit.Text = ""
            Dim CountAux As Integer = Convert.ToInt32(Me.InvoicesGridView.Columns.Count())
            ' Sets the auto filter row of every grid column to match on Contains rather than the
            ' default condition.
            For i = 0 To CountAux - 1 Step 1
                Me.InvoicesGridView.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
            Next
            ' InvoiceFunctions is assigned only here, so if Load throws earlier or its guards
            ' return, it stays Nothing; the closing handler checks for this before saving the
            ' layout.
            InvoiceFunctions = New CLS_Invoices
            InvoiceFunctions.RestoreDevexpressLayout(Me, InvoicesGridView)
            Me.Text = CStr(IIf(IsReciboNet, "Recibos Emitidos", "Facturas Emitidas"))
            ' The PDF button appears only when PDFs are configured to be saved in the database.
            VerPDFFileBarButtonItem.Visibility = CType(IIf(MOD_General.gGeneralConfig.SavePDFInDB, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never), DevExpress.XtraBars.BarItemVisibility)
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC540011_Load: {0}", ex.Message))
        Finally
            ' Runs even after an error, so the status message is cleared, events are re-enabled
            ' and the cursor is restored.
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub xFEC540010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, InvoicesGridView)
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Only rows with non-negative handles are styled, so group and other special rows with
        ' negative handles keep the default look.
        If e.RowHandle >= 0 Then
            Dim value As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If value = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            Else
                ' A row that is not cancelled is checked for a cancellation status. Only
                ' eCANCELADO_EN_PROCESO_CANCELACION gets the orange (255,200,100) to light-yellow
                ' gradient; any other status, or a null one, leaves the default appearance.
                If Not IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) Then
                    Dim eEstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion = CType(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion")), CLS_ComprobanteInfo.eEstatusCancelacion)
                    If eEstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.eCANCELADO_EN_PROCESO_CANCELACION Then
                        e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                        e.Appearance.BackColor2 = Color.LightYellow
                    End If

                End If

            End If
        End If
    End Sub

    Private Sub PagosGridView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If e.RowHandle >= 0 Then
            ' The payments grid reads "IsCancelled", spelled with a capital I, unlike the invoices
            ' grid. It has only a cancelled tint and no in-process state.
            Dim value As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled")))
            If value = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub XMLViewerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        ' The same re-entry guard as in Load: a second click while an action is running is ignored
        ' until the Finally block sets bEnableEvents back to True.
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando visualizar el XML de la factura...")
            InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub VerPDFFileBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando visualizar el PDF de la factura...")
            InvoiceFunctions.ShowPDF(TempGridCheckMarksSelection, Me)
        Catch ex As Exception
            MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Exportación a hoja de Excel 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Intentando exportar la vista actual a Excel...")
            ' Only InvoicesGridControl is exported, so the payments grid is never included.
            Call LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(InvoicesGridControl)
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
