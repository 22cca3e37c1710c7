' Edits a list of company entries, each pairing an RFC with a database name, loaded from and saved
' back to a configuration file. On load the stored configuration is bound to the grid, and the
' project lookup is filled from the license projects. The Add button opens the side panel, where
' OK checks and appends an entry and Cancel closes the panel again. Removing and adding change
' only the in-memory Config.COMPANIES list, which reaches the file only when Guardar is clicked.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities

Namespace Forms
Public Class xFEC140010
    ''' <summary>
    ''' Reads and writes the configuration file; Load fills Config from it and Guardar writes Config
    ''' back.
    ''' </summary>
    Private MultiEconfig As New CLS_MultiEConfigInfo_BAL
    ''' <summary>
    ''' Replaced on Load by the loaded object, so the grid binds to that object's COMPANIES list,
    ''' not to this initial instance.
    ''' </summary>
    Private Config As New CLS_COMPANIES_Info

    Private Sub ConfigMultiempresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Name
            ' The config must be loaded before FillControls, because FillControls binds the grid
            ' to Config.COMPANIES.
            Config = MultiEconfig.LoadFromFile()
            FillControls()
            LoadProjectsFromLicense()
            SplitContainerControl1.CollapsePanel = SplitCollapsePanel.Panel2
            SplitContainerControl1.Collapsed = True
            ' Leaves the editors disabled and empty with the panel collapsed, so the add flow can
            ' only start from the Add button.
            DisableControls()
        Catch ex As Exception
            ' Errors from FillControls arrive here with a "FillControls:" prefix added by that
            ' method.
            MessageBox.Show($"xCNC100010_Load: {ex.Message}", "Información!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            MultiEconfig.SaveToFile(Config)
            MessageBox.Show("Configuración guardada correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Close()
        Catch ex As Exception
            MessageBox.Show($"GuardarBarButtonItem_ItemClick: {ex.Message} ")
        End Try
    End Sub

    ''' <summary>
    ''' An empty RFC passes here and is rejected later by OK. Setting e.Cancel keeps focus in the
    ''' editor until the text is valid or cleared.
    ''' </summary>
    Private Sub RFCTextEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RFCTextEdit.Validating
        Dim textEdit = TryCast(sender, TextEdit)
        If Not String.IsNullOrEmpty(textEdit.Text) Then
            Dim sMessage As String = String.Empty
            ' Together with the pattern below this accepts exactly 12 or 13 characters: 3 letters,
            ' 6 digits and 3 characters gives 12, and 4 letters, 6 digits and 3 characters gives
            ' 13, as in XAXX010101000. The pattern alone would also pass 9 or 10 characters
            ' without the last group, and this length test rejects those.
            If textEdit.Text.Length <> 12 AndAlso textEdit.Text.Length <> 13 Then
                sMessage = "Debe escribir un RFC válido. Ejemplo: XAXX010101000"
            End If
            Dim sRegExpRFCPatern = "^[A-Z&]{3,4}(\d{6})(([A-Z0-9]){3})?$"
            ' The pattern has no case-insensitive option, so lowercase letters fail.
            If Not System.Text.RegularExpressions.Regex.Match(textEdit.Text, sRegExpRFCPatern).Success Then
                sMessage = "Debe escribir un RFC válido. Ejemplo: XAXX010101000"
            End If
            If Not String.IsNullOrEmpty(sMessage) Then
                MessageBox.Show(sMessage, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub AddProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles AddProjectSimpleButton.Click
        EnableControls()
    End Sub

    Private Sub RemoveProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveProjectSimpleButton.Click
        ' bEnableEvents gates the handlers; the Finally block sets it back to True.
        If bEnableEvents = False Then : Exit Sub : End If
        Try
            ' Deletion stops while one company remains, so the configuration always keeps at least
            ' one entry.
            If Config.COMPANIES Is Nothing OrElse Config.COMPANIES.Count = 1 Then
                MessageBox.Show("No es posible borrar. Se requiere que esté configurado por lo menos una empresa.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim eListaProductosRemover As New List(Of String)
            ' Group rows carry no CONFIGURATION object and are skipped. Exit For means only the
            ' first selected data row is handled per click, and answering No ends the handler.
            For Each sFila As String In ProjectsGridView.GetSelectedRows
                If ProjectsGridView.IsGroupRow(sFila) Then : Continue For : End If
                Dim ObjetoSeleccionado = TryCast(ProjectsGridView.GetRow(sFila), CONFIGURATION)
                If MessageBox.Show($"¿Realmente desea eliminar este proyecto [{ObjetoSeleccionado.RFC} - {ObjetoSeleccionado.FacturakDb}] de la configuración?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ProjectsGridView.DeleteRow(sFila)
                Else
                    Exit Sub
                End If
                Exit For
            Next
        Catch ex As Exception
            MessageBox.Show("Error en RemoveProjectSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click
        If bEnableEvents = False Then : Exit Sub : End If
        Try
            Cursor = Cursors.WaitCursor
            If String.IsNullOrEmpty(RFCTextEdit.Text) Then
                MessageBox.Show("Falta capturar RFC", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If String.IsNullOrEmpty(IdProjectLookUpEdit.Text) Then
                MessageBox.Show("Falta capturar IdProyecto", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Duplicates are found by exact, case-sensitive RFC equality.
            If Config.COMPANIES.Exists(Function(x) x.RFC = RFCTextEdit.Text) Then
                MessageBox.Show($"La empresa [{RFCTextEdit.Text}] ya está en uso", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' IdProjectLookUpEdit.Text holds the Database column value, because that column is
            ' both the value member and the display member in LoadProjectsFromLicense.
            Config.COMPANIES.Add(New CONFIGURATION With {.RFC = RFCTextEdit.Text, .FacturakDb = IdProjectLookUpEdit.Text})
            ' The grid is bound to this list itself, so a refresh is enough to show the new row.
            ProjectsGridControl.RefreshDataSource()
            DisableControls()
        Catch ex As Exception
            MessageBox.Show("OkSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        If bEnableEvents = False Then : Exit Sub : End If
        Try
            ' Holds off the other guarded handlers while the panel is closing.
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            DisableControls()
        Catch ex As Exception
            MessageBox.Show("Error en CancelSimpleButton_Click:" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

#Region "Procedimientos privados"
    Private Sub FillControls()
        Try
            ProjectsGridControl.DataSource = Config.COMPANIES
            ProjectsGridControl.RefreshDataSource()
            Application.DoEvents()
        Catch ex As Exception
            ' Wraps the error so that the Load handler's message shows where it started.
            Throw New Exception($"FillControls: {ex.Message} ")
        End Try
    End Sub

    ''' <summary>
    ''' Clears both editors, so an unfinished entry is discarded. It also re-enables Add and Remove.
    ''' </summary>
    Private Sub DisableControls()
        RFCTextEdit.Enabled = False
        IdProjectLookUpEdit.Enabled = False
        RFCTextEdit.Text = String.Empty
        IdProjectLookUpEdit.EditValue = Nothing
        SplitContainerControl1.Collapsed = True
        AddProjectSimpleButton.Enabled = True
        RemoveProjectSimpleButton.Enabled = True

    End Sub

    ''' <summary>
    ''' Add and Remove stay disabled while the panel is open, so the list changes only through OK or
    ''' Cancel.
    ''' </summary>
    Private Sub EnableControls()
        RFCTextEdit.Enabled = True
        IdProjectLookUpEdit.Enabled = True
        RFCTextEdit.Text = String.Empty
        IdProjectLookUpEdit.EditValue = Nothing
        SplitContainerControl1.Collapsed = False
        AddProjectSimpleButton.Enabled = False
        RemoveProjectSimpleButton.Enabled = False
        RFCTextEdit.Focus()

    End Sub

    Private Sub LoadProjectsFromLicense()
        ' If there are no license projects, the method returns and the lookup keeps no data
        ' source, so no project can be picked and OK rejects the entry.
        Dim ListadoConfiguraciones = New CLS_Project().DeserializeProjects()
        If ListadoConfiguraciones Is Nothing OrElse ListadoConfiguraciones.Count <= 0 Then Exit Sub
        Dim dtTemp = New DataTable
        dtTemp.Columns.Add("Id", GetType(Integer))
        dtTemp.Columns.Add("ConfigurationName", "".GetType)
        dtTemp.Columns.Add("Database", "".GetType)
        For Each objConfig As CLS_ProjectInfo In ListadoConfiguraciones
            ' The project's EbookDatabase fills the Database column, and that value becomes
            ' FacturakDb.
            dtTemp.Rows.Add(objConfig.Id, objConfig.ConfigurationName, objConfig.EbookDatabase)
        Next
        IdProjectLookUpEdit.Properties.DataSource = dtTemp
        IdProjectLookUpEdit.Properties.ValueMember = "Database"
        IdProjectLookUpEdit.Properties.DisplayMember = "Database"
        IdProjectLookUpEdit.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        ' Sizes the drop-down to show every project without scrolling; for example, 5 projects
        ' give 5 rows.
        IdProjectLookUpEdit.Properties.DropDownRows = ListadoConfiguraciones.Count
        IdProjectLookUpEdit.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
    End Sub
#End Region

End Class
End Namespace
