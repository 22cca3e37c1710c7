' Manages print rules: each rule has a name, a print template, a copy count, a printer and a list
' of field/value conditions. On load, InitData fills the rules grid, the installed printer list
' and the template lookup, binds an in-memory FIELDS table to the conditions grid and lists the
' field paths that can be picked. New or Edit sets m_RuleInfo and shows the editing panel,
' double-clicking a field path adds a condition row, and Save copies the controls and grid rows
' into m_RuleInfo, persists it through CLS_PrintRuleBAL, then clears the panel and reloads the
' grid. Delete removes the focused rule by its id through the eBook document layer.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraBars
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA.Presentation.Office.GridFunctions
Imports LORVAVEX.MINETRA.Presentation.Office.Reporting
Imports LORVAVEX.MINETRA.Presentation.WinMessageBox

Imports LORVAVEX.Framework.SDK.Properties
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Facturacion.ENTIDADES
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Facturacion.DCADENAS
Imports LORVAVEX.MINETRA.Facturacion.DFECHAS

Public Class xFEC700010

    ''' <summary>
    ''' Re-entry guard: the New, Create Template, Delete and Edit handlers set it to False while
    ''' they work and restore it in Finally, so a second click during that time is ignored; Save and
    ''' the double-click handlers do not check it.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Rule being edited; it stays Nothing until New or Edit assigns it, and Save writes the
    ''' control values into whatever object it holds.
    ''' </summary>
    Private m_RuleInfo As CLS_RuleInfo

    Private Sub xFEC700010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' InitData has to run before the other handlers, because it creates the FIELDS table that
        ' they read from FieldsGridControl.DataSource.
        InitData()
    End Sub

    Private Sub xFEC700010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub bbtnNuevo_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick

        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                ' A fresh CLS_RuleInfo replaces any rule that Edit loaded earlier; the inputs and
                ' condition rows are not reset here.
                m_RuleInfo = New CLS_RuleInfo()
                HorizontalSplitterControl.Visible = True
                NewRuleGroupControl.Visible = True
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub btnGuardar_Click(sender As System.Object, e As System.EventArgs) Handles btnGuardar.Click
        Try
            Dim tDatos As DataTable
            Dim ruleField As CLS_RuleInfo.CLS_RuleFieldsInfo
            ' ValidaDatos requires a name, a selected printer and at least one condition row, and
            ' it has already shown the warning when it returns False.
            If (ValidaDatos()) Then

                Dim bizPrintRule = New CLS_PrintRuleBAL()
                'grabando la info en el CLS_RuleInfo
                m_RuleInfo.Nombre = txtNombre.Text()
                m_RuleInfo.TemplateName = lupePlantilla.Text
                ' EditValue holds the selected template's NUM_DOC (the lookup's ValueMember),
                ' while Text holds its TemplateName display value.
                m_RuleInfo.TemplateId = Me.lupePlantilla.EditValue
                m_RuleInfo.Copias = spinCopias.Value
                m_RuleInfo.PrinterName = cmbPrinterList.Text

                'obteniendo datos del grid
                tDatos = FieldsGridControl.DataSource
                ' Rules is emptied and rebuilt from the grid, so conditions deleted from the grid
                ' do not survive in an edited rule.
                m_RuleInfo.Rules.Clear()
                If Not tDatos Is Nothing AndAlso tDatos.Rows.Count > 0 Then
                    For Each localRow As DataRow In tDatos.Rows
                        ruleField = New CLS_RuleInfo.CLS_RuleFieldsInfo()
                        ruleField.RuleFieldName = localRow("RuleFieldName")
                        ' ToString turns an empty DBNull cell into an empty string, so a condition
                        ' whose value was never typed is saved with "" as its value.
                        ruleField.RuleFieldValue = localRow("RuleFieldValue").ToString()
                        m_RuleInfo.Rules.Add(ruleField)
                    Next
                End If

                bizPrintRule.Save(m_RuleInfo)

                MessageBox.Show("Regla guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Clearing empties the condition table and hides the panel before the rules grid
                ' is reloaded to show the saved rule.
                ClearControls()

                GetPrintRulesDataSource()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("btnGuardar_Click: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Adds a condition row with only RuleFieldName set; ID and RuleFieldValue stay empty until the
    ''' user edits the grid. The same path can be added more than once, and with no selected item
    ''' the ToString call fails and the catch shows the message.
    ''' </summary>
    Private Sub lstFields_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lstFields.DoubleClick
        Try
            Dim dtFields As DataTable
            Dim dr As DataRow = Nothing

            ' This relies on the grid being bound directly to the FIELDS DataTable created in
            ' InitData.
            dtFields = FieldsGridControl.DataSource

            dr = dtFields.NewRow

            dr("RuleFieldName") = Me.lstFields.SelectedItem.ToString

            dtFields.Rows.Add(dr)

        Catch ex As Exception
            MessageBox.Show("lstFields_DoubleClick" & ex.Message)
        End Try
    End Sub

    Private Sub btnCancelar_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelar.Click
        ClearControls()
    End Sub

    Private Sub CreateTemplateSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles CreateTemplateSimpleButton.Click
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' After the print-formats screen returns, the template list is reloaded so that
                ' newly created templates show up in the lookup.
                MOD_General.PerformFormatosDeImpresion(Nothing)
                GetPrintTemplateList()
            Catch ex As Exception
                MessageBox.Show(String.Format("CreateTemplateSimpleButton_Click: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnBorrar_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnBorrar.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The three nested checks need a bound grid, at least one row and a focused row
                ' before the confirmation is shown; if any check fails, the click does nothing.
                If Not (PrintRulesGridControl.DataSource Is Nothing) Then
                    If (PrintRulesGridView.RowCount > 0) Then
                        If Not (PrintRulesGridView.GetFocusedRow() Is Nothing) Then
                            If MessageBox.Show("¿Desea eliminar permanente la regla de impresión seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                                ' The rule id comes from the GridColumnId1 cell of the focused
                                ' row.
                                Dim localId As Integer = PrintRulesGridView.GetFocusedRowCellValue(Me.GridColumnId1)

                                ' Deletion goes through the generic eBook document layer rather
                                ' than CLS_PrintRuleBAL: the book "eFact_PrintRules" is loaded and
                                ' the rule id is used as its document number.
                                Dim book As CLS_BookInfo = New CLS_Book().GetBook("eFact_PrintRules")
                                Dim bookDoc As CLS_Book_Document = New CLS_Book_Document(book)

                                bookDoc.SetNumDocto(localId)
                                bookDoc.Delete()

                                MessageBox.Show("Plantilla borrada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                GetPrintRulesDataSource()
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnBorrar_ItemClick: {0}", ex.Message))
            Finally

                bEnableEvents = True
                Me.Cursor = Cursors.Default

            End Try
        End If

    End Sub

    Private Sub EditBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditBarLargeButtonItem.ItemClick
        If (bEnableEvents) Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim localId As Integer
                Dim oRuleBO As CLS_PrintRuleBAL
                Dim oRuleInfo As CLS_RuleInfo

                ' Clearing first empties the condition table, so rows from a previous edit do not
                ' mix with the conditions of the rule being loaded.
                ClearControls()

                If Not (PrintRulesGridControl.DataSource Is Nothing) Then
                    If (PrintRulesGridView.RowCount > 0) Then
                        If Not (PrintRulesGridView.GetFocusedRow() Is Nothing) Then

                            localId = PrintRulesGridView.GetFocusedRowCellValue(Me.GridColumnId1)

                            oRuleBO = New CLS_PrintRuleBAL()
                            m_RuleInfo = oRuleBO.GetPrintRule(localId)

                            ' A rule counts as found only when it is not Nothing and its Id is
                            ' greater than 0; otherwise a not-found message is shown and the panel
                            ' stays hidden.
                            If (Not m_RuleInfo Is Nothing AndAlso m_RuleInfo.Id > 0) Then
                                With m_RuleInfo
                                    Me.txtNombre.Text = .Nombre
                                    ' The stored template id is assigned as a Decimal to the
                                    ' lookup, whose value member is NUM_DOC.
                                    Me.lupePlantilla.EditValue = Convert.ToDecimal(.TemplateId)
                                    Me.spinCopias.Value = .Copias
                                    ' IndexOf returns -1 for a printer that is no longer
                                    ' installed, which leaves no selection, so ValidaDatos will
                                    ' ask for a printer on save.
                                    Me.cmbPrinterList.SelectedIndex = Me.cmbPrinterList.Properties.Items.IndexOf(.PrinterName)

                                    If Not .Rules Is Nothing AndAlso .Rules.Count > 0 Then
                                        For Each ruleField As CLS_RuleInfo.CLS_RuleFieldsInfo In .Rules

                                            ' The view exposes the bound data as a DataView, and
                                            ' its Table is the same FIELDS table. Indexes 1 and 2
                                            ' are RuleFieldName and RuleFieldValue because of the
                                            ' column order set in InitData; the ID column stays
                                            ' empty.
                                            Dim FieldsDataTable As DataTable = CType(Me.FieldsGridView.DataSource, DataView).Table
                                            Dim oNewRow As DataRow = FieldsDataTable.NewRow()
                                            oNewRow(1) = ruleField.RuleFieldName
                                            oNewRow(2) = ruleField.RuleFieldValue
                                            FieldsDataTable.Rows.Add(oNewRow)
                                        Next
                                    End If

                                    HorizontalSplitterControl.Visible = True
                                    NewRuleGroupControl.Visible = True

                                End With
                            Else
                                MessageBox.Show("No fue posible encontrar la configuración de la regla seleccionada.")
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PrintRulesGridControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles PrintRulesGridControl.DoubleClick
        ' Double-clicking a rule reuses the Edit toolbar handler, including its re-entry guard.
        Me.EditBarLargeButtonItem.PerformClick()
    End Sub

    Private Sub BarLargeButtonItemSalida_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemSalida.ItemClick
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        Process.Start("")
    End Sub

#Region "Methods"

    ''' <summary>
    ''' ClearControls runs while the conditions grid may still be unbound, which its null check
    ''' allows; the FIELDS table is bound later in this method.
    ''' </summary>
    Private Sub InitData()
        Try
            ClearControls()

            GetPrintRulesDataSource()

            With cmbPrinterList.Properties.Items
                ' BeginUpdate and EndUpdate sit in Try/Finally so the list repaints once and the
                ' update lock is released even if enumerating the printers fails.
                .BeginUpdate()
                Try
                    For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        cmbPrinterList.Properties.Items.Add(strPrinter.Trim)
                    Next
                Finally
                    .EndUpdate()
                End Try
            End With
            ' No printer is preselected, so the user has to choose one before ValidaDatos passes.
            cmbPrinterList.SelectedIndex = -1

            GetPrintTemplateList()

            ' The column order ID, RuleFieldName, RuleFieldValue is fixed because Edit writes rows
            ' by position (indexes 1 and 2), while Save and the double-click handler use the
            ' column names.
            Dim dtDt As New DataTable("FIELDS")
            dtDt.Columns.Add(New DataColumn("ID", GetType(Integer)))
            dtDt.Columns.Add(New DataColumn("RuleFieldName", GetType(String)))
            dtDt.Columns.Add(New DataColumn("RuleFieldValue", GetType(String)))

            FieldsGridControl.DataSource = dtDt

            GetFieldsList()

        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the inputs to their defaults (one copy, no template, no printer). DataTable.Clear
    ''' removes only the rows, so the FIELDS columns and the grid binding remain.
    ''' </summary>
    Private Sub ClearControls()

        Try
            txtNombre.Text = ""
            lupePlantilla.EditValue = Nothing
            spinCopias.Value = 1
            cmbPrinterList.SelectedIndex = -1

            Dim dtDt As DataTable = FieldsGridControl.DataSource
            If Not (dtDt Is Nothing) Then
                If dtDt.Rows.Count > 0 Then
                    dtDt.Clear()
                End If
            End If

            NewRuleGroupControl.Visible = False
            HorizontalSplitterControl.Visible = False

            ' Processes pending window messages so the hidden panel is repainted before the caller
            ' goes on.
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("ClearControls: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Builds pickable paths in the form Table.Column from a sample report data set, requested for
    ''' an empty CLS_ComprobanteInfo and the first configured series. For example, a column X in
    ''' table CFD is listed as CFD.X. Items are added without clearing the list, and InitData is the
    ''' only caller.
    ''' </summary>
    Private Sub GetFieldsList()
        Try

            Dim Series As List(Of CLS_SerieInfo) = New CLS_SerieBAL().GetSeries()

            If (Series IsNot Nothing AndAlso Series.Count > 0) Then

                Dim sdsCFD As DataSet
                Dim cfdBox = New CLS_ComprobanteBAL()
                Dim cfdInfo = New CLS_ComprobanteInfo()

                sdsCFD = cfdBox.GetReportDataSource(cfdInfo, Series(0))

                Dim tbl As DataTable
                Dim tblColumn As DataColumn
                Dim PathString As String

                ' Only the CFD and Book_Header tables supply paths; other tables in the data set
                ' are ignored.
                If (sdsCFD IsNot Nothing AndAlso sdsCFD.Tables.Count > 0) Then
                    tbl = sdsCFD.Tables("CFD")
                    For Each tblColumn In tbl.Columns
                        PathString = String.Format("{0}.{1}", _
                                                   tbl.TableName, _
                                                   tblColumn.ColumnName)
                        lstFields.Items.Add(PathString)
                    Next

                    tbl = sdsCFD.Tables("Book_Header")
                    For Each headerColumn As DataColumn In tbl.Columns
                        PathString = String.Format("{0}.{1}", _
                                                   "Book_Header", _
                                                   headerColumn.ColumnName)
                        lstFields.Items.Add(PathString)
                    Next
                End If
            Else
                ' Without any series the field list stays empty, so no conditions can be added and
                ' every Save fails validation.
                XtraMessageBox.Show("No existe ninguna serie configurada. Favor de ir a la configuracion del Menu Principal", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MessageBox.Show("GetFieldsList" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The checks run in order, and the first failure shows a warning, focuses the control where
    ''' there is one and returns False. The row count includes condition rows whose value is still
    ''' empty.
    ''' </summary>
    Private Function ValidaDatos() As Boolean
        ValidaDatos = False
        Try
            If (txtNombre.Text.Trim() = String.Empty) Then
                MessageBox.Show("Ingrese nombre para [Regla de Impresión]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtNombre.Focus()
                Return False
            End If

            If (cmbPrinterList.SelectedIndex < 0) Then
                MessageBox.Show("Seleccione Impresora", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cmbPrinterList.Focus()
                Return False
            End If

            If (CType(FieldsGridControl.DataSource, DataTable).Rows.Count <= 0) Then
                MessageBox.Show("Seleccione por lo menos un campo para condición.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
        ' Reached only after an exception, and it returns the False assigned at the start.
        Return ValidaDatos
    End Function

    Private Sub GetPrintRulesDataSource()
        Try
            Dim dtTable As DataTable
            ' The whole rules table is fetched again and rebound; Save and Delete both call this
            ' to refresh the grid.
            dtTable = New CLS_PrintRuleBAL().GetPrintRulesTable()

            PrintRulesGridControl.DataSource = dtTable

        Catch ex As Exception
            MessageBox.Show(String.Format("GetPrintRulesDataSource: {0}", ex.Message))
        End Try
    End Sub

    Private Sub GetPrintTemplateList()
        Try
            Dim dtTable As DataTable
            dtTable = New CLS_PrintTemplateBAL().GetPrintTemplatesTable()

            ' TemplateName is shown to the user and NUM_DOC is the value; Save stores them as
            ' TemplateName and TemplateId.
            lupePlantilla.Properties.DataSource = dtTable
            lupePlantilla.Properties.NullText = "Seleccione Plantilla de Impresion"
            lupePlantilla.Properties.DisplayMember = "TemplateName"
            lupePlantilla.Properties.ValueMember = "NUM_DOC"
        Catch ex As Exception
            MessageBox.Show(String.Format("GetPrintTemplateList: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
