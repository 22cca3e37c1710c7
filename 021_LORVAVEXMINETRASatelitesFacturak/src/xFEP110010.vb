' Drives a screen that lists the invoices issued in a chosen year and month, and lets the user
' send the focused invoice to its customer or export the grid to Excel. On first activation it
' attaches picture editors to the status columns and fills the year and month editors with the
' current date. The search button turns those editors into numbers, loads the table from
' CLS_ComprobanteBAL and binds a sorted view to GridControl1. Sending and row colouring read
' fields of that bound view, so they only act after a search. The activation and button handlers
' share bEnableEvents to block re-entry: they clear it on entry and restore it in Finally.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Common
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Card
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Public Class xFEP110010

    Private Sub xFEP110010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' bStart limits this setup to the first activation, so later activations leave the user's
        ' year and month untouched.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                FormNameBarStaticItem.Caption = Name
                Cursor = Cursors.WaitCursor
                Show()
                Try
                    ' This needs the isCancelled and isSent columns to already exist in GridView1.
                    CreateImageColumn()

                    YearRepositoryItemSpinEdit.EditValue = Now.Year
                    ' The month name is taken from a Spanish culture so that GetMesNumber, which
                    ' knows only Spanish names, matches it under any regional setting.
                    MonthRepositoryItemComboBox.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

                Catch ex As Exception
                    CLS_EventLog.WriteToEventLog(String.Format("xFEP110010_Activated: {0}", ex.Message), My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub SearchBarButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBarButtonItem.Click
        ' A click that arrives while another handler is running is ignored, not queued.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try

                Dim CLS_ComprobanteBAL As New CLS_ComprobanteBAL
                Dim year As Integer = CInt(YearRepositoryItemSpinEdit.EditValue)
                ' GetMesNumber returns 0 for an unrecognised name, and the check below rejects it.
                Dim month As Integer = GetMesNumber(MonthRepositoryItemComboBox.EditValue.ToString())

                ' For example, a spin value of 2008 stops here. Exit Sub inside Try still runs
                ' Finally, so bEnableEvents and the cursor are restored.
                If year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                If month <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If


                Dim dt As DataTable = CLS_ComprobanteBAL.GetComprobantesEmitidosTable(year, month)

                Dim dv As New DataView(dt)
                ' All rows of one series come together, ordered by folio number within that
                ' series.
                dv.Sort = "FolioSeries,FolioNumber"

                GridControl1.DataSource = dv
            Catch ex As Exception
                MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message))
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
                ' Nothing happens without a focused row, such as before any search or when the
                ' month returned no rows.
                If GridView1.RowCount > 0 AndAlso GridView1.GetFocusedRow IsNot Nothing Then
                    Dim Id As Integer = CInt(TryCast(GridView1.GetFocusedRow, DataRowView).Item("num_doc"))
                    Dim BookId As Integer = CInt(TryCast(GridView1.GetFocusedRow, DataRowView).Item("BookId"))
                    Dim FolioSeries As String = (TryCast(GridView1.GetFocusedRow, DataRowView).Item("FolioSeries")).ToString

                    Dim CLS_ComprobanteBAL As New CLS_ComprobanteBAL
                    ' Only the key fields are set. GetComprobante returns the full record, whose
                    ' IsSent and IsCancelled flags drive the check below.
                    Dim Comprobante As New CLS_ComprobanteInfo With {.Id = Id, .ComprobanteBookId = BookId, .FolioSeries = FolioSeries}
                    Comprobante = CLS_ComprobanteBAL.GetComprobante(Comprobante)
                    If Not ComprobanteIsValidToSend(Comprobante) Then
                        Exit Sub
                    End If

                    ' A null or empty code stops the send and the user is told why.
                    Dim AddendaTypeCode As String = New CLS_AddendaTypeBAL().GetAddendaTypeCode(Comprobante)

                    If Not String.IsNullOrEmpty(AddendaTypeCode) Then
                        CLS_SpecialCustomerSender.PerformSpecialCustomerAddendaSenderForm(AddendaTypeCode, Comprobante)

                    Else
                        MessageBox.Show("El CFD no puede enviarse debido a que el cliente no está configurado para addenda o el tipo de addenda no es certificada.")
                    End If

                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Send2CustomerBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = CType(sender, GridView)
        ' Negative handles belong to non-data rows, which have no isCancelled cell to read.
        If e.RowHandle >= 0 Then
            If CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))) = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub ExportExcelBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Exportando a Excel. Espere un momento por favor...")

                ' The output follows the grid control, so it holds the rows loaded by the last
                ' search.
                WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Function GetMesNumber(ByVal MesName As String) As Integer

        ' ToLower makes the match case-insensitive, so "Enero" and "ENERO" both give 1.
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
                ' Nothing becomes 0 for an Integer return, and SearchBarButtonItem_Click treats 0
                ' as an invalid month.
                Return Nothing
        End Select

    End Function

    Private Sub CreateImageColumn()
        ' Each column gets its own repository item so each can show its own picture when checked:
        ' Deleted for cancelled rows and Check for sent ones.
        Dim checkEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        checkEdit.PictureChecked = My.Resources.Deleted
        checkEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        With GridView1.Columns("isCancelled")
            .ColumnEdit = checkEdit
            ' If keeps an existing caption and replaces only a Nothing caption with an empty
            ' string.
            .Caption = If(.Caption, "")
        End With

        Dim checkEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        checkEdit2.PictureChecked = My.Resources.Check
        checkEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        With GridView1.Columns("isSent")
            .ColumnEdit = checkEdit2
            .Caption = If(.Caption, "")
        End With

    End Sub

    Private Function ComprobanteIsValidToSend(ByVal Comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            ' AndAlso asks for confirmation only when the invoice was already sent. Answering Yes,
            ' or an unsent invoice, reaches the cancellation check, so a cancelled invoice is
            ' refused either way.
            If Comprobante.IsSent AndAlso MessageBox.Show("El comprobante ya fue enviado previamente. ¿Desea continuar de todas formas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            Else
                If Comprobante.IsCancelled Then
                    MessageBox.Show("No puede enviar ese comprobante debido a que está cancelado.")
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            ' After the message the function ends without a Return and yields False, so the caller
            ' abandons the send.
            MessageBox.Show(String.Format("ComprobanteIsValidToSend: {0}", ex.Message))
        End Try
    End Function

End Class
