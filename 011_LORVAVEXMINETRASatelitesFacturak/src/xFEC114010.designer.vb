<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC114010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ValidateSatelliteSerialKeyXtraUserControl1_LicenseServiceProxy As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC114010))
        Me.CFDI33WizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.InformacionWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.LicenciaGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.IdProyectoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LicenciaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ContactoGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.DistribuidorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CorreoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TelefonoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NombreContactoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EmpresaGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NombreTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.CotabilizacionAutomaticaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.LicenciaWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ValidateSatelliteSerialKeyXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        Me.ClientesCuentasWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.ProgressPanel1 = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.ClientesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ClientesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NombreComercialGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RazonSocialGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ClienteCuentaMayorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ClienteDescripcionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.AsignarCtaClientesSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CtaClientesButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ProductosCuentasWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.ProgressPanel2 = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.ProductosGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProductosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProductoIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductoClaveGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductoDescripcionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductoTempCuentaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProductoTempDescripcionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.AsignarCtaProductosSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CtaProductosButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.MigrarWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.ProgressPanel3 = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CachedRpt_Fctrk_Retencion1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDI33WizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CFDI33WizardControl.SuspendLayout()
        Me.InformacionWizardPage.SuspendLayout()
        CType(Me.LicenciaGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LicenciaGroupControl.SuspendLayout()
        CType(Me.IdProyectoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContactoGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContactoGroupControl.SuspendLayout()
        CType(Me.DistribuidorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CorreoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TelefonoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreContactoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmpresaGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EmpresaGroupControl.SuspendLayout()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompletionWizardPage1.SuspendLayout()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.CotabilizacionAutomaticaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LicenciaWizardPage.SuspendLayout()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientesCuentasWizardPage.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.ClientesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.CtaClientesButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProductosCuentasWizardPage.SuspendLayout()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.ProductosGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.CtaProductosButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MigrarWizardPage.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(786, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.CFDI33WizardControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(786, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'CFDI33WizardControl
        '
        Me.CFDI33WizardControl.Controls.Add(Me.WelcomeWizardPage1)
        Me.CFDI33WizardControl.Controls.Add(Me.InformacionWizardPage)
        Me.CFDI33WizardControl.Controls.Add(Me.CompletionWizardPage1)
        Me.CFDI33WizardControl.Controls.Add(Me.LicenciaWizardPage)
        Me.CFDI33WizardControl.Controls.Add(Me.ClientesCuentasWizardPage)
        Me.CFDI33WizardControl.Controls.Add(Me.ProductosCuentasWizardPage)
        Me.CFDI33WizardControl.Controls.Add(Me.MigrarWizardPage)
        Me.CFDI33WizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CFDI33WizardControl.FinishText = "&Finalizar"
        Me.CFDI33WizardControl.HelpText = "&Ayuda"
        Me.CFDI33WizardControl.Location = New System.Drawing.Point(0, 0)
        Me.CFDI33WizardControl.Name = "CFDI33WizardControl"
        Me.CFDI33WizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.InformacionWizardPage, Me.LicenciaWizardPage, Me.ClientesCuentasWizardPage, Me.ProductosCuentasWizardPage, Me.MigrarWizardPage, Me.CompletionWizardPage1})
        Me.CFDI33WizardControl.PreviousText = "< &Atras"
        Me.CFDI33WizardControl.Size = New System.Drawing.Size(786, 499)
        Me.CFDI33WizardControl.Text = "CFDI 3.3"
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = "Este asistente le ayudará a migrar a la versión de CFDI 3.3, solo debe de seguir " & _
    "los pasos que a continuación se le mostrará"
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = "Presione ""Siguiente"" para continuar"
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(569, 366)
        Me.WelcomeWizardPage1.Text = "Bienvenido al asistente de migración CFDI 3.3"
        '
        'InformacionWizardPage
        '
        Me.InformacionWizardPage.Controls.Add(Me.LicenciaGroupControl)
        Me.InformacionWizardPage.Controls.Add(Me.ContactoGroupControl)
        Me.InformacionWizardPage.Controls.Add(Me.EmpresaGroupControl)
        Me.InformacionWizardPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.InformacionWizardPage.DescriptionText = "Después de guardar la información, y que el proceso de actualización haya conclui" & _
    "do, los datos del proceso serán enviados automáticamente por cuestiones administ" & _
    "rativas."
        Me.InformacionWizardPage.Name = "InformacionWizardPage"
        Me.InformacionWizardPage.Size = New System.Drawing.Size(754, 354)
        Me.InformacionWizardPage.Text = "Información Sobre Versión CFDI 3.3"
        '
        'LicenciaGroupControl
        '
        Me.LicenciaGroupControl.Controls.Add(Me.LabelControl8)
        Me.LicenciaGroupControl.Controls.Add(Me.IdProyectoTextEdit)
        Me.LicenciaGroupControl.Controls.Add(Me.LabelControl7)
        Me.LicenciaGroupControl.Controls.Add(Me.LicenciaTextEdit)
        Me.LicenciaGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.LicenciaGroupControl.Location = New System.Drawing.Point(0, 220)
        Me.LicenciaGroupControl.Name = "LicenciaGroupControl"
        Me.LicenciaGroupControl.Size = New System.Drawing.Size(754, 88)
        Me.LicenciaGroupControl.TabIndex = 5
        Me.LicenciaGroupControl.Text = "Licencias"
        '
        'LabelControl8
        '
        Me.LabelControl8.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl8.Location = New System.Drawing.Point(87, 53)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl8.TabIndex = 12
        Me.LabelControl8.Text = "* Proyecto:"
        '
        'IdProyectoTextEdit
        '
        Me.IdProyectoTextEdit.Enabled = False
        Me.IdProyectoTextEdit.Location = New System.Drawing.Point(149, 50)
        Me.IdProyectoTextEdit.MenuManager = Me.RibbonControl
        Me.IdProyectoTextEdit.Name = "IdProyectoTextEdit"
        Me.IdProyectoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.IdProyectoTextEdit.TabIndex = 11
        '
        'LabelControl7
        '
        Me.LabelControl7.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl7.Location = New System.Drawing.Point(93, 27)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl7.TabIndex = 10
        Me.LabelControl7.Text = "* Licencia:"
        '
        'LicenciaTextEdit
        '
        Me.LicenciaTextEdit.Enabled = False
        Me.LicenciaTextEdit.Location = New System.Drawing.Point(149, 24)
        Me.LicenciaTextEdit.MenuManager = Me.RibbonControl
        Me.LicenciaTextEdit.Name = "LicenciaTextEdit"
        Me.LicenciaTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.LicenciaTextEdit.TabIndex = 5
        '
        'ContactoGroupControl
        '
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl6)
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl3)
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl4)
        Me.ContactoGroupControl.Controls.Add(Me.LabelControl5)
        Me.ContactoGroupControl.Controls.Add(Me.DistribuidorTextEdit)
        Me.ContactoGroupControl.Controls.Add(Me.CorreoTextEdit)
        Me.ContactoGroupControl.Controls.Add(Me.TelefonoTextEdit)
        Me.ContactoGroupControl.Controls.Add(Me.NombreContactoTextEdit)
        Me.ContactoGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContactoGroupControl.Location = New System.Drawing.Point(0, 81)
        Me.ContactoGroupControl.Name = "ContactoGroupControl"
        Me.ContactoGroupControl.Size = New System.Drawing.Size(754, 139)
        Me.ContactoGroupControl.TabIndex = 4
        Me.ContactoGroupControl.Text = "Contacto"
        '
        'LabelControl6
        '
        Me.LabelControl6.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl6.Location = New System.Drawing.Point(31, 27)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(112, 13)
        Me.LabelControl6.TabIndex = 10
        Me.LabelControl6.Text = "* Nombre de Contacto:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.ForeColor = System.Drawing.Color.Black
        Me.LabelControl3.Location = New System.Drawing.Point(97, 53)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(46, 13)
        Me.LabelControl3.TabIndex = 7
        Me.LabelControl3.Text = "Teléfono:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl4.Location = New System.Drawing.Point(97, 79)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(46, 13)
        Me.LabelControl4.TabIndex = 8
        Me.LabelControl4.Text = "* Correo:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.ForeColor = System.Drawing.Color.Maroon
        Me.LabelControl5.Location = New System.Drawing.Point(76, 105)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl5.TabIndex = 9
        Me.LabelControl5.Text = "* Distribuidor:"
        '
        'DistribuidorTextEdit
        '
        Me.DistribuidorTextEdit.Location = New System.Drawing.Point(149, 102)
        Me.DistribuidorTextEdit.MenuManager = Me.RibbonControl
        Me.DistribuidorTextEdit.Name = "DistribuidorTextEdit"
        Me.DistribuidorTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.DistribuidorTextEdit.TabIndex = 5
        '
        'CorreoTextEdit
        '
        Me.CorreoTextEdit.Location = New System.Drawing.Point(149, 76)
        Me.CorreoTextEdit.MenuManager = Me.RibbonControl
        Me.CorreoTextEdit.Name = "CorreoTextEdit"
        Me.CorreoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.CorreoTextEdit.TabIndex = 4
        '
        'TelefonoTextEdit
        '
        Me.TelefonoTextEdit.Location = New System.Drawing.Point(149, 50)
        Me.TelefonoTextEdit.MenuManager = Me.RibbonControl
        Me.TelefonoTextEdit.Name = "TelefonoTextEdit"
        Me.TelefonoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.TelefonoTextEdit.TabIndex = 3
        '
        'NombreContactoTextEdit
        '
        Me.NombreContactoTextEdit.Location = New System.Drawing.Point(149, 24)
        Me.NombreContactoTextEdit.MenuManager = Me.RibbonControl
        Me.NombreContactoTextEdit.Name = "NombreContactoTextEdit"
        Me.NombreContactoTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.NombreContactoTextEdit.TabIndex = 2
        '
        'EmpresaGroupControl
        '
        Me.EmpresaGroupControl.Controls.Add(Me.LabelControl2)
        Me.EmpresaGroupControl.Controls.Add(Me.LabelControl1)
        Me.EmpresaGroupControl.Controls.Add(Me.RFCTextEdit)
        Me.EmpresaGroupControl.Controls.Add(Me.NombreTextEdit)
        Me.EmpresaGroupControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.EmpresaGroupControl.Location = New System.Drawing.Point(0, 0)
        Me.EmpresaGroupControl.Name = "EmpresaGroupControl"
        Me.EmpresaGroupControl.Size = New System.Drawing.Size(754, 81)
        Me.EmpresaGroupControl.TabIndex = 3
        Me.EmpresaGroupControl.Text = "Empresa"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl2.Location = New System.Drawing.Point(93, 53)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl2.TabIndex = 6
        Me.LabelControl2.Text = "* Nombre:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelControl1.Location = New System.Drawing.Point(110, 27)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(33, 13)
        Me.LabelControl1.TabIndex = 5
        Me.LabelControl1.Text = "* RFC:"
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Enabled = False
        Me.RFCTextEdit.Location = New System.Drawing.Point(149, 24)
        Me.RFCTextEdit.MenuManager = Me.RibbonControl
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.RFCTextEdit.TabIndex = 0
        '
        'NombreTextEdit
        '
        Me.NombreTextEdit.Enabled = False
        Me.NombreTextEdit.Location = New System.Drawing.Point(149, 50)
        Me.NombreTextEdit.MenuManager = Me.RibbonControl
        Me.NombreTextEdit.Name = "NombreTextEdit"
        Me.NombreTextEdit.Size = New System.Drawing.Size(304, 20)
        Me.NombreTextEdit.TabIndex = 1
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.AllowBack = False
        Me.CompletionWizardPage1.AllowCancel = False
        Me.CompletionWizardPage1.Controls.Add(Me.PanelControl3)
        Me.CompletionWizardPage1.FinishText = "Has completado el asistente de migración CFDI 3.3"
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.ProceedText = "Presione ""Finalizar"" para cerrar el asistente"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(569, 366)
        Me.CompletionWizardPage1.Text = "Proceso finalizado"
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.CotabilizacionAutomaticaCheckEdit)
        Me.PanelControl3.Location = New System.Drawing.Point(33, 43)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(380, 28)
        Me.PanelControl3.TabIndex = 1
        '
        'CotabilizacionAutomaticaCheckEdit
        '
        Me.CotabilizacionAutomaticaCheckEdit.EditValue = True
        Me.CotabilizacionAutomaticaCheckEdit.Location = New System.Drawing.Point(5, 5)
        Me.CotabilizacionAutomaticaCheckEdit.MenuManager = Me.RibbonControl
        Me.CotabilizacionAutomaticaCheckEdit.Name = "CotabilizacionAutomaticaCheckEdit"
        Me.CotabilizacionAutomaticaCheckEdit.Properties.Caption = "CxC Contabilización automática de facturas y notas de crédito"
        Me.CotabilizacionAutomaticaCheckEdit.Size = New System.Drawing.Size(326, 19)
        Me.CotabilizacionAutomaticaCheckEdit.TabIndex = 0
        '
        'LicenciaWizardPage
        '
        Me.LicenciaWizardPage.Controls.Add(Me.ValidateSatelliteSerialKeyXtraUserControl1)
        Me.LicenciaWizardPage.Controls.Add(Me.RadioGroup1)
        Me.LicenciaWizardPage.DescriptionText = "Especifique como quiere instalar este programa predefinido."
        Me.LicenciaWizardPage.Name = "LicenciaWizardPage"
        Me.LicenciaWizardPage.Size = New System.Drawing.Size(754, 354)
        Me.LicenciaWizardPage.Text = "Instalación de Facturak"
        '
        'ValidateSatelliteSerialKeyXtraUserControl1
        '
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Enabled = False
        Me.ValidateSatelliteSerialKeyXtraUserControl1.ExpirationDate = New Date(CType(0, Long))
        Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid = False
        ValidateSatelliteSerialKeyXtraUserControl1_LicenseServiceProxy.ActiveService = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.LicenseService01
        ValidateSatelliteSerialKeyXtraUserControl1_LicenseServiceProxy.Proxy = Nothing
        Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = ValidateSatelliteSerialKeyXtraUserControl1_LicenseServiceProxy
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Location = New System.Drawing.Point(228, 198)
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Name = "ValidateSatelliteSerialKeyXtraUserControl1"
        Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.sitio-a.example"
        Me.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "Zalrevik"
        Me.ValidateSatelliteSerialKeyXtraUserControl1.SerialKey = ""
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Size = New System.Drawing.Size(301, 55)
        Me.ValidateSatelliteSerialKeyXtraUserControl1.TabIndex = 28
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioGroup1.Location = New System.Drawing.Point(122, 110)
        Me.RadioGroup1.MenuManager = Me.RibbonControl
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Proyecto Demo"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Licencia Definitiva")})
        Me.RadioGroup1.Size = New System.Drawing.Size(507, 67)
        Me.RadioGroup1.TabIndex = 27
        '
        'ClientesCuentasWizardPage
        '
        Me.ClientesCuentasWizardPage.Controls.Add(Me.GroupControl3)
        Me.ClientesCuentasWizardPage.DescriptionText = "Alta automática al catálogo de cuentas para los clientes"
        Me.ClientesCuentasWizardPage.Name = "ClientesCuentasWizardPage"
        Me.ClientesCuentasWizardPage.Size = New System.Drawing.Size(754, 354)
        Me.ClientesCuentasWizardPage.Text = "Cuentas de los clientes"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.ProgressPanel1)
        Me.GroupControl3.Controls.Add(Me.ClientesGridControl)
        Me.GroupControl3.Controls.Add(Me.PanelControl2)
        Me.GroupControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl3.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(754, 354)
        Me.GroupControl3.TabIndex = 0
        Me.GroupControl3.Text = "Seleccione una cuenta default para los clientes"
        '
        'ProgressPanel1
        '
        Me.ProgressPanel1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel1.Appearance.Options.UseBackColor = True
        Me.ProgressPanel1.AppearanceCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.ProgressPanel1.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanel1.AppearanceDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProgressPanel1.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanel1.Caption = "Favor de esperar"
        Me.ProgressPanel1.Location = New System.Drawing.Point(262, 178)
        Me.ProgressPanel1.Name = "ProgressPanel1"
        Me.ProgressPanel1.Size = New System.Drawing.Size(246, 66)
        Me.ProgressPanel1.TabIndex = 2
        Me.ProgressPanel1.Text = "ProgressPanel1"
        Me.ProgressPanel1.Visible = False
        '
        'ClientesGridControl
        '
        Me.ClientesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientesGridControl.Location = New System.Drawing.Point(2, 51)
        Me.ClientesGridControl.MainView = Me.ClientesGridView
        Me.ClientesGridControl.MenuManager = Me.RibbonControl
        Me.ClientesGridControl.Name = "ClientesGridControl"
        Me.ClientesGridControl.Size = New System.Drawing.Size(750, 301)
        Me.ClientesGridControl.TabIndex = 1
        Me.ClientesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ClientesGridView})
        '
        'ClientesGridView
        '
        Me.ClientesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.NombreComercialGridColumn, Me.RazonSocialGridColumn, Me.ClienteCuentaMayorGridColumn, Me.ClienteDescripcionGridColumn})
        Me.ClientesGridView.GridControl = Me.ClientesGridControl
        Me.ClientesGridView.Name = "ClientesGridView"
        Me.ClientesGridView.OptionsBehavior.ReadOnly = True
        Me.ClientesGridView.OptionsView.ShowGroupPanel = False
        Me.ClientesGridView.OptionsView.ShowViewCaption = True
        Me.ClientesGridView.ViewCaption = "Clientes que no tienen asignado una cuenta contable"
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "NUM_DOC"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        Me.IdGridColumn.Width = 40
        '
        'NombreComercialGridColumn
        '
        Me.NombreComercialGridColumn.Caption = "Nombre Comercial"
        Me.NombreComercialGridColumn.FieldName = "NombreComercial"
        Me.NombreComercialGridColumn.Name = "NombreComercialGridColumn"
        Me.NombreComercialGridColumn.Visible = True
        Me.NombreComercialGridColumn.VisibleIndex = 1
        Me.NombreComercialGridColumn.Width = 170
        '
        'RazonSocialGridColumn
        '
        Me.RazonSocialGridColumn.Caption = "Razón Social"
        Me.RazonSocialGridColumn.FieldName = "RazonSocial"
        Me.RazonSocialGridColumn.Name = "RazonSocialGridColumn"
        Me.RazonSocialGridColumn.Visible = True
        Me.RazonSocialGridColumn.VisibleIndex = 2
        Me.RazonSocialGridColumn.Width = 170
        '
        'ClienteCuentaMayorGridColumn
        '
        Me.ClienteCuentaMayorGridColumn.Caption = "Cuenta Mayor"
        Me.ClienteCuentaMayorGridColumn.FieldName = "TempCveCtaContable"
        Me.ClienteCuentaMayorGridColumn.Name = "ClienteCuentaMayorGridColumn"
        Me.ClienteCuentaMayorGridColumn.Visible = True
        Me.ClienteCuentaMayorGridColumn.VisibleIndex = 3
        Me.ClienteCuentaMayorGridColumn.Width = 170
        '
        'ClienteDescripcionGridColumn
        '
        Me.ClienteDescripcionGridColumn.Caption = "Descripción"
        Me.ClienteDescripcionGridColumn.FieldName = "TempDescripcion"
        Me.ClienteDescripcionGridColumn.Name = "ClienteDescripcionGridColumn"
        Me.ClienteDescripcionGridColumn.Visible = True
        Me.ClienteDescripcionGridColumn.VisibleIndex = 4
        Me.ClienteDescripcionGridColumn.Width = 178
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.AsignarCtaClientesSimpleButton)
        Me.PanelControl2.Controls.Add(Me.Label1)
        Me.PanelControl2.Controls.Add(Me.CtaClientesButtonEdit)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl2.Location = New System.Drawing.Point(2, 21)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(750, 30)
        Me.PanelControl2.TabIndex = 0
        '
        'AsignarCtaClientesSimpleButton
        '
        Me.AsignarCtaClientesSimpleButton.Location = New System.Drawing.Point(280, 3)
        Me.AsignarCtaClientesSimpleButton.Name = "AsignarCtaClientesSimpleButton"
        Me.AsignarCtaClientesSimpleButton.Size = New System.Drawing.Size(140, 23)
        Me.AsignarCtaClientesSimpleButton.TabIndex = 9
        Me.AsignarCtaClientesSimpleButton.Text = "Asignar a seleccionados"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Cuenta clientes:"
        '
        'CtaClientesButtonEdit
        '
        Me.CtaClientesButtonEdit.Location = New System.Drawing.Point(115, 5)
        Me.CtaClientesButtonEdit.MenuManager = Me.RibbonControl
        Me.CtaClientesButtonEdit.Name = "CtaClientesButtonEdit"
        Me.CtaClientesButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.CtaClientesButtonEdit.Size = New System.Drawing.Size(153, 20)
        Me.CtaClientesButtonEdit.TabIndex = 7
        '
        'ProductosCuentasWizardPage
        '
        Me.ProductosCuentasWizardPage.Controls.Add(Me.GroupControl4)
        Me.ProductosCuentasWizardPage.DescriptionText = "Alta automática al catálogo de cuentas para los productos"
        Me.ProductosCuentasWizardPage.Name = "ProductosCuentasWizardPage"
        Me.ProductosCuentasWizardPage.Size = New System.Drawing.Size(754, 354)
        Me.ProductosCuentasWizardPage.Text = "Cuentas de los productos"
        '
        'GroupControl4
        '
        Me.GroupControl4.Controls.Add(Me.ProgressPanel2)
        Me.GroupControl4.Controls.Add(Me.ProductosGridControl)
        Me.GroupControl4.Controls.Add(Me.PanelControl1)
        Me.GroupControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl4.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Size = New System.Drawing.Size(754, 354)
        Me.GroupControl4.TabIndex = 0
        Me.GroupControl4.Text = "Seleccione una cuenta default para los productos"
        '
        'ProgressPanel2
        '
        Me.ProgressPanel2.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel2.Appearance.Options.UseBackColor = True
        Me.ProgressPanel2.AppearanceCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.ProgressPanel2.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanel2.AppearanceDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProgressPanel2.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanel2.Location = New System.Drawing.Point(267, 180)
        Me.ProgressPanel2.Name = "ProgressPanel2"
        Me.ProgressPanel2.Size = New System.Drawing.Size(246, 66)
        Me.ProgressPanel2.TabIndex = 3
        Me.ProgressPanel2.Text = "ProgressPanel2"
        Me.ProgressPanel2.Visible = False
        '
        'ProductosGridControl
        '
        Me.ProductosGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProductosGridControl.Location = New System.Drawing.Point(2, 51)
        Me.ProductosGridControl.MainView = Me.ProductosGridView
        Me.ProductosGridControl.MenuManager = Me.RibbonControl
        Me.ProductosGridControl.Name = "ProductosGridControl"
        Me.ProductosGridControl.Size = New System.Drawing.Size(750, 301)
        Me.ProductosGridControl.TabIndex = 2
        Me.ProductosGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProductosGridView})
        '
        'ProductosGridView
        '
        Me.ProductosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ProductoIdGridColumn, Me.ProductoClaveGridColumn, Me.ProductoDescripcionGridColumn, Me.ProductoTempCuentaGridColumn, Me.ProductoTempDescripcionGridColumn})
        Me.ProductosGridView.GridControl = Me.ProductosGridControl
        Me.ProductosGridView.Name = "ProductosGridView"
        Me.ProductosGridView.OptionsBehavior.ReadOnly = True
        Me.ProductosGridView.OptionsView.ShowGroupPanel = False
        Me.ProductosGridView.OptionsView.ShowViewCaption = True
        Me.ProductosGridView.ViewCaption = "Clientes que no tienen asignado una cuenta contable"
        '
        'ProductoIdGridColumn
        '
        Me.ProductoIdGridColumn.Caption = "Id"
        Me.ProductoIdGridColumn.FieldName = "NUM_DOC"
        Me.ProductoIdGridColumn.Name = "ProductoIdGridColumn"
        Me.ProductoIdGridColumn.Visible = True
        Me.ProductoIdGridColumn.VisibleIndex = 0
        Me.ProductoIdGridColumn.Width = 40
        '
        'ProductoClaveGridColumn
        '
        Me.ProductoClaveGridColumn.Caption = "Clave"
        Me.ProductoClaveGridColumn.FieldName = "Clave"
        Me.ProductoClaveGridColumn.Name = "ProductoClaveGridColumn"
        Me.ProductoClaveGridColumn.Visible = True
        Me.ProductoClaveGridColumn.VisibleIndex = 1
        Me.ProductoClaveGridColumn.Width = 170
        '
        'ProductoDescripcionGridColumn
        '
        Me.ProductoDescripcionGridColumn.Caption = "Descripción"
        Me.ProductoDescripcionGridColumn.FieldName = "Descripcion"
        Me.ProductoDescripcionGridColumn.Name = "ProductoDescripcionGridColumn"
        Me.ProductoDescripcionGridColumn.Visible = True
        Me.ProductoDescripcionGridColumn.VisibleIndex = 2
        Me.ProductoDescripcionGridColumn.Width = 170
        '
        'ProductoTempCuentaGridColumn
        '
        Me.ProductoTempCuentaGridColumn.Caption = "Cuenta Mayor"
        Me.ProductoTempCuentaGridColumn.FieldName = "TempCveCtaContable"
        Me.ProductoTempCuentaGridColumn.Name = "ProductoTempCuentaGridColumn"
        Me.ProductoTempCuentaGridColumn.Visible = True
        Me.ProductoTempCuentaGridColumn.VisibleIndex = 3
        Me.ProductoTempCuentaGridColumn.Width = 170
        '
        'ProductoTempDescripcionGridColumn
        '
        Me.ProductoTempDescripcionGridColumn.Caption = "Descripción"
        Me.ProductoTempDescripcionGridColumn.FieldName = "TempDescripcion"
        Me.ProductoTempDescripcionGridColumn.Name = "ProductoTempDescripcionGridColumn"
        Me.ProductoTempDescripcionGridColumn.Visible = True
        Me.ProductoTempDescripcionGridColumn.VisibleIndex = 4
        Me.ProductoTempDescripcionGridColumn.Width = 178
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.AsignarCtaProductosSimpleButton)
        Me.PanelControl1.Controls.Add(Me.Label2)
        Me.PanelControl1.Controls.Add(Me.CtaProductosButtonEdit)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(2, 21)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(750, 30)
        Me.PanelControl1.TabIndex = 0
        '
        'AsignarCtaProductosSimpleButton
        '
        Me.AsignarCtaProductosSimpleButton.Location = New System.Drawing.Point(280, 3)
        Me.AsignarCtaProductosSimpleButton.Name = "AsignarCtaProductosSimpleButton"
        Me.AsignarCtaProductosSimpleButton.Size = New System.Drawing.Size(140, 23)
        Me.AsignarCtaProductosSimpleButton.TabIndex = 10
        Me.AsignarCtaProductosSimpleButton.Text = "Asignar a seleccionados"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Cuenta productos:"
        '
        'CtaProductosButtonEdit
        '
        Me.CtaProductosButtonEdit.Location = New System.Drawing.Point(115, 5)
        Me.CtaProductosButtonEdit.MenuManager = Me.RibbonControl
        Me.CtaProductosButtonEdit.Name = "CtaProductosButtonEdit"
        Me.CtaProductosButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.CtaProductosButtonEdit.Size = New System.Drawing.Size(153, 20)
        Me.CtaProductosButtonEdit.TabIndex = 8
        '
        'MigrarWizardPage
        '
        Me.MigrarWizardPage.Controls.Add(Me.GroupControl2)
        Me.MigrarWizardPage.DescriptionText = "Al presionar ""Siguiente"" se realizará de forma automática los pasos que se muest" & _
    "ran a continuación"
        Me.MigrarWizardPage.Name = "MigrarWizardPage"
        Me.MigrarWizardPage.Size = New System.Drawing.Size(754, 354)
        Me.MigrarWizardPage.Text = "Guardar información"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.ProgressPanel3)
        Me.GroupControl2.Controls.Add(Me.Label3)
        Me.GroupControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl2.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(754, 354)
        Me.GroupControl2.TabIndex = 0
        '
        'ProgressPanel3
        '
        Me.ProgressPanel3.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel3.Appearance.Options.UseBackColor = True
        Me.ProgressPanel3.AppearanceCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.ProgressPanel3.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanel3.AppearanceDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProgressPanel3.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanel3.Location = New System.Drawing.Point(274, 171)
        Me.ProgressPanel3.Name = "ProgressPanel3"
        Me.ProgressPanel3.Size = New System.Drawing.Size(246, 66)
        Me.ProgressPanel3.TabIndex = 1
        Me.ProgressPanel3.Text = "ProgressPanel3"
        Me.ProgressPanel3.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(20, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(332, 119)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'xFEC114010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(786, 579)
        Me.Name = "xFEC114010"
        Me.Text = "CDFI 3.3"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDI33WizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CFDI33WizardControl.ResumeLayout(False)
        Me.InformacionWizardPage.ResumeLayout(False)
        CType(Me.LicenciaGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LicenciaGroupControl.ResumeLayout(False)
        Me.LicenciaGroupControl.PerformLayout()
        CType(Me.IdProyectoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContactoGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContactoGroupControl.ResumeLayout(False)
        Me.ContactoGroupControl.PerformLayout()
        CType(Me.DistribuidorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CorreoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TelefonoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreContactoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmpresaGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EmpresaGroupControl.ResumeLayout(False)
        Me.EmpresaGroupControl.PerformLayout()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompletionWizardPage1.ResumeLayout(False)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.CotabilizacionAutomaticaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LicenciaWizardPage.ResumeLayout(False)
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientesCuentasWizardPage.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.ClientesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.CtaClientesButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProductosCuentasWizardPage.ResumeLayout(False)
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        CType(Me.ProductosGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.CtaProductosButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MigrarWizardPage.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CFDI33WizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents InformacionWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents LicenciaGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents IdProyectoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LicenciaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ContactoGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DistribuidorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CorreoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TelefonoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NombreContactoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmpresaGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NombreTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LicenciaWizardPage As DevExpress.XtraWizard.WizardPage
    Public WithEvents ValidateSatelliteSerialKeyXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl
    Public WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents ClientesCuentasWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ProductosCuentasWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents MigrarWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ClientesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ClientesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CtaClientesButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CtaProductosButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents CotabilizacionAutomaticaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NombreComercialGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RazonSocialGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ClienteCuentaMayorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ClienteDescripcionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AsignarCtaClientesSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProductosGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProductosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ProductoIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductoClaveGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductoDescripcionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductoTempCuentaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProductoTempDescripcionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AsignarCtaProductosSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressPanel1 As DevExpress.XtraWaitForm.ProgressPanel
    Friend WithEvents ProgressPanel2 As DevExpress.XtraWaitForm.ProgressPanel
    Friend WithEvents ProgressPanel3 As DevExpress.XtraWaitForm.ProgressPanel
    Friend WithEvents CachedRpt_Fctrk_Retencion1 As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_Retencion
End Class
