' Runs a wizard that imports a library project into a new project under the license in
' LicenseInfo. On load it fills the category list from the license service, checks that
' LicenseInfo is usable and checks that the license still allows a new project. Each page commit
' loads the data for the next page: category to libraries, library to importable projects, project
' to prefilled creation settings, and creation settings to the business object that the import
' button runs. The handlers share the bEnableEvents flag to skip re-entry while one is working,
' and each handler restores the flag and the cursor in Finally.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls

Public Class CC130010
    Inherits MinetraGeneralXtraForm

    ''' <summary>
    ''' Items are added to the category list box in this list's order, so a list box index maps
    ''' straight to the matching entry here.
    ''' </summary>
    Private CategoryList As List(Of LicenseService.CLS_LibraryInfo)
    ''' <summary>
    ''' Bound as the library list box's DataSource, so its indices match the list box and Id
    ''' supplies SelectedValue.
    ''' </summary>
    Private LicenseList As List(Of LicenseService.CLS_LibraryInfo)
    ''' <summary>
    ''' Set only when the project creation page is committed; the import button calls it, so it is
    ''' Nothing before that commit.
    ''' </summary>
    Private ProjectBAL As LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
    Private m_LicenseInfo As CLS_LicenseInfo
    ''' <summary>
    ''' Must be assigned before the form loads; Load rejects Nothing or an Id of zero or less.
    ''' </summary>
    Public Property LicenseInfo As CLS_LicenseInfo
        Get
            Return Me.m_LicenseInfo
        End Get
        Set(value As CLS_LicenseInfo)
            Me.m_LicenseInfo = value
        End Set
    End Property

    Private Sub CC130010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The setup runs only while bStart is set, and the flag is cleared at once so later Load
        ' events skip it.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor

                Me.StatusMinetraXtraStatusBar.FormName = Me.Name
                Me.StatusMinetraXtraStatusBar.UserName = ""
                Try

                    Me.SetProgramMessage("Obteniendo las categorías de bibliotecas...")
                    Dim Service As New LicenseService.Service
                    Me.CategoryList = Service.ObtenCategoriasDeBibliotecas.ToList()

                    With Me.LibraryCategoryListBoxControl
                        For Each item In Me.CategoryList
                            .Items.Add(item.Name)
                        Next
                        ' Selecting the first category raises SelectedIndexChanged, which shows
                        ' that category's description before the user acts.
                        .SelectedIndex = 0
                    End With

                    Me.SetProgramMessage("Se obtiene la configuración de la licencia...")
                    ' Checked after the categories load; the exception is only reported by the
                    ' Catch below, and the form stays open.
                    If Me.LicenseInfo Is Nothing OrElse Me.LicenseInfo.Id <= 0 Then
                        Throw New Exception("No fue posible encontrar la configuración de la licencia especificada.")
                    End If

                    Me.SetProgramMessage("Se verifica que tenga proyectos disponibles para poder importar las bibliotecas...")
                    ' CanCreateProject never returns False; it throws, so a license with no
                    ' projects left reaches the message box.
                    Me.CanCreateProject()

                Catch ex As Exception
                    ' Errors are shown but not rethrown, so the wizard stays usable after a failed
                    ' load.
                    MessageBox.Show(String.Format("CC130010_Load: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub LibraryCategoryListBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LibraryCategoryListBoxControl.SelectedIndexChanged
        ' Skips -1, which a list box reports when nothing is selected.
        If Me.LibraryCategoryListBoxControl.SelectedIndex >= 0 Then
            Me.CategoryDescriptionLabelControl.Text = Me.CategoryList(Me.LibraryCategoryListBoxControl.SelectedIndex).Description
        End If
    End Sub


#Region "Events Wizard Pages"

    Private Sub LibraryCategorySelectionWizardPage_PageCommit(sender As Object, e As EventArgs) Handles LibraryCategorySelectionWizardPage.PageCommit
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try

                Me.SetProgramMessage("Obteniendo las bibliotecas de la categoría especificada...")
                Dim Service As New LicenseService.Service
                ' The category id is the list position plus one, so the second listed category is
                ' sent as id 2. This relies on the service returning categories in consecutive id
                ' order starting at 1.
                Dim iCategoryId = Me.LibraryCategoryListBoxControl.SelectedIndex + 1
                Me.LicenseList = Service.ObtenLicenciasBibliotecas(iCategoryId, Me.LicenseInfo.Id).ToList()

                With Me.LicenseLibraryListBoxControl
                    .DataSource = Me.LicenseList
                    .DisplayMember = "Name"
                    ' Id becomes SelectedValue, which the next page commit reads as the license
                    ' library id.
                    .ValueMember = "Id"
                    ' Selecting the first library raises SelectedIndexChanged, which fills the
                    ' library description.
                    .SelectedIndex = 0
                End With

            Catch ex As Exception
                MessageBox.Show(String.Format("LibraryCategorySelectionWizardPage_PageCommit: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub LicenseLibraryListBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LicenseLibraryListBoxControl.SelectedIndexChanged
        If Me.LicenseLibraryListBoxControl.SelectedIndex >= 0 Then
            Me.LicenseLibraryDescriptionLabelControl.Text = Me.LicenseList(Me.LicenseLibraryListBoxControl.SelectedIndex).Description
        End If
    End Sub

    Private Sub LibraryLicenseSelectionWizardPage_PageCommit(sender As Object, e As EventArgs) Handles LibraryLicenseSelectionWizardPage.PageCommit
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try

                Me.SetProgramMessage("Obteniendo las bibliotecas disponibles a importar...")
                ' The category id is derived the same way as when the libraries were loaded, so
                ' both service calls get the same category.
                Dim iCategoryId = Me.LibraryCategoryListBoxControl.SelectedIndex + 1
                Dim iLicenseId As Integer = CInt(Me.LicenseLibraryListBoxControl.SelectedValue)

                ' With an id of zero or less the service is not called, and the grid keeps
                ' whatever it showed before.
                If iLicenseId > 0 Then
                    Dim Service As New LicenseService.Service
                    Dim lstProjectLibrary = Service.ObtenProyectosBibliotecas(iCategoryId, iLicenseId).ToList()

                    Me.ProjectLibraryGridControl.DataSource = lstProjectLibrary
                    Me.ProjectLibraryGridView.BestFitColumns()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("LibraryLicenseSelectionWizardPage_PageCommit: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ProjectLibraryWizardPage_PageCommit(sender As Object, e As EventArgs) Handles ProjectLibraryWizardPage.PageCommit
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try

                Me.CreateProjectXtraUserControl1.LicenseInfo = Me.LicenseInfo
                ' The validating handler for this page ensures a row is focused, and that row's
                ' name prefills the new project's name.
                Me.CreateProjectXtraUserControl1.ProjectNameTextEdit.Text = ProjectLibraryGridView.GetFocusedRowCellValue(Me.NameGridColumn).ToString()
                ' The database name suggestions are built from the license serial key rather than
                ' the project name.
                Me.CreateProjectXtraUserControl1.SuggestDatabaseNames(Me.LicenseInfo.SerialKey)

            Catch ex As Exception
                MessageBox.Show(String.Format("ProjectLibraryWizardPage_PageCommit: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' PageValidating runs before PageCommit; setting Valid to False keeps the wizard on the page
    ''' and shows ErrorText.
    ''' </summary>
    Private Sub LibraryCategorySelectionWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles LibraryCategorySelectionWizardPage.PageValidating
        If Me.LibraryCategoryListBoxControl.SelectedIndex < 0 Then
            e.ErrorText = "Debe seleccionar una categoría de licencia a importar."
            e.Valid = False
        Else
            e.ErrorText = ""
            e.Valid = True
        End If
    End Sub

    Private Sub LibraryLicenseSelectionWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles LibraryLicenseSelectionWizardPage.PageValidating
        If Me.LicenseLibraryListBoxControl.SelectedIndex < 0 Then
            e.ErrorText = "Debe seleccionar una de las bibliotecas disponibles."
            e.Valid = False
        Else
            e.ErrorText = ""
            e.Valid = True
        End If
    End Sub

    Private Sub ProjectLibraryWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles ProjectLibraryWizardPage.PageValidating
        ' Checks the focused grid row, so a project must be focused before its name is copied on
        ' commit.
        If Me.ProjectLibraryGridView.GetFocusedRow Is Nothing Then
            e.ErrorText = "Debe seleccionar uno de los proyectos disponibles en la biblioteca."
            e.Valid = False
        Else
            e.ErrorText = ""
            e.Valid = True
        End If
    End Sub

    Private Sub CreateProjectWizardPage_PageCommit(sender As Object, e As EventArgs) Handles CreateProjectWizardPage.PageCommit
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                ' A new business object is made on every commit, so going back and committing
                ' again starts the progress table over.
                Me.ProjectBAL = New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project

                ' The grid shows the business object's progress table; the import button refreshes
                ' it after each run.
                Me.ImportProcessGridControl.DataSource = Me.ProjectBAL.ImportLibraryProgressTable
                Me.ImportProcessGridView.BestFitColumns()

            Catch ex As Exception
                MessageBox.Show(String.Format("CreateProjectWizardPage_PageCommit: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CreateProjectWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles CreateProjectWizardPage.PageValidating
        Try
            Me.SetProgramMessage("Validando la configuración actual del proyecto...")
            ' AndAlso calls CanCreateProject only when the configuration is valid. A False from
            ' the configuration check leaves ErrorText unchanged, while the license check throws
            ' and its message reaches ErrorText through the Catch.
            If Me.CreateProjectXtraUserControl1.ValidateActualConfiguration() AndAlso Me.CanCreateProject() Then
                e.ErrorText = ""
                e.Valid = True
            Else
                e.Valid = False
            End If
        Catch ex As Exception
            e.ErrorText = ex.Message
            e.Valid = False
        Finally
            Me.SetProgramMessage("")
        End Try
    End Sub

#End Region

    Private Sub ImportLibrarySimpleButton_Click(sender As Object, e As EventArgs) Handles ImportLibrarySimpleButton.Click
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                ' The project settings and the Windows authentication choice come from the
                ' creation control. Both outcomes refresh the grid so the result of each step
                ' shows.
                If Me.ProjectBAL.ImportLibrary(Me.CreateProjectXtraUserControl1.GetProjectConfigurationObject, Me.CreateProjectXtraUserControl1.WindowsAuthCheckEdit.Checked) Then
                    Me.ImportProcessGridControl.RefreshDataSource()
                    MessageBox.Show("Biblioteca importada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Me.ImportProcessGridControl.RefreshDataSource()
                    MessageBox.Show("No fue posible importar la biblioteca. Revise el resultado de cada paso.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportLibrarySimpleButton_Click: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Returns True or throws with a message for the user; no caller ever gets False.
    ''' </summary>
    Private Function CanCreateProject() As Boolean
        Dim adapter As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        ' The license service is asked with the serial key, not the license Id.
        If adapter.CanCreateNewProject(Me.LicenseInfo.SerialKey) Then
            Return True
        Else
            Throw New Exception("Debido a la configuración de la licencia, ya no tiene proyectos disponibles para crear un nuevo proyecto. Consulte con su distribuidor.")
        End If
    End Function

End Class
