' Provides the editor for a print rule: a name, a print template, a copy count, a target printer
' and an ordered list of field conditions that are stored through CLS_PrintRuleBAL. On load the
' form fills the printer, template and field lists and builds an empty in-memory grid table. If a
' caller assigned Ruler_Info beforehand, that rule's values and conditions are copied into the
' controls; otherwise a new rule object is created. The user builds conditions by double-clicking
' available fields, edits their values in the grid, and reorders them with the up and down
' buttons. Saving validates the controls, rebuilds the rule's condition list from the grid rows in
' their current order, and closes the form.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Data.DataTableExtensions
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Public Class xFEC830010
    ''' <summary>
    ''' Rule being edited; it is created on load when none was assigned, and Save writes into this
    ''' same instance.
    ''' </summary>
    Private m_RuleInfo As CLS_RuleInfo
    ''' <summary>
    ''' Must be set before the form loads for an existing rule to be shown, because Load decides
    ''' between editing and creating only once.
    ''' </summary>
    Public Property Ruler_Info() As CLS_RuleInfo
        Get
            Return Me.m_RuleInfo
        End Get
        Set(ByVal value As CLS_RuleInfo)
            Me.m_RuleInfo = value
        End Set
    End Property
    Private Sub xFEC710010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = MyBase.Name
            ' InitData has to run first so the fields table is bound before LoadInformation adds
            ' rows to it.
            Call InitData()
            If Me.m_RuleInfo IsNot Nothing Then
                LoadInformation()
            Else
                Me.m_RuleInfo = New CLS_RuleInfo
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC710010_Load: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        ' Moving focus off the grid and processing pending messages lets a cell editor that is
        ' still open post its value before the grid table is read below.
        txtNombre.Focus()
        System.Windows.Forms.Application.DoEvents()
        Try
            ' ValidaDatos throws rather than returning False, so a failed check goes straight to
            ' the Catch below and its message is shown.
            If Not ValidaDatos() Then Return
            Dim oBal As New CLS_PrintRuleBAL
            With Me.m_RuleInfo
                .Nombre = txtNombre.Text
                .TemplateName = lupePlantilla.Text
                ' The lookup's EditValue is the NUM_DOC of the chosen template, and the displayed
                ' TemplateName is stored beside it.
                .TemplateId = CInt(lupePlantilla.EditValue)
                .Copias = CInt(spinCopias.Value)
                .PrinterName = cmbPrinterList.Text

                Dim oFieldsTable As DataTable = CType(FieldsGridControl.DataSource, DataTable)
                ' Conditions are rebuilt from scratch each save, so rows deleted or reordered in
                ' the grid replace the previous list exactly, in grid order.
                .Rules.Clear()
                If oFieldsTable IsNot Nothing Then
                    If oFieldsTable.Rows.Count > 0 Then
                        Dim oInfo As CLS_RuleInfo.CLS_RuleFieldsInfo
                        For Each oRow As DataRow In oFieldsTable.Rows
                            oInfo = New CLS_RuleInfo.CLS_RuleFieldsInfo
                            ' ToString turns an empty value cell (DBNull) into an empty string,
                            ' while the field name is read with CStr.
                            oInfo.RuleFieldName = CStr(oRow("RuleFieldName"))
                            oInfo.RuleFieldValue = oRow("RuleFieldValue").ToString
                            Me.m_RuleInfo.Rules.Add(oInfo)
                        Next
                    End If
                End If
            End With
            oBal.Save(Me.m_RuleInfo)
            MessageBox.Show("Regla guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a condition row naming the selected field with an empty value. Nothing stops the
    ''' same field from being added twice, and with no item selected the resulting exception is only
    ''' shown in a message.
    ''' </summary>
    Private Sub lstFields_DoubleClick(sender As Object, e As EventArgs) Handles lstFields.DoubleClick
        Try
            Dim oTable As DataTable = CType(FieldsGridControl.DataSource, DataTable)
            Dim oRow As DataRow = oTable.NewRow()
            oRow("RuleFieldName") = lstFields.SelectedItem.ToString
            oTable.Rows.Add(oRow)
        Catch ex As Exception
            MessageBox.Show("lstFields_DoubleClick" & ex.Message)
        End Try
    End Sub

    Private Sub CreateTemplateSimpleButton_Click(sender As Object, e As EventArgs) Handles CreateTemplateSimpleButton.Click
        ' Guard flag keeps a second click from opening another template dialog while one is open.
        If Not Me.bEnableEvents Then Return
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' With no parent the template form is shown modally, so the template list below is
            ' reloaded only after it closes and picks up any template just created.
            PerformFormatosDeImpresion(Nothing)
            GetPrintTemplateList()
        Catch ex As Exception
            MessageBox.Show(String.Format("CreateTemplateSimpleButton_Click: {0}", ex.Message))
        Finally
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub CancelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        ' Only resets the controls; the form stays open and the rule object keeps whatever values
        ' it already had.
        ClearControls()
    End Sub

    Private Sub btnEliminar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btnEliminar.ItemClick
        FieldsGridView.DeleteSelectedRows()
    End Sub

    Private Sub InitData()
        Try
            ' On first load the grid has no data source yet, so ClearControls skips the table and
            ' only resets the editors.
            ClearControls()
            NewRuleGroupControl.Visible = True
            'Cargar las impresoras instaladas en el equipo del usuario
            With cmbPrinterList.Properties.Items
                .BeginUpdate()
                Try
                    ' Lists the printers installed on this machine; a printer name saved on
                    ' another machine may not appear here.
                    For Each oPrinterName As String In Drawing.Printing.PrinterSettings.InstalledPrinters
                        cmbPrinterList.Properties.Items.Add(oPrinterName.Trim)
                    Next
                Finally
                    .EndUpdate()
                End Try
            End With
            cmbPrinterList.SelectedIndex = -1

            'Cargar las Plantillas
            GetPrintTemplateList()

            'Cargar los Datos de la Matriz de Edición de Campos
            Dim oFieldsTable As New DataTable("FIELDS")
            ' Column order matters: LoadInformation writes conditions by position, index 1 for the
            ' field name and 2 for its value.
            oFieldsTable.Columns.Add(New DataColumn("ID", GetType(Integer)))
            oFieldsTable.Columns.Add(New DataColumn("RuleFieldName", GetType(String)))
            oFieldsTable.Columns.Add(New DataColumn("RuleFieldValue", GetType(String)))
            FieldsGridControl.DataSource = oFieldsTable

            'Cargar la lista de Campos
            GetFieldsList()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
    Private Sub LoadInformation()
        With Me.m_RuleInfo
            txtNombre.Text = .Nombre
            ' Selects the template whose NUM_DOC matches the stored TemplateId.
            lupePlantilla.EditValue = Convert.ToDecimal(.TemplateId)
            spinCopias.Value = CDec(.Copias)
            cmbPrinterList.SelectedItem = .PrinterName

            If .Rules IsNot Nothing Then
                If .Rules.Count > 0 Then
                    For Each oRuleFieldInfo As CLS_RuleInfo.CLS_RuleFieldsInfo In .Rules
                        ' Each stored condition becomes one grid row in the stored order, so a
                        ' rule saved and reopened shows its conditions in the same sequence.
                        Dim dtFields As DataTable = CType(FieldsGridView.DataSource, DataView).Table
                        Dim Campos As DataRow = dtFields.NewRow
                        Campos(1) = oRuleFieldInfo.RuleFieldName
                        Campos(2) = oRuleFieldInfo.RuleFieldValue
                        dtFields.Rows.Add(Campos)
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
            ' A fresh rule defaults to one copy.
            spinCopias.Value = 1
            cmbPrinterList.SelectedIndex = -1
            Dim oFieldsTable As DataTable = CType(FieldsGridControl.DataSource, DataTable)
            If oFieldsTable IsNot Nothing Then
                If oFieldsTable.Rows.Count > 0 Then
                    oFieldsTable.Clear()
                End If
            End If
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("ClearControls: {0}", ex.Message))
        End Try

    End Sub

    Private Sub GetFieldsList()
        Try
            Dim BalSerie As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            ' Any configured series is enough here; only the first one is used to fetch a report
            ' data source whose column layout supplies the field names.
            Dim SerieList As List(Of CLS_SerieInfo) = BalSerie.GetSeries
            If SerieList IsNot Nothing AndAlso SerieList.Count > 0 Then
                Dim ComprobanteBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                ' An empty comprobante is passed because only the tables' columns are read, not
                ' their rows.
                Dim ComprobanteInfo As New CLS_ComprobanteInfo

                Dim faDataset As DataSet = ComprobanteBal.GetReportDataSource(ComprobanteInfo, SerieList(0))
                If faDataset IsNot Nothing Then
                    If faDataset.Tables.Count > 0 Then
                        Dim faTable As DataTable = faDataset.Tables("CFD")
                        Dim wordwrap As String
                        For Each oColumn As DataColumn In faTable.Columns
                            ' Entries take the form Table.Column, for example a column Folio in
                            ' table CFD is listed as CFD.Folio; these strings are what a
                            ' condition's RuleFieldName holds.
                            wordwrap = String.Format("{0}.{1}", faTable.TableName, oColumn.ColumnName)
                            Me.lstFields.Items.Add(wordwrap)
                        Next
                        faTable = faDataset.Tables("Book_Header")
                        For Each oColumn As DataColumn In faTable.Columns
                            wordwrap = String.Format("{0}.{1}", "Book_Header", oColumn.ColumnName)
                            Me.lstFields.Items.Add(wordwrap)
                        Next
                    End If
                End If
            Else
                ' Without a series the field list stays empty, so no condition can be added until
                ' one is configured.
                XtraMessageBox.Show("No existe ninguna serie configurada. Favor de ir a la configuracion General en el Menu Principal", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("GetFieldsList" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order (name, template, printer, at least one condition) and stop at
    ''' the first failure after focusing the offending control. The function never returns False;
    ''' every failure ends in an exception carrying the message for the caller to show.
    ''' </summary>
    Private Function ValidaDatos() As Boolean
        Try
            If String.IsNullOrEmpty(txtNombre.Text) Then
                txtNombre.Focus()
                Throw New Exception("Ingrese un nombre para [Regla de Impresión]")
            End If
            ' Rejects both an empty selection and a displayed placeholder text.
            If lupePlantilla.EditValue = Nothing OrElse lupePlantilla.Text = "[Seleccione un formato]" Then
                lupePlantilla.Focus()
                Throw New Exception("Seleccione un formato de impresion")
            End If
            If cmbPrinterList.SelectedIndex < 0 Then
                cmbPrinterList.Focus()
                Throw New Exception("Seleccione una impresora...")
            End If
            Dim dt As DataTable = CType(FieldsGridControl.DataSource, DataTable)
            If dt.Rows.Count <= 0 Then
                FieldsGridControl.Focus()
                Throw New Exception("Seleccione por lo menos un campo para condición")
            End If
            Return True
        Catch ex As Exception
            ' Rethrown with the same message so SaveBarButtonItem_ItemClick can show it to the
            ' user.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub GetPrintTemplateList()
        Try
            Dim Bal As New CLS_PrintTemplateBAL
            Dim PrintTemplateDT As DataTable = Bal.GetPrintTemplatesTable()
            ' Display and value members fix what Save reads: Text gives the TemplateName and
            ' EditValue gives the NUM_DOC stored as TemplateId.
            lupePlantilla.Properties.DataSource = PrintTemplateDT
            lupePlantilla.Properties.NullText = "Seleccione Plantilla de Impresion"
            lupePlantilla.Properties.DisplayMember = "TemplateName"
            lupePlantilla.Properties.ValueMember = "NUM_DOC"
        Catch ex As Exception
            MessageBox.Show(String.Format("GetPrintTemplateList: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' With a parent the template form opens as a non-modal MDI child; with Nothing it blocks as a
    ''' modal dialog.
    ''' </summary>
    Public Sub PerformFormatosDeImpresion(Parent As Form)
        Dim oForm As New xFEC710011
        If Parent IsNot Nothing Then
            oForm.MdiParent = Parent
            oForm.Show()
        Else
            oForm.ShowDialog()
        End If
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Moves the focused condition one place up by swapping its name and value with the row
            ' above; the first row (index 0) cannot move. Example: rows A at 0 and B at 1 with B
            ' focused; MovePrev focuses row 0, then row 0 takes B's contents and row 1 takes A's,
            ' so focus stays on the moved entry.
            If FieldsGridView.GetFocusedRow IsNot Nothing AndAlso FieldsGridView.GetFocusedDataSourceRowIndex > 0 Then
                Dim rowSelected As DataRow = FieldsGridView.GetFocusedDataRow
                FieldsGridView.MovePrev()
                Dim rowDestino As DataRow = FieldsGridView.GetFocusedDataRow
                Dim field1 As String = CStr(rowSelected("RuleFieldName"))
                Dim value1 As Object = ""
                ' An empty value cell is carried over as an empty string, so after a swap neither
                ' row keeps DBNull.
                If Not IsDBNull(rowSelected("RuleFieldValue")) Then
                    value1 = rowSelected("RuleFieldValue").ToString
                End If
                Dim field2 As String = CStr(rowDestino("RuleFieldName"))
                Dim value2 As String = ""
                If Not IsDBNull(rowDestino("RuleFieldValue")) Then
                    value2 = rowDestino("RuleFieldValue").ToString
                End If
                rowSelected.BeginEdit()
                rowSelected("RuleFieldName") = field2
                rowSelected("RuleFieldValue") = value2
                rowSelected.EndEdit()

                rowDestino.BeginEdit()
                rowDestino("RuleFieldName") = field1
                rowDestino("RuleFieldValue") = value1
                rowDestino.EndEdit()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("UpSimpleButton_Click: {0}", ex.Message))
        Finally
            MyBase.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Mirror of the up button: the last row, whose index is RowCount - 1, cannot move
            ' down. MoveNext shifts focus to the lower row before the swap, so focus follows the
            ' moved entry.
            If FieldsGridView.GetFocusedRow IsNot Nothing AndAlso FieldsGridView.GetFocusedDataSourceRowIndex < FieldsGridView.RowCount - 1 Then
                Dim rowSelected As DataRow = FieldsGridView.GetFocusedDataRow
                FieldsGridView.MoveNext()
                Dim rowDestino As DataRow = FieldsGridView.GetFocusedDataRow
                Dim field1 As String = CStr(rowSelected("RuleFieldName"))
                Dim value1 As Object = ""
                If Not IsDBNull(rowSelected("RuleFieldValue")) Then
                    value1 = rowSelected("RuleFieldValue").ToString
                End If
                Dim field2 As String = CStr(rowDestino("RuleFieldName"))
                Dim value2 As String = ""
                If Not IsDBNull(rowDestino("RuleFieldValue")) Then
                    value2 = rowDestino("RuleFieldValue").ToString
                End If
                rowSelected.BeginEdit()
                rowSelected("RuleFieldName") = field2
                rowSelected("RuleFieldValue") = value2
                rowSelected.EndEdit()

                rowDestino.BeginEdit()
                rowDestino("RuleFieldName") = field1
                rowDestino("RuleFieldValue") = value1
                rowDestino.EndEdit()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("DownSimpleButton_Click: {0}", ex.Message))
        Finally
            MyBase.SetProgramMessage("")
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
