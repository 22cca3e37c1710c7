' Lists CFDI invoices that are cancelled in the local system but still pending cancellation at the
' SAT, and lets the user check rows and resend that cancellation, preview them, or export the grid
' to Excel. Load runs in a fixed order: permissions, data binding, column visibility, the
' check-mark selection helper on GridView1, image editors for the two status columns, the saved
' layout, and finally the invoice helper used by preview. Every toolbar handler that does real
' work shares the bEnableEvents flag, so only one such action runs at a time.
Imports System.IO

Imports DevExpress.Data
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes.SingletonClassManager

Imports Application = System.Windows.Forms.Application
Imports Environment = System.Environment
Imports Path = System.IO.Path

Public Class xFEC600010
    'Properties
    Private TempGridCheckMarksSelection As Common.GridCheckMarksSelection
    ''' <summary>
    ''' Indexed by position: entry 10 enables preview and entry 15 enables the retry-cancel button.
    ''' If loading returns Nothing, both buttons keep their designer state.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
    ''' <summary>
    ''' Chooses the path in the retry handler: True launches an external executable instead of
    ''' calling the business layer row by row.
    ''' </summary>
    Private m_IsReciboNet As Boolean
    Public Property IsReciboNet() As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

#Region "Form Event Handlers"

    ''' <summary>
    ''' CreateImageColumn looks up the isCancelled and IsCancelledSAT columns by name, so they must
    ''' already exist on GridView1. InvoiceFunctions is only assigned at the end, so preview depends
    ''' on Load having finished.
    ''' </summary>
    Private Sub xFEC600010_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        LoadUserPermissions()
        InitData()
        SetCFDVersionColumns()
        TempGridCheckMarksSelection = New Common.GridCheckMarksSelection(Me.GridView1)
        Me.GridView1.ShowFindPanel()
        CreateImageColumn()
        FormNameBarStaticItem.Caption = Me.Name
        RestoreDevexpressLayout(Me, GridView1)
        Me.InvoiceFunctions = New CLS_Invoices()
    End Sub

    Private Sub bbtnVistaPrevia_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick
        ' Clearing the flag blocks a second click, or another guarded handler, while this one
        ' runs. Finally restores it and the cursor even after an exception.
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.InvoiceFunctions.PrintPreview(Me.TempGridCheckMarksSelection)
            Catch exception As Exception
                MessageBox.Show($"bbtnVistaPrevia_ItemClick: {exception.Message}")
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub RetryCancelBarLargeButtonItem_click(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RetryCancelBarLargeButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Answering No only shows the "not done" message and skips the reload of the grid.
                If (MessageBox.Show("Los Comprobantes CFDI seleccionados, estan Cancelados en el sistema; ahora se reenviarán al PAC para que su registro en el SAT. ¿Desea continuar?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    ' WaitForExit blocks the form until the external program closes. Control then
                    ' falls through to the shared "finished" message and the InitData reload.
                    If Me.IsReciboNet = True Then
                        Using myProcess As Process = New Process()
                        myProcess.StartInfo.FileName = Path.Combine(Application.StartupPath, "ReciboNET.exe")
                        myProcess.StartInfo.WorkingDirectory = Environment.CurrentDirectory
                        myProcess.Start()
                        myProcess.WaitForExit()
                        End Using
                    Else
                        Dim MotivoCancelacion As String
                        Dim Uuid As String
                        ' One reason and UUID are collected here and applied to every checked row.
                        ' Exit Sub runs inside the Try, so Finally still re-enables events and
                        ' resets the cursor.
                        Using NumeroSerieForm = New Forms.xFEC830010()
                            If NumeroSerieForm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                                MessageBox.Show("Proceso cancelado al no especificar un motivo de cancelación", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            Else
                                MotivoCancelacion = NumeroSerieForm.MotivoCancelacion
                                Uuid = NumeroSerieForm.UUID
                            End If
                        End Using

                        ' Walks only the rows checked through the selection helper. With nothing
                        ' checked, the loop is skipped and the form goes straight to the
                        ' "finished" message.
                        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            ' Each grid row carries num_doc and BookId, which together identify
                            ' the comprobante. The full record is then loaded with GetComprobante
                            ' before the retry.
                            Dim DocId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"))
                            Dim DocBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId"))

                            Dim BLLComprobante As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                            Dim ObjComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                            ObjComprobante.Id = DocId
                            ObjComprobante.ComprobanteBookId = DocBookId
                            ObjComprobante = BLLComprobante.GetComprobante(ObjComprobante)

                            Dim resultado As Integer = 0
                            resultado = BLLComprobante.CancelaCFDIRetry(ObjComprobante, MotivoCancelacion, Uuid, False)

                            ' A positive result counts as success. The row's IsCancelledSAT is set
                            ' to 1 in the bound data, so its check image shows until InitData
                            ' replaces the source. On failure the series and folio are reported
                            ' and the loop continues with the next row.
                            If (resultado > 0) Then
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsCancelledSAT") = 1
                            Else
                                MessageBox.Show("Error en Comprobante: Serie: " + ObjComprobante.FolioSeries + " Folio: " + ObjComprobante.FolioNumber, "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Next
                    End If

                    MessageBox.Show("Proceso terminado.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Rebinds from the database so the list reflects the new state after either
                    ' path.
                    InitData()
                Else
                    MessageBox.Show("Proceso NO llevado a cabo.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch exception As Exception
                MessageBox.Show($"RetryCancelBarLargeButtonItem_click: {exception.Message}")
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Exports whatever GridControl1 currently shows, including any find-panel
                ' filtering, and opens the resulting file.
                CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch exception As Exception
                MessageBox.Show($"bbtnExportarExcel_ItemClick: {exception.Message}")
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim view As GridView = DirectCast(sender, GridView)
        ' Negative handles belong to group or other non-data rows, which have no isCancelled value
        ' to read.
        If e.RowHandle >= 0 Then
            Dim category As Integer = CInt(view.GetRowCellValue(e.RowHandle, view.Columns("isCancelled")))
            ' Any non-zero isCancelled gives a salmon-to-seashell background. Since InitData
            ' filters on IsCancelled=1, data rows normally all get this style.
            If category <> 0 Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub BuscarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Exceptions are shown and swallowed, so Load continues with the buttons left in their
    ''' designer state.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim BLLPermission As CLS_PermissionBAL = New CLS_PermissionBAL()
            Me.FacturakPermissions = BLLPermission.GetUserPermissionsOverFacturak()
            If Not Me.FacturakPermissions Is Nothing Then
                bbtnVistaPrevia.Enabled = Me.FacturakPermissions(10)
                RetryCancelBarLargeButtonItem.Enabled = Me.FacturakPermissions(15)
            End If
        Catch exception As Exception
            MessageBox.Show($"LoadUserPermissions: {exception.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Id &gt; 0 is taken as a stored configuration. Only CFDI33 hides the UUID and stamp-date
    ''' columns. Other versions, a missing configuration, or an error leave the columns as designed.
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try
            Dim BLLGeneralConfig As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
            Dim ObjGeneralConfig As CLS_GeneralConfigInfo = BLLGeneralConfig.LoadGeneralConfiguracion()
            If Not ObjGeneralConfig Is Nothing Then
                If ObjGeneralConfig.Id > 0 Then
                    If ObjGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        UUIDGridColumn.Visible = False
                        FechaTimbradoGridColumn.Visible = False
                    End If
                End If
            End If
        Catch exception As Exception
            MessageBox.Show($"SetCFDVersionColumns: {exception.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only rows with IsCancelled=1 and orders them by series, then folio number. For
    ''' example, A-2 comes before B-1. Each call builds a new DataView, which replaces the previous
    ''' data source.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim BAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
            Dim tempTable As DataTable = BAL.GetCFDIsCanceladosPdtesSATTable()

            Dim view As DataView = New DataView(tempTable)
            view.RowFilter = "(IsCancelled=1)"
            view.Sort = "FolioSeries,FolioNumber"

            Me.GridControl1.DataSource = view
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Two separate CheckEdit repository items are created, so each column can show its own picture
    ''' when checked. Deleted marks local cancellation and Check marks SAT cancellation.
    ''' </summary>
    Private Sub CreateImageColumn()
        Dim columnEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Dim column As DevExpress.XtraGrid.Columns.GridColumn

        columnEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        columnEdit.PictureChecked = My.Resources.Deleted
        columnEdit.CheckStyle = CheckStyles.Style14
        ' Appending an empty string leaves the caption text unchanged.
        column = Me.GridView1.Columns("isCancelled") : column.ColumnEdit = columnEdit : column.Caption &= ""

        columnEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        columnEdit.PictureChecked = My.Resources.Check
        columnEdit.CheckStyle = CheckStyles.Style14
        column = Me.GridView1.Columns("IsCancelledSAT") : column.ColumnEdit = columnEdit : column.Caption &= ""
    End Sub

    ''' <summary>
    ''' Returns True only when the layout file exists and restoring it does not throw. A missing
    ''' file or an error returns False. Load does not use the result.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ParentForm As Form, gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        Try
            ' The file name is "v" plus the lower-cased form name inside the temp directory. For
            ' example, a form named xFEC600010 reads "<TempDirectory>\vxfec600010.xml".
            Dim layoutXmlFile As String = String.Format("{0}\v{1}.xml", MOD_General.gSystemConfig.TempDirectory, ParentForm.Name.ToLower())
            If IO.File.Exists(layoutXmlFile) Then
                gv.RestoreLayoutFromXml(layoutXmlFile)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" + ex.Message)
        End Try
        Return False
    End Function

#End Region

End Class
