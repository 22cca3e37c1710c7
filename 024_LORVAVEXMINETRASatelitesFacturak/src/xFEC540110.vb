' Lists the invoices issued in a chosen year and month in a DevExpress grid and runs toolbar
' actions on the rows the user has checked. Load applies the user's permissions to the buttons,
' attaches the check-mark selection helper to GridView1, sets up picture check editors for the
' cancelled and paid columns, sets the year and month filters to today and restores the saved grid
' layout. Consultar fills the grid with a DataView sorted by series and folio number. Most action
' buttons pass the shared selection to CLS_Invoices behind the bEnableEvents guard, while payment
' is done row by row inside this form.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports System.ComponentModel.Container
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessObjects
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.PROCNASA.Classes
Imports System.ServiceModel

Public Class xFEC540110

#Region " Variables "

    ''' <summary>
    ''' Re-entrancy guard: action handlers clear it while they run and set it back in Finally, so a
    ''' click that arrives during an action is ignored instead of starting a nested run (for example
    ''' through Application.DoEvents in the payment loop).
    ''' </summary>
    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Check-mark selection over GridView1, created in Load; the action handlers hand it to
    ''' CLS_Invoices and the payment loop reads its selected rows by index.
    ''' </summary>
    Private TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection
    Private _xml As System.Xml.XmlDocument
    Private m_ComprobanteInfo As CLS_ComprobanteInfo
    ''' <summary>
    ''' Permission set read once in LoadUserPermissions; its integer-indexed entries decide which
    ''' toolbar buttons start enabled.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices

#End Region


#Region " Functions And Routines "

    ''' <summary>
    ''' Permissions are applied before anything else, and InvoiceFunctions is created last, so the
    ''' action handlers rely on Load having finished.
    ''' </summary>
    Private Sub xFEC540110_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadUserPermissions()

        ' Must exist before CreateImageColumn and before any action handler runs, because every
        ' handler passes this object on.
        TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(GridView1)
        CreateImageColumn()

        ' Year and month default to the current date; the month is stored as its display name, and
        ' GetMesNumber must turn it back into a number.
        benumAnio.EditValue = Now.Year
        ' MonthName follows the current culture, so on a non-Spanish culture a name such as
        ' "March" makes GetMesNumber return 0 and Consultar shows the month warning.
        becmbMes.EditValue = MonthName(Now.Month)
        sbpVersion.Caption = "v" & My.Application.Info.Version.ToString

        ' Restores the layout that FormClosing saves, so column order and widths carry over from
        ' one session to the next.
        MOD_General.RestoreDevexpressLayout(Me, GridView1)
        InvoiceFunctions = New CLS_Invoices()

    End Sub

    Private Sub xFEC540110_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        MOD_General.SaveDevexpressLayout(Me, GridView1)
    End Sub

    ''' <summary>
    ''' Same pattern as the other action buttons: skip the click if another action is running, show
    ''' a wait cursor, delegate to InvoiceFunctions, report any exception by handler name, and
    ''' always restore the guard and cursor in Finally.
    ''' </summary>
    Private Sub bbtnVistaPrevia_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("bbtnVistaPrevia_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    Private Sub bbtnCfdXml_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCfdXml.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception

                MessageBox.Show(String.Format("bbtnCfdXml_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    Private Sub bbtnEnviar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEnviar.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                ' Resends the checked invoices by email and reports progress on
                ' XtraProgressControl1; the Boolean argument is passed as False.
                InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)

            Catch ex As Exception

                MessageBox.Show(String.Format("bbtnEnviar_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    Private Sub bbtnCancelarFactura_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCancelarFactura.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                ' Cancels the checked invoices with progress shown on XtraProgressControl1; both
                ' Boolean arguments are passed as False.
                InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, False, False)

            Catch ex As Exception

                MessageBox.Show(String.Format("bbtnCancelarFactura_ItemClick: {0}", ex.Message))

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

                ' Exports GridControl1 as it is currently shown to an Excel file and opens it.
                MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)

            Catch ex As Exception

                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Checks the guard but never clears it, so a query does not block other actions and an action
    ''' in progress blocks the query.
    ''' </summary>
    Private Sub bbtnConsultar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnConsultar.ItemClick

        If Not bEnableEvents Then Exit Sub

        Try

            Dim ComprobanteBal As New CLS_ComprobanteBAL

            Dim EmitidosTable As DataTable
            Dim EmitidosDataView As DataView

            Dim anio As Integer = benumAnio.EditValue
            ' Month name to number: for example "Marzo" becomes 3, and any unknown name becomes 0,
            ' which the check below rejects.
            Dim mes As Integer = GetMesNumber(becmbMes.EditValue.ToString)
            ' The caption changes before validation, so it shows the chosen month even when the
            ' query is then rejected.
            Me.Text = String.Format("Facturas Emitidas [{0}]", becmbMes.EditValue.ToString)

            ' Years up to 2008 are rejected; for example 2008 shows the warning and leaves the
            ' grid as it was, while 2009 passes.
            If anio <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If mes <= 0 Then
                MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            EmitidosTable = ComprobanteBal.GetComprobantesEmitidosTable(anio, mes)
            EmitidosDataView = New DataView(EmitidosTable)
            ' Rows are ordered by series first and then by folio number within each series.
            EmitidosDataView.Sort = "FolioSeries,FolioNumber"
            GridControl1.DataSource = EmitidosDataView

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Try
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shades cancelled invoices by reading each row's isCancelled value as it is drawn.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = CType(sender, GridView)
        ' Negative row handles, such as group rows, are skipped because they have no data row to
        ' read.
        If e.RowHandle >= 0 Then
            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a month name to 1 through 12 without regard to case, through ToLower. Spanish names are
    ''' matched, plus the English "february". Any other text returns 0.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer

        Dim Mes As Integer

        Select Case MesName.ToLower()

            Case "enero"
                Mes = 1

            Case "febrero", "february"
                Mes = 2

            Case "marzo"
                Mes = 3

            Case "abril"
                Mes = 4

            Case "mayo"
                Mes = 5

            Case "junio"
                Mes = 6

            Case "julio"
                Mes = 7

            Case "agosto"
                Mes = 8

            Case "septiembre"
                Mes = 9

            Case "octubre"
                Mes = 10

            Case "noviembre"
                Mes = 11

            Case "diciembre"
                Mes = 12

            Case Else
                Mes = 0

        End Select

        Return Mes

    End Function

    ''' <summary>
    ''' Builds a report data object. It loads the invoice by id and book, then the company, the
    ''' series record named by Serie, the invoice type from the loaded OperationType, and the
    ''' operation from that series and OperationId. On any error it shows the message and returns
    ''' Nothing.
    ''' </summary>
    Private Function SetDataSourceToReport(ByVal ComprobanteId As Integer, ByVal BookId As Integer, ByVal Serie As String) As CLS_InformeInfo

        Dim Informe As CLS_InformeInfo = Nothing

        Try

            Dim ComprobanteBal As New CLS_ComprobanteBAL
            Dim OperacionBal As New CLS_OperacionBAL
            Dim CompaniaBal As New CLS_CompaniaBAL
            Dim SerieBal As New CLS_SerieBAL
            Dim TipoCompBal As New CLS_TipoComprobanteBAL

            Dim Compania As CLS_CompaniaInfo
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim Serie_ As CLS_SerieInfo
            Dim TipoComprobante As CLS_TipoComprobanteInfo
            Dim Operacion As CLS_OperacionInfo

            Comprobante.Id = ComprobanteId
            Comprobante.ComprobanteBookId = BookId
            ' The dependent lookups below read OperationType and OperationId from the invoice
            ' loaded here, not from the id-only object built above.
            Comprobante = ComprobanteBal.GetComprobante(Comprobante)

            Compania = CompaniaBal.GetCompaniaInfo
            Serie_ = SerieBal.GetSeriesBySerie(Serie)
            TipoComprobante = TipoCompBal.GetTipoComprobante(Comprobante.OperationType)
            Operacion = OperacionBal.GetOperacion(Serie_, Comprobante.OperationId)

            Informe = New CLS_InformeInfo With {.Compania = Compania, .Comprobante = Comprobante, .Operacion = Operacion, .TipoComprobante = TipoComprobante}

        Catch ex As Exception
            MessageBox.Show(If(ex.Message IsNot Nothing, ex.Message, ""))
        End Try

        Return Informe

    End Function

    ''' <summary>
    ''' Gives the isCancelled and isPaid columns picture check editors. Each column gets its own
    ''' repository item so it can show its own checked image. Both columns must already exist in
    ''' GridView1.
    ''' </summary>
    Private Sub CreateImageColumn()
        Dim RepositoryCheckEditDeleted As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        RepositoryCheckEditDeleted.PictureChecked = My.Resources.Deleted
        ' UserDefined check style makes the editor draw PictureChecked instead of the standard
        ' check box.
        RepositoryCheckEditDeleted.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With GridView1.Columns("isCancelled")
            .ColumnEdit = RepositoryCheckEditDeleted
            ' A Nothing caption is replaced with an empty string.
            .Caption = If(.Caption, "")
        End With

        Dim RepositoryCheckEditPaid As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        RepositoryCheckEditPaid.PictureChecked = My.Resources.Check
        RepositoryCheckEditPaid.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        With GridView1.Columns("isPaid")
            .ColumnEdit = RepositoryCheckEditPaid
            .Caption = If(.Caption, "")
        End With

    End Sub

    Private Sub CopyOperationBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarLargeButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)

            Catch ex As Exception

                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("AddendaBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    Private Sub ExportarXMLBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportarXMLBarLargeButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)

            Catch ex As Exception

                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))

            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Marks the checked invoices as paid. Exit Sub inside Try still runs Finally, so the progress
    ''' bar is hidden, the selection is cleared and the guard is reset on every path, including when
    ''' the user answers No.
    ''' </summary>
    Private Sub PagarFacturaBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnPagarFactura.ItemClick

        Dim DocId As Integer
        Dim BookId As Integer
        Dim CorreoTo As String
        Dim HasPaid As Boolean = False

        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim m_Comprobante As CLS_ComprobanteInfo

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Pagar.")
                Exit Sub
            Else

                If MessageBox.Show("¿Desea Pagar la(s) [" & TempGridCheckMarksSelection.SelectedCount.ToString() & "] factura(s) seleccionada(s)?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    ' One step per selected row: for example, 3 checked invoices give MaxValue 3
                    ' and three PerformStep calls.
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    ' DoEvents lets the progress bar repaint during the loop; bEnableEvents, which
                    ' is already False, keeps clicks handled here from starting another action.
                    Application.DoEvents()

                    For RowIndex As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        DocId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(RowIndex), DataRowView)("num_doc"))
                        BookId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(RowIndex), DataRowView)("BookId"))
                        Dim Folio As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(RowIndex), DataRowView)("FolioSeries").ToString()
                        ' A DBNull email becomes an empty string.
                        CorreoTo = IIf(IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(RowIndex), DataRowView)("Email")), "", TryCast(TempGridCheckMarksSelection.GetSelectedRow(RowIndex), DataRowView)("Email"))

                        m_Comprobante = New CLS_ComprobanteInfo With {.Id = DocId, .ComprobanteBookId = BookId}
                        ' The invoice is re-read from the business layer, so the cancelled and
                        ' paid checks use its stored state rather than the grid's values.
                        m_Comprobante = ComprobanteBAL.GetComprobante(m_Comprobante)

                        If m_Comprobante.IsCancelled Then
                            MessageBox.Show("El Comprobante, Serie: " & m_Comprobante.FolioSeries & " Folio: " & m_Comprobante.FolioNumber & " está Cancelado.")
                        ElseIf m_Comprobante.IsPaid Then
                            MessageBox.Show("El Comprobante, Serie: " & m_Comprobante.FolioSeries & " Folio: " & m_Comprobante.FolioNumber & " ya está pagado.")
                        ElseIf ComprobanteBAL.PagaComprobante(m_Comprobante) > 0 Then
                            ' Updates the bound DataRowView so the paid picture shows without
                            ' running the query again.
                            TryCast(TempGridCheckMarksSelection.GetSelectedRow(RowIndex), DataRowView)("IsPaid") = 1
                            HasPaid = True
                        End If

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()

                    Next

                    XtraProgressControl1.Visible = False

                    ' The summary appears only if at least one invoice was paid. For example, with
                    ' 3 checked rows where 1 is cancelled and 2 are paid, the user sees one
                    ' cancellation notice and then this message.
                    If HasPaid Then
                        MessageBox.Show("Comprobantes Pagados correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

                Exit Sub

            End If

        Catch ex As Exception
            MessageBox.Show(If(ex.Message IsNot Nothing, ex.Message, ""))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
            bEnableEvents = True
        End Try

    End Sub

    ''' <summary>
    ''' If no permission set comes back, or the lookup throws, the buttons keep their designer
    ''' state.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try

            Dim PermissionBAL As New CLS_PermissionBAL
            FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak

            If FacturakPermissions IsNot Nothing Then
                bbtnVistaPrevia.Enabled = FacturakPermissions(10)
                bbtnEnviar.Enabled = FacturakPermissions(11)
                CopyOperationBarLargeButtonItem.Enabled = FacturakPermissions(15)
                bbtnCancelarFactura.Enabled = FacturakPermissions(16)
                bbtnPagarFactura.Enabled = FacturakPermissions(13)
                ' Pay and CFD XML are both enabled by the same entry, index 13.
                bbtnCfdXml.Enabled = FacturakPermissions(13)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(14)
                ExportarXMLBarLargeButtonItem.Enabled = FacturakPermissions(17)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
