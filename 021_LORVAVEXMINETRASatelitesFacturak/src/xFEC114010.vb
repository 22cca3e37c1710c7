' A wizard form that moves the company's invoicing setup to a newer CFDI version. Load shows
' company and license data and can prepare two grids of clients and products that lack a ledger
' account. The information page builds CapturaInfo, and the license page checks the serial key.
' The account pages store each chosen account in temporary columns and, for clients, in
' per-account sessions held in CollCuentaMayor. Forward validation of MigrarWizardPage then runs
' every step in order: it creates accounts, updates catalogs, registers the license and sends
' CapturaInfo, and only then sets Completado.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.GLOBAL

Imports OldGlobal = LORVAVEX.PROCNASA.GLOBAL
Imports DefaultBooksBusinessLayer = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports DefaultBooksEntityObjects = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Public Class xFEC114010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Propiedades Personalizadas"
    ''' <summary>
    ''' Filled by InstalarSerialKey from the license service, using the configured project code
    ''' converted to Integer.
    ''' </summary>
    Private m_Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
    Public Property Project() As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(ByVal value As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            m_Project = value
        End Set
    End Property
    ''' <summary>
    ''' Load resets this to False; it becomes True only after every migration step in
    ''' MigrarWizardPage_PageValidating has succeeded.
    ''' </summary>
    Private m_Completado As Boolean
    Public Property Completado() As Boolean
        Get
            Return m_Completado
        End Get
        Set(ByVal value As Boolean)
            m_Completado = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before the form loads, because Load calls CargarAyudas, which reads the general
    ''' config and the accounts through this connection.
    ''' </summary>
    Private m_CxCConnectionString As String
    Public Property CxCConnectionString() As String
        Get
            Return m_CxCConnectionString
        End Get
        Set(ByVal value As String)
            m_CxCConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field and forwards to the serial key control, so assigning a new proxy here
    ''' replaces the one the control holds.
    ''' </summary>
    Public Property LicenseServiceProxy() As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    ''' <summary>
    ''' When False, Load hides both account pages, and every account handler and migration step
    ''' checks this flag and does nothing; both constructors set it to True.
    ''' </summary>
    Public Property AsignarCuentas() As Boolean
        Get
            Return m_AsignarCuentas
        End Get
        Set(ByVal value As Boolean)
            m_AsignarCuentas = value
        End Set
    End Property
    ''' <summary>
    ''' Selects the program code the serial key control validates against; the default code also
    ''' gates the VerifySeriePAG call after migration.
    ''' </summary>
    Private m_ProjectCode As String
    Public Property ProjectCode() As String
        Get
            Return m_ProjectCode
        End Get
        Set(ByVal value As String)
            m_ProjectCode = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Built only when the information page passes forward validation; InformarCambioCFDI33 sends
    ''' whatever the last such pass produced.
    ''' </summary>
    Dim CapturaInfo As CLS_CapturaCambioV33INFO
    ''' <summary>
    ''' Parent accounts for clients and products taken from the general config by CargarAyudas; they
    ''' stay Nothing if that lookup fails, and Load then throws when it reads CveCtaContable.
    ''' </summary>
    Dim CtaClientesInfo As DefaultBooksEntityObjects.CLS_CuentaContableInfo
    Dim CtaProductosInfo As DefaultBooksEntityObjects.CLS_CuentaContableInfo
    ''' <summary>
    ''' Copies of the CuentasDataSet rows that sit under each parent account; they feed the F4 help
    ''' and the Leave checks of the two account editors.
    ''' </summary>
    Dim dtCtaClientes_Help As New DataTable
    Dim dtCtaProductos_Help As New DataTable
    ''' <summary>
    ''' The client and product sets hold records with num_doc &gt; 0 and an empty account, while
    ''' CuentasDataSet holds the non-leaf accounts (NivelSum &lt;&gt; 8) under either parent.
    ''' </summary>
    Dim ClientesDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Dim ProductosDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Dim CuentasDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Dim ClientesGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Dim ProductosGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' Keyed by account code; each item is a CLS_SESS_VARS mapping client NUM_DOC values to that
    ''' account. ExistCM fills it and AsignarCuentasDefaultClientes consumes and closes it.
    ''' </summary>
    Dim CollCuentaMayor As New Collection
    Dim m_CFDIVersion As String

    Dim ArrCuentasMayor As New List(Of String)

    Dim m_AsignarCuentas As Boolean
    Public Sub New()
        m_CFDIVersion = "3.3"

        ' This call is required by the designer.
        InitializeComponent()
        m_AsignarCuentas = True
        m_ProjectCode = "Facturak"

    End Sub
    ''' <summary>
    ''' Only "3.3" and "4.0" get version-specific work in ActualizarCatalogosCFDI; the version also
    ''' appears in the summary text and in the message sent with CapturaInfo.
    ''' </summary>
    Public Sub New(ByVal CFDIVersion As String)
        m_CFDIVersion = CFDIVersion

        ' This call is required by the designer.
        InitializeComponent()
        m_AsignarCuentas = True
        m_ProjectCode = "Facturak"

    End Sub
    Private Sub xFEC114010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ' Kept disabled; the completion page commit checks it without enabling it.
            CotabilizacionAutomaticaCheckEdit.Enabled = False

            ' Only two project codes are recognized; any other value leaves the control's program
            ' code and product address as this form found them.
            Select Case ProjectCode
                Case "Facturak"
                    ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "Facturak"
                    ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.producto-uno.example/"
                Case "ReciboNET"
                    ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "ReciboNET"
                    ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.producto-dos.example/"
            End Select

            Completado = False

            'Asignar la información del Cliente
            Dim CompaniaBal As New DefaultBooksBusinessLayer.CLS_CompaniaBAL
            Dim CompaniaInfo As New DefaultBooksEntityObjects.CLS_CompaniaInfo
            CompaniaInfo = CompaniaBal.GetCompaniaInfo

            RFCTextEdit.Text = CompaniaInfo.Rfc
            NombreTextEdit.Text = CompaniaInfo.RazonSocial
            LicenciaTextEdit.Text = OldGlobal.CONFIG.LicenseSerial
            IdProyectoTextEdit.Text = OldGlobal.CONFIG.ProjectCode

            'Asignar la información de la Licencia

            RadioGroup1.Properties.Items(0).Enabled = False
            ' With the first option disabled, selecting index 1 forces the serial key path and the
            ' control is enabled for input.
            RadioGroup1.SelectedIndex = 1
            ValidateSatelliteSerialKeyXtraUserControl1.Enabled = True

            ' Must run before the next lines, which read CtaClientesInfo and CtaProductosInfo set
            ' by CargarAyudas.
            CargarAyudas()
            If AsignarCuentas Then
                CtaClientesButtonEdit.Text = CtaClientesInfo.CveCtaContable
                ' The filter keeps records whose CveCtaContable is null or empty. The two Temp
                ' columns hold the picked account code and description until migration turns them
                ' into real accounts.
                ClientesDataSet = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "num_doc > 0 And IsNull(CveCtaContable,'') = ''")
                ClientesDataSet.HeaderTable.Columns.Add("TempCveCtaContable")
                ClientesDataSet.HeaderTable.Columns.Add("TempDescripcion")

                ' Puts the check-mark column at visible index 1 of the clients grid.
                ClientesGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(ClientesGridView)
                ClientesGridCheckMarksSelection.CheckMarkColumn.VisibleIndex = 1

                CtaProductosButtonEdit.Text = CtaProductosInfo.CveCtaContable
                ProductosDataSet = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "num_doc > 0 and IsNull(CveCtaContable,'') = ''")
                ProductosDataSet.HeaderTable.Columns.Add("TempCveCtaContable")
                ProductosDataSet.HeaderTable.Columns.Add("TempDescripcion")

                ProductosGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(ProductosGridView)
                ProductosGridCheckMarksSelection.CheckMarkColumn.VisibleIndex = 1
            Else
                ClientesCuentasWizardPage.Visible = False
                ProductosCuentasWizardPage.Visible = False
                ' {0} is the CFDI version and {1} a line break, so the text lists only the three
                ' steps that remain without the account pages.
                Label3.Text = String.Format("Pasos finales:{1}{1}    *Actualizar catálogos CFDI {0}{1}    *Registrar licencia{1}    *Enviar información sobre cambio de versión", m_CFDIVersion, vbNewLine)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC114010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only on Forward, so going back never blocks. Each check runs only while the earlier
    ''' ones passed, so the user sees one message, about the first missing or invalid field.
    ''' </summary>
    Private Sub InformacionWizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles InformacionWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            Try
                Dim Mensaje As String = ""
                If String.IsNullOrEmpty(NombreContactoTextEdit.Text.Trim) Then
                    Mensaje = "Falta capturar Nombre de Contacto"
                    e.Valid = False
                End If

                If e.Valid Then
                    If String.IsNullOrEmpty(CorreoTextEdit.Text.Trim) Then
                        Mensaje = "Falta capturar Correo de Contacto"
                        e.Valid = False
                    End If
                End If

                If e.Valid Then
                    If Not CLS_Email.IsValidEmailAddress(CorreoTextEdit.Text.Trim) Then
                        Mensaje = "Correo Electrónico Inválido"
                        e.Valid = False
                    End If
                End If

                If e.Valid Then
                    If String.IsNullOrEmpty(DistribuidorTextEdit.Text.Trim) Then
                        Mensaje = "Falta capturar Distribuidor"
                        e.Valid = False
                    End If
                End If

                If e.Valid Then
                    ' A new instance on every successful forward pass, so revisiting the page
                    ' replaces the earlier capture. The free-text fields pass through sqlEscape,
                    ' while RFC and Nombre are copied as shown.
                    CapturaInfo = New CLS_CapturaCambioV33INFO

                    CapturaInfo.RFC = RFCTextEdit.Text
                    CapturaInfo.Nombre = NombreTextEdit.Text
                    CapturaInfo.NombreContacto = Funciones.sqlEscape(NombreContactoTextEdit.Text)
                    CapturaInfo.Telefono = Funciones.sqlEscape(TelefonoTextEdit.Text)
                    CapturaInfo.Correo = Funciones.sqlEscape(CorreoTextEdit.Text)
                    CapturaInfo.Distribuidor = Funciones.sqlEscape(DistribuidorTextEdit.Text)
                    CapturaInfo.IdLicencia = OldGlobal.CONFIG.LicenseCode
                    CapturaInfo.Licencia = LicenciaTextEdit.Text
                    CapturaInfo.IdProyecto = IdProyectoTextEdit.Text
                    CapturaInfo.Usuario = OldGlobal.gUsuario.Iniciales
                    CapturaInfo.Mensaje = String.Format("Cambio a Version CFDI {0}", m_CFDIVersion)
                Else
                    MessageBox.Show(Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("InformacionWizardPage_PageValidating: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Valid = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' While bEnableEvents is False the check is skipped and e.Valid keeps its value. Throwing
    ''' right after setting e.Valid to False sends the message through the Catch, and the Finally
    ''' restores the flag.
    ''' </summary>
    Private Sub LicenciaWizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles LicenciaWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Validando licencia...")
                    Me.Cursor = Cursors.Default
                    If Not ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                        e.Valid = False
                        Throw New Exception("Debe especificar una licencia válida.")
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    Me.Cursor = Cursors.Default
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs once the license page is accepted. Clearing check marks before rebinding makes the
    ''' account grids start with nothing selected and show the current temp values.
    ''' </summary>
    Private Sub LicenciaWizardPage_PageCommit(ByVal sender As Object, ByVal e As System.EventArgs) Handles LicenciaWizardPage.PageCommit
        Try
            If AsignarCuentas Then


                ClientesGridCheckMarksSelection.ClearSelection()
                ClientesGridControl.DataSource = ClientesDataSet.HeaderTable

                ProductosGridCheckMarksSelection.ClearSelection()
                ProductosGridControl.DataSource = ProductosDataSet.HeaderTable

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LicenciaWizardPage_PageCommit: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#Region "Registrar Cuentas"
    ''' <summary>
    ''' For each checked client, finds its row by NUM_DOC, looks up the typed code in CuentasDataSet
    ''' and copies the code and description into the Temp columns. ExistCM then records the client
    ''' under that account. If the code is not in CuentasDataSet, the row is left unchanged without
    ''' a message; with no checked rows nothing happens.
    ''' </summary>
    Private Sub AsignarCtaClientesSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AsignarCtaClientesSimpleButton.Click
        Try

            If AsignarCuentas Then
                If Not String.IsNullOrEmpty(CtaClientesButtonEdit.Text.ToString) Then
                    If ClientesGridCheckMarksSelection IsNot Nothing AndAlso ClientesGridCheckMarksSelection.SelectedCount > 0 Then
                        If MessageBox.Show(String.Format("Asignar Cuenta [{0}] a los clientes seleccionados", CtaClientesButtonEdit.Text), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ProgressPanel1.Visible = True
                            For J As Integer = 0 To ClientesGridCheckMarksSelection.SelectedCount - 1
                                ' With three checked rows the description reads "Procesando
                                ' registro 1 de 3" through "3 de 3".
                                ProgressPanel1.Description = String.Format("Procesando registro {0} de {1}", (J + 1).ToString, ClientesGridCheckMarksSelection.SelectedCount.ToString)
                                Dim Num_Doc As Integer = CType(TryCast(ClientesGridCheckMarksSelection.GetSelectedRow(J), DataRowView)("NUM_DOC"), Integer)
                                ' NUM_DOC is numeric, so the filter value is not quoted.
                                Dim clienteDr As DataRow() = ClientesDataSet.HeaderTable.Select(String.Format("NUM_DOC = {0}", Num_Doc))
                                If clienteDr IsNot Nothing AndAlso clienteDr.Length > 0 Then
                                    Dim CuentaDr As DataRow() = CuentasDataSet.HeaderTable.Select(String.Format("CveCtaContable = '{0}'", CtaClientesButtonEdit.Text))
                                    If CuentaDr IsNot Nothing AndAlso CuentaDr.Length > 0 Then
                                        clienteDr(0).BeginEdit()
                                        clienteDr(0)("TempCveCtaContable") = CuentaDr(0)("CveCtaContable")
                                        clienteDr(0)("TempDescripcion") = CuentaDr(0)("Descripcion")
                                        clienteDr(0).EndEdit()
                                        ' This session entry is what AsignarCuentasDefaultClientes
                                        ' later turns into an account, so the Temp columns alone
                                        ' do not create client accounts.
                                        Call ExistCM(CStr(CuentaDr(0)("CveCtaContable")), Num_Doc.ToString)
                                    End If
                                End If

                                ' Lets the progress panel repaint between rows; the loop itself
                                ' runs on the UI thread.
                                Application.DoEvents()
                            Next

                            ClientesGridCheckMarksSelection.ClearSelection()
                            ClientesGridControl.DataSource = ClientesDataSet.HeaderTable
                            ProgressPanel1.Visible = False
                        End If
                    End If
                Else
                    MessageBox.Show("No ha seleccionado una Cuenta Contable para asignar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception

            ' Rows processed before the exception keep their new Temp values.
            ProgressPanel1.Visible = False
            MessageBox.Show(String.Format("AsignarCtaClientesSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the client button, but only the Temp columns are written;
    ''' AsignarCuentasDefaultProductos later creates a subaccount for each product from them.
    ''' </summary>
    Private Sub AsignarCtaProductosSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AsignarCtaProductosSimpleButton.Click
        Try

            If AsignarCuentas Then
                If Not String.IsNullOrEmpty(CtaProductosButtonEdit.Text.ToString) Then
                    If ProductosGridCheckMarksSelection IsNot Nothing AndAlso ProductosGridCheckMarksSelection.SelectedCount > 0 Then
                        If MessageBox.Show(String.Format("Asignar Cuenta [{0}] a los productos seleccionados", CtaProductosButtonEdit.Text), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ProgressPanel2.Visible = True
                            For J As Integer = 0 To ProductosGridCheckMarksSelection.SelectedCount - 1
                                ProgressPanel2.Description = String.Format("Procesando registro {0} de {1}", (J + 1).ToString, ProductosGridCheckMarksSelection.SelectedCount.ToString)
                                Dim Num_Doc As Integer = CType(TryCast(ProductosGridCheckMarksSelection.GetSelectedRow(J), DataRowView)("NUM_DOC"), Integer)
                                Dim ProductosDr As DataRow() = ProductosDataSet.HeaderTable.Select(String.Format("NUM_DOC = {0}", Num_Doc))
                                If ProductosDr IsNot Nothing AndAlso ProductosDr.Length > 0 Then
                                    Dim CuentaDr As DataRow() = CuentasDataSet.HeaderTable.Select(String.Format("CveCtaContable = '{0}'", CtaProductosButtonEdit.Text))
                                    If CuentaDr IsNot Nothing AndAlso CuentaDr.Length > 0 Then
                                        ProductosDr(0).BeginEdit()
                                        ProductosDr(0)("TempCveCtaContable") = CuentaDr(0)("CveCtaContable")
                                        ProductosDr(0)("TempDescripcion") = CuentaDr(0)("Descripcion")
                                        ProductosDr(0).EndEdit()
                                    End If
                                End If
                            Next

                            ProductosGridCheckMarksSelection.ClearSelection()
                            ProductosGridControl.DataSource = ProductosDataSet.HeaderTable
                            ProgressPanel2.Visible = False
                        End If
                    End If
                Else
                    MessageBox.Show("No ha seleccionado una Cuenta Contable para asignar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ProgressPanel2.Visible = False
            MessageBox.Show(String.Format("AsignarCtaProductosSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks going forward while any product row still has a null TempCveCtaContable, since each
    ''' of those rows needs a parent account during migration.
    ''' </summary>
    Private Sub ProductosCuentasWizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles ProductosCuentasWizardPage.PageValidating
        If AsignarCuentas Then
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                Try
                    'Validar que no haya registros sin cuenta asignada
                    Dim ProductosDr As DataRow() = ProductosDataSet.HeaderTable.Select(String.Format("TempCveCtaContable is NULL", Nothing))
                    If ProductosDr IsNot Nothing AndAlso ProductosDr.Length > 0 Then
                        e.Valid = False
                        MessageBox.Show("Todos los productos deben tener una cuenta contable asignada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("ProductosCuentasWizardPage_PageValidating: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Valid = False
                End Try
            End If
        End If


    End Sub
#End Region
    ''' <summary>
    ''' Runs the migration on forward validation. Each step that fails throws, and the Catch hides
    ''' the panel, shows the message and sets e.Valid to False so the wizard stays on this page.
    ''' Steps that finished before the failure are not undone, and declining the confirmation also
    ''' keeps the page.
    ''' </summary>
    Private Sub MigrarWizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles MigrarWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            Try
                If MessageBox.Show("Apartir de este punto se realizarán algunos procesos de forma automática.¿Desea continuar?",
                                   "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    ProgressPanel3.Visible = True
                    Application.DoEvents()

                    If AsignarCuentas Then
                        ProgressPanel3.Caption = "Asignando cuentas a clientes"
                        ' Clients come before products, and both come before the catalogs and the
                        ' license.
                        If Not AsignarCuentasDefaultClientes() Then
                            Throw New Exception("No fue posible asignarle las cuentas a los clientes")
                        End If
                        Application.DoEvents()


                        ProgressPanel3.Caption = "Asignando cuentas a productos"

                        If Not AsignarCuentasDefaultProductos() Then
                            Throw New Exception("No fue posible asignarle las cuentas a los productos")
                        End If
                        Application.DoEvents()

                    End If

                    ProgressPanel3.Caption = "Actualizando catálogos del SAT"
                    ' Unlike the other steps, this one catches its own error, shows it and returns
                    ' False, so the user sees two messages.
                    If Not ActualizarCatalogosCFDI() Then
                        Throw New Exception(String.Format("No fue posible actualizar los catálogos CFDI {0}", m_CFDIVersion))
                    End If
                    Application.DoEvents()

                    ProgressPanel3.Caption = "Registrando SerialKEY"
                    If Not InstalarSerialKey() Then
                        Throw New Exception("No fue posible registrar la licencia")
                    End If
                    Application.DoEvents()

                    ProgressPanel3.Caption = "Proceso Terminado"
                    ' Sends the CapturaInfo built by the information page.
                    If Not InformarCambioCFDI33() Then
                        Throw New Exception("No fue posible enviar la información de cambio de versión")
                    End If
                    Application.DoEvents()


                    ' Reached only when every earlier step returned True.
                    Completado = True
                    SetProgramMessage("")
                    ProgressPanel3.Visible = False

                    'Compañias PAGOS
                    If ProjectCode = "Facturak" Then
                        ' Called only for the default project code, after Completado is already
                        ' True.
                        Dim ComprobanteReceivedBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ReceivedComprobanteBAL
                        ComprobanteReceivedBal.VerifySeriePAG()
                    End If

                Else
                    e.Valid = False
                    Exit Sub
                End If
            Catch ex As Exception
                ProgressPanel3.Visible = False
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Valid = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Marks the automatic accounting check box as the wizard finishes; the box stays disabled from
    ''' Load.
    ''' </summary>
    Private Sub CompletionWizardPage1_PageCommit(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompletionWizardPage1.PageCommit
        CotabilizacionAutomaticaCheckEdit.Checked = True
    End Sub

    ''' <summary>
    ''' Walks the VB Collection with 1-based indexes. Each session id goes to AltaCuentaBySCR with
    ''' an empty second argument, and the session is closed afterwards. An empty collection returns
    ''' True without calls, and exceptions propagate to the caller.
    ''' </summary>
    Private Function AsignarCuentasDefaultClientes() As Boolean
        Try

            'Doy de Alta la Cuenta en la base de datos
            For X = 1 To CollCuentaMayor.Count
                'Restore Session
                Dim CuentaContableBal As New DefaultBooksBusinessLayer.CLS_CuentaContableBAL
                Dim SessionId As String = CType(CollCuentaMayor.Item(X), CoreFoundation.eBook.CLS_SESS_VARS).getSessionId
                CuentaContableBal.AltaCuentaBySCR(SessionId, "")

                CType(CollCuentaMayor.Item(X), CoreFoundation.eBook.CLS_SESS_VARS).closeSession()
            Next
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Creates one level-8 subaccount under each product's chosen parent, stores it on the product
    ''' together with a department code and writes the product set back. It returns True or throws.
    ''' </summary>
    Private Function AsignarCuentasDefaultProductos() As Boolean
        Try
            Dim DeptoHelp As DataTable = DefaultBooksBusinessLayer.CLS_DepartamentoBAL.GetSimpleHelpTable(Me.CxCConnectionString)
            Dim CveDepto As String = String.Empty
            If DeptoHelp IsNot Nothing Then
                Try
                    ' Takes the first department row with Num_Doc > 0, NivelSum 8 and a code other
                    ' than '50'; with no match the indexer throws and the empty Catch leaves
                    ' CveDepto empty.
                    CveDepto = DeptoHelp.Select("Num_Doc>0 and NivelSum=8 and CveCtaContable <> '50'")(0)("CveCtaContable").ToString
                Catch ex As Exception

                End Try

            End If

            Dim CuentaBAL As New DefaultBooksBusinessLayer.CLS_CuentaContableBAL With {.ConnectionString = Me.CxCConnectionString}
            Dim CuentaMayorInfo As DefaultBooksEntityObjects.CLS_CuentaContableInfo

            SetProgramMessage("Asignando cuentas a productos")
            ' Current advances before the skip check, so the counter covers every row, including
            ' ones that already have an account.
            Dim Current As Integer = 1
            Dim Count As Integer = ProductosDataSet.HeaderTable.Rows.Count
            For Each ProductoDr As DataRow In ProductosDataSet.HeaderTable.Rows
                ProgressPanel3.Description = String.Format("Procesando registro {0} de {1}", Current.ToString, Count.ToString)
                Application.DoEvents()
                Current += 1
                ' Rows that already have an account, such as ones saved earlier, are skipped.
                If Not String.IsNullOrEmpty(ProductoDr("CveCtaContable").ToString) Then Continue For
                Dim CuentaInfo As New DefaultBooksEntityObjects.CLS_CuentaContableInfo
                CuentaMayorInfo = CuentaBAL.GetCuentaInfo(ProductoDr("TempCveCtaContable").ToString)
                CuentaInfo.CveCtaContable = GetNewCveCta(CuentaMayorInfo)
                ' TipoCuenta is the first digit of the new code: "41003" gives 4. A non-digit
                ' first character makes CShort throw.
                CuentaInfo.TipoCuenta = CShort(CuentaInfo.CveCtaContable.Substring(0, 1))
                CuentaInfo.NivelSum = 8
                CuentaInfo.Descripcion = ProductoDr("Descripcion").ToString
                CuentaInfo.CveCtaEquivalencia = ""
                CuentaInfo.CategoriaCuenta = ""
                ' The account is saved and the product row updated only when the code does not
                ' exist yet; otherwise the row keeps an empty CveCtaContable.
                If CuentaBAL.GetCuentaInfo(CuentaInfo.CveCtaContable) Is Nothing Then
                    CuentaBAL.Save(CuentaInfo, CuentaMayorInfo)

                    'Asignar La cuenta Contable al cliente asignado
                    ProductoDr.BeginEdit()
                    ProductoDr("CveCtaContable") = CuentaInfo.CveCtaContable
                    ProductoDr("CveDeptoContable") = CveDepto
                    ProductoDr.EndEdit()
                End If


            Next

            ' Product rows go back in one Update after the loop; an exception inside the loop
            ' skips it, while accounts already saved by CuentaBAL.Save remain.
            ProductosDataSet.Update()
            SetProgramMessage("")
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Private Function ActualizarCatalogosCFDI33() As Boolean
        Try
            SetProgramMessage("Actualizando catálogos CFDI 3.3")
            ProgressPanel3.Description = "Descargando..."
            Dim CfdiMaster As New CLS_CFDIMaster
            CfdiMaster.DescargarCatalogosCfdi33(Me)
            SetProgramMessage("")
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("ActualizarCatalogosCFDI33: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Always downloads the 3.3 catalogs first, then does version-specific work: another 3.3
    ''' download for "3.3", or MigrateToCFDI40 for "4.0". Errors are shown here and turned into
    ''' False.
    ''' </summary>
    Private Function ActualizarCatalogosCFDI() As Boolean
        Try
            SetProgramMessage(String.Format("Actualizando catálogos CFDI {0}", m_CFDIVersion))
            ProgressPanel3.Description = "Descargando..."
            Dim CfdiMaster As New CLS_CFDIMaster
            CfdiMaster.DescargarCatalogosCfdi33(Me)

            If m_CFDIVersion = "3.3" Then
                Dim CfdiMaster33 As New CLS_CFDIMaster
                CfdiMaster33.DescargarCatalogosCfdi33(Me)
            ElseIf m_CFDIVersion = "4.0" Then
                Dim CfdiMaster40 As New CLS_CFDIMaster40
                CfdiMaster40.MigrateToCFDI40(Me)
            End If

            SetProgramMessage("")
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("ActualizarCatalogosCFDI33: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Replaces the license proxy, loads the project and registers the serial key with the license
    ''' service and locally. If the project is not found, the function is never assigned and returns
    ''' the default False. The Finally restores the message, cursor and bEnableEvents on every path.
    ''' </summary>
    Private Function InstalarSerialKey() As Boolean

        Try
            LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            LicenseServiceProxy.LicenseServiceActive()

            Project = LicenseServiceProxy.GetProject(CType(OldGlobal.CONFIG.ProjectCode, Integer))
            If Project IsNot Nothing Then
                Dim SerialKEY As String = ""
                ' The key is read only while the control still reports it valid; otherwise
                ' SerialKEY stays empty and the function returns False.
                If Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                    SerialKEY = Me.ValidateSatelliteSerialKeyXtraUserControl1.SerialKey
                End If
                SetProgramMessage("Registrando localmente la licencia...")
                ProgressPanel3.Description = "Registrando..."

                'RegisterSerialKey
                If Not String.IsNullOrEmpty(SerialKEY) Then

                    If LicenseServiceProxy Is Nothing Then
                        LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        LicenseServiceProxy.LicenseServiceActive()
                    End If
                    LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id, "Facturak", SerialKEY)
                    Dim SatelliteBal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                    SatelliteBal.RegisterSatelliteSerialKey("Facturak", SerialKEY)


                Else
                    Return False
                End If

                ' Assigning the function name sets the return value, and the Finally still runs
                ' before returning.
                InstalarSerialKey = True

            Else
                MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
            End If

        Catch ex As Exception

            Throw ex
        Finally
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Function

    ''' <summary>
    ''' Returns SendInfo's own result, so a False from the service counts as a failed migration
    ''' step.
    ''' </summary>
    Private Function InformarCambioCFDI33() As Boolean
        Try


            SetProgramMessage("Enviando información de cambio de Versión ...")

            ProgressPanel3.Description = "En proceso..."

            Return New CLS_CapturaCambioV33BAL().SendInfo(CapturaInfo)

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Starts from the parent code plus one and keeps adding one while the code is already in the
    ''' account help table. With parent "4100" and existing "4101" and "4102", it returns "4103".
    ''' Because of the numeric conversion, leading zeros are not kept.
    ''' </summary>
    Private Function GetNewCveCta(ByVal CuentaMayor As DefaultBooksEntityObjects.CLS_CuentaContableInfo) As String
        Dim CuentaBal As New DefaultBooksBusinessLayer.CLS_CuentaContableBAL With {.ConnectionString = Me.CxCConnectionString}
        Dim CuentaHelpTable As DataTable = CuentaBal.GetSimpleHelpTable
        Dim NewCveCta As String = (CDbl(CuentaMayor.CveCtaContable) + 1).ToString
        Dim Continuar As Boolean = True
        While Continuar
            If CuentaHelpTable.Select(String.Format("CveCtaContable='{0}'", NewCveCta)).Count > 0 Then
                NewCveCta = (CDbl(NewCveCta) + 1).ToString
            Else
                Return NewCveCta
            End If
        End While
        Return NewCveCta
    End Function
#Region "Ayuda de cuentas"
    ''' <summary>
    ''' Returns True when a new session is opened for Cuenta, and False when Num_Doc is added to an
    ''' existing one. The Count = 0 branch does the same as the Not Contains branch. Num_Doc is
    ''' first cleared from the account it was recorded under before, so a reassigned client opens
    ''' one account only.
    ''' </summary>
    Private Function ExistCM(ByVal Cuenta As String, ByVal Num_Doc As String) As Boolean
        Dim CollSessVars As CoreFoundation.eBook.CLS_SESS_VARS
        For Each CollSessVars In CollCuentaMayor
            If CollSessVars.getVar(Num_Doc) <> "" Then CollSessVars.putVar(Num_Doc, "")
        Next
        If CollCuentaMayor.Count = 0 Then
            CollSessVars = New CoreFoundation.eBook.CLS_SESS_VARS
            CollCuentaMayor.Add(CollSessVars, Cuenta)
            CollSessVars.putVar(Num_Doc, Cuenta)
            Return True
        ElseIf Not CollCuentaMayor.Contains(Cuenta) Then
            CollSessVars = New CoreFoundation.eBook.CLS_SESS_VARS
            CollCuentaMayor.Add(CollSessVars, Cuenta)
            CollSessVars.putVar(Num_Doc, Cuenta)
            Return True
        Else
            CType(CollCuentaMayor.Item(Cuenta), CoreFoundation.eBook.CLS_SESS_VARS).putVar(Num_Doc, Cuenta)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads the two parent accounts from the general config, then one account set filtered to both
    ''' parents and two help tables, one per parent. Errors are only shown, which leaves the fields
    ''' as they were.
    ''' </summary>
    Private Sub CargarAyudas()
        Try
            If AsignarCuentas Then
                'Principales Clientes
                Dim SinfConfigInfo As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo = New CoreFoundation.eBook.BusinessLayer.Sinf.CLS_GeneralConfigBAL With {.ConnectionString = CxCConnectionString}.GetEntityObject()
                Dim CuentaBal As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL With {.ConnectionString = CxCConnectionString}

                CtaClientesInfo = CuentaBal.GetCuentaInfo(SinfConfigInfo.CveCtaMayorClientes.ToString)
                CtaProductosInfo = CuentaBal.GetCuentaInfo(SinfConfigInfo.CveCtaMayorProdcts.ToString)

                ' {1} and {3} are NivelSum values that form column names. A client parent "1105"
                ' at level 3 gives "Nivel3 = '1105'", and level 8 rows are excluded as parents.
                Dim Filtro As String = String.Format("NUM_DOC > 0 And NivelSum <> 8 and (Nivel{1} = '{0}' or Nivel{3} = '{2}')", CtaClientesInfo.CveCtaContable, CtaClientesInfo.NivelSum, CtaProductosInfo.CveCtaContable, CtaProductosInfo.NivelSum)
                CuentasDataSet = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CuentaBal.Book_Name, Filtro)

                ' Clone copies only the schema; ImportRow then copies each matching row with its
                ' values.
                dtCtaClientes_Help = CuentasDataSet.HeaderTable.Clone()
                Dim dr_cta_clientes As DataRow() = CuentasDataSet.HeaderTable.Select(String.Format("Nivel{1} = '{0}'", CtaClientesInfo.CveCtaContable, CtaClientesInfo.NivelSum))

                For Each fDataRow As DataRow In dr_cta_clientes
                    dtCtaClientes_Help.ImportRow(fDataRow)
                Next

                dtCtaProductos_Help = CuentasDataSet.HeaderTable.Clone()
                Dim dr_cta_productos As DataRow() = CuentasDataSet.HeaderTable.Select(String.Format("Nivel{1} = '{0}'", CtaProductosInfo.CveCtaContable, CtaProductosInfo.NivelSum))


                For Each fDataRow As DataRow In dr_cta_productos
                    dtCtaProductos_Help.ImportRow(fDataRow)
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("CargarAyudas: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' sender is late-bound, so Text and Tag resolve at run time on the editor that raised the
    ''' event. ayudaF4x_ returns the chosen row or Nothing, and on Nothing the editor is left
    ''' unchanged.
    ''' </summary>
    Private Sub Cuentas_Help(ByVal TableHelp As DataTable, ByVal sender As Object)
        Try
            Dim DataRow As DataRow
            SetProgramMessage("Obteniendo la ayuda de Cuentas.")

            DataRow = ayudaF4x_(TableHelp, "", _
                            "Ayuda de Catálogo de Cuentas", _
                            "CveCtaContable", "Cuenta Contable", _
                            "Descripcion", "Descripción", _
                            "NivelSum", "Nivel", _
                            "", "")

            If Not DataRow Is Nothing Then
                sender.Text = DataRow("CveCtaContable").ToString.Trim
                sender.Tag = DataRow("CveCtaContable")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Cuentas_Help: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
        End Try
    End Sub


    ''' <summary>
    ''' The button, a double click and F4 all open the same client account help.
    ''' </summary>
    Private Sub CtaClientesButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CtaClientesButtonEdit.ButtonClick
        Call Cuentas_Help(dtCtaClientes_Help, sender)
    End Sub
    Private Sub CtaClientesButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaClientesButtonEdit.DoubleClick
        Call Cuentas_Help(dtCtaClientes_Help, sender)
    End Sub
    Private Sub CtaClientesButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CtaClientesButtonEdit.KeyDown
        If e.KeyCode = Keys.F4 Then Call Cuentas_Help(dtCtaClientes_Help, sender)
    End Sub
    ''' <summary>
    ''' An empty editor keeps the focus, and a code missing from the client help table is cleared
    ''' and refocused, so only codes under the client parent pass.
    ''' </summary>
    Private Sub CtaClientesButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaClientesButtonEdit.Leave
        If String.IsNullOrEmpty(sender.Text) Then
            MessageBox.Show("Debe seleccionar una cuenta default para los clientes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sender.Focus()
        Else
            If dtCtaClientes_Help.Select(String.Format("CveCtaContable = '{0}'", sender.Text.trim)).Count = 0 Then
                MessageBox.Show("El valor seleccionado no existe en la ayuda", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                sender.Text = ""
                sender.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The button, a double click and F4 all open the product account help.
    ''' </summary>
    Private Sub CtaProductosButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CtaProductosButtonEdit.ButtonClick
        Call Cuentas_Help(dtCtaProductos_Help, sender)
    End Sub
    Private Sub CtaProductosButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaProductosButtonEdit.DoubleClick
        Call Cuentas_Help(dtCtaProductos_Help, sender)
    End Sub
    Private Sub CtaProductosButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CtaProductosButtonEdit.KeyDown
        If e.KeyCode = Keys.F4 Then Call Cuentas_Help(dtCtaProductos_Help, sender)
    End Sub
    ''' <summary>
    ''' Same rule as the client editor, checked against the product help table.
    ''' </summary>
    Private Sub CtaProductosButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaProductosButtonEdit.Leave
        If String.IsNullOrEmpty(sender.Text) Then
            MessageBox.Show("Debe seleccionar una cuenta default para los productos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sender.Focus()
        Else
            If dtCtaProductos_Help.Select(String.Format("CveCtaContable = '{0}'", sender.Text.trim)).Count = 0 Then
                MessageBox.Show("El valor seleccionado no existe en la ayuda", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                sender.Text = ""
                sender.Focus()
            End If
        End If
    End Sub
#End Region
    Private Sub debug()

        NombreContactoTextEdit.Text = "Alguien"
        TelefonoTextEdit.Text = "9999999999"
        CorreoTextEdit.Text = "micorreo@empresa.example"
        DistribuidorTextEdit.Text = "Distribuidor Ejemplo"

    End Sub

End Class
