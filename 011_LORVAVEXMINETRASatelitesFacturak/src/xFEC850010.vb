' Edits an email-sending rule made of a name, a description, a mail template and a list of
' field/value conditions. On load, InitData clears the editors, binds an empty FIELDS table to the
' conditions grid, fills lstFields from report column names and binds the template lookup. If a
' rule was assigned through Ruler_Info before loading, its values are then copied into the
' controls; otherwise a new rule object is created. Double-clicking a field adds a condition row.
' Save validates the input, writes the controls back into the same rule object, takes its
' OperationType from the chosen template and saves it, closing the form when the save reports at
' least one record.
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC850010

    ''' <summary>
    ''' Must be assigned before the form loads: Load checks m_RuleInfo once to decide between
    ''' editing an existing rule and creating a new one.
    ''' </summary>
    Public Property Ruler_Info() As CLS_EmailRulersInfo
        Get
            Return m_RuleInfo
        End Get
        Set(value As CLS_EmailRulersInfo)
            m_RuleInfo = value
        End Set
    End Property

    Private Sub xFEC850010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Me.Name
        InitData()
        If m_RuleInfo IsNot Nothing Then
            LoadInformation()
        Else
            m_RuleInfo = New CLS_EmailRulersInfo
        End If
    End Sub

    ''' <summary>
    ''' Adds the selected field name as a new condition row. ID and RuleFieldValue are left empty
    ''' for the user to fill in the grid, and any exception is shown prefixed with the handler name.
    ''' </summary>
    Private Sub lstFields_DoubleClick(sender As Object, e As EventArgs) Handles lstFields.DoubleClick

        Try

            Dim fieldsTable As DataTable = CType(FieldsGridControl.DataSource, DataTable)

            Dim newRow As DataRow = fieldsTable.NewRow

            newRow.Item("RuleFieldName") = lstFields.SelectedItem.ToString

            fieldsTable.Rows.Add(newRow)

        Catch ex As Exception
            MessageBox.Show("lstFields_DoubleClick" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only clears the editors and condition rows. The form stays open and m_RuleInfo keeps any
    ''' values it already had.
    ''' </summary>
    Private Sub CancelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        ClearControls()
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Dim ldaoRulerDAO As CLS_EmailRulerBAL
        Dim rulerFieldNames As CLS_EmailRulersInfo.RulerFieldNames
        Dim mailTemplateBAL As CLS_MailTemplateBAL
        Dim recordsAffected As Integer

        ' bEnableEvents works as a re-entry guard, so a click that arrives while a save is running
        ' is ignored. The Finally block restores it even when validation or saving throws.
        If bEnableEvents Then
            bEnableEvents = False
            Try

                ' ValidaDatos throws instead of returning False, so its validation message reaches
                ' the Catch below and is shown there.
                If ValidaDatos() Then
                    ldaoRulerDAO = New CLS_EmailRulerBAL
                    rulerFieldNames = New CLS_EmailRulersInfo.RulerFieldNames
                    mailTemplateBAL = New CLS_MailTemplateBAL

                    With m_RuleInfo
                        .Description = DescriptionTextEdit.Text
                        .Name = txtNombre.Text
                        .IdEmailTemplate = PlantillaGridLookUpEdit.EditValue
                        ' The condition list is rebuilt from the grid rather than merged, so rows
                        ' deleted in the grid are dropped from the saved rule.
                        .RulerFieldName = New List(Of CLS_EmailRulersInfo.RulerFieldNames)

                        Dim mailTemplateDatasource As List(Of CLS_MailTemplateInfo) = PlantillaGridLookUpEdit.Properties.DataSource

                        ' The template's OperationType is looked up by Id, so gaps or order in the
                        ' Ids do not matter.
                        .OperationType = mailTemplateDatasource.Find(Function(t) t.Id = PlantillaGridLookUpEdit.EditValue).OperationType

                        For Each rowField As DataRow In (TryCast(FieldsGridControl.DataSource, DataTable)).Rows
                            rulerFieldNames = New CLS_EmailRulersInfo.RulerFieldNames
                            rulerFieldNames.FieldName = CType(rowField.Item("RuleFieldName"), String)
                            ' A Valor cell never filled holds DBNull, which is saved as an empty
                            ' string.
                            rulerFieldNames.FieldValue = Convert.ToString(rowField.Item("RuleFieldValue"))
                            .RulerFieldName.Add(rulerFieldNames)
                        Next
                    End With

                    ' The result is treated as a count of affected records. Zero leaves the form
                    ' open and shows no message.
                    recordsAffected = ldaoRulerDAO.Save(m_RuleInfo)
                    If recordsAffected > 0 Then
                        MessageBox.Show("Elemento Guardado", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If
    End Sub
#Region "private"

    ''' <summary>
    ''' Either supplied through Ruler_Info or created in Load. Save writes into this same object, so
    ''' a caller that kept the reference sees the edited values.
    ''' </summary>
    Private m_RuleInfo As CLS_EmailRulersInfo

    ''' <summary>
    ''' Inicializa los datos del formulario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitData()
        Try
            ' Runs before the FIELDS table is bound. On this first call the grid has no DataTable,
            ' and ClearControls skips the row clearing.
            ClearControls()
            NewRuleGroupControl.Visible = True
            Dim fieldsTable As New DataTable("FIELDS")
            fieldsTable.Columns.Add(New DataColumn("ID", GetType(Integer)))
            fieldsTable.Columns.Add(New DataColumn("RuleFieldName", GetType(String)))
            fieldsTable.Columns.Add(New DataColumn("RuleFieldValue", GetType(String)))
            FieldsGridControl.DataSource = fieldsTable

            GetFieldsList()
            LoadEmailTemplate()

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub LoadInformation()
        With m_RuleInfo

            txtNombre.Text = .Name
            DescriptionTextEdit.Text = .Description
            ' Works only because InitData, which binds the template lookup, runs before
            ' LoadInformation.
            PlantillaGridLookUpEdit.EditValue = .IdEmailTemplate

            If .RulerFieldName IsNot Nothing AndAlso .RulerFieldName.Count > 0 Then
                For Each fieldName As CLS_EmailRulersInfo.RulerFieldNames In .RulerFieldName
                    Dim tableDetails As DataTable = CType(FieldsGridView.DataSource, DataView).Table
                    Dim newDetailRow As DataRow = tableDetails.NewRow()
                    ' Cells are set by position. Index 1 is RuleFieldName and index 2 is
                    ' RuleFieldValue, following the column order created in InitData. Reordering
                    ' those columns would put values in the wrong cells.
                    newDetailRow.Item(1) = fieldName.FieldName
                    newDetailRow.Item(2) = fieldName.FieldValue
                    tableDetails.Rows.Add(newDetailRow)
                Next
            End If

            NewRuleGroupControl.Visible = True

        End With
    End Sub

    Private Sub ClearControls()
        Try
            txtNombre.Text = ""
            PlantillaGridLookUpEdit.EditValue = Nothing
            DescriptionTextEdit.Text = ""

            Dim fieldsTable As DataTable = CType(FieldsGridControl.DataSource, DataTable)
            ' Covers both the unbound grid during initialization and an already empty table.
            If fieldsTable IsNot Nothing AndAlso fieldsTable.Rows.Count > 0 Then
                fieldsTable.Clear()
            End If
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show($"ClearControls: {ex.Message}")
        End Try
    End Sub

    Private Sub GetFieldsList()

        Try
            Dim serieBAL As New CLS_SerieBAL
            Dim SeriesList As List(Of CLS_SerieInfo) = serieBAL.GetSeries()

            ' The first series is used only to obtain a report data source. Just its column names
            ' are used, to build the list of fields that conditions can test.
            If SeriesList IsNot Nothing AndAlso SeriesList.Count > 0 Then
                Dim comprobanteBAL As New CLS_ComprobanteBAL
                Dim comprobanteInfo As New CLS_ComprobanteInfo
                Dim ds As DataSet = comprobanteBAL.GetReportDataSource(comprobanteInfo, SeriesList(0))
                Dim field As String
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    Dim dt As DataTable = ds.Tables("CFD")
                    For Each col As DataColumn In dt.Columns
                        ' Each entry is qualified by its table, so a column Total in table CFD is
                        ' listed as CFD.Total. This is the string stored later as RuleFieldName.
                        field = $"{dt.TableName}.{col.ColumnName}"
                        lstFields.Items.Add(field)
                    Next
                    ' Uses the same Table.Column naming for the Book_Header columns, listed after
                    ' all the CFD columns.
                    dt = ds.Tables("Book_Header")
                    For Each col As DataColumn In dt.Columns
                        field = $"{"Book_Header"}.{col.ColumnName}"
                        lstFields.Items.Add(field)
                    Next
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("No existe ninguna serie configurada. Favor de ir a la configuracion General en el Menu Principal", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            MessageBox.Show("GetFieldsList" + ex.Message)
        End Try
    End Sub

    Private Function ValidaDatos() As Boolean
        Try
            ClientPanel.Focus()
            If String.IsNullOrEmpty(txtNombre.Text) Then
                txtNombre.Focus()
                Throw New Exception("Ingrese un nombre para [Regla de envio de correo]")
            ElseIf PlantillaGridLookUpEdit.EditValue = Nothing Then
                PlantillaGridLookUpEdit.Focus()
                Throw New Exception("Seleccione un formato de envio de correo")
            End If

            Dim dt As DataTable = CType(FieldsGridControl.DataSource, DataTable)
            ' A rule needs at least one condition row. An empty grid is rejected before anything
            ' is saved.
            If Not dt.Rows.Count > 0 Then
                FieldsGridControl.Focus()
                Throw New Exception("Seleccione por lo menos un campo para condición")
            End If

            Return True

        Catch ex As Exception
            ' Rethrows with only the message, which is all the Save handler displays.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub LoadEmailTemplate()

        Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
        Dim dt As DataTable = tipoComprobanteBAL.GetTiposComprobanteTable()
        ' Lets the template lookup show document-type descriptions (TypeDescription) for NUM_DOC
        ' values instead of the raw codes.
        RepositoryItemLookUpEdit1.DataSource = dt
        RepositoryItemLookUpEdit1.DisplayMember = "TypeDescription"
        RepositoryItemLookUpEdit1.ValueMember = "NUM_DOC"

        Dim mailTemplateBAL As New CLS_MailTemplateBAL
        OperationTypeGridColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        ' The data source is the template list itself. Save casts it back to List(Of
        ' CLS_MailTemplateInfo) and searches it by Id to get the OperationType.
        PlantillaGridLookUpEdit.Properties.DataSource = mailTemplateBAL.GetMailTemplates
        PlantillaGridLookUpEdit.Properties.DisplayMember = "DisplayName"
        PlantillaGridLookUpEdit.Properties.ValueMember = "Id"

    End Sub

#End Region

    ''' <summary>
    ''' After the template dialog closes, the lookup is rebound so a newly created template appears
    ''' in it. A positive m_nIdtemplate from the dialog then becomes the selected template.
    ''' </summary>
    Private Sub CreateTemplateSimpleButton_Click(sender As Object, e As EventArgs) Handles CreateTemplateSimpleButton.Click
        Using xForm As New xFEC250111
            xForm.ShowDialog()
            LoadEmailTemplate()
            If xForm.m_nIdtemplate > 0 Then
                PlantillaGridLookUpEdit.EditValue = xForm.m_nIdtemplate
            End If
        End Using
    End Sub
End Class
