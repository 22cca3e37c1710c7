''' <summary>
''' Lists the stored print rules in a grid and lets the user add, edit, delete, reorder, preview and
''' export them. Each action that can change data ends by calling GetPrintRulesDataSource, which
''' rebinds the grid to a freshly read DataTable. The shared bEnableEvents flag blocks re-entry into
''' an action while one runs, and a Finally block always sets it back. Edit and double-click read
''' the focused row's Id column, load that rule and hand it to the xFEC830010 dialog through
''' Ruler_Info. Add opens the same dialog with no rule. Delete works through the book-document layer
''' for the "eFact_PrintRules" book rather than the print-rule layer.
''' </summary>
Public Class xFEC710010

    Private Sub xFEC710010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both flags are cleared while loading and set back to True in Finally, so they only block
        ' re-entry during this load and not later loads.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                SetProgramMessage("Obteniendo informacion de los formatos de impresion.")
                FormNameBarStaticItem.Caption = "xFEC710010"
                Me.Cursor = Cursors.WaitCursor
                ' The find panel is opened before the data is bound, so it is visible as soon as
                ' the grid fills.
                Me.PrintRulesGridView.ShowFindPanel()
                Try
                    ' GetPrintRulesDataSource catches and shows its own errors, so a failed read
                    ' appears as that message box.
                    GetPrintRulesDataSource()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Finally
                    ' These run even after an exception, so the form never stays with events
                    ' blocked or the wait cursor on.
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            SetProgramMessage("Agregar informacion...")
            Try
                ' The Using block disposes the dialog, and the grid is reloaded after it closes
                ' whatever the dialog result was.
                Using frm As xFEC830010 = New xFEC830010()
                    frm.ShowDialog()
                    GetPrintRulesDataSource()
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Me.PrintRulesGridView.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.PrintRulesGridControl)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        Me.PrintRulesGridView.ShowFindPanel()
    End Sub

    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            SetProgramMessage("Preparando para eliminar")
            Try
                ' Exit Sub inside the Try still runs Finally, so the flag and status message are
                ' restored on these early exits.
                If Me.PrintRulesGridControl.DataSource Is Nothing Then Exit Sub
                If Me.PrintRulesGridView.RowCount <= 0 Then Exit Sub
                If Me.PrintRulesGridView.GetFocusedRow() Is Nothing Then Exit Sub
                If MessageBox.Show("¿Desea eliminar permanente la regla de impresión seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' CInt throws on a DBNull or non-numeric Id cell, and the Catch below shows
                    ' that as a message.
                    Dim numDoc As Integer = CInt(Me.PrintRulesGridView.GetFocusedRowCellValue(Me.GridColumnId1))
                    Dim ruleBAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                    ' The book is found by its fixed name, then the document with the focused
                    ' row's number is deleted from it.
                    Dim book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = ruleBAL.GetBook("eFact_PrintRules")
                    Dim bookDocumentBAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(book)
                    bookDocumentBAL.SetNumDocto(numDoc)
                    bookDocumentBAL.Delete()
                    MessageBox.Show("Plantilla regla correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The grid is reloaded only when the user answered Yes and the delete did not
                    ' throw.
                    GetPrintRulesDataSource()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            SetProgramMessage("Editando")
            Try
                If Me.PrintRulesGridControl.DataSource Is Nothing Then Exit Sub
                If Me.PrintRulesGridView.RowCount <= 0 Then Exit Sub
                If Me.PrintRulesGridView.GetFocusedRow() Is Nothing Then Exit Sub
                ' The focused row's Id is the key used to load the full rule.
                Dim numDoc As Integer = CInt(Me.PrintRulesGridView.GetFocusedRowCellValue(Me.GridColumnId1))
                Dim printRuleBAL As CLS_PrintRuleBAL = New CLS_PrintRuleBAL()
                Dim rule As CLS_RuleInfo = printRuleBAL.GetPrintRule(numDoc)
                Using frm As xFEC830010 = New xFEC830010()
                    ' Ruler_Info is set before ShowDialog so the dialog opens with the existing
                    ' rule instead of an empty one.
                    frm.Ruler_Info = rule
                    frm.ShowDialog()
                    GetPrintRulesDataSource()
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the Edit button, but without the bEnableEvents guard or the status message.
    ''' </summary>
    Private Sub PrintRulesGridControl_DoubleClick(sender As Object, e As EventArgs) Handles PrintRulesGridControl.DoubleClick
        Try
            If Me.PrintRulesGridControl.DataSource Is Nothing Then Exit Sub
            If Me.PrintRulesGridView.RowCount <= 0 Then Exit Sub
            If Me.PrintRulesGridView.GetFocusedRow() Is Nothing Then Exit Sub
            ' An empty grid or no focused row ends the handler above, before any load is tried.
            Dim numDoc As Integer = CInt(Me.PrintRulesGridView.GetFocusedRowCellValue(Me.GridColumnId1))
            Dim printRuleBAL As CLS_PrintRuleBAL = New CLS_PrintRuleBAL()
            Dim rule As CLS_RuleInfo = printRuleBAL.GetPrintRule(numDoc)
            Using frm As xFEC830010 = New xFEC830010()
                frm.Ruler_Info = rule
                frm.ShowDialog()
                GetPrintRulesDataSource()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    Private Sub GetPrintRulesDataSource()
        Try
            Dim printRulesBAL As CLS_PrintRuleBAL = New CLS_PrintRuleBAL()
            ' A new table replaces the grid's source on each call. If the read throws, the
            ' previous DataSource stays bound.
            Dim printRulesTable As DataTable = printRulesBAL.GetPrintRulesTable()
            Me.PrintRulesGridControl.DataSource = printRulesTable
        Catch ex As Exception
            MessageBox.Show(String.Format("GetPrintRulesDataSource: {0}", ex.Message))
        End Try
    End Sub

    Private Sub ReordenarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReordenarBarButtonItem.ItemClick
        ' The reorder dialog is disposed explicitly after it closes, and the grid is then reloaded
        ' to show the current rules.
        Dim submitFrm As xFEC101010 = New xFEC101010()
        submitFrm.ShowDialog()
        submitFrm.Dispose()
        GetPrintRulesDataSource()
    End Sub

End Class
