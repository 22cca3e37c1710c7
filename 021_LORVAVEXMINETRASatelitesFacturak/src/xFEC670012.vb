' A configuration wizard form loads two settings objects: the general import settings, and the
' interface settings held in the shared gInterfaseBetaConfig. It binds the wizard controls to
' their properties and embeds a header control that edits the company record. Committing the
' general page first pushes pending control edits into the objects. It then saves the general
' settings, copies the sort order and both directories into the interface settings, and saves
' those as well. Committing the company page saves the company header and, if no branch record
' exists yet, creates one from the company's address.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Public Class xFEC670012

    ''' <summary>
    ''' The Load handler loads this instance and binds it two-way to the import controls, and the
    ''' commit handler saves the same instance, so the controls must stay bound to it rather than to
    ''' a copy.
    ''' </summary>
    Private GeneralConfigInfo As CLS_GeneralConfigInfo

    Private Sub xFEC670012_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim businessLayer As New CLS_GeneralConfigBAL()
            Dim businesscfgLayerInterface As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL
            GeneralConfigInfo = businessLayer.LoadGeneralConfiguracion
            gInterfaseBetaConfig = businesscfgLayerInterface.LoadConfiguration
            If gInterfaseBetaConfig Is Nothing Then gInterfaseBetaConfig = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo

            ' Empty defaults keep the bindings below from failing on Nothing, and the catch closes
            ' the form only when one of these two is still Nothing.
            If GeneralConfigInfo Is Nothing Then GeneralConfigInfo = New CLS_GeneralConfigInfo
            If gInterfaseBetaConfig Is Nothing Then gInterfaseBetaConfig = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_InterfaseBetaConfigInfo

            ' The sort order is copied at load so both settings objects agree even if the user
            ' never commits the general page.
            gInterfaseBetaConfig.OrdenarProcesadosPor = GeneralConfigInfo.ImportProcessSortBy

            ' Names are added in the enum's declaration order. The binding below maps the
            ' property's value straight to a list position, so a stored value of 1 selects the
            ' second name.
            Dim enumNames As String() = System.Enum.GetNames(GetType(CLS_GeneralConfigInfo.eImportProcessSortBy))
            If enumNames IsNot Nothing AndAlso enumNames.Length > 0 Then
                For Each enumValue As String In enumNames
                    Me.ImportProcessSortByComboBoxEdit.Properties.Items.Add(enumValue)
                Next
            End If
            ImportInputDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportInputDirectory")
            ImportedDirectoryButtonEdit.DataBindings.Add("Text", GeneralConfigInfo, "ImportedDirectory")
            OldDaysAllowedForImportSpinEdit.DataBindings.Add("Value", GeneralConfigInfo, "OldDaysAllowedForImport")
            AllowImportUnauthorizedCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "AllowImportUnauthorized")
            ImportCFDIdentityCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ImportCFDIdentity")
            ValidateXMLCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "ValidateXMLforWebService")
            ' This binds the list index, not the text, so it only works because the combo was
            ' filled first.
            ImportProcessSortByComboBoxEdit.DataBindings.Add("selectedIndex", GeneralConfigInfo, "ImportProcessSortBy")
            PDFRequiresCheckEdit.DataBindings.Add("Checked", GeneralConfigInfo, "IsPDFRequired")

            SendEmailResultsCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultEmail")
            EmailForResultsTextEdit.DataBindings.Add("Text", gInterfaseBetaConfig, "EmailForResults")
            AutoStartCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "AutoStart")
            CloseWhenFinishCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "CloseWhenFinish")
            SendResultsToSuppliersCheckEdit.DataBindings.Add("Checked", gInterfaseBetaConfig, "SendResultsToSuppliers")

            ' Errors here are rethrown and end up in the catch below as a message box. The form
            ' still opens, unless the general or interface configuration could not be loaded.
            LoadCompanyInformation()
        Catch ex As Exception
            ' Close is queued with BeginInvoke so it runs after the Load handler has returned
            ' rather than inside it.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If GeneralConfigInfo Is Nothing OrElse gInterfaseBetaConfig Is Nothing Then
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            End If
        End Try
    End Sub

    Private Sub GeneralConfigWizardPage_PageCommit(sender As Object, e As EventArgs) Handles GeneralConfigWizardPage.PageCommit
        ' Values typed into bound controls reach the data source only when the edit ends, so this
        ' flush must come before Save or the last changes would be lost.
        EndCurrentEdit()
        ' The email box is bound to the interface settings, a different data source with its own
        ' binding manager, so it is flushed separately here.
        EndControlCurrentEdit(Me.EmailForResultsTextEdit, "Text")
        Dim facturakBusinesLayer As New CLS_GeneralConfigBAL()
        facturakBusinesLayer.Save(GeneralConfigInfo)

        Dim businesscfgLayerInterface As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL
        ' These are copied after the general settings are saved, so the interface settings store
        ' exactly what the user entered on this page.
        gInterfaseBetaConfig.OrdenarProcesadosPor = GeneralConfigInfo.ImportProcessSortBy
        gInterfaseBetaConfig.ImportPath = GeneralConfigInfo.ImportInputDirectory
        gInterfaseBetaConfig.ProcessedPath = GeneralConfigInfo.ImportedDirectory
        businesscfgLayerInterface.Save(gInterfaseBetaConfig)
    End Sub

    Private Sub WizardPage1_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles WizardPage1.PageValidating
        ' Setting Valid to False keeps the wizard on this page, so PageCommit and SaveCompany run
        ' only when the header control reports valid data.
        If Not BookHeaderXtraUserControl1.DataIsValid() Then
            e.Valid = False
        End If
    End Sub


    Private Sub WizardPage1_PageCommit(sender As Object, e As EventArgs) Handles WizardPage1.PageCommit
        Try
            ' A failure is shown in a message box and not rethrown, so the wizard carries on.
            SaveCompany()
        Catch ex As Exception
            MessageBox.Show("ModGlobal.PerformCompanyInfo: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' If any one call throws, the remaining calls are skipped and the error is only shown, so the
    ''' save in the commit handler still goes ahead.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            Me.ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()
            Me.AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
            Me.ValidateXMLCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' This does nothing when the control is Nothing, the property name is empty, the control has
    ''' no bindings, or no binding exists for that property.
    ''' </summary>
    Private Sub EndControlCurrentEdit(ByVal Control As Control, ByVal PropertyName As String)
        If Control IsNot Nothing AndAlso Not String.IsNullOrEmpty(PropertyName) _
            AndAlso Control.DataBindings.Count > 0 Then
            Dim objBinding As Binding = Control.DataBindings(PropertyName)
            If ((objBinding IsNot Nothing) AndAlso (objBinding.BindingManagerBase IsNot Nothing)) Then
                objBinding.BindingManagerBase.EndCurrentEdit()
            End If
        End If
    End Sub

    Private Sub LoadCompanyInformation()
        Try
            Dim bllCompanyInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            ' The book is looked up by name, and the company's current document number becomes the
            ' NUM_DOC filter, so the dataset holds that company document's header.
            Dim intBookId As Integer = (New CLS_Book).GetId("eFact_CompanyInfo")
            Dim intCurrentDoc As Integer = bllCompanyInfo.GetDocumentNumber
            Dim strFilter As String = String.Format("NUM_DOC = {0}", intCurrentDoc)
            Dim blBookDataset As New CLS_BookDataset(intBookId, strFilter)

            Me.BookHeaderXtraUserControl1.BookId = intBookId

            If blBookDataset.HeaderTable IsNot Nothing Then
                ' When no company row exists yet, an empty one is added so the header control has
                ' a row to edit, and SaveCompany later reads Rows(0).
                If blBookDataset.HeaderTable.Rows.Count <= 0 Then blBookDataset.HeaderTable.Rows.Add(blBookDataset.HeaderTable.NewRow)
                BookHeaderXtraUserControl1.BookDataset = blBookDataset
                BookHeaderXtraUserControl1.ProgramMessageStaticBarItem = Me.ProgramMessageBarStaticItem
                BookHeaderXtraUserControl1.LoadControls()
                BookHeaderXtraUserControl1.Dock = DockStyle.Fill
                ' A positive number means an existing company document whose number is set on the
                ' document UI. Otherwise the environment defaults are initialised for a new
                ' record.
                If (bllCompanyInfo.GetDocumentNumber > 0) Then
                    BookHeaderXtraUserControl1.objDocumentUI.SetDocumentNumber(blBookDataset.HeaderTable)
                Else
                    BookHeaderXtraUserControl1.objDocumentUI.InitializeEnvironmentVariables()
                End If
            Else
                ' A missing header table is treated as a load failure and, through the rethrow,
                ' ends up in the Load handler's message box.
                Throw New Exception("")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub SaveCompany()
        ' The header is saved first so the branch row built below copies the values just entered.
        BookHeaderXtraUserControl1.Save()

        '<<< VERIFICAR SI YA EXISTE LA SUCURSAL QUE CORRESPONDE A LOS DATOS GENERALES >>>'
        Dim objBLL As New CLS_SucursalBAL
        Dim intBookId As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()).GetId("eFact_Sucursales")
        Dim intDoc As Integer = objBLL.GetDocumentNumber
        Dim strFilter As String = String.Format("NUM_DOC = {0}", intDoc)
        Dim objBDS As New CoreFoundation.eBOOK.BusinessLayer.CLS_BookDataset(intBookId, strFilter)

        ' A branch is created only when no row matches the current branch document number. An
        ' existing branch is left as it is, so later address changes are not copied to it.
        If objBDS.HeaderTable.Rows.Count <= 0 Then
            Dim objRow As DataRow = objBDS.HeaderTable.NewRow
            objRow.BeginEdit()

            ' Address fields come from the first company header row, while Localidad is always
            ' blank and Nombre is always "Matriz".
            objRow("Calle") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Calle")
            objRow("CodigoPostal") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("CodigoPostal")
            objRow("Colonia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Colonia")
            objRow("Localidad") = ""
            objRow("Municipio") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Municipio")
            objRow("NoExterior") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("NoExterior")
            objRow("NoInterior") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("NoInterior")
            objRow("Estado") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Estado")
            objRow("Pais") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Pais")
            objRow("Nombre") = "Matriz"
            objRow("RFC") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("RFC")
            objRow("Telefono") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Telefono")
            objRow("Referencia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0)("Referencia")

            objRow.EndEdit()
            objBDS.HeaderTable.Rows.Add(objRow)
            ' Update writes the new branch row to storage, and the row exists only in memory until
            ' then.
            objBDS.Update()
        End If

        ' This clears the status bar message once both records are saved.
        SetProgramMessage("")
    End Sub

    Private Sub linkVideoDemo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkVideoDemo.LinkClicked
        Process.Start("https://player.vimeo.com/video/76711467?autoplay=1")
    End Sub
End Class
