' Drives a step-by-step wizard that moves a company to CFDI 3.3. It gathers contact data, checks a
' license key, lets the user give each client and product without an accounting account a default
' one, and then runs the migration. Load reads the company data and, when AsignarCuentas is set,
' builds the account help tables and the filtered client and product datasets that the grid pages
' edit through temporary columns. The assign buttons write the chosen accounts into those
' temporary columns, and clients are also grouped per account in CollCuentaMayor. Forward
' validation of the migration page then runs, in a fixed order, account creation, catalog update,
' serial key registration and sending of the captured contact record, and sets Completado only
' when every step succeeds.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.WinForms.Common

''' <summary>
''' The caller sets CxCConnectionString, AsignarCuentas and ProjectCode before the form loads,
''' because Load and CargarAyudas read them once to choose the license program, the help tables and
''' which wizard pages stay visible; changing them afterwards does not rebuild that state.
''' </summary>
Public Class xFEC114010
    ''' <summary>
    ''' Contact and license record built on forward validation of the information page and sent by
    ''' InformarCambioCFDI33 at the end of the migration; it stays Nothing until that page passes.
    ''' </summary>
    Dim CapturaInfo As CLS_CapturaCambioV33INFO
    ''' <summary>
    ''' Major accounts read from the general configuration in CargarAyudas; their codes prefill the
    ''' account editors and their NivelSum picks which Nivel column filters the sub-accounts.
    ''' </summary>
    Private CtaClientesInfo As CLS_CuentaContableInfo
    Private CtaProductosInfo As CLS_CuentaContableInfo
    ''' <summary>
    ''' Help tables holding only the accounts under the client major (this one) or the product major
    ''' (the next), cloned from CuentasDataSet so they share its columns; the Leave handlers accept
    ''' only codes found here.
    ''' </summary>
    Private dtCtaClientes_Help As New DataTable
    Private dtCtaProductos_Help As New DataTable
    ''' <summary>
    ''' Client and product books filtered at load to records with num_doc above zero and no account
    ''' key; each gets TempCveCtaContable and TempDescripcion columns that hold the choice until the
    ''' migration writes it.
    ''' </summary>
    Private ClientesDataSet As CLS_BookDataset
    Private ProductosDataSet As CLS_BookDataset
    ''' <summary>
    ''' All accounts below level 8 under either major; the assign buttons look the typed code up
    ''' here, not in the narrower help tables.
    ''' </summary>
    Private CuentasDataSet As CLS_BookDataset
    ''' <summary>
    ''' Check-mark selectors over the two grids; they are created only when AsignarCuentas is True,
    ''' so both assign buttons test them for Nothing.
    ''' </summary>
    Private ClientesGridCheckMarksSelection As GridCheckMarksSelection
    Private ProductosGridCheckMarksSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Keyed by client account code; each value is a CLS_SESS_VARS whose variables map a client's
    ''' num_doc to that account, filled by ExistCM and consumed one session per account by
    ''' AsignarCuentasDefaultClientes.
    ''' </summary>
    Private CollCuentaMayor As New Collection
    Private ArrCuentasMayor As New List(Of String)

    Private m_Project As Chk_Net.EntityObjects.CLS_ProjectInfo
    Private m_Completado As Boolean
    Private m_CxCConnectionString As String
    ''' <summary>
    ''' Defaults to True, so the account pages show unless the caller turns them off; the project
    ''' code defaults to the first value handled in Load.
    ''' </summary>
    Private m_AsignarCuentas As Boolean = True
    Private m_ProjectCode As String = "Facturak"

    ''' <summary>
    ''' Pass-through to the license control, so when InstalarSerialKey replaces the proxy it also
    ''' replaces the one the control uses.
    ''' </summary>
    Public Property LicenseServiceProxy() As Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Public Property Project() As Chk_Net.EntityObjects.CLS_ProjectInfo
        Get
            Return Me.m_Project
        End Get
        Set(ByVal value As Chk_Net.EntityObjects.CLS_ProjectInfo)
            Me.m_Project = value
        End Set
    End Property

    ''' <summary>
    ''' Reset to False at every load and set True only after every migration step in
    ''' MigrarWizardPage_PageValidating has succeeded.
    ''' </summary>
    Public Property Completado As Boolean
        Get
            Return Me.m_Completado
        End Get
        Set(ByVal value As Boolean)
            Me.m_Completado = value
        End Set
    End Property

    Public Property CxCConnectionString As String
        Get
            Return Me.m_CxCConnectionString
        End Get
        Set(ByVal value As String)
            Me.m_CxCConnectionString = value
        End Set
    End Property

    Public Property AsignarCuentas As Boolean
        Get
            Return m_AsignarCuentas
        End Get
        Set(ByVal value As Boolean)
            m_AsignarCuentas = value
        End Set
    End Property

    Public Property ProjectCode As String
        Get
            Return m_ProjectCode
        End Get
        Set(ByVal value As String)
            m_ProjectCode = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the read-only company, license and project fields, picks the license program from
    ''' ProjectCode, then prepares either the account pages or the shorter final-steps text.
    ''' CargarAyudas must run before the AsignarCuentas branch because that branch reads
    ''' CtaClientesInfo and CtaProductosInfo; if those stayed Nothing, the branch throws and the
    ''' catch only shows a message.
    ''' </summary>
    Private Sub xFEC114010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.CotabilizacionAutomaticaCheckEdit.Enabled = False
            ' Only the two listed project codes configure the license control; any other value
            ' leaves its program code and product address unset.
            Select Case Me.ProjectCode
                Case "Facturak"
                    Me.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "Facturak"
                    Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.sitio-b.example/"
                Case "ReciboNET"
                    Me.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "ReciboNET"
                    Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.sitio-c.example/"
            End Select

            Me.Completado = False
            Dim companiaBAL As New CLS_CompaniaBAL()
            Dim companiaInfo As New CLS_CompaniaInfo()
            companiaInfo = companiaBAL.GetCompaniaInfo()
            Me.RFCTextEdit.Text = companiaInfo.Rfc
            Me.NombreTextEdit.Text = companiaInfo.RazonSocial
            Me.LicenciaTextEdit.Text = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial
            Me.IdProyectoTextEdit.Text = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode
            ' The first radio option cannot be chosen and the second starts selected.
            Me.RadioGroup1.Properties.Items(0).Enabled = False
            Me.RadioGroup1.SelectedIndex = 1
            Me.ValidateSatelliteSerialKeyXtraUserControl1.Enabled = True
            Me.CargarAyudas()
            If Me.AsignarCuentas Then
                Me.CtaClientesButtonEdit.Text = Me.CtaClientesInfo.CveCtaContable
                ' Only client records with a positive num_doc and a null or empty account key are
                ' listed, so clients that already have an account never reach the grid or the
                ' migration.
                Me.ClientesDataSet = New CLS_BookDataset(Book_Name:="eClient", _
                                                         FilterExpression:="num_doc > 0 And IsNull(CveCtaContable,'') = ''")
                ' The temporary columns start as DBNull in every row;
                ' ProductosCuentasWizardPage_PageValidating relies on that to find products that
                ' still have no choice.
                Me.ClientesDataSet.HeaderTable.Columns.Add("TempCveCtaContable")
                Me.ClientesDataSet.HeaderTable.Columns.Add("TempDescripcion")
                Me.ClientesGridCheckMarksSelection = New GridCheckMarksSelection(Me.ClientesGridView)
                ' Places the check-mark column second in the grid.
                Me.ClientesGridCheckMarksSelection.CheckMarkColumn.VisibleIndex = 1

                Me.CtaProductosButtonEdit.Text = Me.CtaProductosInfo.CveCtaContable
                Me.ProductosDataSet = New CLS_BookDataset(Book_Name:="eProduct", _
                  FilterExpression:="num_doc > 0 and IsNull(CveCtaContable,'') = ''")
                Me.ProductosDataSet.HeaderTable.Columns.Add("TempCveCtaContable")
                Me.ProductosDataSet.HeaderTable.Columns.Add("TempDescripcion")
                Me.ProductosGridCheckMarksSelection = New GridCheckMarksSelection(Me.ProductosGridView)
                Me.ProductosGridCheckMarksSelection.CheckMarkColumn.VisibleIndex = 1
            Else
                ' Without account assignment, both account pages are hidden and the closing text
                ' lists only the catalog, license and notification steps that MigrarWizardPage
                ' will run.
                Me.ClientesCuentasWizardPage.Visible = False
                Me.ProductosCuentasWizardPage.Visible = False
                Me.Label3.Text = String.Format("Pasos finales:{0}{0}    *Actualizar catálogos CFDI 3.3{0}    *Registrar licencia{0}    *Enviar información sobre cambio de versión", vbNewLine)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC114010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first failure, so only one message is
    ''' shown; for example, an empty contact name hides any problem with the e-mail. Only when all
    ''' checks pass is CapturaInfo rebuilt, replacing any record from an earlier forward pass.
    ''' </summary>
    Private Sub InformacionWizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles InformacionWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            Try

                Dim mensaje As String = ""
                If String.IsNullOrEmpty(Me.NombreContactoTextEdit.Text.Trim()) Then
                    mensaje = "Falta capturar Nombre de Contacto"
                    e.Valid = False
                End If

                ' Each later check runs only while e.Valid is still True, which keeps mensaje
                ' holding the first failure.
                If e.Valid Then
                    If String.IsNullOrEmpty(Me.CorreoTextEdit.Text.Trim()) Then
                        mensaje = "Falta capturar Correo de Contacto"
                        e.Valid = False
                    End If
                End If

                If e.Valid Then
                    If Not LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(Me.CorreoTextEdit.Text.Trim()) Then
                        mensaje = "Correo Electrónico Inválido"
                        e.Valid = False
                    End If
                End If

                If e.Valid Then
                    If String.IsNullOrEmpty(Me.DistribuidorTextEdit.Text.Trim()) Then
                        mensaje = "Falta capturar Distribuidor"
                        e.Valid = False
                    End If
                End If

                If e.Valid Then
                    CapturaInfo = New CLS_CapturaCambioV33INFO()
                    CapturaInfo.RFC = Me.RFCTextEdit.Text
                    CapturaInfo.Nombre = Me.NombreTextEdit.Text
                    ' Contact fields typed by the user go through sqlEscape, while RFC and company
                    ' name are copied as read from the company record.
                    CapturaInfo.NombreContacto = LORVAVEX.PROCNASA.Funciones.sqlEscape(Me.NombreContactoTextEdit.Text)
                    CapturaInfo.Telefono = LORVAVEX.PROCNASA.Funciones.sqlEscape(Me.TelefonoTextEdit.Text)
                    CapturaInfo.Correo = LORVAVEX.PROCNASA.Funciones.sqlEscape(Me.CorreoTextEdit.Text)
                    CapturaInfo.Distribuidor = LORVAVEX.PROCNASA.Funciones.sqlEscape(Me.DistribuidorTextEdit.Text)
                    CapturaInfo.IdLicencia = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode
                    CapturaInfo.Licencia = Me.LicenciaTextEdit.Text
                    CapturaInfo.IdProyecto = Me.IdProyectoTextEdit.Text
                    CapturaInfo.Usuario = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales
                    CapturaInfo.Mensaje = "Cambio a Version CFDI 3.3"
                Else
                    MessageBox.Show(mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("InformacionWizardPage_PageValidating: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Valid = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' bEnableEvents guards against re-entry: it is cleared for the check and restored in Finally,
    ''' and when it is already False the page passes with no license check at all. An invalid key
    ''' sets e.Valid to False before throwing, so the throw only serves to reach the message in the
    ''' catch.
    ''' </summary>
    Private Sub LicenciaWizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles LicenciaWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                    Me.SetProgramMessage("Validando licencia...")
                    Me.Cursor = Cursors.Default
                    If Not Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                        e.Valid = False
                        Throw New Exception("Debe especificar una licencia válida.")
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    Me.Cursor = Cursors.Default
                Finally
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the grids only once the license page is committed, clearing any selection first, so
    ''' the account pages show the datasets built at load.
    ''' </summary>
    Private Sub LicenciaWizardPage_PageCommit(ByVal sender As Object, ByVal e As System.EventArgs) Handles LicenciaWizardPage.PageCommit
        Try
            If Me.AsignarCuentas Then
                Me.ClientesGridCheckMarksSelection.ClearSelection()
                Me.ClientesGridControl.DataSource = Me.ClientesDataSet.HeaderTable

                Me.ProductosGridCheckMarksSelection.ClearSelection()
                Me.ProductosGridControl.DataSource = Me.ProductosDataSet.HeaderTable
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LicenciaWizardPage_PageCommit: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' For each checked client, finds its row by NUM_DOC, looks the typed account up in
    ''' CuentasDataSet and copies its key and description into the temporary columns. An account
    ''' code missing there leaves the row unchanged without a message. The selection is cleared and
    ''' the grid rebound after the loop.
    ''' </summary>
    Private Sub AsignarCtaClientesSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AsignarCtaClientesSimpleButton.Click
        Try
            If Me.AsignarCuentas Then
                If Not String.IsNullOrEmpty(Me.CtaClientesButtonEdit.Text.ToString()) Then
                    If Not Me.ClientesGridCheckMarksSelection Is Nothing Then
                        If Me.ClientesGridCheckMarksSelection.SelectedCount > 0 Then
                            If MessageBox.Show(String.Format("Asignar Cuenta [{0}] a los clientes seleccionados", Me.CtaClientesButtonEdit.Text), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                Me.ProgressPanel1.Visible = True
                                For i As Integer = 0 To Me.ClientesGridCheckMarksSelection.SelectedCount - 1
                                    Me.ProgressPanel1.Description = String.Format("Procesando registro {0} de {1}", (i + 1).ToString(), Me.ClientesGridCheckMarksSelection.SelectedCount.ToString())
                                    ' A selected row that is not a DataRowView, or a non-numeric
                                    ' NUM_DOC, throws and ends the loop; rows already processed
                                    ' keep their new values.
                                    Dim num_doc As Integer = CInt(TryCast(Me.ClientesGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("NUM_DOC"))

                                    ' Select works on the table behind the grid, so the edits
                                    ' appear once the grid is rebound after the loop.
                                    Dim dr_base() As DataRow = Me.ClientesDataSet.HeaderTable.Select(String.Format("NUM_DOC = {0}", num_doc))
                                    If Not dr_base Is Nothing AndAlso dr_base.Length > 0 Then
                                        Dim dr_new() As DataRow = Me.CuentasDataSet.HeaderTable.Select(String.Format("CveCtaContable = '{0}'", _
                                                                                                                     Me.CtaClientesButtonEdit.Text))
                                        If Not dr_new Is Nothing AndAlso dr_new.Length > 0 Then
                                            dr_base(0).BeginEdit()
                                            dr_base(0)("TempCveCtaContable") = dr_new(0)("CveCtaContable")
                                            dr_base(0)("TempDescripcion") = dr_new(0)("Descripcion")
                                            dr_base(0).EndEdit()
                                            ' Called for its effect on CollCuentaMayor, which
                                            ' AsignarCuentasDefaultClientes later walks; the
                                            ' returned flag changes nothing here.
                                            If Not ExistCM(CStr(dr_new(0)("CveCtaContable")), num_doc.ToString) Then
                                            End If
                                        End If
                                    End If
                                    ' DoEvents lets the progress panel repaint between rows, and
                                    ' it also lets other UI events run while the loop is still in
                                    ' progress.
                                    Windows.Forms.Application.DoEvents()
                                Next
                                Me.ClientesGridCheckMarksSelection.ClearSelection()
                                Me.ClientesGridControl.DataSource = Me.ClientesDataSet.HeaderTable
                                Me.ProgressPanel1.Visible = False
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show("No ha seleccionado una Cuenta Contable para asignar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Me.ProgressPanel1.Visible = False
            MessageBox.Show(String.Format("AsignarCtaClientesSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the client button, but products are not recorded in CollCuentaMayor;
    ''' AsignarCuentasDefaultProductos reads their chosen account back from TempCveCtaContable.
    ''' </summary>
    Private Sub AsignarCtaProductosSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AsignarCtaProductosSimpleButton.Click
        Try
            If Me.AsignarCuentas Then
                If Not String.IsNullOrEmpty(Me.CtaProductosButtonEdit.Text.ToString()) Then
                    If Not Me.ProductosGridCheckMarksSelection Is Nothing Then
                        If Me.ProductosGridCheckMarksSelection.SelectedCount > 0 Then
                            If MessageBox.Show(String.Format("Asignar Cuenta [{0}] a los productos seleccionados", Me.CtaProductosButtonEdit.Text), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                Me.ProgressPanel2.Visible = True
                                For i As Integer = 0 To Me.ProductosGridCheckMarksSelection.SelectedCount - 1
                                    Me.ProgressPanel2.Description = String.Format("Procesando registro {0} de {1}", (i + 1).ToString(), Me.ProductosGridCheckMarksSelection.SelectedCount.ToString())
                                    Dim num_doc As Integer = CInt(TryCast(Me.ProductosGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("NUM_DOC"))

                                    Dim dr_base() As DataRow = Me.ProductosDataSet.HeaderTable.Select(String.Format("NUM_DOC = {0}", num_doc))
                                    If Not dr_base Is Nothing AndAlso dr_base.Length > 0 Then
                                        Dim dr_new() As DataRow = Me.CuentasDataSet.HeaderTable.Select(String.Format("CveCtaContable = '{0}'", _
                                                                                                                     Me.CtaProductosButtonEdit.Text))
                                        If Not dr_new Is Nothing AndAlso dr_new.Length > 0 Then
                                            dr_base(0).BeginEdit()
                                            dr_base(0)("TempCveCtaContable") = dr_new(0)("CveCtaContable")
                                            dr_base(0)("TempDescripcion") = dr_new(0)("Descripcion")
                                            dr_base(0).EndEdit()
                                        End If
                                    End If
                                Next
                                Me.ProductosGridCheckMarksSelection.ClearSelection()
                                Me.ProductosGridControl.DataSource = Me.ProductosDataSet.HeaderTable
                                Me.ProgressPanel2.Visible = False
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show("No ha seleccionado una Cuenta Contable para asignar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Me.ProgressPanel2.Visible = False
            MessageBox.Show(String.Format("AsignarCtaProductosSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Blocks moving forward while any product row still has a null TempCveCtaContable; when
    ''' AsignarCuentas is False, the page is hidden and the handler does nothing.
    ''' </summary>
    Private Sub ProductosCuentasWizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles ProductosCuentasWizardPage.PageValidating
        If Me.AsignarCuentas Then
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                Try
                    Dim dr_product_without_account() As DataRow = Me.ProductosDataSet.HeaderTable.Select(String.Format("TempCveCtaContable is NULL"))
                    If Not dr_product_without_account Is Nothing AndAlso dr_product_without_account.Length > 0 Then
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

    ''' <summary>
    ''' Runs the migration when the user confirms leaving this page; declining keeps the page. Each
    ''' step's failure becomes an exception whose message is shown, the page stays and Completado
    ''' remains False. Steps already finished before the failure are not undone here.
    ''' </summary>
    Private Sub MigrarWizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles MigrarWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            Try
                If MessageBox.Show("Apartir de este punto se realizarán algunos procesos de forma automática.¿Desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Me.ProgressPanel3.Visible = True
                    Windows.Forms.Application.DoEvents()

                    ' Account creation runs only in assignment mode, clients first and then
                    ' products, before the catalog, license and notification steps.
                    If Me.AsignarCuentas Then
                        Me.ProgressPanel3.Caption = "Asignando cuentas a clientes"
                        If Me.AsignarCuentasDefaultClientes() = False Then
                            Throw New Exception("No fue posible asignarle las cuentas a los clientes")
                        End If
                        Windows.Forms.Application.DoEvents()

                        Me.ProgressPanel3.Caption = "Asignando cuentas a productos"
                        If Not Me.AsignarCuentasDefaultProductos() Then
                            Throw New Exception("No fue posible asignarle las cuentas a los productos")
                        End If
                        Windows.Forms.Application.DoEvents()
                    End If

                    Me.ProgressPanel3.Caption = "Actualizando catálogos del SAT"
                    If Not Me.ActualizarCatalogosCFDI33() Then
                        Throw New Exception("No fue posible actualizar los catálogos CFDI 3.3")
                    End If
                    Windows.Forms.Application.DoEvents()

                    Me.ProgressPanel3.Caption = "Registrando SerialKEY"
                    If Not Me.InstalarSerialKey() Then
                        Throw New Exception("No fue posible registrar la licencia")
                    End If
                    Windows.Forms.Application.DoEvents()

                    Me.ProgressPanel3.Caption = "Proceso Terminado"
                    If Not Me.InformarCambioCFDI33() Then
                        Throw New Exception("No fue posible enviar la información de cambio de versión")
                    End If
                    Windows.Forms.Application.DoEvents()

                    Me.Completado = True
                    Me.SetProgramMessage("")

                    Me.ProgressPanel3.Visible = False

                    ' After a full migration, the default project code also triggers
                    ' VerifySeriePAG; an exception from it is caught below even though Completado
                    ' is already True.
                    If Me.ProjectCode = "Facturak" Then
                        Dim facturak_bal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ReceivedComprobanteBAL()
                        facturak_bal.VerifySeriePAG()
                    End If
                Else
                    e.Valid = False
                End If

            Catch ex As Exception
                Me.ProgressPanel3.Visible = False
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Valid = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks CotabilizacionAutomaticaCheckEdit, which was disabled at load, so only this code sets
    ''' it.
    ''' </summary>
    Private Sub CompletionWizardPage1_PageCommit(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompletionWizardPage1.PageCommit
        Me.CotabilizacionAutomaticaCheckEdit.Checked = True
    End Sub

#Region "PROCESO DE MIGRACIÓN"

    ''' <summary>
    ''' Walks CollCuentaMayor from 1 to Count, because Collection indexes are one-based. For each
    ''' account, it passes the session id of its CLS_SESS_VARS, which holds the client num_doc
    ''' entries, to AltaCuentaBySCR with an empty second argument, then closes that session. With no
    ''' clients assigned, the loop does nothing and True is returned.
    ''' </summary>
    Private Function AsignarCuentasDefaultClientes() As Boolean
        Try
            Dim num_cuentasmayor As Integer = Me.CollCuentaMayor.Count
            For i As Integer = 1 To num_cuentasmayor
                Dim bal As New CLS_CuentaContableBAL()
                Dim sessionid As String = CType(Me.CollCuentaMayor(i), CLS_SESS_VARS).getSessionId
                bal.AltaCuentaBySCR(sessionid, "")
                CType(Me.CollCuentaMayor(i), CLS_SESS_VARS).closeSession()

            Next
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates one new sub-account for each listed product under the account stored in its
    ''' TempCveCtaContable, then writes the new key and a default department back to the product and
    ''' saves the book. For example, a product whose temporary account is 105, where 106 already
    ''' exists, gets 107, described with the product's description.
    ''' </summary>
    Private Function AsignarCuentasDefaultProductos() As Boolean
        Try
            Dim default_cvedepartamento As String = String.Empty
            ' The default department is the first department row at level 8 with num_doc above
            ' zero and an account key other than 50; when none matches, the index throws inside
            ' the inner Try and products get an empty department.
            Dim DeptoDT As DataTable = CLS_DepartamentoBAL.GetSimpleHelpTable(Me.CxCConnectionString)
            If Not DeptoDT Is Nothing Then
                Try
                    default_cvedepartamento = DeptoDT.Select("Num_Doc>0 and NivelSum=8 and CveCtaContable <> '50'")(0)("CveCtaContable").ToString()
                Catch ex As Exception

                End Try
            End If

            Dim cb As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()
            cb.ConnectionString = Me.CxCConnectionString
            Me.SetProgramMessage("Asignando cuentas a productos")
            Dim i As Integer = 1
            Dim sum_registros As Integer = Me.ProductosDataSet.HeaderTable.Rows.Count
            For Each cdr As DataRow In Me.ProductosDataSet.HeaderTable.Rows
                Me.ProgressPanel3.Description = String.Format("Procesando registro {0} de {1}", i.ToString(), sum_registros.ToString())
                Windows.Forms.Application.DoEvents()
                i += 1
                ' Rows that already carry an account are skipped, which also keeps a repeated run
                ' from creating a second account for the same product.
                If Not String.IsNullOrEmpty(cdr("CveCtaContable").ToString()) Then Continue For
                Dim CuentaTemp As New eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo()
                Dim CuentaMayor As CLS_CuentaContableInfo = cb.GetCuentaInfo(cdr("TempCveCtaContable").ToString())

                CuentaTemp.CveCtaContable = Me.GetNewCveCta(CuentaMayor)
                ' The first character of the new key becomes the account type, so 107 gives type
                ' 1; a key starting with a non-digit makes CShort throw.
                CuentaTemp.TipoCuenta = CShort(CuentaTemp.CveCtaContable.Substring(0, 1))
                CuentaTemp.NivelSum = 8
                CuentaTemp.Descripcion = cdr("Descripcion").ToString()
                CuentaTemp.CveCtaEquivalencia = ""
                CuentaTemp.CategoriaCuenta = ""
                ' The account is saved and linked only when no account with that key exists yet;
                ' otherwise the product keeps an empty key and its row is not edited.
                Dim cuentaexis As CLS_CuentaContableInfo = cb.GetCuentaInfo(CuentaTemp.CveCtaContable)
                If cuentaexis Is Nothing Then
                    cb.Save(CuentaTemp, CuentaMayor)
                    cdr.BeginEdit()
                    cdr("CveCtaContable") = CuentaTemp.CveCtaContable
                    cdr("CveDeptoContable") = default_cvedepartamento
                    cdr.EndEdit()
                End If

            Next
            ' Writes the edited product rows back through the book dataset once, after the whole
            ' loop.
            Me.ProductosDataSet.Update()
            Me.SetProgramMessage("")
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other steps, it catches its own error, shows it and returns False, so the user
    ''' sees this message and then the generic one thrown by MigrarWizardPage_PageValidating.
    ''' </summary>
    Private Function ActualizarCatalogosCFDI33() As Boolean
        Try
            Me.SetProgramMessage("Actualizando catálogos CFDI 3.3")
            Me.ProgressPanel3.Description = "Descargando..."
            Dim cfdimaster_bll As New Satelites.Facturak.Business.CLS_CFDIMaster()
            cfdimaster_bll.DescargarCatalogosCfdi33(Me)
            Me.SetProgramMessage("")
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("ActualizarCatalogosCFDI33: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the license proxy, loads the project whose id is the global project code converted
    ''' with CInt, and registers the control's key both through the proxy for that project and
    ''' locally through CLS_SatelliteBAL. No valid key returns False. A missing project shows a
    ''' message and reaches End Function, which returns the Boolean default False. Finally clears
    ''' the status text, resets the cursor and re-enables events.
    ''' </summary>
    Private Function InstalarSerialKey() As Boolean
        Try
            Me.LicenseServiceProxy = New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            Me.LicenseServiceProxy.LicenseServiceActive()
            ' CInt throws for a non-numeric project code, and the catch rethrows that to
            ' MigrarWizardPage_PageValidating.
            Me.Project = Me.LicenseServiceProxy.GetProject(CInt(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode))
            If Not Me.Project Is Nothing Then
                Dim Serialkey As String = ""
                If Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                    Serialkey = Me.ValidateSatelliteSerialKeyXtraUserControl1.SerialKey
                End If

                Me.SetProgramMessage("Registrando localmente la licencia...")
                Me.ProgressPanel3.Description = "Registrando..."
                If Not String.IsNullOrEmpty(Serialkey) Then
                    If Me.LicenseServiceProxy Is Nothing Then
                        Me.LicenseServiceProxy = New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        Me.LicenseServiceProxy.LicenseServiceActive()
                    End If
                    Me.LicenseServiceProxy.RegisterSatelliteSerialKey(Me.Project.Id, "Facturak", Serialkey)

                    Dim satellitebal As New Chk_Net.BusinessLayer.CLS_SatelliteBAL
                    satellitebal.RegisterSatelliteSerialKey("Facturak", Serialkey)
                Else
                    Return False
                End If
                Return True
            Else
                MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
            End If

        Catch Ex As Exception
            Throw Ex

        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Function

    ''' <summary>
    ''' Sends the CapturaInfo built on the information page and returns SendInfo's result as the
    ''' outcome of the step.
    ''' </summary>
    Private Function InformarCambioCFDI33() As Boolean
        Try
            Me.SetProgramMessage("Enviando información de cambio de Versión ...")
            Me.ProgressPanel3.Description = "En proceso..."

            Dim CapturaCFDIBaL As New CLS_CapturaCambioV33BAL()
            Return CapturaCFDIBaL.SendInfo(Me.CapturaInfo)
        Catch ex As Exception
            Throw ex

        End Try
    End Function

#End Region

#Region " Privado"

    ''' <summary>
    ''' Starts one above the major account's key and climbs by one until the key is absent from a
    ''' freshly loaded account help table. For example, major 105 with 106 and 107 taken gives 108.
    ''' Going through CDbl drops leading zeros, so 0105 yields 106, and any non-numeric key throws.
    ''' </summary>
    Private Function GetNewCveCta(CuentaMayor As CLS_CuentaContableInfo) As String
        Dim cb As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()
        cb.ConnectionString = Me.CxCConnectionString
        Dim cuentasDT As DataTable = cb.GetSimpleHelpTable()
        Dim newcve As String = (CDbl(CuentaMayor.CveCtaContable) + 1).ToString()
        Dim exist As Boolean = True

        While exist
            Dim drs() As DataRow = cuentasDT.Select(String.Format("CveCtaContable='{0}'", newcve))
            If drs.Count > 0 Then
                newcve = (CDbl(newcve) + 1).ToString()
            Else
                Exit While
            End If
        End While
        Return newcve
    End Function

    ''' <summary>
    ''' Records Num_Doc under Cuenta in CollCuentaMayor. The first time an account is seen it also
    ''' creates its session object. Returns True only when a new entry was created and False when
    ''' the account was already present. Both branches store the client, after clearing it from
    ''' the account it was recorded under before, so a reassigned client opens one account only.
    ''' </summary>
    Private Function ExistCM(Cuenta As String, Num_Doc As String) As Boolean
        ' Clears this num_doc from every account that holds it before recording it again; an empty
        ' value is treated as absent.
        For Each cm As CLS_SESS_VARS In Me.CollCuentaMayor
            If cm.getVar(Num_Doc) <> "" Then cm.putVar(Num_Doc, "")
        Next
        ' The account code is the Collection key, so Contains and the keyed lookup below find an
        ' existing session by code; an empty collection takes the same path as an unknown code.
        If Me.CollCuentaMayor.Count = 0 Then
            Dim sessvar As New CLS_SESS_VARS()
            Me.CollCuentaMayor.Add(sessvar, Cuenta)
            sessvar.putVar(Num_Doc, Cuenta)
            Return True
        Else
            If Not Me.CollCuentaMayor.Contains(Cuenta) Then
                Dim sessvar As New CLS_SESS_VARS()
                Me.CollCuentaMayor.Add(sessvar, Cuenta)
                sessvar.putVar(Num_Doc, Cuenta)
                Return True
            Else
                CType(Me.CollCuentaMayor(Cuenta), CLS_SESS_VARS).putVar(Num_Doc, Cuenta)
                Return False
            End If
        End If
    End Function


#End Region


    ''' <summary>
    ''' Reads the configured client and product major accounts, loads every account below level 8
    ''' under either of them, and splits those into the two help tables. For example, a client major
    ''' 105 and a product major 401, both with NivelSum 2, give the filter NUM_DOC &gt; 0 And
    ''' NivelSum &lt;&gt; 8 and (Nivel2 = '105' or Nivel2 = '401'). Runs only in assignment mode and
    ''' leaves the tables empty otherwise.
    ''' </summary>
    Private Sub CargarAyudas()
        Try
            If Me.AsignarCuentas Then
                Dim bal As New CLS_GeneralConfigBAL()
                bal.ConnectionString = Me.CxCConnectionString
                Dim configInfo As CLS_GeneralConfigInfo = bal.GetEntityObject()
                Dim ctaBAL As New CLS_CuentaContableBAL()
                ctaBAL.ConnectionString = Me.CxCConnectionString
                Me.CtaClientesInfo = ctaBAL.GetCuentaInfo(configInfo.CveCtaMayorClientes.ToString)
                Me.CtaProductosInfo = ctaBAL.GetCuentaInfo(configInfo.CveCtaMayorProdcts.ToString)
                Dim FilterExpression As String = String.Format("NUM_DOC > 0 And NivelSum <> 8 and (Nivel{1} = '{0}' or Nivel{3} = '{2}')", _
                                                                Me.CtaClientesInfo.CveCtaContable, Me.CtaClientesInfo.NivelSum, Me.CtaProductosInfo.CveCtaContable, Me.CtaProductosInfo.NivelSum)
                Me.CuentasDataSet = New CLS_BookDataset(ctaBAL.Book_Name, FilterExpression)
                ' Clone copies only the schema, so ImportRow then fills each help table with
                ' copies of the matching rows.
                Me.dtCtaClientes_Help = Me.CuentasDataSet.HeaderTable.Clone()
                Dim dr_clientes() As DataRow = Me.CuentasDataSet.HeaderTable.Select(String.Format("Nivel{1} = '{0}'", Me.CtaClientesInfo.CveCtaContable, Me.CtaClientesInfo.NivelSum))
                For Each dr As DataRow In dr_clientes
                    Me.dtCtaClientes_Help.ImportRow(dr)
                Next

                Me.dtCtaProductos_Help = Me.CuentasDataSet.HeaderTable.Clone()
                Dim dr_productos() As DataRow = Me.CuentasDataSet.HeaderTable.Select(String.Format("Nivel{1} = '{0}'", Me.CtaProductosInfo.CveCtaContable, Me.CtaProductosInfo.NivelSum))
                For Each dr As DataRow In dr_productos
                    Me.dtCtaProductos_Help.ImportRow(dr)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("CargarAyudas: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the ayudaF4x_ lookup over the given table, showing key, description and level. A
    ''' picked row sets the editor's Text to the trimmed key and its Tag to the untrimmed value.
    ''' sender is used late-bound, so it must expose Text and Tag.
    ''' </summary>
    Private Sub Cuentas_Help(ByVal TableHelp As DataTable, ByVal sender As Object)
        Try
            Me.SetProgramMessage("Obteniendo la ayuda de Cuentas.")
            Dim dr As DataRow = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(TableHelp, _
                                                                        "", _
                                                                        "Ayuda de Catálogo de Cuentas", _
                                                                        "CveCtaContable", "Cuenta Contable", _
                                                                        "Descripcion", "Descripción", _
                                                                        "NivelSum", "Nivel", _
                                                                        "", "")
            If Not dr Is Nothing Then
                sender.Text = dr("CveCtaContable").ToString().Trim()
                sender.Tag = dr("CveCtaContable")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Cuentas_Help: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.SetProgramMessage("")
        End Try
    End Sub

#Region "Control Cuenta Clientes"

    ''' <summary>
    ''' Button click, double click and F4 all open the same client account help.
    ''' </summary>
    Private Sub CtaClientesButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CtaClientesButtonEdit.ButtonClick
        Me.Cuentas_Help(Me.dtCtaClientes_Help, sender)
    End Sub

    Private Sub CtaClientesButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaClientesButtonEdit.DoubleClick
        Me.Cuentas_Help(Me.dtCtaClientes_Help, sender)
    End Sub

    Private Sub CtaClientesButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CtaClientesButtonEdit.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F4 Then
            Me.Cuentas_Help(Me.dtCtaClientes_Help, sender)
        End If
    End Sub

    ''' <summary>
    ''' Leaving the editor empty, or with a trimmed code missing from the client help table, shows
    ''' an error and returns focus; an unknown code is also cleared.
    ''' </summary>
    Private Sub CtaClientesButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaClientesButtonEdit.Leave
        If String.IsNullOrEmpty(sender.Text) Then
            MessageBox.Show("Debe seleccionar una cuenta default para los clientes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sender.Focus()
        Else
            Dim drsTableHelp_UnidadMedida() As DataRow = Me.dtCtaClientes_Help.Select(String.Format("CveCtaContable = '{0}'", sender.Text.trim()))
            If drsTableHelp_UnidadMedida.Count = 0 Then
                MessageBox.Show("El valor seleccionado no existe en la ayuda", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                sender.Text = ""
                sender.Focus()
            End If
        End If
    End Sub

#End Region

#Region "Control Cuenta Productos"

    ''' <summary>
    ''' The product editor uses the same three triggers and Leave rules over the product help table.
    ''' </summary>
    Private Sub CtaProductosButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles CtaProductosButtonEdit.ButtonClick
        Me.Cuentas_Help(Me.dtCtaProductos_Help, sender)
    End Sub

    Private Sub CtaProductosButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaProductosButtonEdit.DoubleClick
        Me.Cuentas_Help(Me.dtCtaProductos_Help, sender)
    End Sub

    Private Sub CtaProductosButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CtaProductosButtonEdit.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F4 Then
            Me.Cuentas_Help(Me.dtCtaProductos_Help, sender)
        End If
    End Sub

    Private Sub CtaProductosButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtaProductosButtonEdit.Leave
        If String.IsNullOrEmpty(sender.Text) Then
            MessageBox.Show("Debe seleccionar una cuenta default para los productos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sender.Focus()
        Else
            Dim drsTableHelp_UnidadMedida() As DataRow = Me.dtCtaProductos_Help.Select(String.Format("CveCtaContable = '{0}'", sender.Text.trim()))
            If drsTableHelp_UnidadMedida.Count = 0 Then
                MessageBox.Show("El valor seleccionado no existe en la ayuda", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                sender.Text = ""
                sender.Focus()
            End If
        End If
    End Sub

#End Region

End Class
