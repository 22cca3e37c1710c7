' Drives a grid form that lists issued invoices, or receipts when IsReciboNet is set, and colours
' rows by cancellation state. Load runs its setup once: it builds the check-mark selection, loads
' the shared general configuration if needed, applies permissions and column settings, picks
' default year and month, and restores the saved grid layout. It also creates InvoiceFunctions,
' which the toolbar handlers and FormClosing depend on. Every handler shares one pattern:
' bEnableEvents blocks re-entry while work runs, and a Finally block clears the status message and
' restores the cursor.
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.SAT.Electrónico.eFacturas.TiposComplementos.Pagos10


Partial Public Class xFEC540112
Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' Only read during Load to choose the window title, so it must be set before the form is
    ''' shown; changing it later does not retitle the form.
    ''' </summary>
    Public Property IsReciboNet As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

    Public Property ViewSeries() As String
    Public Property FieldOperation() As String

    Private Sub xFEC540011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart limits setup to the first Load event. Clearing bEnableEvents makes handlers
        ' guarded by it ignore events raised while controls are filled, such as setting
        ' YearSpinEdit.Value.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = System.Windows.Forms.Cursors.WaitCursor

                FormNameBarStaticItem.Caption = Name.ToString()

                Try


                    InvoicesGridView.ShowFindPanel()
                    ' The XML and PDF buttons hand this selection object to InvoiceFunctions, so
                    ' it decides which rows those actions work on.
                    TempGridCheckMarksSelection = New Common.GridCheckMarksSelection(InvoicesGridView)

                    If gGeneralConfig Is Nothing Then
                        Dim LayerBusiness As New CLS_GeneralConfigBAL
                        gGeneralConfig = LayerBusiness.LoadGeneralConfiguracion
                    End If


                    LoadUserPermissions()
                    VerifyExtraColumnsAndModulesConfiguration()
                    VerifyExtraColumnsOfOperation()
                    SetCxcColumns()

                    YearSpinEdit.Value = Year(Now)
                    Dim info As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo("es-ES", False).DateTimeFormat
                    ' The month name comes from the es-ES culture and is title-cased, so March
                    ' gives "marzo", which becomes "Marzo".
                    MonthComboBoxEdit.Text = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(info.GetMonthName(Month(Now)))

                    Dim ctrFiltersColumn As Integer = Convert.ToInt32(InvoicesGridView.Columns.Count)

                    ' Sets every column's auto-filter to Contains, so typing part of a value in
                    ' the filter row matches it anywhere in the cell.
                    For j As Integer = 0 To ctrFiltersColumn - 1
                        InvoicesGridView.Columns(j).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                    Next

                    InvoiceFunctions = New CLS_Invoices
                    InvoiceFunctions.RestoreDevexpressLayout(Me, InvoicesGridView)

                    ' IIf returns Object, and it is converted to the title string on assignment.
                    Text = IIf(m_IsReciboNet, "Recibos Emitidos", "Facturas Emitidas")
                    If gGeneralConfig.SavePDFInDB Then
                        ' The PDF viewer button is shown only when PDFs are kept in the database.
                        VerPDFFileBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    Else
                        VerPDFFileBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    End If

                Catch ex As Exception
                    ' A failure leaves the form open and partly set up; Finally still re-enables
                    ' events and resets the cursor.
                    MessageBox.Show(String.Format("xFEC540011_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage(String.Empty)

                    bEnableEvents = True
                    Cursor = System.Windows.Forms.Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub xFEC540010_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The check covers a Load that failed before InvoiceFunctions was created, in which case
        ' no layout is saved.
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, InvoicesGridView)
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim View As GridView = sender
        ' Negative handles belong to group and special rows, so only data rows are coloured.
        If e.RowHandle >= 0 Then
                Dim category As Boolean = CType(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")), Boolean)
                If category = True Then
                    e.Appearance.BackColor = Color.Salmon
                    e.Appearance.BackColor2 = Color.SeaShell
                Else
                    ' Rows that are not cancelled are checked for a pending cancellation; only
                    ' En_Proceso gets the orange-to-light-yellow gradient, and null or other
                    ' states keep the default look.
                    If Not IsDBNull(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion"))) Then
                        Dim cat As CLS_ComprobanteInfo.eEstatusCancelacion = CType(View.GetRowCellValue(e.RowHandle, View.Columns("EstatusCancelacion")), CLS_ComprobanteInfo.eEstatusCancelacion)
                        Select Case cat
                            Case CLS_ComprobanteInfo.eEstatusCancelacion.En_Proceso
                                e.Appearance.BackColor = Color.FromArgb(255, 200, 100)
                                e.Appearance.BackColor2 = Color.LightYellow
                        End Select
                    
                    End If
                End If
            End If
    End Sub

    Private Sub PagosGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As GridView = sender
        ' Payment rows use the same cancelled colouring as invoices but read the column named
        ' "IsCancelled".
        If e.RowHandle >= 0 Then
            Dim category As Boolean = CType(View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled")), Boolean)
            If category = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub
    Private Sub XMLViewerBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles XMLViewerBarButtonItem.ItemClick
        ' The same guard-and-restore pattern as Load: a second click while this runs is ignored.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando visualizar el XML de la factura...")
                ' The XML shown comes from the rows marked in the check-mark selection, not from
                ' the focused row.
                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("XMLViewerBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    Private Sub VerPDFFileBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFFileBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando visualizar el PDF de la factura...")
                ' The PDF is chosen through the same check-mark selection as the XML viewer.
                InvoiceFunctions.ShowPDF(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("VerPDFFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' Exporta y abre la vista actual a un archivo Excel, sin ningún parámetro
                If InvoicesGridView.RowCount > 0 Then
                    SetProgramMessage("Intentando exportar la vista actual a Excel...")
                    Common.Classes.CLS_Excel.ExportAndOpenExcelFile(InvoicesGridControl)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub


End Class
