''' <summary>
''' Lets the user reorder print rules in a grid and store each rule's priority. On load, rules from
''' CLS_PrintRuleBAL are copied into dtReglas, which backs the grid. The up and down buttons swap
''' the rule identity (RuleName and NUM_DOC) between the focused row and its neighbour, adjusting
''' Prioridad so the rule moving up holds the smaller number. Saving walks dtReglas, writes each
''' row's Prioridad back to its rule by NUM_DOC, then closes the form. The buttons and the save step
''' work on the rows that the load step put into dtReglas.
''' </summary>
Public Class xFEC101010

    ''' <summary>
    ''' In-memory copy of the rules bound to the grid; the button handlers edit its rows in place
    ''' and GuardarPrioridad reads its Prioridad values back.
    ''' </summary>
    Private dtReglas As DataTable

    Private Sub xFEC101010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            GetPrintRulesDataSource()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets ascending sort on Prioridad; the BeginSort/EndSort pair makes the view apply the new
    ''' order at once.
    ''' </summary>
    Private Sub EstablecerOrdenXPrioridad()
        PrioridadGridColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        PrintRulesGridView.BeginSort()
        PrintRulesGridView.EndSort()
    End Sub

    Private Sub GetPrintRulesDataSource()
        Try
            Dim RuleService = New CLS_PrintRuleBAL()
            Dim RuleTable As DataTable = RuleService.GetPrintRulesTable()
            dtReglas = New DataTable
            dtReglas.Columns.Add("NUM_DOC")
            dtReglas.Columns.Add("RuleName")
            dtReglas.Columns.Add("Prioridad")
            ' c is the 1-based position of the source row, used as the priority of any rule with
            ' none stored; for example, a third row with a null Prioridad gets 3. Stored and
            ' positional numbers are not compared, so equal priorities can appear.
            Dim c As Integer = 1
            For Each Row As DataRow In RuleTable.Rows
                Dim iPrioridad As Integer = 0
                If Row("Prioridad") Is DBNull.Value Then
                    iPrioridad = c
                Else
                    iPrioridad = Row("Prioridad")
                End If

                dtReglas.Rows.Add(Row("NUM_DOC"), Row("RuleName"), iPrioridad)
                c = c + 1
            Next

            Me.PrintRulesGridControl.DataSource = dtReglas
        Catch ex As Exception
            MessageBox.Show(String.Format("GetPrintRulesDataSource: {0}",
                                          ex.Message))
        End Try
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Me.Cursor = Cursors.WaitCursor

        Try
            'NOTA: Only move the focused row if the clicked row is not the first one (index 0).
            If PrintRulesGridView.GetFocusedRow IsNot Nothing Then
                If PrintRulesGridView.GetFocusedDataSourceRowIndex > 0 Then
                    Dim focusedRow As DataRow = PrintRulesGridView.GetFocusedDataRow()

                    ' Get the adjacent row, located right before the focused row.
                    PrintRulesGridView.MovePrev()
                    ' After MovePrev, focus stays on the upper row, which ends up holding the
                    ' moved rule, so repeated clicks keep moving the same rule upward.
                    Dim previousRow As DataRow = PrintRulesGridView.GetFocusedDataRow()

                    ' Swap the datasource rows and columns' values.
                    Dim __In As String = focusedRow.Item("RuleName")
                    Dim __Num_Doc As String = focusedRow.Item("NUM_DOC")
                    Dim __Out As String = previousRow.Item("RuleName")
                    Dim __Num_Doc_prev As String = previousRow.Item("NUM_DOC")
                    ' RuleName and NUM_DOC are swapped. Prioridad stays with the grid position
                    ' unless the upper row holds the larger number; then the priorities trade
                    ' too, so the rule moved up takes the smaller one.
                    If CInt(previousRow.Item("Prioridad")) > CInt(focusedRow.Item("Prioridad")) Then
                        ' Example: upper 5, focused 3. They trade, and after the name swap the
                        ' moved rule sits on top with 3 and the other rule has 5. With upper 1 and
                        ' focused 2, no trade happens and each position keeps its number.
                        Dim __Prioridad_prev As Object = previousRow.Item("Prioridad")
                        previousRow.Item("Prioridad") = focusedRow.Item("Prioridad")
                        focusedRow.Item("Prioridad") = __Prioridad_prev
                    End If
                    ' BeginEdit/EndEdit groups the two column changes on each row into one edit.
                    focusedRow.BeginEdit()
                    focusedRow.Item("RuleName") = __Out
                    focusedRow.Item("NUM_DOC") = __Num_Doc_prev
                    focusedRow.EndEdit()
                    previousRow.BeginEdit()
                    previousRow.Item("RuleName") = __In
                    previousRow.Item("NUM_DOC") = __Num_Doc
                    previousRow.EndEdit()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("UpSimpleButton_Click: {0}",
                                          ex.Message))
        Finally
            ' Runs on every path, including when no move was possible, so the cursor is always
            ' reset.
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Me.Cursor = Cursors.WaitCursor

        Try
            ' Check whether the clicked row is not the last one (last index number = PrintRulesGridView.RowCount - 1).
            If PrintRulesGridView.GetFocusedRow() IsNot Nothing Then
                ' Example: with 4 rows the last index is 3, so a focused row at index 3 is left
                ' where it is.
                If PrintRulesGridView.GetFocusedDataSourceRowIndex() < PrintRulesGridView.RowCount - 1 Then
                    Dim focusedRow As DataRow = PrintRulesGridView.GetFocusedDataRow()

                    ' Get the adjacent row, located right after the focused row.
                    PrintRulesGridView.MoveNext()
                    ' After MoveNext, focus stays on the lower row, which ends up holding the
                    ' moved rule.
                    Dim nextRow As DataRow = PrintRulesGridView.GetFocusedDataRow()

                    ' Swap the datasource rows and columns' values.
                    Dim __In As String = focusedRow.Item("RuleName")
                    Dim __Num_Doc As String = focusedRow.Item("NUM_DOC")

                    Dim __Out As String = nextRow.Item("RuleName")
                    Dim __Num_Doc_prev As String = nextRow.Item("NUM_DOC")
                    ' As above: the rule moved down takes the larger of the two priorities.
                    If CInt(focusedRow.Item("Prioridad")) > CInt(nextRow.Item("Prioridad")) Then
                        Dim __Prioridad As Object = focusedRow.Item("Prioridad")
                        focusedRow.Item("Prioridad") = nextRow.Item("Prioridad")
                        nextRow.Item("Prioridad") = __Prioridad
                    End If
                    focusedRow.BeginEdit()
                    focusedRow.Item("RuleName") = __Out
                    focusedRow.Item("NUM_DOC") = __Num_Doc_prev
                    focusedRow.EndEdit()
                    nextRow.BeginEdit()
                    nextRow.Item("RuleName") = __In
                    nextRow.Item("NUM_DOC") = __Num_Doc
                    nextRow.EndEdit()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("UpSimpleButton_Click: {0}",
                                          ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        GuardarPrioridad()
    End Sub

    ''' <summary>
    ''' Each rule is reloaded by NUM_DOC and only its Prioridad is replaced before saving, so other
    ''' fields keep their stored values. A Save result of 0 counts as a failed row, and any such row
    ''' gives the partial-failure message. The form closes after either message. An exception stops
    ''' the loop instead, so rows saved before it stay written and the form stays open.
    ''' </summary>
    Public Sub GuardarPrioridad()
        Try

            Dim oPrintRule = New CLS_RuleInfo()
            Dim oPrintRuleService = New CLS_PrintRuleBAL()
            Dim cont As Integer = 0
            For Each fila As DataRow In dtReglas.Rows
                oPrintRule = oPrintRuleService.GetPrintRule(CInt(fila("NUM_DOC")))
                oPrintRule.Prioridad = CInt(fila("Prioridad"))
                Dim iResult As Integer = oPrintRuleService.Save(oPrintRule)
                If iResult = 0 Then
                    cont = cont + 1
                End If
            Next
            If cont = 0 Then
                MessageBox.Show("Los datos se guardaron correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Algunos datos no se guardaron correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Close()

        Catch ex As Exception
            MessageBox.Show("Error en GuardarPrioridad: " & ex.Message)
        End Try
    End Sub

End Class
