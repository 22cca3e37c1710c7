' Wizard form that edits the import settings and the company data. On load it reads the general
' configuration and the shared gInterfaseBetaConfig, using new empty objects when either is
' absent, binds both to editor controls, and fills the company header control. Committing the
' general page flushes pending control edits into the bound objects and then saves both
' configurations, copying the sort order and both directories into the interface configuration.
' The company page can only be committed when the header control reports valid data; committing
' saves the company and creates a default branch row when none exists.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC670012
    ''' <summary>
    ''' General configuration object for the form's whole life; the controls bind to it on load and
    ''' commit saves it.
    ''' </summary>
    Dim GeneralConfigInfo As CLS_GeneralConfigInfo

    Private Sub xFEC670012_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Dim _ClsGeneralConfigBAL As New CLS_GeneralConfigBAL
            Dim _ClsInterfaseBetaConfigBAL As New CLS_InterfaseBetaConfigBAL
            GeneralConfigInfo = _ClsGeneralConfigBAL.LoadGeneralConfiguracion
            ' A new default object is bound instead of Nothing, so the page can still be filled in
            ' and saved.
            If GeneralConfigInfo Is Nothing Then
                GeneralConfigInfo = New CLS_GeneralConfigInfo
            End If
            'cargamos los datos de la interface beta
            gInterfaseBetaConfig = _ClsInterfaseBetaConfigBAL.LoadConfiguration
            If gInterfaseBetaConfig Is Nothing Then
                gInterfaseBetaConfig = New CLS_InterfaseBetaConfigInfo
            End If

            ' The cast maps by numeric value, so both sort-order enums must keep matching values.
            gInterfaseBetaConfig.OrdenarProcesadosPor = CType(GeneralConfigInfo.ImportProcessSortBy, CLS_InterfaseBetaConfigInfo.eOrdenarProcesadosPor)
            If gInterfaseBetaConfig Is Nothing Then
                gInterfaseBetaConfig = New CLS_InterfaseBetaConfigInfo
            End If

            'cargar los cores para la importacion
            Dim z = [Enum].GetNames(GetType(CLS_GeneralConfigInfo.eImportProcessSortBy))
            If z IsNot Nothing AndAlso z.Length > 0 Then
                For Each c In z
                    ImportProcessSortByComboBoxEdit.Properties.Items.Add(c)
                Next
            End If
            ' These bindings copy control values into the configuration objects when edits end;
            ' commit forces that step so nothing typed is lost.
            ImportInputDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportInputDirectory")
            ImportedDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportedDirectory")
            OldDaysAllowedForImportSpinEdit.DataBindings.Add("Value", GeneralConfigInfo, "OldDaysAllowedForImport")
            AllowImportUnauthorizedCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "AllowImportUnauthorized")
            ImportCFDIdentityCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ImportCFDIdentity")
            ValidateXMLCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ValidateXMLforWebService")
            ImportProcessSortByComboBoxEdit.DataBindings.Add("selectedIndex", GeneralConfigInfo, "ImportProcessSortBy")
            PDFRequiresCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "IsPDFRequired")


            SendEmailResultsCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultEmail")
            EmailForResultsTextEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "EmailForResults")
            AutoStartCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AutoStart")
            CloseWhenFinishCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "CloseWhenFinish")
            SendResultsToSuppliersCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultsToSuppliers")

            ' Failures here are rethrown into the catch below, where they are shown; the
            ' configurations are already set by then, so the form stays open.
            LoadCompanyInformation()

        Catch ex As Exception
            ' A failure is reported. When the general or interface configuration could not be
            ' loaded, the form is closed, as there is nothing to edit or save.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If GeneralConfigInfo Is Nothing OrElse gInterfaseBetaConfig Is Nothing Then
                ' Close is queued through BeginInvoke so it runs after the Load handler has
                ' finished.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            End If
        End Try
    End Sub

    Private Sub GeneralConfigWizardPage_PageCommit(sender As Object, e As EventArgs) Handles GeneralConfigWizardPage.PageCommit
        ' Pending edits are flushed first so that the objects saved below hold what the controls
        ' currently show.
        EndCurrentEdit()
        EndControlCurrentEdit(EmailForResultsTextEdit, "Text")
        Dim _ClsGeneralConfigBAL As New CLS_GeneralConfigBAL
        'guardamos los datos de configuracion general
        _ClsGeneralConfigBAL.Save(GeneralConfigInfo)

        Dim _ClsInterfaseBetaConfigBAL As New CLS_InterfaseBetaConfigBAL
        ' Sort order and directories are copied again because the user may have changed them. An
        ' input directory set on the page becomes the interface's ImportPath.
        gInterfaseBetaConfig.OrdenarProcesadosPor = CType(GeneralConfigInfo.ImportProcessSortBy, CLS_InterfaseBetaConfigInfo.eOrdenarProcesadosPor)

        gInterfaseBetaConfig.ImportPath = GeneralConfigInfo.ImportInputDirectory
        gInterfaseBetaConfig.ProcessedPath = GeneralConfigInfo.ImportedDirectory
        _ClsInterfaseBetaConfigBAL.Save(gInterfaseBetaConfig)
    End Sub

    Private Sub WizardPage1_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles WizardPage1.PageValidating

        'aqui la validacion de la empresa
        If Not BookHeaderXtraUserControl1.DataIsValid Then
            ' A False result keeps the wizard on this page, so the commit handler below only sees
            ' data the header control accepted.
            e.Valid = False
        End If
    End Sub

    Private Sub WizardPage1_PageCommit(sender As Object, e As EventArgs) Handles WizardPage1.PageCommit
        Try
            SaveCompany()
        Catch ex As Exception
            ' The error is shown and not rethrown, so a failed save does not stop the wizard.
            MessageBox.Show("ModGlobal.PerformCompanyInfo: " & ex.Message)
        End Try
    End Sub


    Private Sub EndCurrentEdit()

        ' The first binding that throws ends the block, so the bindings after it are not flushed.
        ' If the second one fails, the last four keep their pending values.
        Try
            ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()
            AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            ValidateXMLCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))

        End Try
    End Sub

    Private Sub EndControlCurrentEdit(Control As Control, PropertyName As String)
        ' A null control, an empty property name or a control with no bindings is ignored, as is a
        ' property with no binding.
        If Control IsNot Nothing AndAlso Not String.IsNullOrEmpty(PropertyName) Then
            If Control.DataBindings.Count > 0 Then
                Dim objBinding As Binding =
                            Control.DataBindings(PropertyName)
                If objBinding IsNot Nothing AndAlso objBinding.BindingManagerBase IsNot Nothing Then
                    objBinding.BindingManagerBase.EndCurrentEdit()
                End If
            End If
        End If
    End Sub


#Region "Methods"


#Region "Company"
    ''' <summary>
    ''' Carga la informacion generral de la empresa mediante el contorl BookHeaderXtraUserControl
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadCompanyInformation()
        Try
            Dim objBL As New CLS_CompaniaBAL
            Dim objBookBL As New CLS_Book
            ' The company book is found by name and filtered to its document number; a number of 5
            ' gives the filter "NUM_DOC = 5".
            Dim BookId As Integer = objBookBL.GetId("eFact_CompanyInfo")
            Dim DocumentNumber As Integer = objBL.GetDocumentNumber()
            Dim strFilter As String = String.Format("NUM_DOC = {0}", DocumentNumber)
            Dim ds As New CLS_BookDataset(BookId, strFilter)
            BookHeaderXtraUserControl1.BookId = BookId
            If ds.HeaderTable IsNot Nothing Then
                ' A blank row is added when no company record exists, so the header control always
                ' has a row to edit. SaveCompany later reads this row.
                If ds.HeaderTable.Rows.Count <= 0 Then
                    ds.HeaderTable.Rows.Add(ds.HeaderTable.NewRow)
                End If
                BookHeaderXtraUserControl1.BookDataset = ds
                BookHeaderXtraUserControl1.ProgramMessageStaticBarItem = ProgramMessageBarStaticItem
                BookHeaderXtraUserControl1.LoadControls()
                BookHeaderXtraUserControl1.Dock = DockStyle.Fill
                ' A positive document number means a stored company record exists and its values
                ' are shown. Otherwise the control's environment values are initialised for a new
                ' record.
                If objBL.GetDocumentNumber > 0 Then
                    'cargar la info de la empresa
                    'cargar la informacion
                    BookHeaderXtraUserControl1.objDocumentUI.SetDocumentNumber(ds.HeaderTable)
                Else
                    'inicializar la info de la empresa
                    BookHeaderXtraUserControl1.objDocumentUI.InitializeEnvironmentVariables()

                End If

            Else
                ' A missing header table is raised as an error with an empty message, which the
                ' Load handler then shows.
                Throw New System.Exception(String.Empty)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Guarda la informacion general de la empresa que esta siendo usada 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveCompany()
        ' The company header is saved before the branch book is read, so the copied fields come
        ' from the values just committed.
        BookHeaderXtraUserControl1.Save()
        Dim objBL As New CLS_SucursalBAL
        Dim objBookBL As New CLS_Book
        Dim BookId As Integer = objBookBL.GetId("eFact_Sucursales")
        Dim DocumentNumber As Integer = objBL.GetDocumentNumber()
        Dim strFilter As String = String.Format("NUM_DOC = {0}", DocumentNumber)
        Dim ds As New CLS_BookDataset(BookId, strFilter)

        ' A branch is created only when none exists for the document number, so repeated commits
        ' do not add duplicates. Its address, RFC and phone are copied from the first company row,
        ' Localidad is left empty and the name is fixed as "Matriz".
        If ds.HeaderTable.Rows.Count <= 0 Then
            Dim row As DataRow = ds.HeaderTable.NewRow
            row.BeginEdit()
            row("Calle") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Calle")
            row("CodigoPostal") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("CodigoPostal")
            row("Colonia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Colonia")
            row("Localidad") = ""
            row("Municipio") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Municipio")
            row("NoExterior") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("NoExterior")
            row("NoInterior") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("NoInterior")
            row("Estado") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Estado")
            row("Pais") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Pais")
            row("Nombre") = "Matriz"
            row("RFC") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("RFC")
            row("Telefono") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Telefono")
            row("Referencia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Referencia")
            row.EndEdit()
            ds.HeaderTable.Rows.Add(row)
            ' Update writes the new branch row back through the book dataset.
            ds.Update()
        End If
        ' Clears the status bar message once the save has finished.
        SetProgramMessage("")
    End Sub
#End Region

#End Region

    Private Sub linkVideoDemo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkVideoDemo.LinkClicked
        ' The address is opened by the shell's default handler, normally a web browser.
        Process.Start("https://player.vimeo.com/video/76711467?autoplay=1")
    End Sub
End Class
