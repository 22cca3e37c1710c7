' Lists the invoices issued in a chosen year and month in a grid, and acts on the focused row. On
' first activation the form sets image editors on the cancelled and sent columns and fills the
' year and month editors with today's values. The search button turns those editors into numbers,
' loads a table through CLS_ComprobanteBAL and binds it, sorted by folio, to GridControl1.
' Preview, send and Excel export all work from that bound grid, so they have rows to act on only
' after a search. Every toolbar handler except exit uses bEnableEvents as a guard against
' re-entry, clearing it on entry and restoring it in Finally.
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CORE.Common
Imports LORVAVEX.MINETRA.CORE.Common.Classes
Imports LORVAVEX.MINETRA.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
''' <summary>
''' Listado de CFDI/CFDs emitidos
''' </summary>
Public Class xFEP110010


    ''' <summary>
    ''' Al activar la forma se ejecutan los metodos para inicializar la aplicación
    ''' </summary>
    Private Sub xFEP110010_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus, so clearing bStart limits this setup
        ' to the first activation.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False
                Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Name
                Cursor = Cursors.WaitCursor

                Me.Show()
                Try
                    ' This must run only once, because each call adds two more repository items to
                    ' the grid.
                    CreateImageColumn()
                    ' The month name is taken from a Spanish culture, because GetMesNumber only
                    ' knows the Spanish names.
                    YearBarEditItem.EditValue = Now.Year
                    MonthBarEditItem.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

                Catch ex As Exception
                    ' Errors are written to the Application event log and shown, and Finally still
                    ' restores the cursor and bEnableEvents so the form stays usable.
                    CLS_EventLog.WriteToEventLog($"xFEP110010_Activated: {ex.Message}", My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cierra el formulario
    ''' </summary>
    ''' <param name="sender">Contiene información del objeto que genera el evento.</param>
    ''' <param name="e">Contiene la información del evento realizado.</param>
    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick, BarLargeButtonItem4.ItemClick
        ' Both toolbar buttons are wired to this handler and simply close the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Carga las Facturas/Comprobantes emitidos por mes-año
    ''' </summary>
    ''' <param name="sender">Contiene información del objeto que genera el evento.</param>
    ''' <param name="e">Contiene la información del evento realizado.</param>
    Private Sub SearchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick, BarButtonItem1.ItemClick
        ' bEnableEvents drops a second click while a load is in progress, and Finally turns it
        ' back on.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim comprobanteBAL As New CLS_ComprobanteBAL


                ' CInt throws if the editor is empty or not numeric, and the Catch below shows
                ' that as a message.
                Dim year As Integer = CInt(YearBarEditItem.EditValue)
                Dim month As Integer = GetMesNumber(MonthBarEditItem.EditValue.ToString)

                ' Only the lower bound is checked here, so 2008 is rejected and 2009 passes. Exit
                ' Sub inside Try still runs Finally, so the guard flag and cursor are reset.
                If year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' GetMesNumber returns 0 for any name it does not know, so this rejects free text.
                ' For example, "Marzo" gives 3 and passes.
                If month <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If


                Dim myDataTable As DataTable = comprobanteBAL.GetComprobantesEmitidosTable(year, month)

                ' Creamos la vista a partir de la data table previamente creada
                Dim myDataView As New DataView(myDataTable)
                ' Sorting by series and then by number keeps each series together in folio order.
                myDataView.Sort = "FolioSeries,FolioNumber"

                ' The grid is bound to a DataView, which is why the other handlers cast focused
                ' rows to DataRowView.
                GridControl1.DataSource = myDataView
            Catch ex As Exception
                MessageBox.Show($"SearchBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Carga la Factura en un formulario para poder visualizar una vista 
    ''' preeliminar de la misma
    ''' </summary>
    ''' <param name="sender">Contiene información del objeto que genera el evento.</param>
    ''' <param name="e">Contiene la información del evento realizado.</param>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick, BarLargeButtonItem2.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try

                ' With an empty grid or no focused row, nothing happens and no message is shown.
                If GridView1.RowCount > 0 AndAlso Not GridView1.GetFocusedRow Is Nothing Then

                    ' The columns num_doc, BookId and FolioSeries must exist in the table that the
                    ' search loaded. A missing or null value throws and ends in the Catch.
                    Dim intNumDoc As Integer = CInt(TryCast(GridView1.GetFocusedRow, DataRowView)("num_doc"))
                    Dim bookId As Integer = CInt(TryCast(GridView1.GetFocusedRow, DataRowView)("BookId"))
                    Dim FolioSeriesValue As String = TryCast(GridView1.GetFocusedRow, DataRowView)("FolioSeries").ToString

                    Dim comprobanteBAL As New CLS_ComprobanteBAL
                    ' Only the key fields are filled in. GetComprobante receives this object, and
                    ' its result replaces it with the full invoice.
                    Dim Comprobante As New CLS_ComprobanteInfo
                    Comprobante.Id = intNumDoc
                    Comprobante.ComprobanteBookId = bookId
                    Comprobante.FolioSeries = FolioSeriesValue
                    Comprobante = comprobanteBAL.GetComprobante(Comprobante)

                    eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(Comprobante, 0)

                End If
            Catch ex As Exception
                MessageBox.Show($"PrintPreviewBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub Send2CustomerBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Send2CustomerBarLargeButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try

                If GridView1.RowCount > 0 AndAlso Not GridView1.GetFocusedRow Is Nothing Then

                    Dim intNumDoc As Integer = CInt(TryCast(GridView1.GetFocusedRow, DataRowView)("num_doc"))
                    Dim bookId As Integer = CInt(TryCast(GridView1.GetFocusedRow, DataRowView)("BookId"))
                    Dim FolioSeriesValue As String = TryCast(GridView1.GetFocusedRow, DataRowView)("FolioSeries").ToString

                    Dim comprobanteBAL As New CLS_ComprobanteBAL
                    Dim Comprobante As New CLS_ComprobanteInfo
                    Comprobante.Id = intNumDoc
                    Comprobante.ComprobanteBookId = bookId
                    Comprobante.FolioSeries = FolioSeriesValue
                    Comprobante = comprobanteBAL.GetComprobante(Comprobante)
                    ' The check may ask the user a question. Exit Sub here still passes through
                    ' Finally.
                    If Not ComprobanteIsValidToSend(Comprobante) Then
                        Exit Sub
                    End If

                    ' The addenda type code chooses the customer-specific sender form. A null or
                    ' empty code means the invoice is not sent.
                    Dim Type As String = New CLS_AddendaTypeBAL().GetAddendaTypeCode(Comprobante)
                    If Not String.IsNullOrEmpty(Type) Then
                        CLS_SpecialCustomerSender.PerformSpecialCustomerAddendaSenderForm(Type, Comprobante)
                    Else
                        MessageBox.Show("El CFD no puede enviarse debido a que el cliente no está configurado para addenda o el tipo de addenda no es certificada.")
                    End If

                End If
            Catch ex As Exception
                MessageBox.Show($"Send2CustomerBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Negative row handles are DevExpress group and special rows, which have no data cells to
        ' read.
        If e.RowHandle >= 0 Then
            ' A cancelled row is painted with a Salmon to SeaShell background. isCancelled is the
            ' same column that CreateImageColumn draws as an image.
            Dim cancelado As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If cancelado Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If

    End Sub

    Private Function ComprobanteIsValidToSend(Comprobante As CLS_ComprobanteInfo) As Boolean
        Try

            ' The already-sent question comes first. An invoice that is both sent and cancelled is
            ' therefore asked about, and then still rejected by the cancelled check.
            If Comprobante.IsSent Then
                If MessageBox.Show("El comprobante ya fue enviado previamente. ¿Desea continuar de todas formas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If
            End If

            If Comprobante.IsCancelled Then
                MessageBox.Show("No puede enviar ese comprobante debido a que está cancelado.")
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show($"ComprobanteIsValidToSend: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' The grid is exported as displayed, so an export before any search has no rows.
    ''' </summary>
    Private Sub ExportExcelBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' This status text stays visible during the export and is cleared in Finally.
                SetProgramMessage("Exportando a Excel. Espere un momento por favor...")
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show($"ExportExcelBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Function GetMesNumber(ByVal MesName As String) As Integer
        ' ToLower makes the match case-insensitive, so "Febrero" and "february" both give 2, and
        ' any unlisted text gives 0.
        Select Case MesName.ToLower
            Case "enero"
                Return 1
            Case "febrero", "february"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    Private Sub CreateImageColumn()

        Dim canceledImage As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        canceledImage.PictureChecked = My.Resources.Deleted
        canceledImage.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Custom
        ' The column is looked up by field name, so isCancelled must be a grid column before this
        ' runs.
        With GridView1.Columns("isCancelled")
            .ColumnEdit = canceledImage
            .Caption = .Caption & ""

        End With

        ' A second, separate editor is created so that the isSent column can show the Check
        ' picture without changing the cancelled column.
        Dim sentImage As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        sentImage.PictureChecked = My.Resources.Check
        sentImage.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Custom
        With GridView1.Columns("isSent")
            .ColumnEdit = sentImage
            .Caption = .Caption & ""
        End With

    End Sub
End Class
