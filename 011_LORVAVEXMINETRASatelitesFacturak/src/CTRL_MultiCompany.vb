' A WinForms user control for editing a multi-company configuration. The configuration holds a
' list of project entries (code, RFC, project id) shown in a DevExpress grid, plus named groups
' that each hold a list of project codes. On load the control makes sure ConfigInfo and its lists
' exist, then FillControls binds the grid, fills the group combo and the project-id lookup, and
' only then attaches the grid selection handler. In group mode, picking a group selects its
' projects in the grid, and later selection changes rewrite that group's code list. In project
' mode, a capture panel adds one entry at a time after validation. The bEnableEvents flag keeps
' button handlers from re-entering each other, and LoadConfig and SaveConfig move ConfigInfo to
' and from storage.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Data
Imports DevExpress.XtraLayout.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class CTRL_MultiCompany
    ''' <summary>
    ''' Re-entrancy guard for the button handlers: each handler sets it False on entry and puts it
    ''' back in its Finally block, so an Exit Sub inside the Try still restores it.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    ''' <summary>
    ''' Can be set by the host before Load or through LoadConfig; Load creates it when it is
    ''' Nothing. The grid is bound directly to its ProjectsConfigList, so code that adds entries
    ''' must call RefreshDataSource.
    ''' </summary>
    Public Property ConfigInfo As CLS_MultiCompanyConfigInfo
    ''' <summary>
    ''' Name of the group whose codes follow the grid selection. SelectProjectsFromGroup and the
    ''' new-group handler write it; FillControls reads it to restore group mode, and the selection
    ''' handler compares against it before overwriting a group.
    ''' </summary>
    Public Property ProjectsGroupSelected As String

#Region "Load"
    Private Sub CTRL_MultiCompany_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If ConfigInfo Is Nothing Then
                ConfigInfo = New CLS_MultiCompanyConfigInfo
            End If
            ' Both lists are created here because later code calls Find, Count and Exists on them
            ' without null checks.
            If ConfigInfo.ProjectsConfigList Is Nothing Then
                ConfigInfo.ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
            End If
            If ConfigInfo.ProjectsGroupsList Is Nothing Then
                ConfigInfo.ProjectsGroupsList = New List(Of CLS_MultiCompanyConfigInfo.ProjectGroupInfo)
            End If
            FillControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("CTRL_MultiCompany_Load: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region

#Region "Controls events"
    ''' <summary>
    ''' Toggles between group mode (multi-select, capture panel and project buttons hidden) and
    ''' project mode (single select, capture panel shown).
    ''' </summary>
    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles GroupCheckEdit.CheckedChanged
        If GroupCheckEdit.Checked Then
            ' A disabled Add button means a capture is in progress (EnableControls disabled it),
            ' so the capture is cancelled to clear its fields before the panel is hidden.
            If Not AddProjectSimpleButton.Enabled Then
                CancelSimpleButton.PerformClick()
            End If

            ProjectGroupsComboBoxEdit.Enabled = True
            NewGroupSimpleButton.Enabled = True
            DeleteGroupSimpleButton.Enabled = True

            ProjectsGridView.OptionsSelection.MultiSelect = True

            ProjectsButtonsLayoutControlGroup.Visibility = LayoutVisibility.Never
            SplitterItem1.Visibility = LayoutVisibility.Never
            DataCaptureLayoutControlGroup.Visibility = LayoutVisibility.Never
        Else
            ' When the index actually changes, SelectedIndexChanged runs SelectProjectsFromGroup,
            ' which clears the grid selection and resets ProjectsGroupSelected to Nothing before
            ' multi-select is switched off.
            ProjectGroupsComboBoxEdit.SelectedIndex = -1

            ProjectGroupsComboBoxEdit.Enabled = False
            NewGroupSimpleButton.Enabled = False
            DeleteGroupSimpleButton.Enabled = False

            ProjectsGridView.OptionsSelection.MultiSelect = False

            ProjectsButtonsLayoutControlGroup.Visibility = LayoutVisibility.Always
            SplitterItem1.Visibility = LayoutVisibility.Always
            DataCaptureLayoutControlGroup.Visibility = LayoutVisibility.Always
        End If
    End Sub

    ''' <summary>
    ''' Creates a group named by the text typed in the combo, seeded with the projects currently
    ''' selected in the grid.
    ''' </summary>
    Private Sub NewGroupSimpleButton_Click(sender As Object, e As EventArgs) Handles NewGroupSimpleButton.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False

        Try
            Dim sNewGroupname As String = ProjectGroupsComboBoxEdit.Text.Trim
            If String.IsNullOrWhiteSpace(sNewGroupname) Then
                MessageBox.Show(String.Format("Debe indicar un nombre para la nueva agrupación."),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ProjectGroupsComboBoxEdit.Focus()
                Exit Sub
            End If

            Dim oGroupInfo As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = Nothing
            If ConfigInfo IsNot Nothing Then
                ' Exact name match against existing groups, so each name maps to one group and the
                ' name lookups in GetProjectGroupFromCombo stay unambiguous.
                oGroupInfo = ConfigInfo.ProjectsGroupsList.Find(Function(x) x.GroupName = sNewGroupname)
            End If
            If oGroupInfo IsNot Nothing Then
                MessageBox.Show(String.Format("Ya existe una agrupación con el nombre: {0}", sNewGroupname),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ProjectGroupsComboBoxEdit.Focus()
                Exit Sub
            End If

            Dim answer As DialogResult = MessageBox.Show(String.Format("¿Crear una nueva agrupación con el nombre {0}?", sNewGroupname),
                  "Nueva agrupación", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If answer = DialogResult.Yes Then
                ' ProjectsCodeList is a snapshot of the selection at this moment; later changes
                ' reach it only through the selection handler while this group is
                ' ProjectsGroupSelected.
                oGroupInfo = New CLS_MultiCompanyConfigInfo.ProjectGroupInfo With {
                    .GroupName = sNewGroupname,
                    .ProjectsCodeList = GetSelectedProjectsFromGroup()
                }
                If ConfigInfo.ProjectsGroupsList Is Nothing Then
                    ConfigInfo.ProjectsGroupsList = New List(Of CLS_MultiCompanyConfigInfo.ProjectGroupInfo)
                End If
                ConfigInfo.ProjectsGroupsList.Add(oGroupInfo)

                ' The combo is rebuilt from the list, and ProjectsGroupSelected is updated only if
                ' the combo still resolves to a group after the reload.
                LoadComboGroups()
                Dim x As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
                If x IsNot Nothing Then
                    ProjectsGroupSelected = x.GroupName
                End If
                MessageBox.Show(String.Format("Agrupación {0} creada correctamente.", sNewGroupname),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("NewGroupSimpleButton_Click: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the group currently shown in the combo after confirmation; the project entries
    ''' themselves are not touched.
    ''' </summary>
    Private Sub DeleteGroupSimpleButton_Click(sender As Object, e As EventArgs) Handles DeleteGroupSimpleButton.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False

        Try
            Dim oGroupInfo As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
            If oGroupInfo Is Nothing Then
                MessageBox.Show(String.Format("No ha seleccionado una agrupación para eliminar."),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim result As DialogResult = MessageBox.Show(String.Format("¿Borrar la agrupación {0}?", oGroupInfo.GroupName),
                    "Borrar agrupación", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If result = DialogResult.Yes Then
                    ConfigInfo.ProjectsGroupsList.Remove(oGroupInfo)
                    LoadComboGroups()
                    ' Resetting the index runs SelectProjectsFromGroup through
                    ' SelectedIndexChanged, which sets ProjectsGroupSelected to Nothing, so the
                    ' cleared selection below cannot be written into any group.
                    ProjectGroupsComboBoxEdit.SelectedIndex = -1
                    ProjectsGridView.ClearSelection()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("DeleteGroupSimpleButton_Click: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    Private Sub ProjectGroupsComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectGroupsComboBoxEdit.SelectedIndexChanged
        Try
            SelectProjectsFromGroup()
        Catch ex As Exception
            MessageBox.Show(String.Format("ProjectGroupsComboBoxEdit_SelectedIndexChanged: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid selection back into the group shown in the combo, but only when that group
    ''' is ProjectsGroupSelected. Example: switching from group A to group B,
    ''' SelectProjectsFromGroup clears the selection and selects B's rows while
    ''' ProjectsGroupSelected is still A, so the names differ and neither group is overwritten; the
    ''' name becomes B only after the programmatic selection is done.
    ''' </summary>
    Private Sub ProjectsGridView_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            Dim oGroupInfo As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
            If oGroupInfo IsNot Nothing Then
                If oGroupInfo.GroupName = ProjectsGroupSelected Then
                    oGroupInfo.ProjectsCodeList = GetSelectedProjectsFromGroup()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ProjectsGridView_SelectionChanged: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the capture panel with empty fields for a new project entry.
    ''' </summary>
    Private Sub AddProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles AddProjectSimpleButton.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False

        Try
            EnableControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("AddProjectSimpleButton_Click: {0}", ex.Message),
               "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Handles only the first non-group row among the selected rows; Exit For ends the loop after
    ''' one confirmation prompt, whether the answer is Yes or No.
    ''' </summary>
    Private Sub RemoveProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveProjectSimpleButton.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try
            Dim iRows As Int32() = ProjectsGridView.GetSelectedRows
            For Each rowHandle As Int32 In iRows
                If ProjectsGridView.IsGroupRow(rowHandle) Then
                    Continue For
                End If

                Dim oProjectConfigInfo As CLS_MultiCompanyConfigInfo.ProjectConfigInfo = TryCast(ProjectsGridView.GetRow(rowHandle), CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                Dim answer As DialogResult = MessageBox.Show(String.Format("¿Realmente desea eliminar este proyecto [{0} - {1}] de la configuración?", oProjectConfigInfo.RFC, oProjectConfigInfo.ProjectId),
                        "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer = DialogResult.Yes Then
                    ' Removes the row from the grid and also asks ConfigInfo to delete the entry
                    ' by its code.
                    ProjectsGridView.DeleteRow(rowHandle)
                    ConfigInfo.DeleteProyectConfig(oProjectConfigInfo.Code)
                End If
                Exit For
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("RemoveProjectSimpleButton_Click: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' The splitter doubles as a toggle: a collapsed splitter means the capture panel is closed, so
    ''' a click opens it through Add; otherwise the click cancels the capture.
    ''' </summary>
    Private Sub SplitterItem1_Click(sender As Object, e As EventArgs) Handles SplitterItem1.Click
        If SplitterItem1.IsCollapsed Then
            AddProjectSimpleButton.PerformClick()
        Else
            CancelSimpleButton.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Validates the captured entry and appends it. The checks run in order: code present, RFC
    ''' present, RFC format through CLS_RegEx.IsRFCValid, numeric project id, then uniqueness of
    ''' code, project id and RFC against the existing entries. The first failure shows its message
    ''' and leaves the panel open.
    ''' </summary>
    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False

        Try
            Cursor = Cursors.WaitCursor

            If String.IsNullOrWhiteSpace(CodeTextEdit.Text) Then
                MessageBox.Show("Falta capturar la clave de la configuración.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If String.IsNullOrWhiteSpace(RFCTextEdit.Text) Then
                MessageBox.Show("Falta capturar RFC.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If Not LORVAVEX.EVRERA.BusinessLayer.CLS_RegEx.IsRFCValid(RFCTextEdit.Text) Then
                MessageBox.Show("El RFC capturado no es válido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The lookup's DisplayMember is Id, so its text is the project id. IsNumeric here
            ' guards the CInt calls below; a numeric value too large for Int32 would still throw,
            ' and the Catch reports it.
            If String.IsNullOrEmpty(IdProjectLookUpEdit.Text) OrElse Not IsNumeric(IdProjectLookUpEdit.Text) Then
                MessageBox.Show("Falta capturar el Id del proyecto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If ConfigInfo.ProjectsConfigList.Exists(Function(x) x.Code = CodeTextEdit.Text.Trim) Then
                MessageBox.Show(String.Format("La clave [{0}] ya está en uso.", CodeTextEdit.Text),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Example: if an existing entry has ProjectId 7 and the lookup shows "7", the entry is
            ' rejected even when the code and RFC are new.
            If ConfigInfo.ProjectsConfigList.Exists(Function(x) x.ProjectId = CInt(IdProjectLookUpEdit.Text)) Then
                MessageBox.Show(String.Format("El Id de proyecto [{0}] ya está en uso.", IdProjectLookUpEdit.Text),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If ConfigInfo.ProjectsConfigList.Exists(Function(x) x.RFC = RFCTextEdit.Text) Then
                MessageBox.Show(String.Format("La empresa [{0}] ya está en uso.", RFCTextEdit.Text),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ConfigInfo.ProjectsConfigList.Add(New CLS_MultiCompanyConfigInfo.ProjectConfigInfo() With
                {.Code = CodeTextEdit.Text.Trim, .RFC = RFCTextEdit.Text.Trim, .ProjectId = CInt(IdProjectLookUpEdit.Text.Trim)})
            ' A List(Of T) raises no change notifications, so the grid is refreshed by hand after
            ' the Add.
            ProjectsGridControl.RefreshDataSource()
            ' Closes the capture panel and clears its fields only after a successful add.
            DisableControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("OkSimpleButton_Click: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes the capture panel and discards whatever was typed.
    ''' </summary>
    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try
            DisableControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("CancelSimpleButton_Click: {0}", ex.Message),
                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            OkSimpleButton.Tag = Nothing
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

#End Region

#Region "Screen Util"
    ''' <summary>
    ''' Order matters here. The combo items must exist before SelectedItem is set. The grid must be
    ''' bound before the group is restored so that SelectProjectsFromGroup finds rows.
    ''' </summary>
    Private Sub FillControls()
        LoadComboGroups()
        LoadProjectsFromLicense()

        ProjectsGridControl.DataSource = ConfigInfo.ProjectsConfigList
        ProjectsGridControl.RefreshDataSource()

        If Not String.IsNullOrWhiteSpace(ProjectsGroupSelected) Then
            Dim oGroupInfo = ConfigInfo.ProjectsGroupsList.Find(Function(x) x.GroupName = ProjectsGroupSelected)
            If oGroupInfo IsNot Nothing Then
                ' Checking the box runs the group-mode handler; setting SelectedItem then selects
                ' the group's projects through SelectedIndexChanged.
                GroupCheckEdit.Checked = True
                ProjectGroupsComboBoxEdit.SelectedItem = ProjectsGroupSelected
            End If
        End If

        ' The handler is attached only after the initial group is restored. The saved
        ' ProjectsGroupSelected already equals the combo's group at that point, so the
        ' ClearSelection in SelectProjectsFromGroup would otherwise wipe that group's code list.
        AddHandler ProjectsGridView.SelectionChanged, AddressOf ProjectsGridView_SelectionChanged

        ' Processes pending window messages so the bound grid and the combo repaint before Load
        ' returns.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Mirror of EnableControls. It clears and locks the capture fields, collapses the splitter,
    ''' and re-enables Add and Remove. The Enabled state of Add is what the group-mode handler reads
    ''' as "no capture in progress".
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
    ''' Unlocks and clears the capture fields, expands the splitter, and disables Add and Remove
    ''' until the capture is confirmed or cancelled.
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
        CodeTextEdit.Focus()
    End Sub

    ''' <summary>
    ''' Fills the project-id lookup from the projects returned by DeserializeProjects, as a
    ''' two-column table of Id and ConfigurationName. When the list is Nothing or empty, the lookup
    ''' is left as it was.
    ''' </summary>
    Private Sub LoadProjectsFromLicense()
        Dim oBL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        Dim oProjectList As List(Of CLS_ProjectInfo) = oBL.DeserializeProjects()
        If oProjectList IsNot Nothing AndAlso oProjectList.Count > 0 Then
            Dim DT As DataTable = New DataTable()
            DT.Columns.Add("Id", GetType(Int32))
            DT.Columns.Add("ConfigurationName", GetType(String))

            For Each oProject As CLS_ProjectInfo In oProjectList
                DT.Rows.Add(oProject.Id, oProject.ConfigurationName)
            Next

            IdProjectLookUpEdit.Properties.DataSource = DT
            IdProjectLookUpEdit.Properties.ValueMember = "Id"
            ' Id is both stored and displayed, which is why OkSimpleButton_Click can read the id
            ' straight from the lookup's Text.
            IdProjectLookUpEdit.Properties.DisplayMember = "Id"
            IdProjectLookUpEdit.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            ' One drop-down row per project, so the whole list shows without scrolling.
            IdProjectLookUpEdit.Properties.DropDownRows = oProjectList.Count
            IdProjectLookUpEdit.Properties.SearchMode = SearchMode.AutoComplete
            IdProjectLookUpEdit.Properties.AutoSearchColumnIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the group names in list order. The combo holds names only, so
    ''' callers resolve the group object by name through GetProjectGroupFromCombo. A failure is
    ''' rethrown with this method's name as a prefix, so a caller's message reads like
    ''' "NewGroupSimpleButton_Click: LoadComboGroups: ...".
    ''' </summary>
    Private Sub LoadComboGroups()
        Try
            ProjectGroupsComboBoxEdit.Properties.Items.Clear()
            If ConfigInfo IsNot Nothing AndAlso ConfigInfo.ProjectsGroupsList.Count > 0 Then
                For Each projectGroup As CLS_MultiCompanyConfigInfo.ProjectGroupInfo In ConfigInfo.ProjectsGroupsList
                    ProjectGroupsComboBoxEdit.Properties.Items.Add(projectGroup.GroupName)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("LoadComboGroups: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when nothing or only blank text is selected. Otherwise returns the first
    ''' group whose name equals the trimmed selected item, or Nothing if none matches.
    ''' </summary>
    Private Function GetProjectGroupFromCombo() As CLS_MultiCompanyConfigInfo.ProjectGroupInfo
        If ProjectGroupsComboBoxEdit.SelectedItem Is Nothing OrElse
                String.IsNullOrWhiteSpace(ProjectGroupsComboBoxEdit.SelectedItem.ToString) Then
            Return Nothing
        End If

        Dim sGroupName As String = ProjectGroupsComboBoxEdit.SelectedItem.ToString.Trim
        Return ConfigInfo.ProjectsGroupsList.Find(Function(x) x.GroupName = sGroupName)
    End Function

    ''' <summary>
    ''' Replaces the grid selection with the rows whose Code appears in the chosen group's
    ''' ProjectsCodeList. Rows with a blank code are never selected. With no group chosen, the
    ''' selection is simply cleared.
    ''' </summary>
    Private Sub SelectProjectsFromGroup()
        Try
            ProjectsGridView.ClearSelection()

            Dim oGroupInfo As CLS_MultiCompanyConfigInfo.ProjectGroupInfo = GetProjectGroupFromCombo()
            If oGroupInfo IsNot Nothing Then
                ' Uses 0 through RowCount - 1 as row handles; each row is cast to the entry type
                ' and skipped if the cast yields Nothing.
                For idx As Integer = 0 To ProjectsGridView.RowCount - 1
                    Dim oProjectInfo = TryCast(ProjectsGridView.GetRow(idx), CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    If oProjectInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oProjectInfo.Code) Then
                        If oGroupInfo.ProjectsCodeList.Contains(oProjectInfo.Code) Then
                            ProjectsGridView.SelectRow(idx)
                        End If
                    End If
                Next
            End If

            ' Set last, after the programmatic selection, so the selection handler ignores the
            ' changes made above (see ProjectsGridView_SelectionChanged).
            ProjectsGroupSelected = If(oGroupInfo Is Nothing OrElse String.IsNullOrWhiteSpace(oGroupInfo.GroupName), Nothing, oGroupInfo.GroupName)
        Catch ex As Exception
            Throw New Exception(String.Format("SelectProjectsFromGroup: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Collects the distinct, non-blank codes of the selected data rows and skips group rows.
    ''' Returns an empty list, not Nothing, when nothing is selected. Example: selecting two rows
    ''' that both have code "A" yields one entry, "A".
    ''' </summary>
    Private Function GetSelectedProjectsFromGroup() As List(Of String)
        Try
            Dim aProjectsList As New List(Of String)
            Dim iRows As Int32() = ProjectsGridView.GetSelectedRows
            For Each rowHandle As Integer In iRows
                If ProjectsGridView.IsGroupRow(rowHandle) Then
                    Continue For
                End If
                Dim oProjectInfo = TryCast(ProjectsGridView.GetRow(rowHandle), CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                If oProjectInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oProjectInfo.Code) Then
                    If Not aProjectsList.Contains(oProjectInfo.Code) Then
                        aProjectsList.Add(oProjectInfo.Code)
                    End If
                End If
            Next
            Return aProjectsList
        Catch ex As Exception
            Throw New Exception(String.Format("GetSelectedProjectsFromGroup: {0}", ex.Message))
        End Try
    End Function
#End Region

#Region "Utils"
    ''' <summary>
    ''' Replaces ConfigInfo with the stored configuration. Only FillControls binds the grid and
    ''' combo, so calling this after Load leaves them showing the previous lists.
    ''' </summary>
    Public Sub LoadConfig()
        Try
            ConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig
        Catch ex As Exception
            Throw New Exception(String.Format("LoadConfig: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current ConfigInfo, including any group code lists rewritten by grid selection
    ''' changes.
    ''' </summary>
    Public Sub SaveConfig()
        Try
            CLS_MultiCompanyConfigInfo.SaveConfig(ConfigInfo)
        Catch ex As Exception
            Throw New Exception(String.Format("SaveConfig: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
