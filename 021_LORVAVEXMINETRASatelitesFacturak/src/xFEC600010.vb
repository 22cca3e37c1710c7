' Shows the invoices that are already cancelled in the system but still pending with the SAT, and
' lets the user resend those cancellations. On load, the form reads permissions to enable buttons,
' binds the grid to the pending-cancellation table, hides columns by CFD version, wraps GridView1
' in a check-mark selection, and restores a saved layout. The retry handler works only on the
' checked rows. It either runs the external ReciboNET.exe, or asks once for a reason and UUID and
' retries each row through CLS_ComprobanteBAL. The bEnableEvents flag is shared by the toolbar
' handlers to block re-entry while one of them runs.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Connectivity.Dao
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.Global.DataAccess
Imports LORVAVEX.MINETRA.WinForms.Common.Dialogs
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Public Class xFEC600010
#Region "Propiedades Cancelación y Eliminación de CFDI"
    ''' <summary>
    ''' Objeto temporal para obtener las marcas de selección en el GridControl
    ''' </summary>
    ''' <remarks></remarks>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Chooses the retry path: when True, cancellation is handed to ReciboNET.exe and the grid
    ''' selection is not passed to it.
    ''' </summary>
    Public Property IsReciboNet() As Boolean
#End Region
#Region "Propiedades"
    'Contarble global
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
#End Region
#Region "Funciones y Procedimientos"
    ''' <summary>
    ''' The order matters: the grid must be bound and its columns present before the check-mark
    ''' selection, image columns and layout restore are set up.
    ''' </summary>
    Private Sub xFEC600010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadUserPermissions()
        InitData()
        SetCFDVersionColumns()
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)
        GridView1.ShowFindPanel()
        CreateImageColumn()
        'Establece el nombre de la forma
        FormNameBarStaticItem.Caption = Name
        'Restaura los valores del Layout de los Gridcontrol
        RestoreDevexpressLayout(Me, GridView1)
        ' InvoiceFunctions is created last, so the preview button depends on the whole load having
        ' reached this line.
        InvoiceFunctions = New CLS_Invoices
    End Sub
    Private Sub bbtnVistaPrevia_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick
        ' bEnableEvents acts as a re-entry guard. It is cleared while the handler runs and always
        ' restored in Finally, even when an exception is caught.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Previews only the rows checked in the grid, unlike PreviewBarButtonItem, which
                ' prints the whole grid.
                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnVistaPrevia_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub RetryCancelBarLargeButtonItem_click(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RetryCancelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Nothing is sent unless the user answers Yes; any other answer only shows the
                ' "not carried out" notice.
                If MessageBox.Show("Los Comprobantes CFDI seleccionados, estan Cancelados en el sistema; ahora se reenviarán al PAC para que su registro en el SAT. ¿Desea continuar?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    If IsReciboNet Then
                        ' WaitForExit blocks the form until ReciboNET.exe closes, so the final
                        ' message and the reload happen only after the external run ends.
                        Using myprocess As New Process()
                        With myprocess
                            .StartInfo.FileName = Path.Combine(Application.StartupPath, "ReciboNET.exe")
                            .StartInfo.WorkingDirectory = Environment.CurrentDirectory
                            .Start()
                            .WaitForExit()
                        End With
                        End Using
                    Else
                        Dim MotivoCancelacion As String
                        Dim UUID As String
                        Using TempForm = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms.xFEC830010()
                            ' The Exit Sub still passes through Finally, so the guard flag and the
                            ' cursor are restored.
                            If TempForm.ShowDialog() <> DialogResult.OK Then
                                MessageBox.Show("Proceso cancelado al no especificar un motivo de cancelación", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            ' The reason and UUID are read once, before the dialog is disposed,
                            ' and the same values are applied to every checked row.
                            MotivoCancelacion = TempForm.MotivoCancelacion
                            UUID = TempForm.UUID
                        End Using
                        ' If nothing is checked, SelectedCount is 0, so the loop body never runs
                        ' and the user still sees "Proceso terminado".
                        For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            Dim Id As Int32 = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("num_doc")
                            Dim BookId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("BookId")
                            Dim ComprobanteMgr As New CLS_ComprobanteBAL
                            Dim ComprobanteInstance As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
                            ComprobanteInstance.Id = Id
                            ComprobanteInstance.ComprobanteBookId = BookId
                            ' The row supplies only num_doc and BookId; the full comprobante is
                            ' reloaded from the data layer before it is cancelled.
                            ComprobanteInstance = ComprobanteMgr.GetComprobante(ComprobanteInstance)
                            'Cancela el comprobanter actual
                            Dim results As Int32 = ComprobanteMgr.CancelaCFDIRetry(ComprobanteInstance, MotivoCancelacion, UUID, False)
                            ' A result above zero counts as success and marks the row as cancelled
                            ' at the SAT. A failed row only shows a message, and the loop goes on
                            ' to the next row.
                            If results > 0 Then
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("IsCancelledSAT") = 1
                            Else
                                MessageBox.Show("Error en Comprobante: Serie: " & ComprobanteInstance.FolioSeries & " Folio: " & ComprobanteInstance.FolioNumber, "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Next
                    End If
                    MessageBox.Show("Proceso terminado.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Reloading rebuilds the grid from the data source, so the in-memory
                    ' IsCancelledSAT marks are replaced by stored state.
                    InitData()
                Else
                    MessageBox.Show("Proceso NO llevado a cabo.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("RetryCancelBarLargeButtonItem_click: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub bbtnExportarExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Global.LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub GridView1_RowStyle(sender As System.Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = DirectCast(sender, GridView)
        ' Negative row handles belong to DevExpress group and special rows, which have no data
        ' cell to read.
        If e.RowHandle >= 0 Then
            Dim cancelled As Integer = View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))
            ' Any nonzero isCancelled value converts to True and colours the row salmon.
            If cancelled Then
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
    ''' <summary>
    ''' Lee los permisos que le han sido asignados al usuario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBL As New CLS_PermissionBAL
            ' If no permissions object is returned, both buttons keep their designer-set Enabled
            ' state.
            FacturakPermissions = PermissionBL.GetUserPermissionsOverFacturak()
            If FacturakPermissions IsNot Nothing Then
                bbtnVistaPrevia.Enabled = FacturakPermissions(CLS_PermissionBAL.eAction.VistaPreliminarCFDI)
                RetryCancelBarLargeButtonItem.Enabled = FacturakPermissions(CLS_PermissionBAL.eAction.RetryCancelCFDI)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Oculta la columna IBizCFD o TfdTimbreFiscalDigital dependiendo de su CFDVersion.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCFDVersionColumns()
        Try
            Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
            Dim GeneralSettings As CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion
            ' Id > 0 is taken as a saved configuration; without one, every column stays as
            ' designed.
            If (GeneralSettings IsNot Nothing) AndAlso (GeneralSettings.Id > 0) Then
                ' Only CFDI 3.3 hides the UUID and stamping-date columns; every other version
                ' leaves them visible.
                If GeneralSettings.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub
    Private Sub InitData()
        Try
            Dim comprobanteMgr As New CLS_ComprobanteBAL
            Dim dt As DataTable = comprobanteMgr.GetCFDIsCanceladosPdtesSATTable
            Dim dv As New DataView(dt)
            ' The table may include rows that are not cancelled locally, and this filter keeps
            ' only those that are. The sort orders rows by series, then folio number.
            dv.RowFilter = "(IsCancelled=1)"
            dv.Sort = "FolioSeries,FolioNumber"
            GridControl1.DataSource = dv
        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
    End Sub
    Private Sub CreateImageColumn()
        'Crea el repositorio
        Dim cke As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        ' Each column gets its own repository item so it can show its own picture for the checked
        ' state.
        cke = CType(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        cke.PictureChecked = My.Resources.Deleted
        ' UserDefined makes the editor draw PictureChecked instead of the standard check box.
        cke.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        'Asigna el repositorio a la columna
        With GridView1.Columns.Item("isCancelled")
            .ColumnEdit = cke
            .Caption = .Caption + ""
        End With
        cke = CType(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        cke.PictureChecked = My.Resources.Check
        cke.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With GridView1.Columns.Item("IsCancelledSAT")
            .ColumnEdit = cke
            .Caption = .Caption + ""
        End With
    End Sub
    Public Function RestoreDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        Try
            ' For example, TempDirectory T and form name xFEC600010 give T\vxfec600010.xml,
            ' because the name is lower-cased.
            Dim layoutName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)
            If System.IO.File.Exists(layoutName) Then
                gv.RestoreLayoutFromXml(layoutName)
                Return True
            Else
                ' False means no saved layout exists, and the designer layout stays in place; Load
                ' ignores this result.
                Return False
            End If
        Catch ex As Exception
            ' After the message, the function falls through and returns the default Boolean,
            ' False.
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
    End Function
#End Region
End Class
