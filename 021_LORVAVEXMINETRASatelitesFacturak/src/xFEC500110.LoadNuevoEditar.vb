' Code-behind for a form that lists pre-invoices in GridView1 and lets the user create, edit,
' preview and attach addenda to them. On load it applies permissions, loads the grid data, wraps
' the grid in a checkbox selection helper and restores the saved grid layout; on closing it saves
' that layout. The edit, preview and addenda handlers each need exactly one checked row. They read
' its "num_doc" and "serie" cells, look up the series through CLS_SerieBAL and the operation
' through CLS_OperacionBAL, then hand these to the matching editor, preview or addenda form.
' TempGridCheckMarksSelection is state shared by every handler, and most paths clear it when they
' finish.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine


Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessEntities
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.BusinessEntities

Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#Region "Propiedades"

    ''' <summary>
    ''' Passed with ViewSeries to ModGlobal.PerformMenuNuevaOperacionClick when the user clicks
    ''' Nuevo.
    ''' </summary>
    Public Property ViewOperation() As String
        Get
            Return _ViewOperation
        End Get
        Set(ByVal value As String)
            _ViewOperation = value
        End Set
    End Property

    Public Property ViewSeries() As String
        Get
            Return _ViewSeries
        End Get
        Set(ByVal value As String)
            _ViewSeries = value
        End Set
    End Property

    Public Property FieldOperation() As String
        Get
            Return _FieldOperation
        End Get
        Set(ByVal value As String)
            _FieldOperation = value
        End Set
    End Property

    ''' <summary>
    ''' Read only in the Load handler, so set it before the form is shown. Any value above zero
    ''' makes AdjuntarBarButtonItem visible; 0 or a negative value leaves that button as the
    ''' designer set it.
    ''' </summary>
    Public Property Pedido() As Integer
        Get
            Return _Pedido
        End Get
        Set(ByVal value As Integer)
            _Pedido = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' After the new-operation flow returns, the checkmarks are cleared before InitData rebinds the
    ''' grid, so no checked row from the old data survives the reload.
    ''' </summary>
    Private Sub bbtnNuevo_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        ModGlobal.PerformMenuNuevaOperacionClick(Me.ViewOperation, Me.ViewSeries)
        TempGridCheckMarksSelection.ClearSelection()
        Me.InitData()
    End Sub

    ''' <summary>
    ''' Any exception while saving the layout is swallowed, so a layout failure can never stop the
    ''' form from closing.
    ''' </summary>
    Private Sub xFEC500110_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Call ModGlobal.SaveDevexpressLayout(Me, Me.GridView1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xFEC500110_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Los permisos de los Usuarios disponibles
        Me.FormNameBarStaticItem.Caption = Me.Name

        Me.LoadUserPermissions()
        Me.VerifyExtraColumnsOfOperation()

        Me.InitData()

        ' Created after InitData has filled the grid. Each ribbon handler below reads this helper,
        ' so it must exist before any of them can run.
        TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(GridView1)

        Me.XtraProgressControl1.Visible = False

        GridView1.ShowFindPanel()

        Me.CenterControls()

        ' Sets the auto-filter row of each column to match by substring. For example, typing "12"
        ' matches a cell "A-0123", not only values that start with "12".
        For fp As Integer = 0 To Convert.ToInt32(GridView1.Columns.Count) - 1
            GridView1.Columns.Item(fp).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        Next

        ' Counterpart of SaveDevexpressLayout in FormClosing. It runs after the filter loop.
        Call ModGlobal.RestoreDevexpressLayout(Me, Me.GridView1)

        If Me.Pedido > 0 Then
            Me.AdjuntarBarButtonItem.Visibility = BarItemVisibility.Always
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor for the single checked pre-invoice. With 0 checked rows it only shows a
    ''' message. With 2 or more it shows a message and clears the checkmarks. With exactly 1 it
    ''' resolves the series and operation, then opens an editor only if the operation's BookId is
    ''' positive.
    ''' </summary>
    Private Sub bbtnEditar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick

        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Editar.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    System.Windows.Forms.MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para editar,{0}Debe seleccionar únicamente una pre-factura a editar.{0}No se realizará ninguna acción.", vbCrLf), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then

                        ' The "num_doc" cell is converted implicitly to Integer here, so a value
                        ' that cannot convert throws and is reported by the Catch below.
                        Dim NumeroDocumento As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                        Dim mSerieInfo As CLS_SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(Serie)

                        Dim mOperacion As CLS_OperacionInfo = (New CLS_OperacionBAL).GetOperacion(mSerieInfo, NumeroDocumento)

                        ' When BookId is 0 or less, no form opens and the checkmarks are not
                        ' cleared, because the clearing happens only inside this block.
                        If mOperacion.BookId > 0 Then
                            ' The operation type comes from the comprobante type linked to the
                            ' series' OperationType. Payment operations open xFEC501011, and every
                            ' other type opens the general eBook editor xEBC110014. Both open in
                            ' single-document mode on the series' BookId.
                            Dim Tp As TipoOperacion = New CLS_TipoComprobanteBAL().GetTipoComprobante(mSerieInfo.OperationType).TipoOperacion
                            Select Case Tp
                                Case TipoOperacion.Pago
                                    Dim Frm As New xFEC501011()
                                    Frm.BookId = mSerieInfo.BookId
                                    Frm.OnlyOneDocument = True
                                    Frm.DocumentNumber = NumeroDocumento
                                    Frm.ShowDialog()
                                Case Else

                                    Dim frmFactura As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                                    frmFactura.BookId = mSerieInfo.BookId
                                    frmFactura.DocumentNumber = NumeroDocumento
                                    frmFactura.OnlyOneDocument = True
                                    frmFactura.ShowDialog()

                            End Select
                            ' Runs after the modal dialog closes, so the grid is reloaded with any
                            ' changes saved in the editor.
                            TempGridCheckMarksSelection.ClearSelection()
                            InitData()
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    ''' <summary>
    ''' Shows a print preview of the single checked pre-invoice. The progress control is shown and
    ''' sized to the checked count before that count is validated, and it advances one step for the
    ''' one document it processes.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim mOperacionBAL As New CLS_OperacionBAL
            Dim mSerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim mComprobanteBAL As New CLS_TipoComprobanteBAL

            Me.XtraProgressControl1.Visible = True
            Me.XtraProgressControl1.BringToFront()
            Me.XtraProgressControl1.Reset()
            Me.XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
            ' Lets the progress control repaint before the blocking lookups below.
            System.Windows.Forms.Application.DoEvents()

            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Visualizar.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                    System.Windows.Forms.MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Me.TempGridCheckMarksSelection.ClearSelection()
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                        ' Kept as a String here and converted with CInt when the operation is
                        ' fetched.
                        Dim NumeroDocumento As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                        Dim mSerieInfo As CLS_SerieInfo = mSerieBAL.GetSeriesBySerie(Serie)
                        Dim mComprobanteInfo As CLS_TipoComprobanteInfo = mComprobanteBAL.GetTipoComprobante(mSerieInfo.OperationType)
                        Dim mOperacion As CLS_OperacionInfo = mOperacionBAL.GetOperacion(mSerieInfo, CInt(NumeroDocumento))
                        ' The in-memory operation gets the current moment as its invoice date, and
                        ' the looked-up comprobante type is attached before the preview selector
                        ' receives it.
                        mOperacion.InvoiceDate = Now
                        mOperacion.TipoComprobante = mComprobanteInfo
                        CLS_FacturaPreview.ShowPreviewSelector(mOperacion, mSerieInfo, mComprobanteInfo)
                        Me.XtraProgressControl1.PerformStep()
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        System.Windows.Forms.MessageBox.Show("Debe seleccionar una pre-factura para visualizar.")
                    End If
                    Me.XtraProgressControl1.Visible = False
                    Me.TempGridCheckMarksSelection.ClearSelection()
                End If
            End If
        Catch ex As Exception
            ' Shows the stack trace, not ex.Message, so the user sees the call path of the
            ' failure.
            System.Windows.Forms.MessageBox.Show(String.Format("PrintPreviewBarLargeButtonItem_ItemClick: {0}", ex.StackTrace))
        Finally
            Me.XtraProgressControl1.Visible = False
            Me.TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' bEnableEvents works as a re-entry guard: while it is False, further clicks are ignored. The
    ''' Finally block always sets it back to True and restores the cursor, even after an exception.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try

                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para addenda.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Else
                    If Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
                        System.Windows.Forms.MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para addenda,{0}Debe seleccionar únicamente una pre-factura para agregar addenda.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        Me.TempGridCheckMarksSelection.ClearSelection()
                    Else
                        ' Beyond the count checks above, this also tests the helper for Nothing
                        ' before any row is read.
                        If TempGridCheckMarksSelection IsNot Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                            Dim NumeroDocumento As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                            Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                            Dim mSerieInfo As CLS_SerieInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBySerie(Serie)
                            Dim mComprobante As CLS_TipoComprobanteInfo = (New CLS_TipoComprobanteBAL()).GetTipoComprobante(mSerieInfo.OperationType)
                            Dim mOperacionBAL As New CLS_OperacionBAL
                            Dim mOperacion As CLS_OperacionInfo
                            mOperacion = mOperacionBAL.GetOperacion(mSerieInfo, NumeroDocumento)

                            mOperacion.TipoComprobante = mComprobante
                            Dim mAddendaInfo As CLS_AddendaInfo
                            ' The addenda is looked up by the receptor's RFC, the operation type
                            ' and the order number. CStr(CInt(...)) turns the enum into its
                            ' numeric text; for example, an enum value of 2 becomes "2".
                            mAddendaInfo = CLS_Addenda.SelectAddenda(mOperacion.Receptor.Rfc, CStr(CInt(mOperacion.TipoComprobante.TipoOperacion)), mOperacion.NumeroOrden)

                            ' The operation, with its comprobante type already attached, is passed
                            ' together with the addenda found above to the edit form.
                            CLS_Addenda.PerformAddendaEditForm(mOperacion, mAddendaInfo)

                        Else

                            System.Windows.Forms.MessageBox.Show("Debe seleccionar una addenda para la cual configurarle su addenda.")

                        End If
                    End If
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' The checkmarks are cleared on every path through this handler, so the next
                ' action always starts with nothing selected.
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

End Class
