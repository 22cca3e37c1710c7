' Lets the user create or edit an email-sending rule made of a name, a description, a mail
' template and a list of field conditions, and saves it through the business layer. On load the
' form builds an empty FIELDS table bound to the conditions grid, fills a list with "Table.Column"
' names taken from a report data set, and loads the template choices. If a rule was passed in
' through Ruler_Info, its values are copied into the controls; otherwise a new rule object is
' created. Double-clicking a field name adds a condition row. Saving validates the inputs,
' rebuilds the rule's field list from the grid rows and closes the form on success.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Public Class xFEC850010
    ''' <summary>
    ''' Must be set before the form loads for the form to open in edit mode. It is read back through
    ''' m_RuleInfo, which Save fills in place.
    ''' </summary>
    Public Property Ruler_Info() As CLS_EmailRulersInfo
        Get
            Return m_RuleInfo
        End Get
        Set(ByVal value As CLS_EmailRulersInfo)
            m_RuleInfo = value
        End Set
    End Property
#Region "Declaraciones"
    Private m_RuleInfo As CLS_EmailRulersInfo
#End Region

#Region "Eventos del Formulario"
    Private Sub xFEC850010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FormNameBarStaticItem.Caption = Me.Name
        InitData()
        ' LoadInformation must run after InitData, because it writes into the table that InitData
        ' binds to the grid.
        If m_RuleInfo IsNot Nothing Then
            LoadInformation()
        Else
            m_RuleInfo = New CLS_EmailRulersInfo
        End If
    End Sub
    Private Sub lstFields_DoubleClick(sender As Object, e As EventArgs) Handles lstFields.DoubleClick
        Try
            ' Adds a condition row with only the field name; the user types RuleFieldValue in the
            ' grid.
            Dim dtGrid As DataTable = FieldsGridControl.DataSource, drNew As DataRow = dtGrid.NewRow
            drNew("RuleFieldName") = lstFields.SelectedItem.ToString
            dtGrid.Rows.Add(drNew)
        Catch ex As Exception
            MessageBox.Show("lstFields_DoubleClick" & ex.Message)
        End Try
    End Sub
    Private Sub CancelBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelBarButtonItem.ItemClick
        ClearControls()
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Dim oRuleBal As CLS_EmailRulerBAL
        Dim oFieldInfo As CLS_EmailRulersInfo.RulerFieldNames
        ' bEnableEvents works as a re-entry guard, so a second click while a save is running is
        ' ignored. The Finally block sets it back even when validation or saving throws.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            ' ValidaDatos reports a failure by throwing, so its message reaches the Catch below
            ' and is shown to the user.
            If ValidaDatos() Then
                oRuleBal = New CLS_EmailRulerBAL
                oFieldInfo = New CLS_EmailRulersInfo.RulerFieldNames
                Dim Plantillabal As New CLS_MailTemplateBAL
                With m_RuleInfo
                    .Description = DescriptionTextEdit.Text
                    .Name = txtNombre.Text
                    .IdEmailTemplate = PlantillaGridLookUpEdit.EditValue
                    ' The field list is replaced rather than appended to, so conditions loaded for
                    ' editing are not saved twice.
                    .RulerFieldName = New List(Of CLS_EmailRulersInfo.RulerFieldNames)
                    Dim dsTemplates As List(Of CLS_MailTemplateInfo) = PlantillaGridLookUpEdit.Properties.DataSource
                    ' The operation type is not entered by the user; it is copied from the
                    ' selected template in the list that LoadEmailTemplate bound to the lookup.
                    .OperationType = dsTemplates.Find(Function(oTemplate) oTemplate.Id = CInt(PlantillaGridLookUpEdit.EditValue)).OperationType
                    For Each oRowFD As DataRow In TryCast(FieldsGridControl.DataSource, DataTable).Rows
                        oFieldInfo = New CLS_EmailRulersInfo.RulerFieldNames
                        oFieldInfo.FieldName = oRowFD("RuleFieldName")
                        ' ToString turns an empty cell (DBNull) into an empty string, so a
                        ' condition without a value is saved as "".
                        oFieldInfo.FieldValue = oRowFD("RuleFieldValue").ToString()
                        .RulerFieldName.Add(oFieldInfo)
                    Next
                End With
                ' A result of 0 or less leaves the form open without a message.
                If oRuleBal.Save(m_RuleInfo) > 0 Then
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
    End Sub
#End Region

#Region "Funciones propias"
    Private Sub InitData()
        Try
            ClearControls()
            NewRuleGroupControl.Visible = True
            ' Column order matters: LoadInformation writes by index, so index 1 is RuleFieldName
            ' and index 2 is RuleFieldValue, and ID stays empty.
            Dim DtTemplate As New DataTable("FIELDS")
            DtTemplate.Columns.Add(New DataColumn("ID", GetType(Int32)))
            DtTemplate.Columns.Add(New DataColumn("RuleFieldName", GetType(String)))
            DtTemplate.Columns.Add(New DataColumn("RuleFieldValue", GetType(String)))
            FieldsGridControl.DataSource = DtTemplate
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
            PlantillaGridLookUpEdit.EditValue = .IdEmailTemplate
            ' A rule with no field list, or an empty one, leaves the grid with no rows.
            If .RulerFieldName IsNot Nothing AndAlso .RulerFieldName.Count > 0 Then
                For Each oField As CLS_EmailRulersInfo.RulerFieldNames In .RulerFieldName
                    ' The view exposes the bound table through a DataView, so rows are added to
                    ' the same table that Save later reads.
                    With TryCast(FieldsGridView.DataSource, DataView).Table
                        Dim nRow As DataRow = .NewRow
                        nRow(1) = oField.FieldName
                        nRow(2) = oField.FieldValue
                        .Rows.Add(nRow)
                    End With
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
            Dim dtFields As DataTable = CType(FieldsGridControl.DataSource, DataTable)
            ' On the first call from InitData no table may be bound yet, so dtFields is Nothing
            ' and nothing is cleared.
            If dtFields IsNot Nothing AndAlso dtFields.Rows.Count > 0 Then
                dtFields.Clear()
            End If
            ' Processes pending window messages so the cleared controls repaint at once.
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("ClearControls: {0}", ex.Message))
        End Try
    End Sub
    Private Sub GetFieldsList()
        Try
            Dim lstSeries = New CLS_SerieBAL().GetSeries
            If Not lstSeries Is Nothing AndAlso lstSeries.Count > 0 Then
                ' Only the first configured series is used, with an empty receipt object, so the
                ' returned data set gives column names rather than real data.
                Dim oBalCfd As New CLS_ComprobanteBAL, oCfd As New CLS_ComprobanteInfo, dsData As DataSet = oBalCfd.GetReportDataSource(oCfd, lstSeries(0))
                Dim dtData As DataTable, sFieldName As String
                If Not dsData Is Nothing AndAlso dsData.Tables.Count > 0 Then
                    dtData = dsData.Tables("CFD")
                    For Each oColum As DataColumn In dtData.Columns
                        ' Each entry has the form "TableName.ColumnName", for example a column
                        ' Total in table CFD is listed as "CFD.Total".
                        sFieldName = String.Format("{0}.{1}", dtData.TableName, oColum.ColumnName)
                        lstFields.Items.Add(sFieldName)
                    Next
                    dtData = dsData.Tables("Book_Header")
                    For Each oColum As DataColumn In dtData.Columns
                        sFieldName = String.Format("{0}.{1}", "Book_Header", oColum.ColumnName)
                        lstFields.Items.Add(sFieldName)
                    Next
                End If
            Else
                ' With no series configured, the field list stays empty, so no condition can be
                ' added by double-click.
                XtraMessageBox.Show("No existe ninguna serie configurada. Favor de ir a la configuracion General en el Menu Principal", _
                                        "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("GetFieldsList" & ex.Message)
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
            ElseIf CType(FieldsGridControl.DataSource, DataTable).Rows.Count <= 0 Then
                FieldsGridControl.Focus()
                Throw New Exception("Seleccione por lo menos un campo para condición")
            Else
                Return True
            End If
        Catch ex As Exception
            ' Only the message is passed on, so the caller receives a plain Exception carrying the
            ' validation text.
            Throw New Exception(ex.Message)
        End Try
    End Function
    Private Sub LoadEmailTemplate()
        Dim oBalMailTempalteTypeBAL As New CLS_TipoComprobanteBAL
        Dim DtTemplate As DataTable = oBalMailTempalteTypeBAL.GetTiposComprobanteTable
        ' This lookup shows each template's operation type as TypeDescription, matched on NUM_DOC.
        RepositoryItemLookUpEdit1.DataSource = DtTemplate
        RepositoryItemLookUpEdit1.DisplayMember = "TypeDescription"
        RepositoryItemLookUpEdit1.ValueMember = "NUM_DOC"
        Dim oBalMailTempale As New CLS_MailTemplateBAL
        OperationTypeGridColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        ' Save later casts this data source to List(Of CLS_MailTemplateInfo) to look up the
        ' operation type, so it has to stay a list of that type.
        PlantillaGridLookUpEdit.Properties.DataSource = oBalMailTempale.GetMailTemplates()
        PlantillaGridLookUpEdit.Properties.DisplayMember = "DisplayName"
        PlantillaGridLookUpEdit.Properties.ValueMember = "Id"
    End Sub
    Private Sub CreateTemplateSimpleButton_Click(sender As Object, e As EventArgs) Handles CreateTemplateSimpleButton.Click
        Using oMailTemplate As New xFEC250111
            oMailTemplate.ShowDialog()
            ' The templates are reloaded after the dialog closes so a newly created template can
            ' be selected. A positive m_nIdtemplate from the dialog is selected automatically.
            LoadEmailTemplate()
            If oMailTemplate.m_nIdtemplate > 0 Then
                PlantillaGridLookUpEdit.EditValue = oMailTemplate.m_nIdtemplate
            End If
        End Using
    End Sub
#End Region
End Class
