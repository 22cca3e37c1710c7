' Edits and saves the configuration loaded through CLS_TorlaTia_Info.LoadConfig: a few flags, an
' input folder, a first row, a code field, a grid of binding fields and a multi-company control.
' Load fills both combo boxes from BindingFieldsList. Shown loads ConfigInfo, copies it into the
' controls, binds the grid to its field list, hosts the multi-company control and then triggers a
' reload that adds any missing supplier properties. Save validates, copies the controls back,
' stores the multi-company group and writes the config. Every long handler shares the
' bEnableEvents flag as a reentrancy guard and shows a wait form while it runs.
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor.CLS_TorlaTia_Info

Public Class xFEC1170010

    Private ConfigInfo As GeneralConfig
    Private MultiCompanyConfig As CLS_MultiCompanyConfigInfo

    Private CtrlMultiCompany As CTRL_MultiCompany

    ''' <summary>
    ''' Names offered in the grid's binding combo and the code field combo. The caller must assign
    ''' it before the form loads, because Load reads it only once; Nothing leaves both lists empty.
    ''' </summary>
    Private _BindingFieldsList As List(Of String)
    Public Property BindingFieldsList As List(Of String)
        Get
            Return _BindingFieldsList
        End Get
        Set(value As List(Of String))
            _BindingFieldsList = value
        End Set
    End Property

    Private Sub xFEC1170010_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            If BindingFieldsList IsNot Nothing Then
                BindingRepositoryItemComboBox.Items.AddRange(BindingFieldsList)
            End If
            If BindingFieldsList IsNot Nothing Then
                CodeFieldComboBoxEdit.Properties.Items.AddRange(BindingFieldsList)
            End If

        Catch ex As Exception
            MessageBox.Show($"xFEC1170010_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub xFEC1170010_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The flag is cleared while the handler runs, so repeated or nested events are ignored,
        ' and Finally restores it even after an error.
        If bEnableEvents Then
            bEnableEvents = False
            Dim ProcessString As String
            Cursor = Cursors.WaitCursor
            Dim dlg As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
            Try
                ' Lets the form finish painting before the wait form appears over it.
                Application.DoEvents()
                dlg.ShowWaitForm()
                dlg.SetWaitFormCaption("Espere un momento")
                ProcessString = "Cargando configuración..."
                dlg.SetWaitFormDescription(ProcessString)
                ' ConfigInfo is assigned only here, and the save, discard and reload handlers all
                ' dereference it, so they depend on this step having succeeded.
                ConfigInfo = CLS_TorlaTia_Info.LoadConfig
                FillControls()
                ' The grid is bound straight to the config's list, so discard and reload change
                ' that list in place and only need RefreshDataSource, and a later save writes
                ' those edits.
                BindingFieldsGridControl.DataSource = ConfigInfo.BindingFieldsList
                CtrlMultiCompany = New CTRL_MultiCompany
                ' The group is set before LoadConfig so the control loads the data for that group.
                CtrlMultiCompany.ProjectsGroupSelected = ConfigInfo.MultiCompanyGroup
                CtrlMultiCompany.LoadConfig()
                CtrlMultiCompany.Dock = DockStyle.Fill
                MultiCompanyXtraTabPage.Controls.Add(CtrlMultiCompany)
                'Cargar campos disponibles
                bEnableEvents = True
                ' The reload handler runs only while bEnableEvents is True, so the flag is raised
                ' just for this click and lowered again; otherwise the reload would be skipped on
                ' the first show.
                RecargarBarButtonItem.PerformClick()
                bEnableEvents = False
            Catch ex As Exception
                ' The wait form is closed before the message box so it does not cover it; because
                ' of the visibility check, the second close in Finally does nothing.
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                MessageBox.Show(String.Format("xFEC1170010_Shown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                dlg.Dispose()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Dim ProcessString As String
            Cursor = Cursors.WaitCursor
            Dim dlg As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
            Try
                dlg.ShowWaitForm()
                dlg.SetWaitFormCaption("Guardando")
                ProcessString = "Espere un momento..."
                dlg.SetWaitFormDescription(ProcessString)
                'Forzar la última actualización
                RibbonControl.Focus()
                ' Focus moved to the ribbon first so an editor still in edit mode commits its
                ' value before ReadControls reads it. If validation fails nothing is saved and the
                ' form stays open; validation may also reset the first row to 0.
                If FormIsValid() Then
                    ReadControls()
                    ' Order matters: the control saves its own settings, then its selected group
                    ' is copied into ConfigInfo before ConfigInfo is written.
                    CtrlMultiCompany.SaveConfig()
                    ConfigInfo.MultiCompanyGroup = CtrlMultiCompany.ProjectsGroupSelected
                    CLS_TorlaTia_Info.SaveConfig(ConfigInfo)
                    If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The form closes only after a successful save; on an error it stays open with
                    ' the edits intact.
                    Me.Close()
                End If
            Catch ex As Exception
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                MessageBox.Show(String.Format("GuardarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                dlg.Dispose()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub DescartarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescartarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Dim ProcessString As String
            Cursor = Cursors.WaitCursor
            Dim dlg As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
            Try
                dlg.ShowWaitForm()
                dlg.SetWaitFormCaption("Descartando campos")
                ProcessString = "Espere un momento..."
                dlg.SetWaitFormDescription(ProcessString)

                Dim Selected As New List(Of Integer)
                'Obtener las filas seleccionadas
                For Each r As Integer In BindingFieldsGridView.GetSelectedRows
                    ' Group rows carry no BindingField, so only data rows are collected.
                    If BindingFieldsGridView.IsGroupRow(r) Then Continue For
                    Selected.Add(r)
                Next
                If Selected.Count <= 0 Then
                    MessageBox.Show("No hay campos seleccionados", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub inside Try still runs Finally, so the cursor, the wait form and the
                    ' flag are restored.
                    Exit Sub
                End If

                If MessageBox.Show("¿Descartar campos seleccionados?", "Descartar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Field names are read for every selected handle before anything is removed.
                    ' Removing from the bound list while reading rows would shift the handles:
                    ' with rows 0 and 1 selected, removing row 0 first would make handle 1 point
                    ' at the former row 2.
                    Dim SelectedFieldsList As New List(Of String)
                    For Each s As Integer In Selected
                        Dim bf = TryCast(BindingFieldsGridView.GetRow(s), BindingField)
                        If bf IsNot Nothing Then
                            SelectedFieldsList.Add(bf.FieldName)
                        End If
                    Next
                    For Each f As String In SelectedFieldsList
                        ' RemoveAll matches by name, so every entry with that name goes,
                        ' duplicates included.
                        ConfigInfo.BindingFieldsList.RemoveAll(Function(x) x.FieldName = f)
                    Next
                    BindingFieldsGridControl.RefreshDataSource()
                    ' Clears the selection because its row handles no longer match the shortened
                    ' list.
                    BindingFieldsGridView.ClearSelection()
                End If
            Catch ex As Exception
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                MessageBox.Show(String.Format("DescartarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                dlg.Dispose()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub RecargarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RecargarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Dim ProcessString As String
            Cursor = Cursors.WaitCursor
            Dim dlg As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
            Try
                dlg.ShowWaitForm()
                dlg.SetWaitFormCaption("Recargando campos")
                ProcessString = "Espere un momento..."
                dlg.SetWaitFormDescription(ProcessString)

                'Cargar propiedas de todas las entidades
                Dim BooksPropertiesList As List(Of String) = LoadProperties(GetType(CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo))
                ' Only properties with no entry yet are added, each mapped to itself (a property X
                ' gets FieldName X and BindingFieldName X). Existing entries keep their edited
                ' binding names, and running the reload again adds nothing new. Entries whose
                ' property no longer exists stay until they are discarded.
                For Each p As String In BooksPropertiesList
                    Dim BindingFieldInfo As BindingField = ConfigInfo.BindingFieldsList.Find(
                        Function(x)
                            Return x.FieldName = p
                        End Function
                    )
                    If BindingFieldInfo Is Nothing Then
                        BindingFieldInfo = New BindingField
                        BindingFieldInfo.FieldName = p
                        BindingFieldInfo.BindingFieldName = BindingFieldInfo.FieldName
                        ConfigInfo.BindingFieldsList.Add(BindingFieldInfo)
                    End If
                Next
                BindingFieldsGridControl.RefreshDataSource()

            Catch ex As Exception
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                MessageBox.Show(String.Format("RecargarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If dlg.IsSplashFormVisible Then dlg.CloseWaitForm()
                dlg.Dispose()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub InputButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles InputButtonEdit.ButtonClick
        Try
            ' Cancelling the dialog leaves the current path unchanged.
            Using fdb As New FolderBrowserDialog
                If fdb.ShowDialog = DialogResult.OK Then
                    InputButtonEdit.Text = fdb.SelectedPath
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show($"InputButtonEdit_ButtonClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    '''<summary>
    ''' Llena los controles con la información del ConfigInfo 
    ''' </summary>
    Private Sub FillControls()
        EnableValInternaCheckEdit.Checked = ConfigInfo.EnableValInterna
        AdjustMessagesCheckEdit.Checked = ConfigInfo.AdjustMessajes
        SearchInImagesCheckEdit.Checked = ConfigInfo.PdfSearchTextInImages
        InputButtonEdit.Text = ConfigInfo.InputDirectory
        FirstRowTextEdit.EditValue = ConfigInfo.FirstRow
        ' SelectedItem matches only items already in the list built from BindingFieldsList. If the
        ' saved code field is not among them, it is written as free text so it still shows and is
        ' read back through Text.
        CodeFieldComboBoxEdit.SelectedItem = ConfigInfo.CodeField
        If CodeFieldComboBoxEdit.SelectedItem Is Nothing Then
            CodeFieldComboBoxEdit.Text = ConfigInfo.CodeField
        End If
        ' Processes pending UI messages so the filled controls repaint while the wait form is up.
        Application.DoEvents()
    End Sub

    '''<summary>
    ''' Lee la información de los controles y lo pasa al ConfigInfo
    ''' </summary>
    Private Sub ReadControls()
        ConfigInfo.EnableValInterna = EnableValInternaCheckEdit.Checked
        ConfigInfo.AdjustMessajes = AdjustMessagesCheckEdit.Checked
        ConfigInfo.PdfSearchTextInImages = SearchInImagesCheckEdit.Checked
        ConfigInfo.InputDirectory = InputButtonEdit.Text
        ' Read from Text rather than SelectedItem, so a typed value that is not in the list is
        ' kept.
        ConfigInfo.CodeField = CodeFieldComboBoxEdit.Text
        ' Taken as is; FormIsValid runs before this and has already turned a bad value into 0.
        ConfigInfo.FirstRow = FirstRowTextEdit.EditValue
    End Sub

    Private Function FormIsValid() As Boolean
        ' An empty folder is allowed; saving is blocked only by a non-empty path that does not
        ' exist.
        If Not String.IsNullOrWhiteSpace(InputButtonEdit.Text) AndAlso Not IO.Directory.Exists(InputButtonEdit.Text) Then
            MessageBox.Show("El directorio de entrada no es válido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            InputButtonEdit.Focus()
            Return False
        End If
        Try
            ' Validando la fila de la tabla en el Excel
            If String.IsNullOrWhiteSpace(FirstRowTextEdit.Text) OrElse CType(FirstRowTextEdit.Text, Integer) <= 0 Then
                FirstRowTextEdit.EditValue = 0
            End If
        Catch ex As Exception
            FirstRowTextEdit.EditValue = 0
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the type's public instance properties, since GetProperties is called with no flags.
    ''' A property named ID in any letter case ("Id", "id") is skipped. Any failure is thrown again
    ''' as a plain Exception with the method name prefixed to the message.
    ''' </summary>
    Public Shared Function LoadProperties(ObjectType As Type) As List(Of String)

        Try
            Dim properties As PropertyInfo() = ObjectType.GetProperties()
            Dim PropertiesList As New List(Of String)
            For Each p As PropertyInfo In properties
                If p.Name.ToUpper = "ID" Then Continue For
                PropertiesList.Add(p.Name)
            Next
            Return PropertiesList
        Catch ex As Exception
            Throw New Exception(String.Format("LoadProperties: {0}", ex.Message))
        End Try
    End Function

End Class
