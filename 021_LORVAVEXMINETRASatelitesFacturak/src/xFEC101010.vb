' Lets the user reorder print rules and save their priorities. On load, rules from
' CLS_PrintRuleBAL are copied into a local table that is bound to the grid. The up and down
' buttons swap the focused row's rule with a neighbouring row and adjust Prioridad where needed.
' Saving then writes each row's Prioridad back to the rule looked up by its NUM_DOC. That table is
' the only state shared by loading, moving and saving, so saving needs a completed load.
Imports DevExpress.XtraBars
Public Class xFEC101010

    ''' <summary>
    ''' GetPrintRulesDataSource fills this table and binds it to the grid, so the rows the move
    ''' buttons edit through the view belong to it. GuardarPrioridad walks it in table order, not
    ''' display order.
    ''' </summary>
    Dim dtReglas As DataTable

    Private Sub xFEC101010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GetPrintRulesDataSource()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub EstablecerOrdenXPrioridad()

        Me.PrioridadGridColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        Me.PrintRulesGridView.BeginSort()
        Me.PrintRulesGridView.EndSort()

    End Sub

    ''' <summary>
    ''' Copies NUM_DOC, RuleName and Prioridad into a new table. The columns are added without a
    ''' type, so all three hold strings, and later code converts them with CInt.
    ''' </summary>
    Private Sub GetPrintRulesDataSource()
        Try

            Dim Source As DataTable
            Dim DR As DataRow
            Dim Contador As Integer

            Dim PSBAL As New CLS_PrintRuleBAL

            Source = PSBAL.GetPrintRulesTable

            dtReglas = New DataTable

            dtReglas.Columns.Add("NUM_DOC")
            dtReglas.Columns.Add("RuleName")
            dtReglas.Columns.Add("Prioridad")

            Contador = 1
            For Each DR In Source.Rows

                ' A rule with no stored priority takes its 1-based position in the source. For
                ' example, a DBNull third row gets 3, which can equal another rule's stored value.
                Dim PrioridadTmp As Integer = 0
                If DR("Prioridad") Is DBNull.Value Then
                    PrioridadTmp = Contador
                Else
                    PrioridadTmp = DR("Prioridad")
                End If
                dtReglas.Rows.Add(DR("NUM_DOC"), DR("RuleName"), PrioridadTmp)

                Contador += 1
            Next

            ' Binding a new table replaces anything the grid showed before.
            Me.PrintRulesGridControl.DataSource = dtReglas


        Catch ex As Exception
            MessageBox.Show($"GetPrintRulesDataSource: {ex.Message}")
        End Try
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Index 0 is the top row, which has nothing above it to swap with. After MovePrev the
            ' row above is focused, and since the rules swap, the moved rule stays selected.
            If Me.PrintRulesGridView.GetFocusedRow IsNot Nothing AndAlso Me.PrintRulesGridView.GetFocusedDataSourceRowIndex > 0 Then

                Dim RowActual As DataRow = PrintRulesGridView.GetFocusedDataRow
                Me.PrintRulesGridView.MovePrev()
                Dim RowAnterior As DataRow = PrintRulesGridView.GetFocusedDataRow

                Dim L_RuleNameActual As String = RowActual("RuleName")
                Dim L_NumDocActual As String = RowActual("NUM_DOC")
                Dim L_RuleNameAnterior As String = RowAnterior("RuleName")
                Dim L_NumDocAnterior As String = RowAnterior("NUM_DOC")

                ' The rule name and id trade places; each row keeps its Prioridad unless the upper
                ' row holds the larger number, in which case the priorities trade too. The moved
                ' rule therefore takes the smaller of the two priorities, and saving writes
                ' that value to the rule found by NUM_DOC.
                If CInt(RowAnterior("Prioridad")) > CInt(RowActual("Prioridad")) Then
                    Dim L_PrioridadAnterior As Object = RowAnterior("Prioridad")
                    RowAnterior("Prioridad") = RowActual("Prioridad")
                    RowActual("Prioridad") = L_PrioridadAnterior
                End If
                RowActual.BeginEdit()
                RowActual("RuleName") = L_RuleNameAnterior
                RowActual("NUM_DOC") = L_NumDocAnterior
                RowActual.EndEdit()

                RowAnterior.BeginEdit()
                RowAnterior("RuleName") = L_RuleNameActual
                RowAnterior("NUM_DOC") = L_NumDocActual
                RowAnterior.EndEdit()

            End If
        Catch ex As Exception
            MessageBox.Show($"UpSimpleButton_Click: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Stops at the last row, where MoveNext has no row to go to. Focus ends on the row
            ' below, which now holds the moved rule.
            If Me.PrintRulesGridView.GetFocusedRow IsNot Nothing AndAlso Me.PrintRulesGridView.GetFocusedDataSourceRowIndex < Me.PrintRulesGridView.RowCount - 1 Then

                Dim RowActual As DataRow = PrintRulesGridView.GetFocusedDataRow
                Me.PrintRulesGridView.MoveNext()
                Dim RowAnterior As DataRow = PrintRulesGridView.GetFocusedDataRow

                Dim L_RuleNameActual As String = RowActual("RuleName")
                Dim L_NumDocActual As String = RowActual("NUM_DOC")
                Dim L_RuleNameAnterior As String = RowAnterior("RuleName")
                Dim L_NumDocAnterior As String = RowAnterior("NUM_DOC")

                ' Same swap as btnUp: the moved rule takes the larger of the two priorities.
                If CInt(RowActual("Prioridad")) > CInt(RowAnterior("Prioridad")) Then
                    Dim L_PrioridadActual As Object = RowActual("Prioridad")
                    RowActual("Prioridad") = RowAnterior("Prioridad")
                    RowAnterior("Prioridad") = L_PrioridadActual
                End If
                RowActual.BeginEdit()
                RowActual("RuleName") = L_RuleNameAnterior
                RowActual("NUM_DOC") = L_NumDocAnterior
                RowActual.EndEdit()

                RowAnterior.BeginEdit()
                RowAnterior("RuleName") = L_RuleNameActual
                RowAnterior("NUM_DOC") = L_NumDocActual
                RowAnterior.EndEdit()

            End If
        Catch ex As Exception
            MessageBox.Show($"UpSimpleButton_Click: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        GuardarPrioridad()
    End Sub

    Public Sub GuardarPrioridad()
        Try
            Dim rule As New CLS_RuleInfo
            Dim PSBAL As New CLS_PrintRuleBAL
            Dim i As Integer = 0

            For Each rc As DataRow In dtReglas.Rows
                ' NUM_DOC selects the stored rule, so after moves the priority written belongs to
                ' whichever rule now sits in that row.
                rule = PSBAL.GetPrintRule(CInt(rc("NUM_DOC")))
                rule.Prioridad = CInt(rc("Prioridad"))
                ' A Save result of 0 counts as a failure, and i counts failures, so any other
                ' result counts as saved.
                If PSBAL.Save(rule) = 0 Then
                    i += 1
                End If
            Next

            If i = 0 Then
                MessageBox.Show("Los datos se guardaron correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Algunos datos no se guardaron correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' The form closes after either message, and only an exception leaves it open.
            Me.Close()

        Catch ex As Exception
            MessageBox.Show("Error en GuardarPrioridad: " + ex.Message)
        End Try
    End Sub
End Class
