' Shows a grid of cancelled vouchers and offers print preview, copy, Excel export and a dialog for
' pending cancellations. On load the form does these steps in order: it applies the user's
' permissions, fills the grid, hides columns that depend on the configured version, and attaches a
' check-mark selection helper. It then adds the image editors and the cancellation-reason lookup,
' and finally restores a saved grid layout. The toolbar handlers all share the bEnableEvents flag,
' so a second click is ignored while one action is running. The preview and copy actions work on
' the rows ticked in the check-mark selection.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects

Public Class xFEC550010

#Region "Constructors"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Built over GridView1 in Load and passed to the preview and copy actions, which read the
    ''' ticked rows from it.
    ''' </summary>
    Private TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Stays Nothing if the permission lookup fails or returns nothing; in that case the guarded
    ''' buttons keep their designer Enabled state.
    ''' </summary>
    Private FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
    ''' <summary>
    ''' Created in Load, so the toolbar handlers that use it work only after the form has loaded.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices

    Private m_IsReciboNET As Boolean

    Public Property IsReciboNET() As Boolean
        Get
            Return m_IsReciboNET
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNET = value
        End Set
    End Property

    ''' <summary>
    ''' Not read by any of the methods shown here.
    ''' </summary>
    Public Property ViewOperation() As String
    ''' <summary>
    ''' Inserted verbatim into the grid's RowFilter, so it must already be a valid filter list such
    ''' as 'A','B'. An empty string or Nothing means no series filter.
    ''' </summary>
    Public Property ViewSeries() As String

#End Region

#Region "Methods"
    ''' <summary>
    ''' The grid is filled before the column editors are attached. CreateImageColumn has no handler
    ''' of its own, and LookUpEditControls rethrows, so an error in either escapes Load. The saved
    ''' layout is restored last, so its column settings can replace the visibility set by
    ''' SetCFDVersionColumns.
    ''' </summary>
    Private Sub xFEC550010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LoadUserPermissions()
        Me.InitData()
        Me.SetCFDVersionColumns()
        TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(Me.GridView1)
        InvoiceFunctions = New CLS_Invoices
        Me.GridView1.ShowFindPanel()
        Me.CreateImageColumn()
        Me.LookUpEditControls()
        Me.FormNameBarStaticItem.Caption = Me.Name
        RestoreDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub bbtnVistaPrevia_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick
        ' The flag is cleared for the whole action and set back in Finally, so a failure cannot
        ' leave the toolbar locked.
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Previews the rows ticked in the check-mark selection, not the row under the
                ' cursor.
                Me.InvoiceFunctions.PrintPreview(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnVistaPrevia_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PdtesCancelSATBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PdtesCancelSATBarButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Only when IsReciboNET is False is the pending-cancellations dialog opened.
                If Me.IsReciboNET Then
                Else
                    Using PdtesCancel As New xFEC600010
                        PdtesCancel.ShowDialog()
                    End Using
                End If
                ' Reloads the grid after the modal dialog closes so that changes made there show
                ' up.
                Me.InitData()
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CopyOperationBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarLargeButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The progress control is passed along so the copy can report its progress on this
                ' form.
                Me.InvoiceFunctions.CopyOperation(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Exports what GridControl1 currently shows, so the find panel and filters shape
                ' the output.
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Negative handles are not data rows, such as group rows, so they keep their default look.
        If e.RowHandle < 0 Then Return
        ' A nonzero value counts as True in the test below. Because InitData filters on
        ' IsCancelled=1, every data row gets the salmon-to-seashell tint.
        Dim IsCancelled As Integer = CInt(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
        If IsCancelled Then
            e.Appearance.BackColor = Color.Salmon
            e.Appearance.BackColor2 = Color.SeaShell
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Me.GridView1.ShowPrintPreview()
    End Sub

    Private Sub BuscarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarBarButtonItem.ItemClick
        Me.GridView1.ShowFindPanel()
    End Sub

    Private Sub LoadUserPermissions()
        Try
            Dim PermissionsDb As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_PermissionBAL
            ' The results at indexes 10 and 15 are taken as booleans and drive the preview and
            ' copy buttons.
            FacturakPermissions = PermissionsDb.GetUserPermissionsOverFacturak
            If FacturakPermissions IsNot Nothing Then
                Me.bbtnVistaPrevia.Enabled = FacturakPermissions(10)
                Me.CopyOperationBarLargeButtonItem.Enabled = FacturakPermissions(15)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SetCFDVersionColumns()
        Try
            Dim ConfigDb As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
            Dim DefaultGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = ConfigDb.LoadGeneralConfiguracion()
            ' An Id of 0 or less is treated as having no saved configuration, and the columns stay
            ' as designed.
            If DefaultGeneralConfig IsNot Nothing AndAlso DefaultGeneralConfig.Id > 0 Then
                If DefaultGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                    ' With CFDI22 the UUID and stamping-date columns are hidden. Any other version
                    ' leaves them visible.
                    Me.UUIDGridColumn.Visible = False
                    Me.FechaTimbradoGridColumn.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub

    Private Sub InitData()
        Try
            Dim ComprobanteDb As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            Dim ComprobanteDt As DataTable = ComprobanteDb.GetComprobantesCanceladosTableSS()
            Dim InitDataView As New DataView(ComprobanteDt)
            ' For example, ViewSeries = 'A','B' gives (IsCancelled=1) and FolioSeries in
            ' ('A','B'), while an empty value gives just (IsCancelled=1).
            InitDataView.RowFilter = "(IsCancelled=1)" & IIf(ViewSeries <> "", String.Format(" and FolioSeries in ({0})", ViewSeries), "")
            ' Rows are ordered by series first and then by folio number within each series.
            InitDataView.Sort = "FolioSeries,FolioNumber"
            Me.GridControl1.DataSource = InitDataView
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a report data object for one voucher, or shows the error and returns Nothing if any
    ''' lookup throws.
    ''' </summary>
    Private Function SetDataSourceToReport(ByVal ComprobanteId As Integer, ByVal BookId As Integer, ByVal Serie As String) As CLS_InformeInfo
        Dim RetData As CLS_InformeInfo = Nothing
        Try
            Dim ComprobanteDb As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
            Dim Operationdb As New CLS_OperacionBAL()
            Dim CompaniaDB As New MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
            Dim SerieDb As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()
            Dim TipoComprobanteDb As New CLS_TipoComprobanteBAL()

            Dim TempComprobanteInfo As New CLS_ComprobanteInfo
            TempComprobanteInfo.Id = ComprobanteId
            TempComprobanteInfo.ComprobanteBookId = BookId
            ' The voucher must be loaded first, because the type and operation lookups below use
            ' its OperationType and OperationId.
            TempComprobanteInfo = ComprobanteDb.GetComprobante(TempComprobanteInfo)
            Dim CompaniaInfo As MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaDB.GetCompaniaInfo()
            Dim OperationInfo As CLS_OperacionInfo
            Dim SerieInfo As CLS_SerieInfo = SerieDb.GetSeriesBySerie(Serie)
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteDb.GetTipoComprobante(TempComprobanteInfo.OperationType)
            ' The operation is resolved through the series record, so a serie value that matches
            ' nothing is passed on as whatever GetSeriesBySerie returns.
            OperationInfo = Operationdb.GetOperacion(SerieInfo, TempComprobanteInfo.OperationId)

            Dim DatosReporte As New CLS_InformeInfo
            DatosReporte.Compania = CompaniaInfo
            DatosReporte.Comprobante = TempComprobanteInfo
            DatosReporte.Operacion = OperationInfo
            DatosReporte.TipoComprobante = TipoComprobanteInfo
            RetData = DatosReporte
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
        Return RetData
    End Function

    ''' <summary>
    ''' Replaces the two status columns with check editors that show an image when checked. Both
    ''' columns must exist in GridView1, or the property assignments throw.
    ''' </summary>
    Private Sub CreateImageColumn()
        Dim IsCancelledColumn As DevExpress.XtraGrid.Columns.GridColumn
        Dim IsCancelledRepositoryItemCheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        IsCancelledRepositoryItemCheckEdit.PictureChecked = My.Resources.Deleted
        ' A UserDefined style is needed for the custom PictureChecked image to be drawn in place
        ' of the standard check box.
        IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        IsCancelledColumn = Me.GridView1.Columns("isCancelled")
        IsCancelledColumn.ColumnEdit = IsCancelledRepositoryItemCheckEdit
        IsCancelledColumn.Caption = IsCancelledColumn.Caption & ""

        Dim IsCancelledSATColumn As DevExpress.XtraGrid.Columns.GridColumn
        ' A second, separate repository item is used so the SAT column can show its own image.
        Dim IsCancelledSATRepositoryItemCheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        IsCancelledSATRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        IsCancelledSATRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        IsCancelledSATColumn = Me.GridView1.Columns("IsCancelledSAT")
        IsCancelledSATColumn.ColumnEdit = IsCancelledSATRepositoryItemCheckEdit
        IsCancelledSATColumn.Caption = IsCancelledSATColumn.Caption & ""
    End Sub

    ''' <summary>
    ''' Looks for TempDirectory\v&lt;form name in lowercase&gt;.xml; for example, a form named
    ''' xFEC550010 reads vxfec550010.xml. It returns True only when a file was found and applied.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ByVal ParentForm As Form, ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        Try
            Dim LayoutFile As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)
            If IO.File.Exists(LayoutFile) Then
                gv.RestoreLayoutFromXml(LayoutFile)
                Return True
            End If
            Return False
        Catch ex As Exception
            ' Errors are shown to the user and the method returns False, the same as when no
            ' layout file exists.
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Changes the caption only for the receipt mode; otherwise the designer caption stays.
    ''' </summary>
    Private Sub LoadTExt()
        If Me.IsReciboNET Then
            Me.Text = "Recibos Cancelados"
        End If
    End Sub

    Private Sub LookUpEditControls()
        Try
            ' The lookup stores the Clave value in the cell and shows the matching Descripcion
            ' text.
            Me.MotivoCancelacionRepositoryItemLookUpEdit.ValueMember = "Clave"
            Me.MotivoCancelacionRepositoryItemLookUpEdit.DisplayMember = "Descripcion"
            Dim MotivoSATdb As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_CFDIMotivoCancelacionDAL
            Me.MotivoCancelacionRepositoryItemLookUpEdit.DataSource = MotivoSATdb.GetSimpleHelpTable
        Catch ex As Exception
            ' Unlike the other helpers, this one rethrows with the method name added, so the
            ' failure reaches Load's caller instead of a message box.
            Throw New Exception(String.Format("LookUpEditControls : {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
