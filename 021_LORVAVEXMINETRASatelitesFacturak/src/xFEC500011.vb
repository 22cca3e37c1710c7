''' <summary>
''' A form that lists pending operations from the business layer in GridView1, showing only rows
''' whose isGenerated is not 1, and lets the user create, edit, preview, attach an addenda to, or
''' mark as generated the row ticked in a check-mark selection. On load, user permissions enable the
''' toolbar buttons, InitData fills the type combo and the operations table, and LoadGridDataSource
''' binds a filtered DataView of that table. The edit, generate, addenda and preview handlers read
''' num_doc and serie from the first selected row, resolve the serie info and then the operation
''' through the business layer, and act on it. After a successful create or generate, the selection
''' is cleared and InitData reloads the grid. The grid layout is restored on load and saved on
''' close.
''' </summary>
Public Class xFEC500011

    ''' <summary>
    ''' Guard against re-entry in the addenda handler: it is set False while that handler runs and
    ''' restored in its Finally, so a second click during the work is ignored.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Created once in Load and kept across reloads; handlers read SelectedCount and
    ''' GetSelectedRow(0) from it and call ClearSelection after acting.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection


    ''' <summary>
    ''' Full result of GetOperacionesPendientesTable; the grid binds to a filtered DataView over it,
    ''' so generated rows stay in the table but are hidden.
    ''' </summary>
    Private dtOperationTable As DataTable
    ''' <summary>
    ''' Indexed by the permission enum to enable buttons; if it is Nothing, the buttons keep their
    ''' designer state.
    ''' </summary>
    Private FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS

    ''' <summary>
    ''' An empty value means the interface connection has not been resolved yet;
    ''' VerifyInterfaseConnection fills it the first time it is needed.
    ''' </summary>
    Private GenericSQLConnectionString As String = ""
    Private GenericSQLConn As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo

#Region "Form Behavior"

    ''' <summary>
    ''' Permissions are applied before data is loaded, and the saved layout is restored last so it
    ''' is laid over the grid after its columns are bound.
    ''' </summary>
    Private Sub xFEC500010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadUserPermissions()
        INITDATA()
        TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)
        Me.XtraProgressControl1.Visible = False
        CenterControls()
        Me.sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
        LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.ModGlobal.RestoreDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub xFEC500010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.ModGlobal.SaveDevexpressLayout(Me, Me.GridView1)
    End Sub

    Private Sub bbtnNuevo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        ' Only an OK result clears the selection and reloads; any other result leaves the grid
        ' unchanged.
        If LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.ModGlobal.PerformMenuNuevaOperacionClick("", "") = Windows.Forms.DialogResult.OK Then
            TempGridCheckMarksSelection.ClearSelection()
            INITDATA()
        End If
    End Sub

    Private Sub bbtnEditar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        Try
            ' Exactly one ticked row is needed: zero falls to the Else message, and more than one
            ' exits early.
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' SI ESTOY SELECCIONANDO UN REGISTRO, TOMO EL PRIMER REGISTRO SELECCIONADO
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Debe seleccionar solo una Pre-Factura para Editar.")
                    Exit Sub
                End If

                Dim serieinfo As CLS_SerieInfo
                Dim OperationInfo As CLS_OperacionInfo

                ' If the selected row is not a DataRowView, TryCast yields Nothing and the indexer
                ' throws; the Catch below shows the message.
                Dim numdoc As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
                serieinfo = New BusinessLayer.CLS_SerieBAL().GetSeriesBySerie(serie)
                OperationInfo = New BusinessLayer.CLS_OperacionBAL().GetOperacion(serieinfo, numdoc)

                ' And evaluates both operands, not short-circuiting. The edit dialog is modal, and
                ' the grid is not reloaded after it closes.
                If serieinfo.BookId > 0 And OperationInfo IsNot Nothing Then
                    Dim WinEdit As New xFEC500012
                    WinEdit.OperationInfo = OperationInfo
                    WinEdit.ShowDialog()
                Else
                    Windows.Forms.MessageBox.Show("No existe Información de la Serie o de la Pre-Factura.")
                End If
            Else
                MessageBox.Show("No a seleccionado ninguna Pre-Factura para Editar")
            End If

        Catch ex As Exception
            MessageBox.Show("bbtnEditar_ItemClick: " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnCFD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        Try
            ' Generation also requires exactly one ticked row.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No ha seleccionado ninguna factura para Generar.")
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show("Ha seleccionado más de una factura para generar, favor de verificar.")
                Exit Sub
            End If

            Dim numdoc As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
            Dim serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
            Dim seriInfo As CLS_SerieInfo = New BusinessLayer.CLS_SerieBAL().GetSeriesBySerie(serie)
            Dim OperacionInfo As CLS_OperacionInfo = New BusinessLayer.CLS_OperacionBAL().GetOperacion(seriInfo, numdoc)

            ' When no operation is found, the handler ends without any message.
            If OperacionInfo IsNot Nothing Then
                Dim libID As Integer = OperacionInfo.BookId
                Dim bookinfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(libID)

                Dim bookDoc As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(bookinfo)

                ' Loads the book document for the operation id and sets IsGenerated to 1 in the
                ' first header row. After the reload, the filter in LoadGridDataSource hides this
                ' row.
                bookDoc.SetNumDocto(OperacionInfo.Id)
                bookDoc.dtEnc.Rows.Item(0)("IsGenerated") = 1
                ' The flag is saved before the interface update, so it stays set even when
                ' UpdateEdiciones does not return 1.
                bookDoc.Save()

                ' Resolves the connection string before it is passed to the DAO. That method shows
                ' its own errors and does not rethrow, so the string can still be empty here.
                VerifyInterfaseConnection()
                Dim fnoControl As String = CStr(bookDoc.dtEnc.Rows(0)("NoControl"))
                ' Only a return value of exactly 1 counts as success and triggers the reload; any
                ' other value shows the not-found message.
                If New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString).UpdateEdiciones(fnoControl, serie) = 1 Then
                    MessageBox.Show("El proceso de Edición terminó correctamente.")
                    TempGridCheckMarksSelection.ClearSelection()
                    INITDATA()
                Else
                    MessageBox.Show("No se encontró el registro en la Interfase.")
                End If
            End If


        Catch ex As Exception
            MessageBox.Show("bbtnCFD_ItemClick:  " & ex.Message)
        End Try
    End Sub

    Private Sub bbtnExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)
    End Sub

    Private Sub xFEC500010_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        CenterControls()
    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not TempGridCheckMarksSelection Is Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        ' Only the first selected row is used, even if several are ticked.
                        Dim numdoc As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                        Dim serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
                        Dim fa_serie As CLS_SerieInfo = New BusinessLayer.CLS_SerieBAL().GetSeriesBySerie(serie)
                        Dim tc_info As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(fa_serie.OperationType)
                        Dim factura_info As CLS_OperacionInfo = New BusinessLayer.CLS_OperacionBAL().GetOperacion(fa_serie, numdoc)
                        ' The comprobante type is resolved from the serie's OperationType and
                        ' attached first, because the addenda lookup reads TipoOperacion from it.
                        factura_info.TipoComprobante = tc_info
                        ' CStr(CInt(...)) passes the enum's numeric value as text, for example "1"
                        ' rather than the member name.
                        Dim Addd As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(factura_info.Receptor.Rfc, CStr(CInt(factura_info.TipoComprobante.TipoOperacion)), factura_info.NumeroOrden)
                        CLS_Addenda.PerformAddendaEditForm(factura_info, Addd)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Runs whether or not the addenda edit succeeded, so the user must re-tick a row
                ' for the next action.
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim facturaBAL As New BusinessLayer.CLS_OperacionBAL
            Dim serieBAL As New BusinessLayer.CLS_SerieBAL
            Dim tc_BAL As New CLS_TipoComprobanteBAL
            Me.XtraProgressControl1.Visible = True
            Me.XtraProgressControl1.BringToFront()
            Me.XtraProgressControl1.Reset()
            ' The maximum is the ticked count, but only the first selected row is previewed and
            ' the bar advances one step.
            Me.XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()
            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                'obteniendo num doc y serie del registro
                Dim numdoc As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"))
                Dim serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"))
                'obteniendo info y asociandola a la informacion del TC
                Dim serieinfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(serie)
                Dim TC_Info As CLS_TipoComprobanteInfo = tc_BAL.GetTipoComprobante(serieinfo.OperationType)
                Dim facturaInfo As CLS_OperacionInfo = facturaBAL.GetOperacion(serieinfo, CInt(numdoc))
                ' The in-memory operation gets the current time as its invoice date before the
                ' preview is shown.
                facturaInfo.InvoiceDate = Now
                facturaInfo.TipoComprobante = TC_Info
                'lamar al preview
                CLS_FacturaPreview.ShowPreviewSelector(facturaInfo, serieinfo, TC_Info)
                Me.XtraProgressControl1.PerformStep()
                Application.DoEvents()
            End If
            Me.XtraProgressControl1.Visible = False

            ' Clearing happens again in Finally, so the selection is also reset after an
            ' exception.
            TempGridCheckMarksSelection.ClearSelection()

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            Me.XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub BarLargeButtonItemSalir_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        Me.Close()
    End Sub

#End Region

#Region "Methods"
    'carga y validaciones
    Private Sub LoadUserPermissions()
        Try
            Dim permissionsBAL As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = permissionsBAL.GetUserPermissionsOverFacturak
            'Valida los permisos sobre el componente 
            If Not FacturakPermissions Is Nothing Then
                ' Each button's Enabled state is the permission flag for its action, indexed by
                ' the enum member.
                bbtnNuevo.Enabled = FacturakPermissions(eFacturasCore.CLS_Enums.eFormatUserPermissionsOverFacturak.Prefactura_Nuevas)
                bbtnEditar.Enabled = FacturakPermissions(eFacturasCore.CLS_Enums.eFormatUserPermissionsOverFacturak.Prefactura_Editar)
                Me.PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(eFacturasCore.CLS_Enums.eFormatUserPermissionsOverFacturak.Prefactura_VistaPrevia)
                Me.AddendaBarLargeButtonItem.Enabled = FacturakPermissions(eFacturasCore.CLS_Enums.eFormatUserPermissionsOverFacturak.Prefactura_Addendas)
                bbtnCFD.Enabled = FacturakPermissions(eFacturasCore.CLS_Enums.eFormatUserPermissionsOverFacturak.Prefactura_GenerarCFD)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Called as INITDATA elsewhere, since Visual Basic names are case-insensitive. It reloads the
    ''' combo and the table and rebinds the grid on every call.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim tc_bal As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL
            Dim TiposComprobante As List(Of CLS_TipoComprobanteInfo) = tc_bal.GetTiposComprobante
            ' BeginUpdate and EndUpdate batch the clear and the adds; the combo holds descriptions
            ' in the order the list returns them.
            With Me.cmbOperacionType.Properties.Items
                .BeginUpdate()
                .Clear()
                For Each tp As CLS_TipoComprobanteInfo In TiposComprobante
                    .Add(tp.Descripcion)
                Next
                .EndUpdate()
            End With

            ' CARGA EL CONTROL DE SERIES
            Call New BusinessLayer.CLS_SerieBAL().GetSeries()
            Dim facturaBAL As BusinessLayer.CLS_OperacionBAL = New BusinessLayer.CLS_OperacionBAL
            ' Called with an empty string and Nothing; the result replaces the previous table
            ' entirely.
            dtOperationTable = facturaBAL.GetOperacionesPendientesTable("", Nothing)
            LoadGridDataSource()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    Private Sub LoadGridDataSource()
        Try
            ' The grid is detached first, and DoEvents lets it repaint before the new view is
            ' bound.
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim dataview As DataView = New DataView(dtOperationTable)
            ' Keeps rows whose isGenerated is anything other than 1, including DBNull. For
            ' example, 0 and null are shown and 1 is hidden. The explicit is null test is needed
            ' because a comparison with null does not count as true.
            dataview.RowFilter = "(isGenerated<>1 or isGenerated is null)"
            GridControl1.DataSource = dataview
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}", ex.Message))
        End Try
    End Sub

    'CAMBIOS Y PRESENTACION
    Private Sub CenterControls()
        ' Centres the progress control in the client area. For example, height 601 with a control
        ' 100 high gives 300.5 - 50 = 250.5, which CInt rounds to the even value 250.
        Me.XtraProgressControl1.Top = CInt((Me.ClientSize.Height / 2) - (Me.XtraProgressControl1.Height / 2))
        Me.XtraProgressControl1.Left = CInt((Me.ClientSize.Width / 2) - (Me.XtraProgressControl1.Width / 2))
    End Sub

    ''' <summary>
    ''' Resolves the interface connection only while the cached string is empty. If verification
    ''' throws after the string is set, the message is shown and later calls skip verification
    ''' because the string is no longer empty.
    ''' </summary>
    Public Sub VerifyInterfaseConnection()
        Try
            'CREANDO INFO DE CONEXION AL SQL DE CONTROL DE INTERFASES
            If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                Dim connBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                Me.GenericSQLConn = connBAL.GetEntityObject("WelvoNia", "ProcessFacturas")
                Me.GenericSQLConnectionString = connBAL.GetConnectionString(Me.GenericSQLConn)
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.GenericSQLConnectionString)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

End Class
