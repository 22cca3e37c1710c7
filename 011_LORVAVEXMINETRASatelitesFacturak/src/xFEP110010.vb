' Lists the issued comprobantes for a chosen year and month in a DevExpress grid. It flags
' cancelled and already-sent rows with images and a row colour, exports the grid to Excel, and
' passes the focused comprobante to a customer-specific addenda sender. Every handler uses the
' shared bEnableEvents flag as a re-entry guard: it is cleared on entry and set back in Finally.
' Activation does the one-time setup and seeds the year and month editors. Search reads those
' editors and binds a sorted DataView, and Send reads the focused row of that bound view.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Public Class xFEP110010

    ''' <summary>
    ''' Activated fires every time the form regains focus, so the bStart check limits the grid setup
    ''' and default year/month to the first activation.
    ''' </summary>
    Private Sub xFEP110010_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If Me.bStart Then
            Me.bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                FormNameBarStaticItem.Caption = Me.Name
                Me.Cursor = Cursors.WaitCursor
                Me.Show()
                Try
                    ' This runs only once because each call to CreateImageColumn adds two more
                    ' repository items to the grid.
                    CreateImageColumn()
                    YearRepositoryItemSpinEdit.EditValue = Now.Year
                    ' The month name is taken from a Spanish culture so that GetMesNumber, which
                    ' only recognizes Spanish names, matches it under any regional setting.
                    MonthRepositoryItemComboBox.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)
                Catch ex As Exception
                    Dim msgToEventViewer As String = String.Format("xFEP110010_Activated: {0}", ex.Message)
                    CLS_EventLog.WriteToEventLog(msgToEventViewer, My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    ' The status message is cleared and the guard is restored in Finally, so a
                    ' failed setup still leaves the form usable.
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If

    End Sub

    Private Sub SearchBarButtonItem_Click(sender As Object, e As EventArgs) Handles SearchBarButtonItem.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim Comprobantes As New CLS_ComprobanteBAL
                Dim Year As Integer = CInt(YearRepositoryItemSpinEdit.EditValue)
                ' An unrecognized month text comes back as 0 and is caught by the month check
                ' below.
                Dim Mes As Integer = GetMesNumber(MonthRepositoryItemComboBox.EditValue.ToString)
                ' Only a lower bound is tested here, so any year from 2009 upward reaches the
                ' query. Exit Sub still runs Finally, so the cursor and the guard are restored.
                If Year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                If Mes <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                Dim Table As DataTable = Comprobantes.GetComprobantesEmitidosTable(Year, Mes)
                Dim View As New DataView(Table)
                ' Rows are ordered by series first and then by folio number within each series.
                ' For example, A-2 comes before B-1.
                View.Sort = "FolioSeries,FolioNumber"
                GridControl1.DataSource = View
            Catch ex As Exception
                MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    Private Sub Send2CustomerBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles Send2CustomerBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Nothing happens when the grid is empty or no row has focus.
                If GridView1.RowCount > 0 Then
                    If GridView1.GetFocusedRow IsNot Nothing Then
                        ' The data source is a DataView, so the focused row is a DataRowView. Its
                        ' num_doc, BookId and FolioSeries values are used only as a lookup key.
                        ' The info object is then replaced by the full record that GetComprobante
                        ' returns.
                        Dim ComprobanteId As Integer = CInt((TryCast(GridView1.GetFocusedRow, DataRowView))("num_doc"))
                        Dim ComprobanteBookId As Integer = CInt((TryCast(GridView1.GetFocusedRow, DataRowView))("BookId"))
                        Dim FolioSeries As String = (TryCast(GridView1.GetFocusedRow, DataRowView))("FolioSeries").ToString

                        Dim businessComprobante As New CLS_ComprobanteBAL
                        Dim infoComprobante As New CLS_ComprobanteInfo
                        infoComprobante.Id = ComprobanteId
                        infoComprobante.ComprobanteBookId = ComprobanteBookId
                        infoComprobante.FolioSeries = FolioSeries
                        infoComprobante = businessComprobante.GetComprobante(infoComprobante)
                        ' If validation fails, Exit Sub leaves through Finally, which restores the
                        ' guard and the cursor.
                        If Not ComprobanteIsValidToSend(infoComprobante) Then
                            Exit Sub
                        End If
                        Dim businessAddendaType As New CLS_AddendaTypeBAL
                        Dim addendaTypeCode As String = businessAddendaType.GetAddendaTypeCode(infoComprobante)
                        ' A null or empty addenda type code means the customer has no sender, so
                        ' the user gets a message and nothing is sent.
                        If Not String.IsNullOrEmpty(addendaTypeCode) Then
                            CLS_SpecialCustomerSender.PerformSpecialCustomerAddendaSenderForm(addendaTypeCode, infoComprobante)
                        Else
                            MessageBox.Show("El CFD no puede enviarse debido a que el cliente no está configurado para addenda o el tipo de addenda no es certificada.")
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Send2CustomerBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' RowStyle is raised for each visible row. Negative row handles are not data rows, so they are
    ''' skipped.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = CType(sender, GridView)
        If e.RowHandle >= 0 Then
            Dim IsCancelled As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If IsCancelled Then
                ' A cancelled row is painted with a Salmon and SeaShell colour pair so it stands
                ' out from active rows.
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub ExportExcelBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The status message stays visible while the export runs, and Finally clears it.
                SetProgramMessage("Exportando a Excel. Espere un momento por favor...")
                Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' ToLower makes the match case-insensitive. For example, "Marzo" becomes "marzo" and returns
    ''' 3. Only February also accepts an English name. Any other text returns 0, which the search
    ''' handler treats as invalid.
    ''' </summary>
    Private Function GetMesNumber(MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero" : Return 1
            Case "febrero", "february" : Return 2
            Case "marzo" : Return 3
            Case "abril" : Return 4
            Case "mayo" : Return 5
            Case "junio" : Return 6
            Case "julio" : Return 7
            Case "agosto" : Return 8
            Case "septiembre" : Return 9
            Case "octubre" : Return 10
            Case "noviembre" : Return 11
            Case "diciembre" : Return 12
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Both flag columns get a user-defined check editor that shows an image when the value is
    ''' checked: the Deleted image for isCancelled and the Check image for isSent.
    ''' </summary>
    Private Sub CreateImageColumn()
        Dim CheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Dim column As GridColumn

        CheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        With CheckEdit
            .PictureChecked = My.Resources.Deleted
            .CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        End With

        column = GridView1.Columns("isCancelled")
        column.ColumnEdit = CheckEdit
        ' If() replaces a Nothing caption with an empty string.
        column.Caption = If(column.Caption, "")

        CheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        With CheckEdit
            .PictureChecked = My.Resources.Check
            .CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        End With
        column = GridView1.Columns("isSent")
        column.ColumnEdit = CheckEdit
        column.Caption = If(column.Caption, "")
    End Sub

    ''' <summary>
    ''' The already-sent question is asked first, and answering No stops the send. A cancelled
    ''' comprobante is refused even after the user agrees to resend. If an exception occurs, its
    ''' message is shown and the function falls through to the Boolean default False, so nothing is
    ''' sent.
    ''' </summary>
    Private Function ComprobanteIsValidToSend(ByVal Comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            If Comprobante.IsSent Then
                If MessageBox.Show("El comprobante ya fue enviado previamente. ¿Desea continuar de todas formas?",
                                   "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If
            If Comprobante.IsCancelled Then
                MessageBox.Show("No puede enviar ese comprobante debido a que está cancelado.")
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("ComprobanteIsValidToSend: {0}", ex.Message))
        End Try
    End Function
End Class
