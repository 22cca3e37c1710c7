''' <summary>
''' A ribbon form for creating or editing a print rule: a name, a print template picked from a
''' lookup, a copy count, an installed printer, and an ordered list of condition fields with values.
''' On load it fills the printer combo and the template lookup, binds an empty FIELDS table to the
''' grid, and lists candidate field names taken from the columns of two report tables. If a rule was
''' assigned through Ruler_Info before loading, its values are copied into the controls; otherwise a
''' new rule object is created. Saving validates the input, copies the controls and grid rows back
''' into that same object, hands it to the print-rule business layer and closes the form.
''' </summary>
Public Class xFEC830010
    Inherits WinForms.eBookGeneralRibbonForm
    Private m_RuleInfo As BusinessLayer.CLS_RuleInfo
    ''' <summary>
    ''' Must be set before the form loads for the form to open in edit mode, because Load reads it
    ''' only once.
    ''' </summary>
    Public Property Ruler_Info As BusinessLayer.CLS_RuleInfo
        Get
            Return m_RuleInfo
        End Get
        Set(value As BusinessLayer.CLS_RuleInfo)
            m_RuleInfo = value
        End Set
    End Property


    ''' <summary>
    ''' InitData must run before LoadInformation, because LoadInformation adds rows to the FIELDS
    ''' table that InitData binds to the grid.
    ''' </summary>
    Private Sub xFEC710010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            InitData()
            ' Nothing here means a new rule, so an empty object is created for the save handler to
            ' fill.
            If Not m_RuleInfo Is Nothing Then
                LoadInformation()
            Else
                m_RuleInfo = New BusinessLayer.CLS_RuleInfo()
            End If
        Catch ex As Exception
            Dim s As String = String.Format("{0}: {1}", "xFEC710010_Load", ex.Message)
            MessageBox.Show(s)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        ' Moving focus to the name box and processing pending messages lets a value still being
        ' typed in another editor be posted before the values are read below.
        txtNombre.Focus()
        Application.DoEvents()
        Try
            ' ValidaDatos never returns False; a failed check throws, the Catch below shows its
            ' message, and nothing is saved.
            If ValidaDatos() = True Then
                Dim objRuleBAL As New BusinessLayer.CLS_PrintRuleBAL()
                Dim objRuleFieldInfo As BusinessLayer.CLS_RuleInfo.CLS_RuleFieldsInfo = Nothing
                m_RuleInfo.Nombre = txtNombre.Text
                m_RuleInfo.TemplateName = lupePlantilla.Text
                ' EditValue holds the lookup's value member, the NUM_DOC column set in
                ' GetPrintTemplateList.
                m_RuleInfo.TemplateId = CInt(lupePlantilla.EditValue)
                m_RuleInfo.Copias = Convert.ToInt32(spinCopias.Value)
                m_RuleInfo.PrinterName = cmbPrinterList.Text

                Dim dtFields As DataTable = DirectCast(FieldsGridControl.DataSource, DataTable)
                ' Rules is rebuilt from the grid on every save, so deleted or reordered grid rows
                ' replace the previous list, and the order of Rules follows the table's row order.
                m_RuleInfo.Rules.Clear()
                If Not dtFields Is Nothing Then
                    If dtFields.Rows.Count > 0 Then
                        For Each row As DataRow In dtFields.Rows
                            objRuleFieldInfo = New BusinessLayer.CLS_RuleInfo.CLS_RuleFieldsInfo
                            objRuleFieldInfo.RuleFieldName = row.Item("RuleFieldName")
                            objRuleFieldInfo.RuleFieldValue = row.Item("RuleFieldValue").ToString
                            m_RuleInfo.Rules.Add(objRuleFieldInfo)
                        Next
                    End If
                End If
                Dim result As Integer = objRuleBAL.Save(m_RuleInfo)
                MessageBox.Show("Regla guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Only reached after Save returns; an exception keeps the form open with its data
                ' intact.
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a row with only the field name, leaving ID and value DBNull; the same field can be
    ''' added more than once. With no item selected, the Catch shows the error and no row is added.
    ''' </summary>
    Private Sub lstFields_DoubleClick(sender As Object, e As EventArgs) Handles lstFields.DoubleClick
        Try
            Dim dtFields As DataTable = DirectCast(FieldsGridControl.DataSource, DataTable)
            Dim row As DataRow = dtFields.NewRow
            row("RuleFieldName") = lstFields.SelectedItem.ToString
            dtFields.Rows.Add(row)

        Catch ex As Exception
            MessageBox.Show("lstFields_DoubleClick" & ex.Message)
        End Try
    End Sub

    Private Sub CreateTemplateSimpleButton_Click(sender As Object, e As EventArgs) Handles CreateTemplateSimpleButton.Click
        ' The flag blocks re-entry while the template dialog is open and is restored in Finally,
        ' even if the dialog or the reload fails.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Try
                    ' Passing Nothing opens the template form modally, so the lookup reload runs
                    ' only after it closes and then lists any template created there.
                    PerformFormatosDeImpresion(Nothing)
                    GetPrintTemplateList()
                Catch exFunctional As Exception
                    Dim s As String = String.Format("{0}: {1}", "CreateTemplateSimpleButton_Click", exFunctional.Message)
                    MessageBox.Show(s)
                End Try
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the controls and grid rows but keeps the form open and leaves m_RuleInfo, including
    ''' its Rules, unchanged until the next save.
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        ClearControls()
    End Sub

    Private Sub btnEliminar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnEliminar.ItemClick
        ' Removes the rows from the bound table; Rules is updated only at the next save.
        FieldsGridView.DeleteSelectedRows()
    End Sub

#Region "Metodos"

    Private Sub InitData()
        Try
            ' Runs while the grid has no data source yet, so the DataTable cast yields Nothing and
            ' the row clearing is skipped.
            ClearControls()
            NewRuleGroupControl.Visible = True
            'Llena la lista de impresoras
            Dim items As DevExpress.XtraEditors.Controls.ComboBoxItemCollection = cmbPrinterList.Properties.Items
            items.BeginUpdate()
            Try
                For Each sPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                    cmbPrinterList.Properties.Items.Add(sPrinter.Trim)
                Next
            Finally
                items.EndUpdate()
            End Try
            ' No printer is preselected, so validation makes the user choose one.
            cmbPrinterList.SelectedIndex = -1

            GetPrintTemplateList()

            ' LoadInformation writes to this table by column position, 1 for RuleFieldName and 2
            ' for RuleFieldValue, so the column order here must not change.
            Dim fieldsTable As New DataTable("FIELDS")
            fieldsTable.Columns.Add(New DataColumn("ID", GetType(Integer)))
            fieldsTable.Columns.Add(New DataColumn("RuleFieldName", GetType(String)))
            fieldsTable.Columns.Add(New DataColumn("RuleFieldValue", GetType(String)))
            FieldsGridControl.DataSource = fieldsTable

            GetFieldsList()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub LoadInformation()
        With m_RuleInfo
            txtNombre.Text = .Nombre
            ' The template id is set as a Decimal, and the lookup matches it against the NUM_DOC
            ' column of the template table.
            lupePlantilla.EditValue = Convert.ToDecimal(.TemplateId)
            spinCopias.Value = .Copias
            ' The selection only takes effect if the saved name matches an installed printer's
            ' name; otherwise the combo keeps no selection and validation will ask for a printer.
            cmbPrinterList.SelectedItem = .PrinterName

            If Not .Rules Is Nothing Then
                If .Rules.Count > 0 Then
                    For Each info As BusinessLayer.CLS_RuleInfo.CLS_RuleFieldsInfo In .Rules
                        ' Reaches the same FIELDS table through the view's DataView rather than
                        ' through FieldsGridControl.DataSource.
                        Dim dtRules As DataTable = DirectCast(FieldsGridView.DataSource, DataView).Table
                        Dim rowTableRule As DataRow = dtRules.NewRow

                        rowTableRule(1) = info.RuleFieldName
                        rowTableRule(2) = info.RuleFieldValue
                        dtRules.Rows.Add(rowTableRule)
                    Next
                End If
            End If
            NewRuleGroupControl.Visible = True
        End With
    End Sub
    Private Sub ClearControls()
        Try

            txtNombre.Text = ""
            lupePlantilla.EditValue = Nothing
            ' One copy is the reset default.
            spinCopias.Value = 1
            cmbPrinterList.SelectedIndex = -1

            Dim dtFields As DataTable = DirectCast(FieldsGridControl.DataSource, DataTable)

            If Not dtFields Is Nothing Then
                If dtFields.Rows.Count > 0 Then
                    dtFields.Clear()
                End If
            End If

            Application.DoEvents()

        Catch exFunctional As Exception
            Dim str As String = String.Format("{0}: {1}", "ClearControls", exFunctional.Message)
            MessageBox.Show(str)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the candidate list with entries of the form "Table.Column". The list is built from the
    ''' report data source's schema, produced for an empty comprobante and the first configured
    ''' series. If the CFD or Book_Header table is absent, the loop throws and the Catch shows the
    ''' message.
    ''' </summary>
    Private Sub GetFieldsList()
        Try
            Dim busSeries As New Facturak.BusinessLayer.CLS_SerieBAL
            Dim lstSeries As List(Of BusinessLayer.CLS_SerieInfo)
            lstSeries = busSeries.GetSeries()
            If Not lstSeries Is Nothing AndAlso lstSeries.Count > 0 Then
                Dim busComprobantes As New Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim F As New BusinessLayer.CLS_ComprobanteInfo()
                ' Only the column layout of this data set is used, not its row data.
                Dim ds As DataSet = busComprobantes.GetReportDataSource(F, lstSeries(0))
                Dim dtDatosGenerales As DataTable
                Dim strTable As String

                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    dtDatosGenerales = ds.Tables("CFD")
                    For Each d As DataColumn In dtDatosGenerales.Columns
                        strTable = String.Format("{0}.{1}", dtDatosGenerales.TableName, d.ColumnName)
                        lstFields.Items.Add(strTable)
                    Next

                    dtDatosGenerales = ds.Tables("Book_Header")
                    For Each d As DataColumn In dtDatosGenerales.Columns
                        strTable = String.Format("{0}.{1}", "Book_Header", d.ColumnName)
                        lstFields.Items.Add(strTable)
                    Next

                End If
            Else
                ' With no series configured, the list stays empty, so no condition fields can be
                ' added by double-click.
                DevExpress.XtraEditors.XtraMessageBox.Show("No existe ninguna serie configurada. Favor de ir a la configuracion General en el Menu Principal", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show("GetFieldsList" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks in a fixed order (name, template, printer, at least one grid row) and focuses the
    ''' first failing control. It reports the failure by throwing an exception carrying that
    ''' control's message, which the Catch rethrows with the same text.
    ''' </summary>
    Private Function ValidaDatos() As Boolean
        Try
            If String.IsNullOrEmpty(txtNombre.Text) Then 'Nombre de la regla
                txtNombre.Focus()
                Throw New Exception("Ingrese un nombre para [Regla de Impresión]")
            ElseIf lupePlantilla.EditValue = Nothing OrElse lupePlantilla.Text = "[Seleccione un formato]" Then
                lupePlantilla.Focus()
                Throw New Exception("Seleccione un formato de impresion")
            ElseIf cmbPrinterList.SelectedIndex < 0 Then
                cmbPrinterList.Focus()
                Throw New Exception("Seleccione una impresora...")
            Else
                Dim dtFields As DataTable = DirectCast(FieldsGridControl.DataSource, DataTable)
                If dtFields.Rows.Count <= 0 Then
                    FieldsGridControl.Focus()
                    Throw New Exception("Seleccione por lo menos un campo para condición")
                End If
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Binds the template table to the lookup, showing TemplateName and storing NUM_DOC as
    ''' EditValue. NullText is what appears while EditValue is Nothing.
    ''' </summary>
    Private Sub GetPrintTemplateList()
        Try
            Dim objTemplateBAL As New BusinessLayer.CLS_PrintTemplateBAL
            Dim dtTemplateList As DataTable = objTemplateBAL.GetPrintTemplatesTable()
            lupePlantilla.Properties.DataSource = dtTemplateList
            lupePlantilla.Properties.NullText = "Seleccione Plantilla de Impresion"
            lupePlantilla.Properties.DisplayMember = "TemplateName"
            lupePlantilla.Properties.ValueMember = "NUM_DOC"

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}: {1}", "GetPrintTemplateList", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' With a parent form the template editor opens as a non-modal MDI child; with Nothing it opens
    ''' as a modal dialog.
    ''' </summary>
    Sub PerformFormatosDeImpresion(Parent As Form)
        Dim frmF = New xFEC710011
        If Not Parent Is Nothing Then
            frmF.MdiParent = Parent
            frmF.Show()
        Else
            frmF.ShowDialog()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Moves a field up by swapping the contents of the focused row and the row above, not by
    ''' moving DataRow objects. Focus follows the moved field. Example: rows A, B, C with focus on B
    ''' (index 1): after MovePrev, B's row receives A's values and A's row receives B's, giving B,
    ''' A, C with focus on index 0.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                If FieldsGridView.GetFocusedRow() IsNot Nothing Then
                    ' The first data-source row (index 0) has nothing above it, so nothing
                    ' happens.
                    If Not FieldsGridView.GetFocusedDataSourceRowIndex() <= 0 Then
                        Dim rowUp As DataRow = FieldsGridView.GetFocusedDataRow()
                        FieldsGridView.MovePrev()
                        Dim rowDown As DataRow = FieldsGridView.GetFocusedDataRow()

                        Dim _sFieldDown As String = rowUp("RuleFieldName")
                        ' A DBNull value is carried over as an empty string, so swapped rows never
                        ' hold DBNull values.
                        Dim _sValueDown As Object = ""
                        If Not IsDBNull(rowUp("RuleFieldValue")) Then
                            _sValueDown = rowUp("RuleFieldValue").ToString
                        End If
                        'Siguiente
                        Dim _sFieldUp As String = rowDown("RuleFieldName")
                        Dim _sValueUp As String = ""
                        If Not IsDBNull(rowDown("RuleFieldValue")) Then
                            _sValueUp = rowDown("RuleFieldValue").ToString
                        End If
                        'Intercambiando valores
                        rowUp.BeginEdit()
                        rowUp("RuleFieldName") = _sFieldUp
                        rowUp("RuleFieldValue") = _sValueUp
                        rowUp.EndEdit()
                        rowDown.BeginEdit()
                        rowDown("RuleFieldName") = _sFieldDown
                        rowDown("RuleFieldValue") = _sValueDown
                        rowDown.EndEdit()
                    End If
                End If
            Catch exFunctional As Exception
                MessageBox.Show(String.Format("{0}: {1}", "UpSimpleButton_Click", exFunctional.Message))
            End Try
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moves a field down by swapping contents with the next row, mirroring the up button. Example:
    ''' rows A, B, C with focus on B (index 1): the check 1 &gt;= 2 fails, MoveNext focuses C, and
    ''' the swap gives A, C, B with focus on index 2.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                If FieldsGridView.GetFocusedRow() IsNot Nothing Then
                    ' On the last row (index RowCount - 1) there is nothing below it, so nothing
                    ' happens.
                    If Not FieldsGridView.GetFocusedDataSourceRowIndex() >= FieldsGridView.RowCount - 1 Then
                        Dim rowUp As DataRow = FieldsGridView.GetFocusedDataRow()
                        FieldsGridView.MoveNext()
                        Dim rowDown As DataRow = FieldsGridView.GetFocusedDataRow()

                        Dim _sFieldDown As String = rowUp("RuleFieldName")
                        Dim _sValueDown As Object = ""
                        If Not IsDBNull(rowUp("RuleFieldValue")) Then
                            _sValueDown = rowUp("RuleFieldValue").ToString
                        End If
                        'Siguiente
                        Dim _sFieldUp As String = rowDown("RuleFieldName")
                        Dim _sValueUp As String = ""
                        If Not IsDBNull(rowDown("RuleFieldValue")) Then
                            _sValueUp = rowDown("RuleFieldValue").ToString
                        End If

                        'Intercambiando valores
                        rowUp.BeginEdit()
                        rowUp("RuleFieldName") = _sFieldUp
                        rowUp("RuleFieldValue") = _sValueUp
                        rowUp.EndEdit()
                        rowDown.BeginEdit()
                        rowDown("RuleFieldName") = _sFieldDown
                        rowDown("RuleFieldValue") = _sValueDown
                        rowDown.EndEdit()

                    End If
                End If

            Catch exFunctional As Exception
                MessageBox.Show(String.Format("{0}: {1}", "DownSimpleButton_Click", exFunctional.Message))
            End Try
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
