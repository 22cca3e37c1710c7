' A user control for editing a multi-company configuration held in ConfigInfo. It works on two
' lists: project entries (code, RFC and project id), shown in a grid that is bound straight to
' ConfigInfo.ProjectsConfigList, and named groups of project codes in
' ConfigInfo.ProjectsGroupsList. Loading makes sure both lists exist, fills the group combo and
' the project-id lookup, binds the grid, restores the group named by ProjectsGroupSelected, and
' only then hooks grid selection changes. In group mode, picking a group selects its rows, and
' later selection changes write the selected codes back into that group. LoadConfig and SaveConfig
' are the public entry points that read and persist the whole object.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns

Public Class CTRL_MultiCompany

    ''' <summary>
    ''' Callers may set this before the control loads; if it is still Nothing at load a new empty
    ''' object is created. The grid and the groups edit its lists in place, so SaveConfig persists
    ''' whatever the user changed here.
    ''' </summary>
    Public Property ConfigInfo As CLS_MultiCompanyConfigInfo
    ''' <summary>
    ''' Name of the group whose codes follow the grid selection. A caller can set it before load to
    ''' preselect a group. SelectProjectsFromGroup and NewGroupSimpleButton_Click update it, and
    ''' ProjectsGridView_SelectionChanged writes back only to the group with this exact name.
    ''' </summary>
    Public Property ProjectsGroupSelected As String
    ''' <summary>
    ''' Each button handler returns at once when this is False, clears it, and restores it in
    ''' Finally. A PerformClick on a guarded button from inside another guarded handler is therefore
    ''' a no-op. The combo and checkbox handlers do not check it.
    ''' </summary>
    Private bEnableEvents As Boolean = True 'Útil para evitar múltiples eventos

    ''' <summary>
    ''' Empty lists are created so that the later Find, Count and Add calls on both lists have an
    ''' object to work on. Errors are shown to the user and not passed on.
    ''' </summary>
    Private Sub CTRL_MultiCompany_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If ConfigInfo Is Nothing Then
                'Crea un objeto nuevo para precargar la estructura
                ConfigInfo = New CLS_MultiCompanyConfigInfo()
            End If

            If ConfigInfo.ProjectsConfigList Is Nothing Then
                'Crea la lista de empresas si no existe
                ConfigInfo.ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
            End If

            If ConfigInfo.ProjectsGroupsList Is Nothing Then
                'Crea la lista de agrupaciones si no existe
                ConfigInfo.ProjectsGroupsList = New List(Of CLS_MultiCompanyConfigInfo.ProjectGroupInfo)
            End If

            'Llena los controles con los datos
            FillControls()
        Catch ex As Exception
            MessageBox.Show($"CTRL_MultiCompany_Load: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Switches between group mode and single-entry capture mode. The Add button is disabled only
    ''' while EnableControls has a capture open, so a capture in progress is cancelled and cleared
    ''' before its panel is hidden. FillControls also runs this handler when it checks the box to
    ''' restore a saved group.
    ''' </summary>
    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles GroupCheckEdit.CheckedChanged
        If GroupCheckEdit.Checked Then
            'Usar agrupaciones
            If AddProjectSimpleButton.Enabled = False Then
                'Sale de la captura del proyecto
                CancelSimpleButton.PerformClick()
            End If
            'Activa combo, botón de nueva agrupación y borrar agrupación
            ProjectGroupsComboBoxEdit.Enabled = True
            NewGroupSimpleButton.Enabled = True
            DeleteGroupSimpleButton.Enabled = True
            'Habilita la selección múltiple en el grid de Proyectos
            ProjectsGridView.OptionsSelection.MultiSelect = True
            'Oculta los botones para agregar y borrar proyectos
            ProjectsButtonsLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            SplitterItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            DataCaptureLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        Else
            'No usa agrupaciones
            'Limpia la agrupación
            ProjectGroupsComboBoxEdit.SelectedIndex = -1
            ProjectGroupsComboBoxEdit.Enabled = False
            NewGroupSimpleButton.Enabled = False
            DeleteGroupSimpleButton.Enabled = False

            'Deshabilita la selección múltiple en el grid de Proyectos
            ProjectsGridView.OptionsSelection.MultiSelect = False
            'Muestra los botones para agregar y borrar proyectos
            ProjectsButtonsLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            SplitterItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            DataCaptureLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        End If
    End Sub

    ''' <summary>
    ''' The new group's name comes from the combo's editable text. Its codes are the rows selected
    ''' in the grid at that moment, so users select projects first and then name the group. A Return
    ''' inside the Try still runs Finally, which restores bEnableEvents.
    ''' </summary>
    Private Sub NewGroupSimpleButton_Click(sender As Object, e As EventArgs) Handles NewGroupSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False
        Try
            Dim sGroupName As String = ProjectGroupsComboBoxEdit.Text.Trim()

            If String.IsNullOrWhiteSpace(sGroupName) Then
                'Valida nombre
                MessageBox.Show("Debe indicar un nombre para la nueva agrupación.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ProjectGroupsComboBoxEdit.Focus()
                Return
            End If

            ' The name must not match an existing group name exactly after trimming. For example,
            ' typing "  Norte " when a group "Norte" exists is rejected.
            If ConfigInfo IsNot Nothing AndAlso ConfigInfo.ProjectsGroupsList.Find(Function(x) x.GroupName = sGroupName) IsNot Nothing Then
                MessageBox.Show($"Ya existe una agrupación con el nombre: {sGroupName}",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ProjectGroupsComboBoxEdit.Focus()
                Return
            End If

            If MessageBox.Show($"¿Crear una nueva agrupación con el nombre {sGroupName}?",
                               "Nueva agrupación", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                Dim nGroup As New CLS_MultiCompanyConfigInfo.ProjectGroupInfo With {.GroupName = sGroupName, .ProjectsCodeList = GetSelectedProjectsFromGroup()}
                If ConfigInfo.ProjectsGroupsList Is Nothing Then ConfigInfo.ProjectsGroupsList = New List(Of CLS_MultiCompanyConfigInfo.ProjectGroupInfo)
                ConfigInfo.ProjectsGroupsList.Add(nGroup)
                'Recarga el combo de grupos
                LoadComboGroups()
                'Selecciona el grupo recien agregado
                Dim currentProjectGroupInfo As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
                ' The new name is tracked only when the reloaded combo resolves to an existing
                ' group. When it is tracked, later selection changes keep updating the new group's
                ' code list.
                If (currentProjectGroupInfo IsNot Nothing) Then
                    ProjectsGroupSelected = currentProjectGroupInfo.GroupName
                End If
                MessageBox.Show($"Agrupación {sGroupName} creada correctamente.",
                               "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show($"NewGroupSimpleButton_Click: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
        End Try
    End Sub
    ''' <summary>
    ''' The group object found by the combo's name is removed from the list. Clearing the combo
    ''' index afterwards raises SelectedIndexChanged, which resets ProjectsGroupSelected to Nothing
    ''' before the remaining selection is cleared.
    ''' </summary>
    Private Sub DeleteGroupSimpleButton_Click(sender As Object, e As EventArgs) Handles DeleteGroupSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False

        Try
            Dim nGroup As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
            If nGroup Is Nothing Then
                MessageBox.Show($"No ha seleccionado una agrupación para eliminar.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If MessageBox.Show($"¿Borrar la agrupación {nGroup.GroupName}?",
                               "Borrar agrupación", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                ConfigInfo.ProjectsGroupsList.Remove(nGroup)
                'Recarga el combo de grupos
                LoadComboGroups()
                'Limpia la agrupación
                ProjectGroupsComboBoxEdit.SelectedIndex = -1
                'Deselecciona los proyectos
                ProjectsGridView.ClearSelection()
            End If
        Catch ex As Exception
            MessageBox.Show($"DeleteGroupSimpleButton_Click: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Each combo selection change, whether made by the user or by code, reselects the grid rows
    ''' for the chosen group. Any error is shown rather than thrown.
    ''' </summary>
    Private Sub ProjectGroupsComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectGroupsComboBoxEdit.SelectedIndexChanged
        Try
            SelectProjectsFromGroup()
        Catch ex As Exception
            MessageBox.Show($"ProjectGroupsComboBoxEdit_SelectedIndexChanged: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' This is hooked by AddHandler in FillControls, after the saved group has been restored. The
    ''' name check stops one group's codes from overwriting another's. For example, when switching
    ''' from A to B, SelectProjectsFromGroup clears the selection and selects B's rows while
    ''' ProjectsGroupSelected is still "A". The combo already yields B, so "B" &lt;&gt; "A" and
    ''' nothing is written.
    ''' </summary>
    Private Sub ProjectsGridView_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs)
        'IMPORTANTE: El evento SelectionChanged se engancha después de inicializar controles
        Try
            'Si hay un grupo seleccionado, agrega/actualiza los proyectos de la lista en ese grupo seleccionado
            Dim nGroup As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
            If nGroup IsNot Nothing Then
                If nGroup.GroupName = ProjectsGroupSelected Then
                    nGroup.ProjectsCodeList = GetSelectedProjectsFromGroup()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show($"ProjectsGridView_SelectionChanged: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the capture panel with empty, enabled fields and disables Add and Remove until OK or
    ''' Cancel closes it.
    ''' </summary>
    Private Sub AddProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles AddProjectSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False
        Try
            EnableControls()
        Catch ex As Exception
            MessageBox.Show($"AddProjectSimpleButton_Click: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Goes through the selected rows but leaves the loop after the first data row, whichever
    ''' answer is given. At most one project is removed per click, and declining stops the whole
    ''' operation.
    ''' </summary>
    Private Sub RemoveProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveProjectSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim selectedArray As Int32() = ProjectsGridView.GetSelectedRows()
            For Each idx As Int32 In selectedArray
                ' Group rows carry no ProjectConfigInfo, so they are skipped before any
                ' confirmation is shown.
                If ProjectsGridView.IsGroupRow(idx) = False Then
                    Dim row As CLS_MultiCompanyConfigInfo.ProjectConfigInfo = TryCast(ProjectsGridView.GetRow(idx),
                                                                                CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    If MessageBox.Show(String.Format("¿Realmente desea eliminar este proyecto [{0} - {1}] " &
                                                     "de la configuración?", row.RFC, row.ProjectId), "Pregunta", MessageBoxButtons.YesNo,
                                       MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Both the grid row and the configuration entry keyed by the row's code
                        ' are told to delete.
                        ProjectsGridView.DeleteRow(idx)
                        ConfigInfo.DeleteProyectConfig(row.Code)
                        Exit For
                    Else
                        'No continúa borrando otros elementos
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show($"RemoveProjectSimpleButton_Click: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the splitter toggles the capture panel. A collapsed splitter starts a new entry,
    ''' and an expanded one cancels the current entry. EnableControls and DisableControls set
    ''' IsCollapsed to match.
    ''' </summary>
    Private Sub SplitterItem1_Click(sender As Object, e As EventArgs) Handles SplitterItem1.Click
        If SplitterItem1.IsCollapsed = True Then
            AddProjectSimpleButton.PerformClick()
        Else
            CancelSimpleButton.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Checks in a fixed order: the code and RFC are present, the RFC passes CLS_RegEx.IsRFCValid,
    ''' the project id is numeric, and then the code, project id and RFC are each unique among
    ''' existing entries. The first failure shows a message and leaves the panel open with the typed
    ''' values. Exit Sub still runs Finally, so the cursor and bEnableEvents are restored.
    ''' </summary>
    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False
        Try
            Me.Cursor = Cursors.WaitCursor
            'Validaciones: No permite duplicar Id de Proyecto, Clave y RFC de empresa
            If String.IsNullOrWhiteSpace(CodeTextEdit.Text) Then
                MessageBox.Show("Falta capturar la clave de la configuración.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If String.IsNullOrWhiteSpace(RFCTextEdit.Text) Then
                MessageBox.Show("Falta capturar RFC.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If CLS_RegEx.IsRFCValid(RFCTextEdit.Text) = False Then
                MessageBox.Show("El RFC capturado no es válido.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The numeric test comes before the uniqueness checks so that CInt below is given a
            ' number to convert.
            If String.IsNullOrEmpty(IdProjectLookUpEdit.Text) OrElse IsNumeric(IdProjectLookUpEdit.Text) = False Then
                MessageBox.Show("Falta capturar el Id del proyecto.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            'Validación de los datos
            If ConfigInfo.ProjectsConfigList.Exists(Function(x) x.Code = CodeTextEdit.Text.Trim()) Then
                MessageBox.Show($"La clave [{CodeTextEdit.Text}] ya está en uso.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If ConfigInfo.ProjectsConfigList.Exists(Function(x) x.ProjectId = CInt(IdProjectLookUpEdit.Text)) Then
                MessageBox.Show($"El Id de proyecto [{IdProjectLookUpEdit.Text}] ya está en uso.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If ConfigInfo.ProjectsConfigList.Exists(Function(x) x.RFC = RFCTextEdit.Text) Then
                MessageBox.Show($"La empresa [{RFCTextEdit.Text}] ya está en uso.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Agregue los datos a la lista
            ConfigInfo.ProjectsConfigList.Add(New CLS_MultiCompanyConfigInfo.ProjectConfigInfo() With {
                .Code = CodeTextEdit.Text.Trim(), .RFC = RFCTextEdit.Text.Trim(), .ProjectId = IdProjectLookUpEdit.Text.Trim()})
            ' A List(Of T) raises no change notifications, so the grid shows the added entry only
            ' after this refresh.
            ProjectsGridControl.RefreshDataSource()

            'Deshabilitamos los controles
            DisableControls()
        Catch ex As Exception
            MessageBox.Show($"OkSimpleButton_Click: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Discards the typed values and closes the capture panel. CheckedChanged and the splitter also
    ''' use this button through PerformClick.
    ''' </summary>
    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        If bEnableEvents = False Then Return
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            DisableControls()
        Catch ex As Exception
            MessageBox.Show($"CancelSimpleButton_Click: {ex.Message}",
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            OkSimpleButton.Tag = Nothing
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. The combo items must exist before SelectedItem is set. The grid must be
    ''' bound before checking the box, because setting SelectedItem raises SelectedIndexChanged,
    ''' which selects rows. The selection handler is attached last, so restoring the group does not
    ''' rewrite its code list.
    ''' </summary>
    Private Sub FillControls()
        'Llena el combo de grupos desde el objeto ConfigInfo
        LoadComboGroups()
        'Formatea el combo de proyectos
        LoadProjectsFromLicense()
        'Carga la información al grid de los proyectos
        ProjectsGridControl.DataSource = ConfigInfo.ProjectsConfigList
        ProjectsGridControl.RefreshDataSource()
        'Muestra el Grupo seleccionado
        If String.IsNullOrWhiteSpace(ProjectsGroupSelected) = False AndAlso
            ConfigInfo.ProjectsGroupsList.Find(Function(x) x.GroupName = ProjectsGroupSelected) IsNot Nothing Then
            GroupCheckEdit.Checked = True
            ProjectGroupsComboBoxEdit.SelectedItem = ProjectsGroupSelected
        End If
        'Crea el Enganche a la selección del grid de Proyectos
        AddHandler ProjectsGridView.SelectionChanged, AddressOf ProjectsGridView_SelectionChanged

        ' Processes pending window messages so that the layout and selection changes above are
        ' painted before the load finishes.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closes the capture panel, clears its fields and re-enables Add and Remove. The Add button
    ''' being enabled again is what CheckedChanged reads as meaning no capture is open.
    ''' </summary>
    Private Sub DisableControls()
        CodeTextEdit.Enabled = False
        CodeTextEdit.Text = String.Empty
        RFCTextEdit.Enabled = False
        IdProjectLookUpEdit.Enabled = False
        RFCTextEdit.Text = String.Empty
        IdProjectLookUpEdit.EditValue = Nothing
        SplitterItem1.IsCollapsed = True
        AddProjectSimpleButton.Enabled = True
        RemoveProjectSimpleButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the capture panel with cleared fields and disables Add and Remove, so the only ways
    ''' out are OK, Cancel or the splitter.
    ''' </summary>
    Private Sub EnableControls()
        CodeTextEdit.Enabled = True
        CodeTextEdit.Text = String.Empty
        RFCTextEdit.Enabled = True
        IdProjectLookUpEdit.Enabled = True
        RFCTextEdit.Text = String.Empty
        IdProjectLookUpEdit.EditValue = Nothing
        SplitterItem1.IsCollapsed = False
        AddProjectSimpleButton.Enabled = False
        RemoveProjectSimpleButton.Enabled = False
        'Pasa el Focus al control de captura
        CodeTextEdit.Focus()
    End Sub

    ''' <summary>
    ''' Builds a two-column table (Id, ConfigurationName) from the deserialized project list. Both
    ''' the value and the displayed text are Id, while autocomplete searches column 1, the
    ''' configuration name. DropDownRows equals the project count, so every project shows in the
    ''' popup without scrolling. With no projects, the lookup gets no data source.
    ''' </summary>
    Private Sub LoadProjectsFromLicense()
        Dim BL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        Dim projectList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = BL.DeserializeProjects()
        If projectList IsNot Nothing AndAlso projectList.Count > 0 Then
            Dim cbData As New DataTable
            cbData.Columns.Add("Id", GetType(Int32))
            cbData.Columns.Add("ConfigurationName", String.Empty.GetType)
            For Each r As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In projectList
                cbData.Rows.Add(r.Id, r.ConfigurationName)
            Next

            IdProjectLookUpEdit.Properties.DataSource = cbData
            IdProjectLookUpEdit.Properties.ValueMember = "Id"
            IdProjectLookUpEdit.Properties.DisplayMember = "Id"
            IdProjectLookUpEdit.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            IdProjectLookUpEdit.Properties.DropDownRows = projectList.Count
            IdProjectLookUpEdit.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
            IdProjectLookUpEdit.Properties.AutoSearchColumnIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the combo items from the group list in list order, with one name per group.
    ''' Exceptions are rethrown with this method's name as a prefix, and the calling handler shows
    ''' them.
    ''' </summary>
    Private Sub LoadComboGroups()
        Try
            'Limpia combo
            ProjectGroupsComboBoxEdit.Properties.Items.Clear()

            'Llena el combo de grupos desde el objeto ConfigInfo
            If ConfigInfo IsNot Nothing AndAlso ConfigInfo.ProjectsGroupsList.Count > 0 Then
                'Pasa de la lista de grupos al combo
                For Each group As CLS_MultiCompanyConfigInfo.ProjectGroupInfo In ConfigInfo.ProjectsGroupsList
                    ProjectGroupsComboBoxEdit.Properties.Items.Add(group.GroupName)
                Next
            End If
        Catch ex As Exception
            Throw New Exception($"LoadComboGroups: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when the combo has no selected item or the item is blank. Otherwise it
    ''' returns the first group whose name equals the trimmed item text. The object returned is the
    ''' live list element, so changing its ProjectsCodeList changes ConfigInfo.
    ''' </summary>
    Private Function GetProjectGroupFromCombo() As CLS_MultiCompanyConfigInfo.ProjectGroupInfo
        If ProjectGroupsComboBoxEdit.SelectedItem Is Nothing OrElse
            String.IsNullOrWhiteSpace(ProjectGroupsComboBoxEdit.SelectedItem.ToString()) Then Return Nothing

        Dim sGroupName As String = ProjectGroupsComboBoxEdit.SelectedItem.ToString().Trim()
        Return ConfigInfo.ProjectsGroupsList.Find(Function(x) x.GroupName = sGroupName)
    End Function
    ''' <summary>
    ''' Clears the selection and then selects every grid row whose code is in the chosen group.
    ''' Codes that match no grid row are ignored but stay in the group's list. ProjectsGroupSelected
    ''' is updated only at the end; ProjectsGridView_SelectionChanged relies on this to avoid
    ''' writing while rows are being reselected.
    ''' </summary>
    Private Sub SelectProjectsFromGroup()
        Try
            'Limpia selección del grid de proyectos
            ProjectsGridView.ClearSelection()

            Dim currentProjectGroupInfo As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()

            If currentProjectGroupInfo IsNot Nothing Then
                ' RowCount and GetRow work on the rows the view currently shows, so only those
                ' rows can be selected here.
                For idx As Int32 = 0 To ProjectsGridView.RowCount - 1
                    Dim projectConfig As CLS_MultiCompanyConfigInfo.ProjectConfigInfo =
                    TryCast(ProjectsGridView.GetRow(idx), CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    If projectConfig IsNot Nothing AndAlso
                        String.IsNullOrWhiteSpace(projectConfig.Code) = False AndAlso
                        currentProjectGroupInfo.ProjectsCodeList.Contains(projectConfig.Code) Then
                        ProjectsGridView.SelectRow(idx)
                    End If
                Next
            End If
            ProjectsGroupSelected = If(currentProjectGroupInfo Is Nothing OrElse String.IsNullOrWhiteSpace(currentProjectGroupInfo.GroupName), Nothing, currentProjectGroupInfo.GroupName)

        Catch ex As Exception
            Throw New Exception($"SelectProjectsFromGroup: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Collects the distinct, non-blank codes of the selected data rows, in selection order. For
    ''' example, a selection made of a group row, a row with code "X" and a row with a blank code
    ''' gives the list ["X"].
    ''' </summary>
    Private Function GetSelectedProjectsFromGroup() As List(Of String)
        Try
            Dim ProjectsSelected = New List(Of String)
            'Agregue a la lista de Códigos de proyectos los elementos seleccionados
            Dim selectedArray As Int32() = ProjectsGridView.GetSelectedRows()
            For Each idx As Int32 In selectedArray
                'Si es un grupo se brinca
                If ProjectsGridView.IsGroupRow(idx) = False Then
                    Dim row As CLS_MultiCompanyConfigInfo.ProjectConfigInfo =
                        TryCast(ProjectsGridView.GetRow(idx), CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    If row IsNot Nothing AndAlso
                        String.IsNullOrWhiteSpace(row.Code) = False AndAlso ProjectsSelected.Contains(row.Code) = False Then
                        ProjectsSelected.Add(row.Code)
                    End If
                End If
            Next
            Return ProjectsSelected
        Catch ex As Exception
            Throw New Exception($"GetSelectedProjectsFromGroup: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Replaces ConfigInfo with the stored configuration. The grid and combo are filled only at
    ''' load, so calling this afterwards leaves them showing the previous object.
    ''' </summary>
    Public Sub LoadConfig()
        Try
            'Los datos no se pueden validar con los de la configuración anterior
            'Eso lo hace el módulo de Facturas
            ConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig()
        Catch ex As Exception
            Throw New Exception($"LoadConfig: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Persists ConfigInfo as it stands, including the project entries and group code lists edited
    ''' in place by this control.
    ''' </summary>
    Public Sub SaveConfig()
        Try
            CLS_MultiCompanyConfigInfo.SaveConfig(ConfigInfo)
        Catch ex As Exception
            Throw New Exception($"SaveConfig: {ex.Message}")
        End Try
    End Sub

End Class
