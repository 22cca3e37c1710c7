' Shows cancelled receipts in a DevExpress grid, with actions to preview, copy, export and review
' pending SAT cancellations for the rows picked by check marks. On load the form reads
' permissions, fills the grid from a filtered DataView, hides columns according to the CFD
' version, wraps the view in a check-mark selector, sets up image and lookup editors and finally
' applies any saved layout. The toolbar handlers share the bEnableEvents flag, so a click that
' arrives while another action is running is ignored until the Finally block sets the flag again.
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.Classes
Imports System.Drawing
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.IO

Public Class xFEC550010

#Region "Declaraciones"

#Region "Propiedades"
    ''' <summary>
    ''' Set by the caller before the form loads; when True, the pending-cancellation dialog is not
    ''' opened.
    ''' </summary>
    Public Property IsReciboNET As Boolean
        Get
            Return m_IsReciboNET
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNET = value
        End Set
    End Property
    Public Property ViewOperation As String
    ''' <summary>
    ''' Inserted unchanged into a DataView IN clause in InitData, so it must already be in RowFilter
    ''' list syntax, for example 'A','B' for text series; an empty string means no series filter.
    ''' </summary>
    Public Property ViewSeries As String
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Tracks which GridView1 rows are checked, and is the selection source passed to preview and
    ''' copy. It exists only after Load has run.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Indexed by position in LoadUserPermissions; stays Nothing if no permissions were returned.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
    Private m_IsReciboNET As Boolean

#End Region
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' The order matters: data is bound before the selector and editors are attached to the view's
    ''' columns, and the saved layout is restored last so it overrides the column settings made
    ''' here.
    ''' </summary>
    Private Sub xFEC550010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LoadUserPermissions()
        Me.InitData()
        SetCFDVersionColumns()
        Me.TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)
        Me.InvoiceFunctions = New CLS_Invoices()
        Me.GridView1.ShowFindPanel()
        CreateImageColumn()
        LookUpEditControls()
        Me.FormNameBarStaticItem.Caption = Me.Name
        RestoreDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub bbtnVistaPrevia_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick
        ' Clearing the flag before the work and restoring it in Finally stops the action from
        ' running twice at once, even when the preview throws.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.InvoiceFunctions.PrintPreview(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnVistaPrevia_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PdtesCancelSATBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PdtesCancelSATBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' After the dialog, or right away for ReciboNET, the grid is reloaded so that
                ' changes made in the dialog show up.
                If Not Me.IsReciboNET Then
                    Using FacturasPendientesCanceladas As New xFEC600010
                        FacturasPendientesCanceladas.ShowDialog()
                    End Using
                End If
                Me.InitData()
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CopyOperationBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The progress control is passed in so the copy can report its progress on this
                ' form.
                Me.InvoiceFunctions.CopyOperation(Me.TempGridCheckMarksSelection, XtraProgressControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Exports the grid control, so the current filter, sort and column layout carry
                ' into the file.
                CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' Negative row handles belong to group or special rows, which have no isCancelled cell to
        ' read.
        If e.RowHandle >= 0 Then
            ' CInt turns a Boolean True into -1 and a 1 into 1, so the check is against zero
            ' rather than equality. InitData keeps only IsCancelled=1 rows, so every data row
            ' shown gets this shading.
            Dim cat As Integer = CInt(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If cat <> 0 Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Me.GridView1.ShowPrintPreview()
    End Sub

    Private Sub BuscarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarBarButtonItem.ItemClick
        Me.GridView1.ShowFindPanel()
    End Sub

#End Region

#Region "Functions"
    ''' <summary>
    ''' If loading fails or returns Nothing, both buttons keep the enabled state set in the
    ''' designer.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionsFacade As New CLS_PermissionBAL()
            Me.FacturakPermissions = PermissionsFacade.GetUserPermissionsOverFacturak()
            If Not Me.FacturakPermissions Is Nothing Then
                ' Entries 10 and 15 of the permission list control the preview and copy buttons.
                bbtnVistaPrevia.Enabled = FacturakPermissions(10)
                CopyOperationBarLargeButtonItem.Enabled = FacturakPermissions(15)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' An Id of zero or less is treated as no saved configuration, and then the UUID and
    ''' stamping-date columns stay visible.
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try
            Dim OGeneralConfigBAL As New CLS_GeneralConfigBAL()
            Dim OGeneralConfigInfo As CLS_GeneralConfigInfo = OGeneralConfigBAL.LoadGeneralConfiguracion()
            If Not OGeneralConfigInfo Is Nothing Then
                If OGeneralConfigInfo.Id > 0 Then
                    If OGeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Then
                        Me.UUIDGridColumn.Visible = False
                        Me.FechaTimbradoGridColumn.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid source from the full cancelled-receipt table each time it is called. With
    ''' ViewSeries 'A','B' the filter becomes (IsCancelled=1) and FolioSeries in ('A','B').
    ''' </summary>
    Private Sub InitData()
        Try
            Dim OComprobanteBAL As New CLS_ComprobanteBAL()
            Dim CanceledComprobantes As DataTable = OComprobanteBAL.GetComprobantesCanceladosTableSS()
            Dim Dv As New DataView(CanceledComprobantes)
            Dv.RowFilter = "(IsCancelled=1)" & If(Me.ViewSeries = "", "", String.Format(" and FolioSeries in ({0})", Me.ViewSeries))

            ' Sorts by series, then by number, so the folios of one series appear in a block, in
            ' order.
            Dv.Sort = "FolioSeries,FolioNumber"
            Me.GridControl1.DataSource = Dv
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report data for one receipt. The receipt is loaded first because its
    ''' OperationType and OperationId, together with the series looked up by name, select the
    ''' document type and the operation. Any failure shows a message and returns Nothing, since the
    ''' result is assigned only after every lookup succeeds.
    ''' </summary>
    Private Function SetDataSourceToReport(ByVal ComprobanteId As Integer, ByVal BookId As Integer, ByVal Serie As String) As CLS_InformeInfo
        Dim oComprobanteBAL As CLS_ComprobanteBAL
        Dim oOperationBAL As CLS_OperacionBAL
        Dim oCompaniaBAL As CLS_CompaniaBAL
        Dim oSerieBAL As CLS_SerieBAL
        Dim oTipoComprobanteBAL As CLS_TipoComprobanteBAL

        Dim oComprobante As CLS_ComprobanteInfo
        Dim oCompaniaInfo As CLS_CompaniaInfo
        Dim oOperacion As CLS_OperacionInfo
        Dim oSerie As CLS_SerieInfo
        Dim oTipoComprobante As CLS_TipoComprobanteInfo

        Dim oCLS_InformeInfo As CLS_InformeInfo

        Try
            oCLS_InformeInfo = Nothing
            oComprobanteBAL = New CLS_ComprobanteBAL()
            oOperationBAL = New CLS_OperacionBAL()
            oCompaniaBAL = New CLS_CompaniaBAL()
            oSerieBAL = New CLS_SerieBAL()
            oTipoComprobanteBAL = New CLS_TipoComprobanteBAL()

            oComprobante = New CLS_ComprobanteInfo()
            oComprobante.Id = ComprobanteId
            oComprobante.ComprobanteBookId = BookId
            oComprobante = oComprobanteBAL.GetComprobante(oComprobante)

            oCompaniaInfo = oCompaniaBAL.GetCompaniaInfo()

            oSerie = oSerieBAL.GetSeriesBySerie(Serie)
            oTipoComprobante = oTipoComprobanteBAL.GetTipoComprobante(oComprobante.OperationType)
            oOperacion = oOperationBAL.GetOperacion(oSerie, oComprobante.OperationId)

            oCLS_InformeInfo = New CLS_InformeInfo() With {
            .Compania = oCompaniaInfo, .Comprobante = oComprobante, .Operacion = oOperacion, .TipoComprobante = oTipoComprobante}
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
        Return oCLS_InformeInfo
    End Function

    ''' <summary>
    ''' Each column gets its own check editor with a picture for the checked state; the UserDefined
    ''' style is what makes the grid draw PictureChecked instead of the standard box. Both column
    ''' names must exist in GridView1, or the cast and the property access fail during Load.
    ''' </summary>
    Private Sub CreateImageColumn()
        Dim RepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        RepositoryItemCheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        RepositoryItemCheckEdit.PictureChecked = My.Resources.Deleted
        RepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Dim theColumn As DevExpress.XtraGrid.Columns.GridColumn
        theColumn = Me.GridView1.Columns("isCancelled")
        theColumn.ColumnEdit = RepositoryItemCheckEdit
        theColumn.Caption = theColumn.Caption & ""

        Dim RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        RepositoryItemCheckEdit2 = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        RepositoryItemCheckEdit2.PictureChecked = My.Resources.Check
        RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Dim theColumn2 As DevExpress.XtraGrid.Columns.GridColumn
        ' The SAT column uses the check image, which sets it apart from the deleted image in the
        ' local cancellation column.
        theColumn2 = Me.GridView1.Columns("IsCancelledSAT")
        theColumn2.ColumnEdit = RepositoryItemCheckEdit2
        theColumn2.Caption = theColumn2.Caption & ""
    End Sub

    ''' <summary>
    ''' The file name comes from the form name in lower case: for this form it is v followed by
    ''' xfec550010.xml, in the temp directory. The function returns True only when the file exists
    ''' and was applied. After a caught exception it returns False, the default value for a Boolean.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ByVal ParentForm As Windows.Forms.Form, ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        Try
            Dim fileIni As String
            fileIni = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())
            If File.Exists(fileIni) Then
                gv.RestoreLayoutFromXml(fileIni)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Changes the caption only in ReciboNET mode; otherwise the designer caption stays.
    ''' </summary>
    Private Sub LoadTExt()
        If IsReciboNET Then
            Me.Text = "Recibos Cancelados"
        End If
    End Sub

    ''' <summary>
    ''' The lookup shows Descripcion and stores Clave, so the cancellation-reason cell must hold a
    ''' Clave value. Unlike the other helpers, errors are thrown again with a prefix, so they reach
    ''' the Load handler.
    ''' </summary>
    Private Sub LookUpEditControls()
        Try
            Me.MotivoCancelacionRepositoryItemLookUpEdit.ValueMember = "Clave"
            Me.MotivoCancelacionRepositoryItemLookUpEdit.DisplayMember = "Descripcion"

            Dim oCfdiMotivoCancelacionDAL As New Satelites.Facturak.DataLayer.CLS_CFDIMotivoCancelacionDAL()
            Me.MotivoCancelacionRepositoryItemLookUpEdit.DataSource = oCfdiMotivoCancelacionDAL.GetSimpleHelpTable()
        Catch ex As Exception
            Throw New Exception(String.Format("LookUpEditControls : {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
