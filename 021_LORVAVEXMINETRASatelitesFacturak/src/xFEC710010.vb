' A WinForms screen that lists print rules in a grid and lets the user add, edit, delete and
' reorder them. GetPrintRulesDataSource is the one refresh path: it asks CLS_PrintRuleBAL for a
' DataTable and rebinds the grid, and it runs on first load and again after every dialog or
' delete. The guarded handlers share the bEnableEvents flag. Each clears it on entry and sets it
' back in Finally, so a second action fired while one is running is skipped. Edit and double-click
' read the focused row's id from GridColumnId1 and fetch that rule before opening xFEC830010,
' while delete removes the rule through the eFact_PrintRules book document.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.BI
Imports LORVAVEX.MINETRA.WinForms.BI.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.BusinessLayer

Public Class xFEC710010
    Private Sub xFEC710010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The body runs only when both bStart and bEnableEvents are set. Both are cleared during
        ' loading and restored in Finally, so they end up true even if loading throws.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False


                Me.SetProgramMessage("Obteniendo informacion de los formatos de impresion.")
                FormNameBarStaticItem.Caption = "xFEC710010"

                Cursor = Cursors.WaitCursor
                PrintRulesGridView.ShowFindPanel()
                Try
                    ' GetPrintRulesDataSource catches its own exceptions and shows its own
                    ' message, so reload failures are reported there rather than by the Catch
                    ' below.
                    GetPrintRulesDataSource()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    Me.bStart = True
                    Me.bEnableEvents = True
                    Me.SetProgramMessage("")
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#Region " Botones Ribbon "

    Private Sub AddBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.SetProgramMessage("Agregar informacion...")
            Try
                ' With no Ruler_Info assigned, xFEC830010 is opened for a new rule. ShowDialog's
                ' result is ignored, so the grid reloads whether the user saved or cancelled.
                Using form As New xFEC830010
                    form.ShowDialog()
                    GetPrintRulesDataSource()
                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Preview, export and search have no flag guard. They only act on the grid as it is currently
    ''' bound and filtered.
    ''' </summary>
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        PrintRulesGridView.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(PrintRulesGridControl)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        PrintRulesGridView.ShowFindPanel()
    End Sub

#End Region


    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.SetProgramMessage("Preparando para eliminar")

            Try
                ' All three checks must pass: a bound grid, at least one row and a focused row.
                ' Otherwise the handler does nothing and shows no message.
                If Not PrintRulesGridControl.DataSource Is Nothing AndAlso PrintRulesGridView.RowCount > 0 AndAlso Not PrintRulesGridView.GetFocusedRow Is Nothing Then
                    If MessageBox.Show("¿Desea eliminar permanente la regla de impresión seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' The rule id comes from the focused row's GridColumnId1 cell. A value
                        ' CInt cannot convert throws, and the Catch below shows the error.
                        Dim intId As Integer = CInt(PrintRulesGridView.GetFocusedRowCellValue(GridColumnId1))
                        ' Deletion goes through the generic book layer rather than
                        ' CLS_PrintRuleBAL. The "eFact_PrintRules" book is looked up, its document
                        ' number is set to the rule id, and then Delete runs.
                        Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook("eFact_PrintRules")
                        Dim BookDocumentoBAL As CLS_Book_Document = New CLS_Book_Document(BookInfo)
                        BookDocumentoBAL.SetNumDocto(intId)
                        BookDocumentoBAL.Delete()
                        MessageBox.Show("Plantilla regla correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' The grid is reloaded only after a confirmed deletion. Answering No
                        ' leaves the grid untouched.
                        GetPrintRulesDataSource()
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.SetProgramMessage("Editando")

            Try
                If Not PrintRulesGridControl.DataSource Is Nothing AndAlso PrintRulesGridView.RowCount > 0 AndAlso Not PrintRulesGridView.GetFocusedRow Is Nothing Then
                    Dim intId As Integer = CInt(PrintRulesGridView.GetFocusedRowCellValue(GridColumnId1))
                    Dim RulesBAL As CLS_PrintRuleBAL = New CLS_PrintRuleBAL()
                    ' The rule is loaded fresh by id instead of being built from the grid row. It
                    ' is handed to the dialog through Ruler_Info before ShowDialog, so the dialog
                    ' opens on that rule.
                    Dim PRintRules As CLS_RuleInfo = RulesBAL.GetPrintRule(intId)
                    Using form As New xFEC830010
                        form.Ruler_Info = PRintRules
                        form.ShowDialog()
                        GetPrintRulesDataSource()
                    End Using
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub


    Private Sub PrintRulesGridControl_DoubleClick(sender As Object, e As EventArgs) Handles PrintRulesGridControl.DoubleClick
        ' These are the same preconditions as the Edit button, but this path has no bEnableEvents
        ' guard; errors are shown here.
        Try
            If Not PrintRulesGridControl.DataSource Is Nothing AndAlso PrintRulesGridView.RowCount > 0 AndAlso Not PrintRulesGridView.GetFocusedRow Is Nothing Then
                Dim intId As Integer = CInt(PrintRulesGridView.GetFocusedRowCellValue(GridColumnId1))
                Dim RulesBAL As CLS_PrintRuleBAL = New CLS_PrintRuleBAL()
                Dim PRintRules As CLS_RuleInfo = RulesBAL.GetPrintRule(intId)
                Using form As New xFEC830010
                    form.Ruler_Info = PRintRules
                    form.ShowDialog()
                    GetPrintRulesDataSource()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    Private Sub GetPrintRulesDataSource()
        Try
            ' A new CLS_PrintRuleBAL is created on each call. Assigning DataSource replaces the
            ' previous binding, and if fetching fails, the grid keeps whatever it showed before.
            Dim Table As DataTable = New CLS_PrintRuleBAL().GetPrintRulesTable()
            PrintRulesGridControl.DataSource = Table
        Catch ex As Exception
            MessageBox.Show(String.Format("GetPrintRulesDataSource: {0}", ex.Message))
        End Try
    End Sub

    Private Sub ReordenarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ReordenarBarButtonItem.ItemClick
        ' Unlike the other dialog handlers, reordering has no bEnableEvents guard and no Try
        ' block. The form is disposed explicitly, and then the grid reloads so the new order is
        ' shown.
        Dim xForm As xFEC101010 = New xFEC101010
        xForm.ShowDialog()
        xForm.Dispose()
        GetPrintRulesDataSource()
    End Sub
End Class
