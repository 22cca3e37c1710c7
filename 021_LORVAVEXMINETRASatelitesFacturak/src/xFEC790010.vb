' Runs a DevExpress wizard that sets up electronic invoicing: company data, general CFDI settings,
' certificates and folio series. On load it sets the page texts and loads the company header book
' and the stored configuration. ChekPages then swaps a list page for its "add" page when no
' certificates or series exist. As the user moves forward, the validating handlers check input and
' save certificates and series. The commit handlers save the company (plus a first branch) and the
' general configuration, which also decides which folio pages show. The addCertificates and
' addFolios flags tell the validating handlers whether an add page is in use, and bEnableEvents
' stops the guarded handlers from running while one of them is busy.
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA
Imports DevExpress.XtraWizard

Public Class xFEC790010
    Dim m_TipoBAL As CLS_TipoComprobanteBAL
    Dim GeneralConfigInfo As CLS_GeneralConfigInfo
    Dim GeneralConfigBal As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
    Dim dt As DataTable


    ''' <summary>
    ''' True while the add-certificate page is in use. It is set by the add button or by ChekPages
    ''' and cleared once the certificates are saved, and SaveCertificates does nothing while it is
    ''' False.
    ''' </summary>
    Dim addCertificates As Boolean = False
    ''' <summary>
    ''' Same role as addCertificates for the add-series page: AddFoliosWizardPage_PageValidating
    ''' only checks and saves a series while this is True.
    ''' </summary>
    Dim addFolios As Boolean = False
    Private m_SerieInfo As CLS_SerieInfo

    Public Property SerieInfo() As CLS_SerieInfo
        Get
            Return m_SerieInfo
        End Get
        Set(ByVal value As CLS_SerieInfo)
            m_SerieInfo = value
        End Set
    End Property

    Dim m_IsReciboNEt As Boolean

    ''' <summary>
    ''' Read only by LoadText during Load, so it must be set before the form is shown. Once Load has
    ''' run, changing it no longer changes the page texts.
    ''' </summary>
    Public Property IsReciboNET() As Boolean
        Get
            Return m_IsReciboNEt
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNEt = value
        End Set
    End Property


    Private Sub xFEC790010_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' bStart and bEnableEvents are both cleared for the whole load, so guarded handlers fired
        ' by controls being filled return at once. The Finally restores both even when a step
        ' throws.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name
                SetProgramMessage("Iniciando el asistente de configuracion inicial de Facturak")
                Try
                    ' Order matters: the texts and the company and configuration data load first,
                    ' and ChekPages runs last to decide which certificate and folio pages are
                    ' visible. An exception stops the remaining steps, but the form still opens
                    ' after the message.
                    LoadText()
                    LoadCompanyInformation()
                    LoadGeneralConfigInformation()
                    ChekPages()
                Catch ex As Exception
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

    Private Sub AddCertificatesSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddCertificatesSimpleButton.Click
        Try
            ' The add page is made visible before SetNextPage, so the wizard moves onto it rather
            ' than skipping it. The flag is set afterwards, so it stays False if navigation
            ' throws.
            AddCertificatesWizardPage.Visible = True
            GeneralWizardControl.SetNextPage()
            addCertificates = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub DeleteCertificatesSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteCertificatesSimpleButton.Click
        Try
            XCertificados1.DeleteCertificate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub AddFoliosSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFoliosSimpleButton.Click
        Try
            AddFoliosWizardPage.Visible = True
            GeneralWizardControl.SetNextPage()
            addFolios = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the series entry dialog modally, then reloads XFolios2 so the list shows any series
    ''' added. The reload runs whatever way the dialog was closed.
    ''' </summary>
    Private Sub AddFolios33SimpleButton_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles AddFolios33SimpleButton.Click
        Try
            Using form As New xFEC240112
                form.Text = "Alta de Serie"
                form.ShowDialog(Me)
            End Using

            XFolios2.InitData()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("AddFolios33SimpleButton_Click_1: {0}", ex.Message))
        End Try
    End Sub

    Private Sub VideoLinkLabel_LinkClicked(
                ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                Handles VideoLinkLabel.LinkClicked
        ' Re-entrancy guard: a second click while the service call is running is ignored until the
        ' Finally restores the flag.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim url As String = ""
                SetProgramMessage("Conectando con el servicio de Facturak...")
                Dim proxy As New CLS_LicenseServiceProxy
                proxy.LicenseServiceActive()
                SetProgramMessage("Obteniendo la información de los programas satellite...")
                ' The list of training programs comes from the license service. Any failure in the
                ' proxy calls lands in the Catch and shows its message with the handler name.
                Dim lista As List(Of CLS_TrainingSatelliteInfo) = proxy.GetTrainingSatellites()
                If lista IsNot Nothing Then
                    If lista.Count > 0 Then
                        For Each satellite As CLS_TrainingSatelliteInfo In lista
                            ' The comparison ignores case, and the first entry whose program code
                            ' matches wins. If none matches, or the list is Nothing or empty, url
                            ' stays empty and nothing is launched.
                            If String.Compare(satellite.ProgramCode, "Facturak", True) = 0 Then
                                url = satellite.UrlTrainingVideo
                                Exit For
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(url) Then
                    SetProgramMessage("Ejecutando el link...")
                    ' Process.Start with a URL opens it in the system's default handler.
                    Process.Start(url)
                End If
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(String.Format("VideoLinkLabel_LinkClicked: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DatosEmpresaWizardPage_PageCommit(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatosEmpresaWizardPage.PageCommit
        Try
            ' Runs when the user leaves the company page forward, after
            ' DatosEmpresaWizardPage_PageValidating has accepted the data. Errors are shown, but
            ' the wizard still moves on.
            SaveCompany()
        Catch ex As Exception
            MessageBox.Show("ModGlobal.PerformCompanyInfo: " & ex.Message)
        End Try
    End Sub

    Private Sub GeneralConfigWizardPage_PageCommit(ByVal sender As Object, ByVal e As EventArgs) Handles GeneralConfigWizardPage.PageCommit
        Try
            ' SaveGeneralConfiguration handles and shows its own errors, so this wrapper has
            ' nothing more to report.
            SaveGeneralConfiguration()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DatosEmpresaWizardPage_PageValidating(ByVal sender As Object, ByVal e As WizardPageValidatingEventArgs) Handles DatosEmpresaWizardPage.PageValidating
        ' Delegates validation to the header control. Setting e.Valid to False keeps the wizard on
        ' the company page.
        If Not BookHeaderXtraUserControl1.DataIsValid Then
            e.Valid = False
        End If
    End Sub

    Private Sub GeneralConfigWizardPage_PageValidating(ByVal sender As Object, ByVal e As WizardPageValidatingEventArgs) Handles GeneralConfigWizardPage.PageValidating
        Try
            ' Checks only run when moving forward, so the user can always go back without choosing
            ' a version.
            If e.Direction = Direction.Forward Then
                If CFDVersionComboBoxEdit.EditValue = Nothing Then
                    CFDVersionComboBoxEdit.Focus()
                    ' Each validation failure is raised as an exception so that the shared Catch
                    ' shows the message and sets e.Valid to False. The failing field has already
                    ' been focused by then.
                    Throw New Exception("Debe elegir una version del certificado..")
                End If

                ' The tax regime is mandatory for CFDI 3.3 and 4.0, the versions offered.
                If String.IsNullOrEmpty(RegimenFiscalTextBox.Text) Then
                    ' Example: with CFDI40 chosen and an empty regime box, the regime box gets
                    ' focus and the page refuses to advance.
                    If CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString OrElse
                        CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then
                        RegimenFiscalTextBox.Focus()
                        Throw New Exception("En esta version de CFD es obligatorio establecer el Regimen Fiscal del empresa.")
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Valid = False
        End Try
    End Sub

    Private Sub AddCertificatesWizardPage_PageValidating(ByVal sender As Object, ByVal e As WizardPageValidatingEventArgs) Handles AddCertificatesWizardPage.PageValidating
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Only forward moves save. Going back leaves the add page and the flag as they
                ' are.
                If e.Direction = Direction.Forward Then
                    ' If the save throws, the pages are not swapped and the flag stays True, so a
                    ' later forward attempt saves again.
                    SaveCertificates()
                    AddCertificatesWizardPage.Visible = False
                    CertificadosWizardPage.Visible = True
                    addCertificates = False
                    ' Reloads the list so the certificate page shown next includes the one just
                    ' saved.
                    XCertificados1.LoadCertificates()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Valid = False
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AddFoliosWizardPage_PageValidating(ByVal sender As Object, ByVal e As WizardPageValidatingEventArgs) _
        Handles AddFoliosWizardPage.PageValidating
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Registrando la serie...")
                If e.Direction = Direction.Forward Then
                    ' The inner Try turns input errors into a message plus e.Valid = False,
                    ' keeping the user on the page. The outer Catch only reports errors and does
                    ' not block navigation.
                    Try
                        ' When the page was not reached through the add button or ChekPages, the
                        ' page passes through without checks.
                        If addFolios Then
                            If AgregarSerie_Folios1.TipoOperacionLookUpEdit.EditValue = Nothing Then
                                AgregarSerie_Folios1.TipoOperacionLookUpEdit.Focus()
                                Throw New Exception("Establesca un tipo de operacion para la serie.")
                            End If
                            If AgregarSerie_Folios1.FileButtonEdit.EditValue = Nothing Then
                                AgregarSerie_Folios1.FileButtonEdit.Focus()
                                Throw New Exception("No se encontro el archivo .lf")
                            End If

                            ' Runs after the two required fields are confirmed. When the control's
                            ' own check fails, the page is blocked without a message from this
                            ' handler.
                            If AgregarSerie_Folios1.isValid Then
                                SaveFolios()
                                AddFoliosWizardPage.Visible = False
                                FoliosWizardPage.Visible = True
                                addFolios = False
                            Else
                                e.Valid = False
                            End If

                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Valid = False
                    End Try
                End If
            Catch exGen As Exception
                Windows.Forms.MessageBox.Show(exGen.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub LoadCompanyInformation()
        Try


            Dim bookId As Integer
            Dim objDocument As CLS_CompaniaBAL
            Dim docNum As Integer
            Dim dataset As CLS_BookDataset
            Dim filter As String
            Dim objBook As CLS_Book

            objDocument = New CLS_CompaniaBAL


            objBook = New CLS_Book()
            ' The company record lives in the "eFact_CompanyInfo" book. The dataset is filtered to
            ' the document number that CLS_CompaniaBAL reports.
            bookId = objBook.GetId("eFact_CompanyInfo")

            docNum = objDocument.GetDocumentNumber()
            ' Example: with a document number of 7 the filter is "NUM_DOC = 7".
            filter = String.Format("NUM_DOC = {0}", docNum)
            dataset = New CLS_BookDataset(bookId, filter)

            BookHeaderXtraUserControl1.BookId = bookId


            If dataset.HeaderTable IsNot Nothing Then
                ' Adds a blank row when no record matches, so the header control always has a row
                ' to bind to and the first save creates the company record.
                If dataset.HeaderTable.Rows.Count <= 0 Then
                    dataset.HeaderTable.Rows.Add(dataset.HeaderTable.NewRow)
                End If

                BookHeaderXtraUserControl1.BookDataset = dataset
                ' The control is given the form's status bar item so it can report progress in the
                ' same place as the form.
                BookHeaderXtraUserControl1.ProgramMessageStaticBarItem = ProgramMessageBarStaticItem
                BookHeaderXtraUserControl1.LoadControls()

                BookHeaderXtraUserControl1.Dock = DockStyle.Fill

                ' A positive document number means an existing record: the header control takes
                ' its number from the loaded row. Otherwise the control starts a new document by
                ' setting up its environment variables.
                If objDocument.GetDocumentNumber > 0 Then
                    BookHeaderXtraUserControl1.objDocumentUI.SetDocumentNumber(dataset.HeaderTable)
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

    Private Sub LoadGeneralConfigInformation()
        Try
            ' The object built here is replaced by the stored configuration a few lines later,
            ' once LoadGeneralConfiguracion returns.
            GeneralConfigInfo = New CLS_GeneralConfigInfo()
            GeneralConfigInfo.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SATELITE_FACTURA_E
            GeneralConfigBal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()


            ' Only CFDI 3.3 and 4.0 are offered. The items are added before SelectedItem is
            ' assigned, so the enum name of the stored version can match one of them.
            CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString)
            CFDVersionComboBoxEdit.Properties.Items.Add(CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString)
            GeneralConfigInfo = GeneralConfigBal.LoadGeneralConfiguracion()

            CFDVersionComboBoxEdit.SelectedItem = GeneralConfigInfo.CFDVersion.ToString
            CheckEdit1.Checked = GeneralConfigInfo.CFDIEnProduccion
            RegimenFiscalTextBox.Text = GeneralConfigInfo.RegimenFiscal

        Catch ex As Exception
            ' Errors here are shown rather than rethrown, so Load continues to ChekPages.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub ChekPages()

        ' No certificates loaded: the list page is hidden and the add page shown in its place,
        ' with its flag set so its validating handler saves.
        If XCertificados1.dt.Rows.Count <= 0 Then
            CertificadosWizardPage.Visible = False
            AddCertificatesWizardPage.Visible = True
            addCertificates = True
        End If
        ' The add-series page replaces the folios page only when the Series table is empty and the
        ' Folios table has exactly one row.
        If XFolios1.ds.Tables("Series").Rows.Count <= 0 AndAlso XFolios1.ds.Tables("Folios").Rows.Count = 1 Then
            FoliosWizardPage.Visible = False
            AddFoliosWizardPage.Visible = True
            addFolios = True
        End If
    End Sub

    Private Sub LoadText()
        ' Only the ReciboNET case changes anything. Otherwise the designer texts stay, including
        ' the training-video link that is hidden here.
        If Me.IsReciboNET Then
            Me.Text = "Asistente de configuracion inicial de ReciboNET"

            WelcomeWizardPage1.Text = "Bienvenido al Asistente de configuración de ReciboNET"
            WelcomeWizardPage1.IntroductionText = "Bienvenido a ReciboNET " & vbNewLine & "El siguiente asistente le guiara paso a paso, para poder realizar adecuadamente la configuracion del sistema de ReciboNET."


            CompletionWizardPage1.FinishText = "Ha terminado satisfactoria mente el asistente de configuración de ReciboNET." & vbNewLine & "En cualquier momento puede cambiar la configuración del sistema entrando en la configuración general del sistema."


            GeneralConfigWizardPage.Text = "Configuración General (ReciboNET)"
            GeneralConfigWizardPage.DescriptionText = "Esta seccion establece las configuraciones necesarias para el sistema de reecibos electronicos."
            DatosEmpresaWizardPage.Text = "Asistente de ReciboNET"
            DatosEmpresaWizardPage.DescriptionText = "En esta seccion del asistente se llenaran los campos con forme a los datos de la empresa emisora del recibo."
            LabelControl1.Visible = False
            VideoLinkLabel.Visible = False
        End If
    End Sub

    Private Sub SimpleButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButton1.Click
        ' Opens the folio dialog in download mode and waits for it to close. It then refreshes the
        ' bought, used and available counters from the stored folio data.
        Dim form As New xFEC270010
        form.IsDownload = True
        form.ShowDialog()

        InitDataFoliosControl()
    End Sub

    Private Sub SimpleButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButton2.Click
        ' Opens the folio purchase page in the default browser, with the license serial from the
        ' global configuration as a query parameter.
        Dim url As String = String.Format("https://www.minetra.com.mx/generafolios33/ComprarFolios.aspx?il={0}", [GLOBAL].CONFIG.LicenseSerial)
        Process.Start(url)
    End Sub

    Private Sub SaveCompany()
        ' Saves the company header first, because the branch row below copies its address fields
        ' from the header's first row.
        BookHeaderXtraUserControl1.Save()

        Dim sucursalBAL As New CLS_SucursalBAL
        Dim BOOK As New CLS_Book

        Dim bookId As Integer = BOOK.GetId("eFact_Sucursales")
        Dim docNum As Integer = sucursalBAL.GetDocumentNumber
        Dim filter As String = String.Format("NUM_DOC = {0}", docNum)
        ' Loads the branch book for the current branch document number in the same way the company
        ' book is loaded.
        Dim cBook As New CLS_BookDataset(bookId, filter)

        ' A branch row named "Matriz" is created only when none exists for that document number,
        ' so committing the page again adds no duplicate. An existing branch is not updated from
        ' the edited company data.
        If cBook.HeaderTable.Rows.Count <= 0 Then
            Dim row As DataRow = cBook.HeaderTable.NewRow
            row.BeginEdit()
            row("Calle") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Calle")
            row("CodigoPostal") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("CodigoPostal")
            row("Colonia") = BookHeaderXtraUserControl1.BookDataset.HeaderTable.Rows(0).Item("Colonia")
            ' Localidad is the only address field not copied from the company row; it is always
            ' stored empty.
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

            cBook.HeaderTable.Rows.Add(row)
            ' Update writes the new branch row back to storage. Until then it exists only in the
            ' in-memory table.
            cBook.Update()
        End If

        SetProgramMessage("")
    End Sub

    Private Sub SaveGeneralConfiguration()
        Try
            With GeneralConfigInfo
                ' The combo items are enum names, so Enum.Parse turns the selected text back into
                ' the eCFDVersion value. No selection makes ToString throw, which the Catch shows
                ' as a message.
                .CFDVersion = [Enum].Parse(GetType(CLS_GeneralConfigInfo.eCFDVersion), CFDVersionComboBoxEdit.SelectedItem.ToString())
                .CFDIEnProduccion = CheckEdit1.Checked
                .RegimenFiscal = RegimenFiscalTextBox.Text
            End With

            ' True for both versions the combo offers, so with any offered version the 3.3-style
            ' folio pages are shown and the older folio pages are hidden.
            Dim cfdI4 As Boolean = GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40
            FoliosWizardPage.Visible = Not cfdI4
            AddFoliosWizardPage.Visible = Not cfdI4
            Folios33WizardPage.Visible = cfdI4
            ControlFoliosWizardPage.Visible = cfdI4
            AddFolios33WizardPage.Visible = FoliosWizardPage.Visible = cfdI4

            ' Both versions share the same pages; only their titles change. For example, choosing
            ' CFDI40 gives "Configuración de Folios CFD 4.0".
            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                Folios33WizardPage.Text = "Configuración de Folios CFD 4.0"
                AddFolios33WizardPage.Text = "Configuración de folios CFDI 4.0"
            End If
            If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                Folios33WizardPage.Text = "Configuración de Folios CFD 3.3"
                AddFolios33WizardPage.Text = "Configuración de folios CFDI 3.3"
            End If

            ' The settings are saved last, so a failure in the page switching above means nothing
            ' is stored.
            GeneralConfigBal.Save(GeneralConfigInfo)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub SaveCertificates()
        ' Nothing is saved when the add page was not in use. This keeps forward moves past an
        ' already-filled certificate list from saving a blank entry.
        If addCertificates Then
            Dim info As New CLS_CertificadoInfo

            ' The key file, certificate file and password are taken as typed into the add control
            ' and passed together to XCertificados1 in one info object.
            info.KeyFile = AgregarCertificados1.KeyFileButtonEdit.Text
            info.CetificateFile = AgregarCertificados1.CertificateFileButtonEdit.Text
            info.Password = AgregarCertificados1.PasswordTextBox.Text

            XCertificados1.AllowMessages = False
            XCertificados1.SaveCertificates(info)

        End If
    End Sub

    Private Sub SaveFolios()
        ' The series built by the add control is activated through XFolios1, the control behind
        ' the folios list page.
        XFolios1.ActivateFolioSerie(AgregarSerie_Folios1.SerieInfo)
    End Sub

    Private Sub InitDataFoliosControl()
        Dim foliosBAL As New CLS_FoliosControlBAL
        Dim foliosInfo As New CLS_FoliosControlInfo

        ' The stored folio totals replace the empty object created above. These figures fill the
        ' counters and the purchase grid.
        foliosInfo = foliosBAL.GetEntityObject()
        CompradosTextEdit.Text = foliosInfo.FoliosComprados.ToString("###,##0")
        ConsumidosTextEdit.Text = foliosInfo.FolioConsumidos.ToString("###,##0")
        ' Available is bought minus used. For example, 1500 bought and 320 used shows "1,180". The
        ' "###,##0" format groups thousands and shows "0" for zero.
        DisponiblesTextEdit.Text = (foliosInfo.FoliosComprados - foliosInfo.FolioConsumidos).ToString("###,##0")
        GridControl1.DataSource = foliosInfo.Folios
        GridColumnFechaCompra.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        ' "G" is the general date and time format: a short date plus a long time in the current
        ' culture.
        GridColumnFechaCompra.DisplayFormat.FormatString = "G"

    End Sub

    Private Sub CFDVersionComboBoxEdit_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CFDVersionComboBoxEdit.SelectedIndexChanged
        Try
            ' Prompts appear only while the general configuration page is the wizard's current
            ' page. When the page is any other, only a switch to CFDI33 does work, loading the
            ' regime data.
            Dim pageName As String = GeneralWizardControl.SelectedPage.Name

            If pageName = "GeneralConfigWizardPage" AndAlso CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then
                If MessageBox.Show("Está cambiando a versión CFDI 3.3, ¿Desea descargar los catálogos del SAT ahora?", "Descarga catálogos de SAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim cfdiMaster As New CLS_CFDIMaster
                    ' Answering Yes downloads the CFDI 3.3 catalogs with this form as owner. The
                    ' folio counters are refreshed either way.
                    cfdiMaster.DescargarCatalogosCfdi33(Me)
                End If
                InitDataFoliosControl()
            ElseIf pageName = "GeneralConfigWizardPage" AndAlso CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI40.ToString Then
                If MessageBox.Show("Está cambiando a versión CFDI 4.0, ¿Desea descargar los catálogos del SAT ahora?", "Descarga catálogos de SAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim cfdiMaster As New CLS_CFDIMaster40
                    ' Answering Yes runs the CFDI 4.0 migration with this form as owner. The folio
                    ' counters are refreshed either way, as in the 3.3 branch.
                    cfdiMaster.MigrateToCFDI40(Me)
                End If
                InitDataFoliosControl()
            ElseIf CFDVersionComboBoxEdit.EditValue = CLS_GeneralConfigInfo.eCFDVersion.CFDI33.ToString Then
                Dim bal As New CLS_CFDIRegimenFiscalBAL
                bal.GetData()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("CFDVersionComboBoxEdit_SelectedIndexChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
