' Sets up an invoice-listing form on first load, colours grid rows by cancellation state, and runs
' the XML, PDF and Excel commands. Load prepares the invoice grid, loads the shared general
' configuration if needed, and applies permissions and extra columns. It then creates
' InvoiceFunctions and restores the saved grid layout, which FormClosing writes back. Each handler
' clears bEnableEvents while it runs and restores it in Finally, so events raised meanwhile are
' ignored. The XML and PDF commands pass the check-mark selection and InvoiceFunctions created in
' Load.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.BlobStorage
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Common.GeneralModels
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Common

Partial Public Class xFEC540111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' Backed by m_IsReciboNet; Load reads it once to choose the window title, so it has to be set
    ''' before the form is first shown.
    ''' </summary>
    Public Property IsReciboNet As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

    Public Property ViewSeries As String

    Public Property FieldOperation As String

    Private Sub xFEC540011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart is cleared before any other work, so later Load events skip the whole setup, even
        ' if the first attempt threw.
        If bStart Then
            bStart = False
            ' Clearing bEnableEvents makes handlers that check it ignore events raised while the
            ' grid is being configured; Finally always turns them back on.
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Me.FormNameBarStaticItem.Caption = Me.Name
                Try
                    Me.InvoicesGridView.ShowFindPanel()
                    ' This selection wrapper over InvoicesGridView is what the XML and PDF buttons
                    ' hand to InvoiceFunctions to know which rows are checked.
                    Me.TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(Me.InvoicesGridView)

                    If gGeneralConfig Is Nothing Then
                        gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
                    End If

                    LoadUserPermissions()

                    VerifyExtraColumnsAndModulesConfiguration()
                    VerifyExtraColumnsOfOperation()
                    SetCxcColumns()

                    Me.YearSpinEdit.Value = Date.Today.Year

                    Me.MonthComboBoxEdit.Text = ""

                    ' Every column's auto-filter row matches substrings, so typing "12" finds both
                    ' "12" and "A123".
                    For i As Integer = 0 To Convert.ToInt32(Me.InvoicesGridView.Columns.Count) - 1
                        Me.InvoicesGridView.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                    Next

                    InvoiceFunctions = New CLS_Invoices()

                    ' Restores the layout that FormClosing saved the last time the form closed.
                    InvoiceFunctions.RestoreDevexpressLayout(Me, Me.InvoicesGridView)

                    Me.Text = IIf(IsReciboNet, "Recibos Emitidos", "Facturas Emitidas")

                    ' The PDF viewer button only appears when the configuration says PDFs are
                    ' stored in the database.
                    Me.VerPDFFileBarButtonItem.Visibility = IIf(gGeneralConfig.SavePDFInDB, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)
                Catch ex As Exception
                    ' The message is prefixed with the handler name; the Finally block still
                    ' resets the status text, events and cursor.
                    MessageBox.Show(String.Format("xFEC540011_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub xFEC540010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The layout is saved only if Load created InvoiceFunctions. The layout saved here is the one
        ' the next Load restores.
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, Me.InvoicesGridView)
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim view As GridView = CType(sender, GridView)
        ' Negative row handles are the grid's special rows, such as group rows, which have no
        ' invoice cells to read.
        If e.RowHandle >= 0 Then
            ' Cancelled invoices get a salmon-to-seashell gradient, and this check wins over the
            ' EstatusCancelacion check below.
            If CBool(view.GetRowCellValue(e.RowHandle, view.Columns("isCancelled"))) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            Else
                ' The DBNull test comes first because CType would throw on a null cell; only a
                ' status of exactly 6 gets the orange highlight.
                If Not IsDBNull(view.GetRowCellValue(e.RowHandle, view.Columns("EstatusCancelacion"))) AndAlso CType(view.GetRowCellValue(e.RowHandle, view.Columns("EstatusCancelacion")), Integer) = 6 Then
                    e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                    e.Appearance.BackColor2 = Color.LightYellow
                End If
            End If
        End If
    End Sub

    Private Sub PagosGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim view As GridView = CType(sender, GridView)
        ' Payment rows only have the cancelled colouring; this grid has no status-based colour.
        If e.RowHandle >= 0 AndAlso CBool(view.GetRowCellValue(e.RowHandle, view.Columns("IsCancelled"))) Then
            e.Appearance.BackColor = Color.Salmon
            e.Appearance.BackColor2 = Color.SeaShell
        End If
    End Sub

    Private Sub XMLViewerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar el XML de la factura...")
                ' ShowXML receives the checked-row selection and this form.
                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub VerPDFFileBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando visualizar el PDF de la factura...")
                InvoiceFunctions.ShowPDF(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Intentando exportar la vista actual a Excel...")
                ' Exports the whole invoice grid control, so the file follows the current view.
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.InvoicesGridControl)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
