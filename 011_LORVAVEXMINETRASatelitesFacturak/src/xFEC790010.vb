' Runs a first-time setup wizard for electronic invoicing. It loads the company header record and
' the general configuration into the wizard pages. It then decides whether the certificate and
' folio-series pages show the existing data or an "add" page, and saves each page's data when the
' wizard commits or validates that page. The addCertificates and addFolios flags link the button
' handlers, ChekPages and the validating handlers: while a flag is set, forward validation of the
' matching add page saves new data, clears the flag and swaps the add page for the listing page.
' Event handlers guard against re-entry with the shared bStart and bEnableEvents flags, which are
' restored in Finally blocks.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Public Class xFEC790010

#Region "Propiedades y Variables"
    'Control del tipo de comprobante
    Dim m_TipoBAL As CLS_TipoComprobanteBAL
    ''' <summary>
    ''' Holds the configuration read in LoadGeneralConfigInformation. SaveGeneralConfiguration edits
    ''' it and writes it back through GeneralConfigBal, so both fields must be loaded before the
    ''' general configuration page commits.
    ''' </summary>
    Dim GeneralConfigInfo As CLS_GeneralConfigInfo
    Dim GeneralConfigBal As CLS_GeneralConfigBAL
    Dim dt As DataTable

    ''' <summary>
    ''' While True, validating the matching add page saves new certificates or a new series.
    ''' ChekPages sets these flags when no data exists, and the add buttons set them when the user
    ''' asks to add more.
    ''' </summary>
    Dim addCertificates As Boolean = False
    Dim addFolios As Boolean = False

    Dim m_SerieInfo As CLS_SerieInfo
    ''' <summary>
    ''' Read only by LoadText during Load, so callers must set IsReciboNET before the form is shown
    ''' for the alternate captions to apply.
    ''' </summary>
    Private m_IsReciboNEt As Boolean

#End Region
    
#Region "Propiedades Publicas"
    Public Property SerieInfo() As CLS_SerieInfo
        Get
            Return m_SerieInfo
        End Get
        Set(ByVal value As CLS_SerieInfo)
            m_SerieInfo = value
        End Set
    End Property
    Public Property IsReciboNET() As Boolean
        Get
            Return m_IsReciboNEt
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNEt = value
        End Set
    End Property
#End Region

#Region "Window Events"
    ''' <summary>
    ''' Runs only when both shared flags are True. Clearing them keeps other guarded handlers from
    ''' acting while controls are filled. The Finally block sets both back to True and resets the
    ''' cursor and status text even when loading fails.
    ''' </summary>
    Private Sub xFEC790010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                SetProgramMessage("Iniciando el asistente de configuracion inicial de Facturak")
                Try
                    ' The order matters: captions first, then company and configuration data, and
                    ' ChekPages last, because ChekPages reads the row counts of the certificate
                    ' and folio controls to pick which pages to show.
                    Me.LoadText()
                    Me.LoadCompanyInformation()

                    Me.LoadGeneralConfigInformation()

                    ChekPages()

                Catch ex As Exception
                    ' LoadCompanyInformation rethrows its errors, so a failure to load the company
                    ' record ends up here. The remaining steps of the Try block are then skipped.
                    MessageBox.Show(ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    Cursor = Cursors.Default
                    SetProgramMessage("")
                End Try
            End If
        End If
    End Sub


#End Region

#Region "Habilitacion Global de Certificados"
    ''' <summary>
    ''' The add page is made visible before SetNextPage so the wizard can move onto it. The flag is
    ''' set afterwards, so if navigation throws, the next validation of the page will not save
    ''' anything.
    ''' </summary>
    Private Sub AddCertificatesSimpleButton_Click(sender As Object, e As System.EventArgs) Handles AddCertificatesSimpleButton.Click
        Try
            AddCertificatesWizardPage.Visible = True
            Me.GeneralWizardControl.SetNextPage()

            addCertificates = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub DeleteCertificatesSimpleButton_Click(sender As Object, e As System.EventArgs) Handles DeleteCertificatesSimpleButton.Click
        Try

            ' Deletion is left entirely to the certificates control. This handler only reports its
            ' errors.
            XCertificados1.DeleteCertificate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub AddFoliosSimpleButton_Click(sender As Object, e As System.EventArgs) Handles AddFoliosSimpleButton.Click
        Try
            AddFoliosWizardPage.Visible = True
            Me.GeneralWizardControl.SetNextPage()
            addFolios = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the series dialog modally and disposes it through Using. It then reloads XFolios2 so
    ''' that a series added in the dialog appears in the list.
    ''' </summary>
    Private Sub AddFolios33SimpleButton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFolios33SimpleButton.Click
        Try
            Using dlg As New xFEC240112
                dlg.Text = "Alta de Serie"
                dlg.ShowDialog(Me)
            End Using
            XFolios2.InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("AddFolios33SimpleButton_Click_1: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Opens a training video. The handler asks the license service for the list of training
    ''' entries and takes the UrlTrainingVideo of the first entry whose ProgramCode matches the
    ''' fixed code, ignoring case. If the list is Nothing or empty, or no entry matches, urlTraining
    ''' stays empty and nothing is launched.
    ''' </summary>
    Private Sub VideoLinkLabel_LinkClicked(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                    Handles VideoLinkLabel.LinkClicked
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try


                Dim urlTraining As String = ""
                SetProgramMessage("Conectando con el servicio de Facturak...")

                Dim clLicenseServiceProxy As New CLS_LicenseServiceProxy
                ' The service is activated before the list is requested. Its return value is not
                ' used here.
                clLicenseServiceProxy.LicenseServiceActive()
                SetProgramMessage("Obteniendo la información de los programas satellite...")
                Dim lstTrainingSatellites As List(Of CLS_TrainingSatelliteInfo) = _
                    clLicenseServiceProxy.GetTrainingSatellites()
                If Not lstTrainingSatellites Is Nothing Then
                    If lstTrainingSatellites.Count > 0 Then
                        For Each clTrainingSatellites As CLS_TrainingSatelliteInfo In lstTrainingSatellites
                            If String.Compare(clTrainingSatellites.ProgramCode, "Facturak", True) = 0 Then
                                urlTraining = clTrainingSatellites.UrlTrainingVideo
                                Exit For
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(urlTraining) Then
                    SetProgramMessage("Ejecutando el link...")
                    ' Process.Start receives the URL itself, so the system's default handler for
                    ' that address opens it.
                    System.Diagnostics.Process.Start(urlTraining)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("VideoLinkLabel_LinkClicked: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "PageCommit"
    ''' <summary>
    ''' Saves the company header and makes sure a branch record exists. Errors are shown with a
    ''' fixed prefix and are not passed on to the wizard.
    ''' </summary>
    Private Sub DatosEmpresaWizardPage_PageCommit(sender As Object, e As EventArgs) Handles DatosEmpresaWizardPage.PageCommit
        Try
            SaveCompany()

        Catch ex As Exception
            MessageBox.Show("ModGlobal.PerformCompanyInfo: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SaveGeneralConfiguration shows its own errors, so nothing reaches this handler's Catch block
    ''' from that call.
    ''' </summary>
    Private Sub GeneralConfigWizardPage_PageCommit(sender As Object, e As EventArgs) Handles GeneralConfigWizardPage.PageCommit
        Try
            SaveGeneralConfiguration()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Pagevalidating"


    ''' <summary>
    ''' Leaving e.Valid False keeps the wizard on the company page until the header control reports
    ''' that its data is valid.
    ''' </summary>
    Private Sub DatosEmpresaWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles DatosEmpresaWizardPage.PageValidating
        If Not Me.BookHeaderXtraUserControl1.DataIsValid() Then
            e.Valid = False
        End If
    End Sub

    ''' <summary>
    ''' Checks run only when moving forward, so going back is always allowed. Each rule throws an
    ''' exception after focusing the offending control. The Catch block turns that into a message
    ''' and e.Valid = False, which keeps the page open.
    ''' </summary>
    Private Sub GeneralConfigWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles GeneralConfigWizardPage.PageValidating
        Try
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                If Me.CFDVersionComboBoxEdit.EditValue = Nothing Then
                    Me.CFDVersionComboBoxEdit.Focus()
                    Throw New Exception("Debe elegir una version del certificado..")
                End If
                ' Both versions that LoadGeneralConfigInformation adds to the combo match this
                ' test, so the fiscal regime is required whenever one of them is selected.
                ' EditValue is compared as text with the enum names.
                If String.IsNullOrEmpty(Me.RegimenFiscalTextBox.Text) AndAlso (Me.CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString OrElse
                    Me.CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString) Then
                    Me.RegimenFiscalTextBox.Focus()
                    Throw New Exception("En esta version de CFD es obligatorio establecer el Regimen Fiscal del empresa.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Valid = False
        End Try
    End Sub
    ''' <summary>
    ''' On forward navigation this saves the certificates entered on the add page, replaces the add
    ''' page with the listing page, clears the flag and reloads the list. If saving throws, the page
    ''' stays open and addCertificates stays True, so the next attempt saves again. If bEnableEvents
    ''' is already False, validation passes without saving.
    ''' </summary>
    Private Sub AddCertificatesWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles AddCertificatesWizardPage.PageValidating
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                    SaveCertificates()
                    AddCertificatesWizardPage.Visible = False
                    CertificadosWizardPage.Visible = True
                    addCertificates = False
                    XCertificados1.LoadCertificates()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Valid = False
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Forward navigation saves a new series only while addFolios is True; otherwise the page
    ''' passes without checks. The operation type and the .lf file must both be set, and the
    ''' control's isValid must be True, before SaveFolios runs and the listing page replaces the add
    ''' page.
    ''' </summary>
    Private Sub AddFoliosWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles AddFoliosWizardPage.PageValidating
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Registrando la serie...")
                If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                    Try
                        If addFolios Then
                            If AgregarSerie_Folios1.TipoOperacionLookUpEdit.EditValue = Nothing Then
                                Me.AgregarSerie_Folios1.TipoOperacionLookUpEdit.Focus()
                                Throw New Exception("Establesca un tipo de operacion para la serie.")
                            End If
                            If AgregarSerie_Folios1.FileButtonEdit.EditValue = Nothing Then
                                Me.AgregarSerie_Folios1.FileButtonEdit.Focus()
                                Throw New Exception("No se encontro el archivo .lf")
                            End If
                            If AgregarSerie_Folios1.isValid Then
                                SaveFolios()
                                AddFoliosWizardPage.Visible = False
                                FoliosWizardPage.Visible = True
                                addFolios = False

                            Else
                                ' The control's own validation failed, so the page stays open
                                ' without a message from this handler.
                                e.Valid = False
                            End If
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Valid = False
                    End Try
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region

#Region "Code Funtions"

#Region "LoadOtherProcedureFunctions"

    ''' <summary>
    ''' Finds the book id of the company-info book and filters its dataset by the company's current
    ''' document number; for example, document 5 gives "NUM_DOC = 5". If the filter returns no row,
    ''' a blank row is added so the header control edits a new record. A positive document number is
    ''' then set on the loaded row; otherwise the control initializes its environment variables. A
    ''' missing header table raises an exception that Load reports.
    ''' </summary>
    Private Sub LoadCompanyInformation()
        Try
            Dim clCompaniadBAL As New DefaultBooks.CLS_CompaniaBAL
            Dim intBookId As Integer = (New CLS_Book).GetId("eFact_CompanyInfo")
            Dim intNumDoc As Integer = clCompaniadBAL.GetDocumentNumber()
            Dim strFilter As String = String.Format("NUM_DOC = {0}", intNumDoc)
            Dim clBookDataset As New CLS_BookDataset(intBookId, strFilter)
            BookHeaderXtraUserControl1.BookId = intBookId
            ' GetDocumentNumber is called a second time at the branch below, so that decision
            ' depends on what the BAL returns at that moment.
            If Not (clBookDataset.HeaderTable Is Nothing) Then
                If Not (clBookDataset.HeaderTable.Rows.Count > 0) Then
                    Dim clDataRow As DataRow = clBookDataset.HeaderTable.NewRow()
                    clBookDataset.HeaderTable.Rows.Add(clDataRow)
                End If
                BookHeaderXtraUserControl1.BookDataset = clBookDataset
                BookHeaderXtraUserControl1.ProgramMessageStaticBarItem = ProgramMessageBarStaticItem
                BookHeaderXtraUserControl1.LoadControls()
                BookHeaderXtraUserControl1.Dock = DockStyle.Fill
                If (clCompaniadBAL.GetDocumentNumber() > 0) Then
                    BookHeaderXtraUserControl1.objDocumentUI.SetDocumentNumber(clBookDataset.HeaderTable)
                Else
                    BookHeaderXtraUserControl1.objDocumentUI.InitializeEnvironmentVariables()

                End If
            Else
                Throw New Exception("")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The two version names are added to the combo before SelectedItem is assigned, so the saved
    ''' version can select one of them by its enum text. Errors are shown here and not rethrown, so
    ''' Load still goes on to ChekPages.
    ''' </summary>
    Private Sub LoadGeneralConfigInformation()
        Try
            Me.GeneralConfigInfo = New CLS_GeneralConfigInfo
            Me.GeneralConfigInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Rallenia
            Me.GeneralConfigBal = New CLS_GeneralConfigBAL
            Me.CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString)
            Me.CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString)
            Me.GeneralConfigInfo = Me.GeneralConfigBal.LoadGeneralConfiguracion()

            Me.CFDVersionComboBoxEdit.SelectedItem = Me.GeneralConfigInfo.CFDVersion.ToString
            Me.CheckEdit1.Checked = Me.GeneralConfigInfo.CFDIEnProduccion
            Me.RegimenFiscalTextBox.Text = Me.GeneralConfigInfo.RegimenFiscal
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the certificate add page instead of the listing page when XCertificados1.dt has no
    ''' rows. Shows the folio add page only when the Series table is empty and the Folios table
    ''' holds exactly one row. In each case the matching add flag is set so that forward validation
    ''' saves new data.
    ''' </summary>
    Private Sub ChekPages()
        If XCertificados1.dt.Rows.Count <= 0 Then
            Me.CertificadosWizardPage.Visible = False
            Me.AddCertificatesWizardPage.Visible = True
            addCertificates = True
        End If

        If XFolios1.ds.Tables("Series").Rows.Count <= 0 AndAlso XFolios1.ds.Tables("Folios").Rows.Count = 1 Then
            Me.FoliosWizardPage.Visible = False
            Me.AddFoliosWizardPage.Visible = True
            addFolios = True
        End If
    End Sub
    ''' <summary>
    ''' Changes captions only when IsReciboNET is True; otherwise the designer texts remain. The
    ''' alternate mode also hides the training-video link and its label.
    ''' </summary>
    Private Sub LoadText()
        If IsReciboNET Then
            Me.Text = "Asistente de configuracion inicial de ReciboNET"
            Me.WelcomeWizardPage1.Text = "Bienvenido al Asistente de configuración de ReciboNET"
            Me.WelcomeWizardPage1.IntroductionText = "Bienvenido a ReciboNET " & Chr(13) & Chr(10) & "El siguiente asistente le guiara pas" & _
                "o a paso, para poder realizar adecuadamente la configuracion del sistema de ReciboNET."
            Me.CompletionWizardPage1.FinishText = "Ha terminado satisfactoria mente el asistente de configuración de ReciboNET." & _
                Chr(13) & Chr(10) & "En cualquier momento puede cambiar" + _
                " la configuración del sistema entrando en la configuración general del sistema."
            Me.GeneralConfigWizardPage.Text = "Configuración General (ReciboNET)"
            Me.GeneralConfigWizardPage.DescriptionText = "Esta seccion establece las configuraciones necesarias para el sistema de reecibos ele" & _
                "ctronicos."
            Me.DatosEmpresaWizardPage.Text = "Asistente de ReciboNET"
            Me.DatosEmpresaWizardPage.DescriptionText = "En esta seccion del asistente se llenaran los campos con forme a los datos de la emp" & _
                "resa emisora del recibo."
            Me.LabelControl1.Visible = False
            Me.VideoLinkLabel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the download form in download mode as a modal dialog. It then refreshes the purchased,
    ''' consumed and available folio counts, which the download may have changed.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Dim xDownload As New xFEC270010
        xDownload.IsDownload = True
        xDownload.ShowDialog()
        InitDataFoliosControl()
    End Sub

    ''' <summary>
    ''' Opens the folio purchase page in the default handler, passing the license serial as the
    ''' query value.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        System.Diagnostics.Process.Start(String.Format("https://www.vendor.example/generafolios33/ComprarFolios.aspx?il={0}", LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial))
    End Sub

    ''' <summary>
    ''' Saves the company header first. It then looks up the branch book for the current branch
    ''' document number, and only if no branch row exists does it create one named "Matriz". That
    ''' row copies the address, RFC and phone fields from the first company header row, with
    ''' Localidad left blank. An existing branch row is not updated with later company edits.
    ''' </summary>
    Private Sub SaveCompany()
        Me.BookHeaderXtraUserControl1.Save()

        Dim dao As CLS_SucursalBAL
        dao = New CLS_SucursalBAL()
        Dim intBookId As Integer = (New CLS_Book).GetId("eFact_Sucursales")
        Dim intNumDoc As Integer = dao.GetDocumentNumber()
        Dim strFilter As String = String.Format("NUM_DOC = {0}", intNumDoc)

        Dim dsBook As New CLS_BookDataset(intBookId, strFilter)
        If Not (dsBook.HeaderTable.Rows.Count > 0) Then
            Dim drNew As DataRow
            drNew = dsBook.HeaderTable.NewRow()
            If Not (drNew Is Nothing) Then
                drNew.BeginEdit()
                drNew.Item("Calle") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Calle")
                drNew.Item("CodigoPostal") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("CodigoPostal")
                drNew.Item("Colonia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Colonia")
                drNew.Item("Localidad") = ""
                drNew.Item("Municipio") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Municipio")
                drNew.Item("NoExterior") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("NoExterior")
                drNew.Item("NoInterior") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("NoInterior")
                drNew.Item("Estado") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Estado")
                drNew.Item("Pais") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Pais")
                drNew.Item("Nombre") = "Matriz"
                drNew.Item("RFC") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("RFC")
                drNew.Item("Telefono") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Telefono")
                drNew.Item("Referencia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Referencia")
                drNew.EndEdit()
                dsBook.HeaderTable.Rows.Add(drNew)
            End If
            ' Update runs only in the creation branch, so when a branch already exists the branch
            ' book is not written.
            dsBook.Update()
        End If
        SetProgramMessage("")

    End Sub
    ''' <summary>
    ''' Copies the combo, check box and regime text into GeneralConfigInfo and switches folio pages
    ''' by version before saving. The version is parsed back from the combo text, which works
    ''' because the items were added as enum names. A missing selection throws, and the Catch block
    ''' reports it, skipping the page changes and the save.
    ''' </summary>
    Private Sub SaveGeneralConfiguration()
        Try
            With GeneralConfigInfo
                .CFDVersion = System.Enum.Parse(GetType(CLS_GeneralConfigInfo.eCFDVersion), Me.CFDVersionComboBoxEdit.SelectedItem.ToString)
                .CFDIEnProduccion = Me.CheckEdit1.Checked
                .RegimenFiscal = Me.RegimenFiscalTextBox.Text
            End With
            ' Despite its name, this flag is True for either CFDI 3.3 or CFDI 4.0. In those cases
            ' the older folio pages are hidden and the newer folio and folio-control pages are
            ' shown.
            Dim blIsCfdi40 As Boolean = Me.GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse Me.GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40
            FoliosWizardPage.Visible = Not blIsCfdi40
            AddFoliosWizardPage.Visible = Not blIsCfdi40
            Folios33WizardPage.Visible = blIsCfdi40
            ControlFoliosWizardPage.Visible = blIsCfdi40
            AddFolios33WizardPage.Visible = FoliosWizardPage.Visible = blIsCfdi40
            ' The page captions follow the chosen version, so the same pair of pages serves both
            ' 3.3 and 4.0.
            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                Folios33WizardPage.Text = "Configuración de Folios CFD 4.0"
                AddFolios33WizardPage.Text = "Configuración de folios CFDI 4.0"
            End If
            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                Folios33WizardPage.Text = "Configuración de Folios CFD 3.3"
                AddFolios33WizardPage.Text = "Configuración de folios CFDI 3.3"
            End If


            Dim igResult As Integer = Me.GeneralConfigBal.Save(GeneralConfigInfo)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing unless addCertificates is set. It builds the certificate info from the key file
    ''' path, certificate file path and password typed on the add page. The control's own messages
    ''' are turned off before SaveCertificates, so any failure surfaces as an exception in the
    ''' validating handler.
    ''' </summary>
    Private Sub SaveCertificates()
        If addCertificates Then
            Dim igResult As Integer = 0
            Dim info As New CLS_CertificadoInfo
            With info
                .KeyFile = AgregarCertificados1.KeyFileButtonEdit.Text
                .CetificateFile = AgregarCertificados1.CertificateFileButtonEdit.Text
                .Password = AgregarCertificados1.PasswordTextBox.Text
            End With
            XCertificados1.AllowMessages = False

            igResult = XCertificados1.SaveCertificates(info)
        End If
    End Sub
    ''' <summary>
    ''' Activates the series that the add-series control currently holds in SerieInfo.
    ''' </summary>
    Private Sub SaveFolios()
        XFolios1.ActivateFolioSerie(AgregarSerie_Folios1.SerieInfo)
    End Sub

#End Region

#Region "Functions and procedures"

    ''' <summary>
    ''' Reads the folio control record and shows its counts with group separators. Available is
    ''' purchased minus consumed; for example, 1500 and 230 show "1,500", "230" and "1,270" with
    ''' comma grouping. A zero count shows "0" because of the final 0 in the format. The grid lists
    ''' the purchases, and its purchase-date column uses the general date-time format "G".
    ''' </summary>
    Private Sub InitDataFoliosControl()
        Dim dao = New BusinessLayer.CLS_FoliosControlBAL()
        Dim objMaster As New CLS_FoliosControlInfo()

        objMaster = dao.GetEntityObject()
        CompradosTextEdit.Text = objMaster.FoliosComprados.ToString("###,##0")
        ConsumidosTextEdit.Text = objMaster.FolioConsumidos.ToString("###,##0")
        DisponiblesTextEdit.Text = (objMaster.FoliosComprados - objMaster.FolioConsumidos).ToString("###,##0")
        GridControl1.DataSource = objMaster.Folios
        GridColumnFechaCompra.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        GridColumnFechaCompra.DisplayFormat.FormatString = "G"
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Acts only while the general configuration page is selected. Choosing 3.3 offers to download
    ''' catalogs, and choosing 4.0 offers a migration. In both cases the folio counts are refreshed
    ''' afterwards, whatever the user answers. On any other page, choosing 3.3 only reads regime
    ''' data through CLS_CFDIRegimenFiscalBAL.
    ''' </summary>
    Private Sub CFDVersionComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CFDVersionComboBoxEdit.SelectedIndexChanged
        Try
            Dim strWizardPageName As String = Me.GeneralWizardControl.SelectedPage.Name
            If strWizardPageName = "GeneralConfigWizardPage" AndAlso CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then

                If MessageBox.Show("Está cambiando a versión CFDI 3.3, ¿Desea descargar los catálogos del SAT ahora?", "Descarga catálogos de SAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim objMaster As New CLS_CFDIMaster()
                    ' The form is passed in as the owner of the download, which runs only after
                    ' the user answers Yes.
                    objMaster.DescargarCatalogosCfdi33(Me)
                End If
                InitDataFoliosControl()
            ElseIf strWizardPageName = "GeneralConfigWizardPage" AndAlso CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then
                If MessageBox.Show("Está cambiando a versión CFDI 4.0, ¿Desea descargar los catálogos del SAT ahora?", "Descarga catálogos de SAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim objMaster40 As New CLS_CFDIMaster40()
                    ' The migration receives the form the same way and runs only after a Yes
                    ' answer.
                    objMaster40.MigrateToCFDI40(Me)
                End If
                InitDataFoliosControl()
            ElseIf CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then
                Dim objMaster As New CLS_CFDIRegimenFiscalBAL()
                Dim dt As DataTable = objMaster.GetData()
            End If
        Catch ex As Exception
            ' Errors from the download, migration or count refresh are reported here, and the
            ' selected version stays in the combo.
            MessageBox.Show(String.Format("CFDVersionComboBoxEdit_SelectedIndexChanged: {0}", ex.Message), "Información", _
                               MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
       
    End Sub
End Class
