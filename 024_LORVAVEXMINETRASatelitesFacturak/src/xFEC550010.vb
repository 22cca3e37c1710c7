' Shows the company's cancelled vouchers in a DevExpress grid, and lets the user preview them,
' copy their operations or export the grid to Excel. The load handler runs a fixed sequence: it
' applies permissions, binds the data, adjusts the columns, attaches the check-mark selection,
' restores the saved layout and then creates the invoice helper. The toolbar handlers pass that
' check-mark selection to the helper, so preview and copy act on the rows the user ticked. All
' three action handlers share one re-entrancy flag, so only one of them runs at a time.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.PROCNASA.Classes
Imports DevExpress.XtraGrid.Columns

Public Class xFEC550010
    ''' <summary>
    ''' Built in Load around GridView1. Preview and copy receive it, so they act on the user's
    ''' ticked rows.
    ''' </summary>
    Dim TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Indexed by number in LoadUserPermissions. It stays Nothing if the permission lookup fails.
    ''' </summary>
    Dim FacturakPermissions As CLS_PERMISOS

    ''' <summary>
    ''' Created at the end of Load. The toolbar handlers rely on it being set before the user can
    ''' click.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices
    ''' <summary>
    ''' Re-entrancy guard shared by the preview, Excel and copy handlers. While one is running, a
    ''' second click on any of them is ignored.
    ''' </summary>
    Dim bEnableEvents As Boolean = True

#Region "Event Listeners"
    ''' <summary>
    ''' The order matters here. Columns must be configured before the saved layout is restored on
    ''' top of them.
    ''' </summary>
    Private Sub xFEC550010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadUserPermissions()
        InitData()
        SetCFDVersionColumns()

        'Se aplica regla para el checkbox
        TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(GridView1)
        CreateImageColumn()

        ' Puts "v" in front of the assembly's four-part version number.
        sbpVersion.Caption = String.Format("v{0}", My.Application.Info.Version.ToString)

        ' Runs after the column setup, so a stored user layout overrides the default column
        ' arrangement.
        MOD_General.RestoreDevexpressLayout(Me, Me.GridView1)

        InvoiceFunctions = New CLS_Invoices
    End Sub

    Private Sub xFEC550010_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saves the layout so that the next Load can restore it. Closing through the exit button
        ' also reaches this handler.
        MOD_General.SaveDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub bbtnVistaPrevia_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick
        ' The flag is cleared here and reset in Finally, so an exception cannot leave all three
        ' actions permanently blocked.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnVistaPrevia_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Negative row handles belong to group and special rows, which have no data cell to read.
        If (e.RowHandle >= 0) Then
            Dim cancelled As Integer = CType(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")), Integer)
            ' Any non-zero value counts as cancelled and gets a salmon-to-seashell background. A
            ' value of 0 keeps the default style.
            If cancelled <> 0 Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub
#End Region

#Region "Funtions"
    ''' <summary>
    ''' Failures are only reported in a message box. In that case the grid is left without a data
    ''' source.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim objComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
            Dim dtComprobantes As DataTable = objComprobanteBAL.GetComprobantesCanceladosTable

            Dim dvData As New DataView(dtComprobantes)
            ' Only rows whose IsCancelled equals 1 are kept, out of the cancelled-vouchers table.
            dvData.RowFilter = "(IsCancelled=1)"
            ' Sorts by series and then by number. For example, series A number 2 comes before
            ' series B number 1.
            dvData.Sort = "FolioSeries,FolioNumber"
            GridControl1.DataSource = dvData
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Function SetDataSourceToReport(ByVal ComprobanteId As Integer, ByVal BookId As Integer, ByVal Serie As String) As CLS_InformeInfo
        Dim rTempInfo As CLS_InformeInfo = Nothing
        Try
            Dim objComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
            Dim objOperacionBAL As New CLS_OperacionBAL
            Dim objCompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim objCompaniaInfo As CLS_CompaniaInfo
            Dim objSerieBAL As New BusinessLayer.CLS_SerieBAL
            Dim objTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim objParameterBAL As New CLS_ComprobanteInfo
            Dim objTipoComprobanteInfo As CLS_TipoComprobanteInfo
            Dim objComprobanteInfo As CLS_ComprobanteInfo
            Dim objSerieInfo As CLS_SerieInfo
            Dim objOperacionInfo As CLS_OperacionInfo

            'Obtenemos los datos suficientes para abrir el comprobante
            objParameterBAL.Id = ComprobanteId
            ' The lookup needs both the voucher id and its book id.
            objParameterBAL.ComprobanteBookId = BookId

            'Obtiene el comprobante
            objComprobanteInfo = objComprobanteBAL.GetComprobante(objParameterBAL)

            'Obtine los datos de la compañia
            objCompaniaInfo = objCompaniaBAL.GetCompaniaInfo()

            'Obtiene la serie de info
            objSerieInfo = objSerieBAL.GetSeriesBySerie(Serie)

            'Obtiene el tipoComprobanteInfo
            objTipoComprobanteInfo = objTipoComprobanteBAL.GetTipoComprobante(objComprobanteInfo.OperationType)

            'Obtiene la información de la operación
            objOperacionInfo = objOperacionBAL.GetOperacion(objSerieInfo, objComprobanteInfo.OperationId)

            'Esta clase almacena todos los datos necesarios
            rTempInfo = New CLS_InformeInfo With {.Compania = objCompaniaInfo, .Comprobante = objComprobanteInfo, .Operacion = objOperacionInfo, .TipoComprobante = objTipoComprobanteInfo}
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
        Return rTempInfo
    End Function

    Private Sub CreateImageColumn()
        ' Registers a new check editor with the grid control so that it can be shared by columns.
        Dim cedAction As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        cedAction.PictureChecked = My.Resources.Deleted
        ' With the UserDefined style, a checked value is drawn using the Deleted picture instead
        ' of a standard tick box.
        cedAction.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        ' Binds the picture editor to the isCancelled column, so cancelled rows show the image
        ' rather than a number.
        With GridView1.Columns.Item("isCancelled")
            .ColumnEdit = cedAction
            .Caption &= ""
        End With
    End Sub

    Private Sub CopyOperationBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                ' The progress control is passed to the helper so that it can report progress
                ' during the copy.
                InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)

            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub LoadUserPermissions()
        'Cargamos los permisos a las operaciones de eFacturas
        Try
            Dim objPermissionsRefresher As New BusinessLayer.CLS_PermissionBAL
            Me.FacturakPermissions = objPermissionsRefresher.GetUserPermissionsOverFacturak

            ' If the lookup returns Nothing, both buttons keep the enabled state set in the
            ' designer.
            If Me.FacturakPermissions IsNot Nothing Then
                'Mantenimiento de Operaciones
                Me.bbtnVistaPrevia.Enabled = Me.FacturakPermissions(10)
                Me.CopyOperationBarLargeButtonItem.Enabled = Me.FacturakPermissions(15)  'Copy Operations
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SetCFDVersionColumns()
        Try
            Dim objGeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
            Dim objGeneralConfiguration As CLS_GeneralConfigInfo = objGeneralConfigBAL.LoadGeneralConfiguracion
            ' An Id of 0 or less is treated as no stored configuration, and the columns are left
            ' unchanged.
            If objGeneralConfiguration IsNot Nothing AndAlso objGeneralConfiguration.Id > 0 Then
                ' Only the CFDI32 setting hides the UUID and stamp-date columns. Every other
                ' version keeps them as designed.
                If objGeneralConfiguration.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub
#End Region

    Private Sub BarLargeButtonItemSalir_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        ' Closing the form raises FormClosing, which saves the grid layout.
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        System.Diagnostics.Process.Start("")
    End Sub

End Class
