' Loads a settings object and lets the user edit it: check boxes, an input folder, a first row
' number, a code field, a grid of field bindings, and a multi-company control hosted in a tab
' page. The Shown handler loads the settings, fills the editors and binds the grid to the
' settings' binding list. It then builds the multi-company control and triggers a reload, which
' adds a binding for each public property of CLS_SupplierInfo. Discarding removes rows from that
' same list, and saving validates the form, copies the editors back, stores the multi-company
' group and persists everything. Every handler checks and clears the shared bEnableEvents flag, so
' a handler does nothing while another is running.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC1170010
    ''' <summary>
    ''' Stays Nothing until the Shown handler loads it; the save, discard and reload handlers all
    ''' read and change this object.
    ''' </summary>
    Dim ConfigInfo As ValroNor.CLS_TorlaTia_Info.GeneralConfig
    Dim MultiCompanyConfig As CLS_MultiCompanyConfigInfo
    Dim CtrlMultiCompany As CTRL_MultiCompany
    ''' <summary>
    ''' Set by the caller before the form loads; when it is Nothing, neither combo box gets any
    ''' items.
    ''' </summary>
    Public Property BindingFieldsList As List(Of String)

    Private Sub xFEC1170010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ' Both combo boxes get the same caller-supplied names, so the code field can be picked
            ' from the same choices as a binding.
            If Me.BindingFieldsList IsNot Nothing Then BindingRepositoryItemComboBox.Items.AddRange(Me.BindingFieldsList)
            If Me.BindingFieldsList IsNot Nothing Then CodeFieldComboBoxEdit.Properties.Items.AddRange(Me.BindingFieldsList)
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC1170010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#Region "BarButtonItemClick"

    Private Sub xFEC1170010_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' Each handler creates its own wait form and disposes of it in its Finally block, so
            ' none outlives the handler.
            Dim WaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(MINETRA.WinForms.WaitForm1), False, True)
            Try
                Application.DoEvents()
                WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption("Espere un momento")
                WaitForm.SetWaitFormDescription("Cargando configuración...")
                'Se carga información de eBook y se llenan los controles
                ConfigInfo = ValroNor.CLS_TorlaTia_Info.LoadConfig()
                FillControls()
                ' The grid shows the settings' own list, so later Add and RemoveAll calls on
                ' ConfigInfo.BindingFieldsList appear after RefreshDataSource.
                BindingFieldsGridControl.DataSource = ConfigInfo.BindingFieldsList
                CtrlMultiCompany = New CTRL_MultiCompany
                ' The group must be assigned before LoadConfig so the control loads the settings
                ' of the saved group.
                CtrlMultiCompany.ProjectsGroupSelected = ConfigInfo.MultiCompanyGroup
                CtrlMultiCompany.LoadConfig()
                CtrlMultiCompany.Dock = DockStyle.Fill
                MultiCompanyXtraTabPage.Controls.Add(CtrlMultiCompany)
                ' PerformClick runs the reload handler at once, and that handler returns early
                ' unless the flag is True, so it is opened just for that call.
                bEnableEvents = True
                RecargarBarButtonItem.PerformClick()
                ' The reload handler sets the flag to True in its own Finally block, so it is
                ' closed again until this handler's Finally block reopens it.
                bEnableEvents = False
            Catch ex As Exception
                ' The wait form is closed before the message box so the message is not hidden
                ' behind it; Finally only closes it again if it is still visible.
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                MessageBox.Show(String.Format("xFEC1170010_Shown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                'Se cierra la ventana de progreso
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                WaitForm.Dispose()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim WaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(MINETRA.WinForms.WaitForm1), False, True)
            Try
                'Se muestra la ventana de progreso
                WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption("Guardando")
                WaitForm.SetWaitFormDescription("Espere un momento...")
                'Se pasa el foco al objeto RibbonControl para que fuera del Form se detecten las asignaciones en la rejilla de campos
                RibbonControl.Focus()
                ' When validation fails, nothing is saved and the form stays open for correction.
                If FormIsValid() Then
                    ReadControls()
                    ' The group chosen in the multi-company control is copied into ConfigInfo
                    ' before SaveConfig; in the other order the saved settings would keep the
                    ' previous group.
                    CtrlMultiCompany.SaveConfig()
                    ConfigInfo.MultiCompanyGroup = CtrlMultiCompany.ProjectsGroupSelected
                    ValroNor.CLS_TorlaTia_Info.SaveConfig(ConfigInfo)
                    'Se cierra la ventana de progreso
                    If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Closing inside the Try still lets the Finally block dispose of the wait form
                    ' and reset the cursor and flag.
                    Me.Close()
                End If
            Catch ex As Exception
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                MessageBox.Show(String.Format("GuardarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                'Se cierra la ventana de progreso
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                WaitForm.Dispose()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub DescartarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescartarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim WaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(MINETRA.WinForms.WaitForm1), False, True)
            Try
                'Se muestra la ventana de progreso
                WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption("Descartando campos")
                WaitForm.SetWaitFormDescription("Espere un momento...")
                Dim TILIst As New List(Of Integer)
                For Each RowIndex As Integer In BindingFieldsGridView.GetSelectedRows
                    ' Group rows are skipped because they map to no BindingField object.
                    If Not BindingFieldsGridView.IsGroupRow(RowIndex) Then
                        TILIst.Add(RowIndex)
                    End If
                Next
                If TILIst.Count > 0 Then
                    If MessageBox.Show("¿Descartar campos seleccionados?", "Descartar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Field names are gathered before anything is removed, because removing
                        ' items from the bound list would change which row a later handle points
                        ' to.
                        Dim FNList As New List(Of String)
                        For Each ER As Integer In TILIst
                            Dim BindingField As ValroNor.CLS_TorlaTia_Info.BindingField = TryCast(BindingFieldsGridView.GetRow(ER), ValroNor.CLS_TorlaTia_Info.BindingField)
                            If BindingField IsNot Nothing Then FNList.Add(BindingField.FieldName)
                        Next
                        For Each FN As String In FNList
                            ' Copied to a local so the lambda captures this iteration's value.
                            Dim FieldName As String = FN
                            ' RemoveAll drops every entry with that name, including duplicates;
                            ' for example, selecting rows for "Nombre" and "CIF" removes both
                            ' names from the list.
                            ConfigInfo.BindingFieldsList.RemoveAll(Function(x) x.FieldName = FieldName)
                        Next
                        BindingFieldsGridControl.RefreshDataSource()
                        BindingFieldsGridView.ClearSelection()
                    End If
                Else
                    MessageBox.Show("No hay campos seleccionados", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                MessageBox.Show(String.Format("DescartarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                'Se cierra la ventana de progreso
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                WaitForm.Dispose()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub RecargarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RecargarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim WaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(MINETRA.WinForms.WaitForm1), False, True)
            Try
                'Se muestra la ventana de progreso
                WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption("Recargando campos")
                WaitForm.SetWaitFormDescription("Espere un momento...")
                ' Only missing properties are added; existing entries, including any edited
                ' BindingFieldName, are left alone. If "Nombre" is already mapped to
                ' "RazonSocial", it keeps that mapping, and a new property "Email" is added as
                ' Email to Email.
                Dim PropertiesList As List(Of String) = LoadProperties(GetType(CLS_SupplierInfo))
                For Each Prop As String In PropertiesList
                    Dim PropName As String = Prop
                    Dim TmpBindingField As ValroNor.CLS_TorlaTia_Info.BindingField = ConfigInfo.BindingFieldsList.Find(Function(x) x.FieldName = PropName)
                    If TmpBindingField Is Nothing Then
                        TmpBindingField = New ValroNor.CLS_TorlaTia_Info.BindingField
                        With TmpBindingField
                            .FieldName = PropName
                            ' A new binding starts out pointing at a field with the same name as
                            ' the property.
                            .BindingFieldName = .FieldName
                        End With
                        ConfigInfo.BindingFieldsList.Add(TmpBindingField)
                    End If
                Next
                BindingFieldsGridControl.RefreshDataSource()
            Catch ex As Exception
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                MessageBox.Show(String.Format("RecargarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                'Se cierra la ventana de progreso
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                WaitForm.Dispose()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region "ControlsEvents"

    Private Sub InputButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles InputButtonEdit.ButtonClick
        Try
            ' Cancelling the dialog leaves the current folder text unchanged.
            Using FolderBD As New FolderBrowserDialog
                If FolderBD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    InputButtonEdit.Text = FolderBD.SelectedPath
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("InputButtonEdit_ButtonClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies the loaded settings into the editors; this is the reverse of ReadControls.
    ''' </summary>
    Private Sub FillControls()
        Me.EnableValInternaCheckEdit.Checked = ConfigInfo.EnableValInterna
        Me.AdjustMessagesCheckEdit.Checked = ConfigInfo.AdjustMessajes
        Me.SearchInImagesCheckEdit.Checked = ConfigInfo.PdfSearchTextInImages
        'Importación de proveedores
        Me.InputButtonEdit.Text = ConfigInfo.InputDirectory
        Me.FirstRowTextEdit.EditValue = ConfigInfo.FirstRow
        Me.CodeFieldComboBoxEdit.SelectedItem = ConfigInfo.CodeField
        ' When the stored code field is not among the combo items (for example, when
        ' BindingFieldsList was Nothing), it is written as text so the value is not lost.
        If Me.CodeFieldComboBoxEdit.SelectedItem Is Nothing Then
            Me.CodeFieldComboBoxEdit.Text = ConfigInfo.CodeField
        End If
        ' Lets the editors repaint while the wait form is still showing.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs only after FormIsValid, which has already turned a blank or invalid first row into 0 so
    ''' that CInt on EditValue gets a number.
    ''' </summary>
    Private Sub ReadControls()
        ConfigInfo.EnableValInterna = Me.EnableValInternaCheckEdit.Checked
        ConfigInfo.AdjustMessajes = Me.AdjustMessagesCheckEdit.Checked
        ConfigInfo.PdfSearchTextInImages = Me.SearchInImagesCheckEdit.Checked
        'Importación de proveedores
        ConfigInfo.InputDirectory = InputButtonEdit.Text
        ' Text is read instead of SelectedItem, so a typed code field that is not in the list is
        ' kept.
        ConfigInfo.CodeField = CodeFieldComboBoxEdit.Text
        ConfigInfo.FirstRow = CInt(FirstRowTextEdit.EditValue)
    End Sub

    ''' <summary>
    ''' An empty input folder is accepted; only a non-empty path to a folder that does not exist
    ''' fails. The first row never causes failure, because it is corrected instead.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        If Not String.IsNullOrWhiteSpace(InputButtonEdit.Text) Then
            If Not IO.Directory.Exists(InputButtonEdit.Text) Then
                MessageBox.Show("El directorio de entrada no es válido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                InputButtonEdit.Focus()
                Return False
            End If
        End If
        'Se valida el valor de la primera fila
        Try
            ' "5" is kept, while "-3", "0" or blank become 0; "abc" makes CInt throw, and the
            ' Catch also sets 0.
            If String.IsNullOrWhiteSpace(Me.FirstRowTextEdit.Text) OrElse Not CInt(Me.FirstRowTextEdit.Text) > 0 Then Me.FirstRowTextEdit.EditValue = 0
        Catch
            Me.FirstRowTextEdit.EditValue = 0
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the names of the type's public properties in reflection order, except any named ID
    ''' in any letter case, because the name is upper-cased before the comparison.
    ''' </summary>
    Public Shared Function LoadProperties(ObjectType As Type) As List(Of String)
        Try
            Dim PropertiesList As System.Reflection.PropertyInfo() = ObjectType.GetProperties
            Dim PropertiesNameList As New List(Of String)
            For Each PropInfo As System.Reflection.PropertyInfo In PropertiesList
                If PropInfo.Name.ToUpper <> "ID" Then PropertiesNameList.Add(PropInfo.Name)
            Next
            Return PropertiesNameList
        Catch ex As Exception
            ' Rethrown with the method name added to the front of the message, so the caller's
            ' message box shows where the error came from.
            Throw New Exception(String.Format("LoadProperties: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
