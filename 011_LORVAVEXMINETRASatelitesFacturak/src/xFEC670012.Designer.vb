<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC670012
    Inherits WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC670012))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.GeneralConfigWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.PDFRequiresCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SendResultsToSuppliersCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.EmailForResultsTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CloseWhenFinishCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AutoStartCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SendEmailResultsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ImportProcessSortByComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ValidateXMLCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.AllowImportUnauthorizedCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ImportCFDIdentityCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OldDaysAllowedForImportSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.ImportedDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImportInputDirectoryButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.linkVideoDemo = New System.Windows.Forms.LinkLabel()
        Me.WizardPage1 = New DevExpress.XtraWizard.WizardPage()
        Me.BookHeaderXtraUserControl1 = New WinForms.eBook.Controls.BookHeaderXtraUserControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.GeneralConfigWizardPage.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.PDFRequiresCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendResultsToSuppliersCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailForResultsTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CloseWhenFinishCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendEmailResultsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProcessSortByComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidateXMLCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportCFDIdentityCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportInputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompletionWizardPage1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(780, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'WizardControl1
        '
        Me.WizardControl1.Controls.Add(Me.WelcomeWizardPage1)
        Me.WizardControl1.Controls.Add(Me.GeneralConfigWizardPage)
        Me.WizardControl1.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl1.Controls.Add(Me.WizardPage1)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.WizardPage1, Me.GeneralConfigWizardPage, Me.CompletionWizardPage1})
        Me.WizardControl1.Size = New System.Drawing.Size(780, 499)
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = "El asistente simplifica las tareas complejas guiando al usuario a través de unos p" &
    "asos simples para la configuracion de ValidaNet"
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(563, 366)
        Me.WelcomeWizardPage1.Text = "Bienvenido al asistente de configuracion inicial"
        '
        'GeneralConfigWizardPage
        '
        Me.GeneralConfigWizardPage.Controls.Add(Me.GroupControl1)
        Me.GeneralConfigWizardPage.DescriptionText = "Configuracion de ValidaNet"
        Me.GeneralConfigWizardPage.Name = "GeneralConfigWizardPage"
        Me.GeneralConfigWizardPage.Size = New System.Drawing.Size(748, 354)
        Me.GeneralConfigWizardPage.Text = "Asistente de configuracion Inicial"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.LayoutControl1)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(748, 354)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "ValidaNet"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.PDFRequiresCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SendResultsToSuppliersCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.EmailForResultsTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CloseWhenFinishCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.AutoStartCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SendEmailResultsCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportProcessSortByComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.ValidateXMLCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.AllowImportUnauthorizedCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportCFDIdentityCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.OldDaysAllowedForImportSpinEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportedDirectoryButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.ImportInputDirectoryButtonEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 21)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(559, 249, 475, 468)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(744, 331)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'PDFRequiresCheckEdit
        '
        Me.PDFRequiresCheckEdit.Location = New System.Drawing.Point(12, 270)
        Me.PDFRequiresCheckEdit.MenuManager = Me.RibbonControl
        Me.PDFRequiresCheckEdit.Name = "PDFRequiresCheckEdit"
        Me.PDFRequiresCheckEdit.Properties.Caption = "Pdf requierido para validar factura"
        Me.PDFRequiresCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.PDFRequiresCheckEdit.StyleController = Me.LayoutControl1
        Me.PDFRequiresCheckEdit.TabIndex = 33
        '
        'SendResultsToSuppliersCheckEdit
        '
        Me.SendResultsToSuppliersCheckEdit.Location = New System.Drawing.Point(12, 247)
        Me.SendResultsToSuppliersCheckEdit.MenuManager = Me.RibbonControl
        Me.SendResultsToSuppliersCheckEdit.Name = "SendResultsToSuppliersCheckEdit"
        Me.SendResultsToSuppliersCheckEdit.Properties.Caption = "Enviar respuesta a proveedores"
        Me.SendResultsToSuppliersCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.SendResultsToSuppliersCheckEdit.StyleController = Me.LayoutControl1
        Me.SendResultsToSuppliersCheckEdit.TabIndex = 32
        '
        'EmailForResultsTextEdit
        '
        Me.EmailForResultsTextEdit.Location = New System.Drawing.Point(309, 108)
        Me.EmailForResultsTextEdit.MenuManager = Me.RibbonControl
        Me.EmailForResultsTextEdit.Name = "EmailForResultsTextEdit"
        Me.EmailForResultsTextEdit.Size = New System.Drawing.Size(423, 20)
        Me.EmailForResultsTextEdit.StyleController = Me.LayoutControl1
        Me.EmailForResultsTextEdit.TabIndex = 31
        '
        'CloseWhenFinishCheckEdit
        '
        Me.CloseWhenFinishCheckEdit.Location = New System.Drawing.Point(12, 224)
        Me.CloseWhenFinishCheckEdit.MenuManager = Me.RibbonControl
        Me.CloseWhenFinishCheckEdit.Name = "CloseWhenFinishCheckEdit"
        Me.CloseWhenFinishCheckEdit.Properties.Caption = "Cerrar al Terminar"
        Me.CloseWhenFinishCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.CloseWhenFinishCheckEdit.StyleController = Me.LayoutControl1
        Me.CloseWhenFinishCheckEdit.TabIndex = 30
        '
        'AutoStartCheckEdit
        '
        Me.AutoStartCheckEdit.Location = New System.Drawing.Point(12, 201)
        Me.AutoStartCheckEdit.MenuManager = Me.RibbonControl
        Me.AutoStartCheckEdit.Name = "AutoStartCheckEdit"
        Me.AutoStartCheckEdit.Properties.Caption = "Auto Iniciar"
        Me.AutoStartCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.AutoStartCheckEdit.StyleController = Me.LayoutControl1
        Me.AutoStartCheckEdit.TabIndex = 29
        '
        'SendEmailResultsCheckEdit
        '
        Me.SendEmailResultsCheckEdit.Location = New System.Drawing.Point(12, 108)
        Me.SendEmailResultsCheckEdit.MenuManager = Me.RibbonControl
        Me.SendEmailResultsCheckEdit.Name = "SendEmailResultsCheckEdit"
        Me.SendEmailResultsCheckEdit.Properties.Caption = "Enviar Respuesta de validacion"
        Me.SendEmailResultsCheckEdit.Size = New System.Drawing.Size(238, 19)
        Me.SendEmailResultsCheckEdit.StyleController = Me.LayoutControl1
        Me.SendEmailResultsCheckEdit.TabIndex = 28
        '
        'ImportProcessSortByComboBoxEdit
        '
        Me.ImportProcessSortByComboBoxEdit.Location = New System.Drawing.Point(249, 60)
        Me.ImportProcessSortByComboBoxEdit.MenuManager = Me.RibbonControl
        Me.ImportProcessSortByComboBoxEdit.Name = "ImportProcessSortByComboBoxEdit"
        Me.ImportProcessSortByComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportProcessSortByComboBoxEdit.Size = New System.Drawing.Size(483, 20)
        Me.ImportProcessSortByComboBoxEdit.StyleController = Me.LayoutControl1
        Me.ImportProcessSortByComboBoxEdit.TabIndex = 27
        '
        'ValidateXMLCheckEdit
        '
        Me.ValidateXMLCheckEdit.Location = New System.Drawing.Point(12, 132)
        Me.ValidateXMLCheckEdit.Name = "ValidateXMLCheckEdit"
        Me.ValidateXMLCheckEdit.Properties.Caption = "Validar XML por WebService."
        Me.ValidateXMLCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.ValidateXMLCheckEdit.StyleController = Me.LayoutControl1
        Me.ValidateXMLCheckEdit.TabIndex = 25
        '
        'AllowImportUnauthorizedCheckEdit
        '
        Me.AllowImportUnauthorizedCheckEdit.Location = New System.Drawing.Point(12, 155)
        Me.AllowImportUnauthorizedCheckEdit.Name = "AllowImportUnauthorizedCheckEdit"
        Me.AllowImportUnauthorizedCheckEdit.Properties.Caption = "Permitir importar documentos de proveedores/clientes no registrados."
        Me.AllowImportUnauthorizedCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.AllowImportUnauthorizedCheckEdit.StyleController = Me.LayoutControl1
        Me.AllowImportUnauthorizedCheckEdit.TabIndex = 22
        '
        'ImportCFDIdentityCheckEdit
        '
        Me.ImportCFDIdentityCheckEdit.Location = New System.Drawing.Point(12, 178)
        Me.ImportCFDIdentityCheckEdit.Name = "ImportCFDIdentityCheckEdit"
        Me.ImportCFDIdentityCheckEdit.Properties.Caption = "Importar el proveedor/cliente del documento importado."
        Me.ImportCFDIdentityCheckEdit.Size = New System.Drawing.Size(720, 19)
        Me.ImportCFDIdentityCheckEdit.StyleController = Me.LayoutControl1
        Me.ImportCFDIdentityCheckEdit.TabIndex = 24
        '
        'OldDaysAllowedForImportSpinEdit
        '
        Me.OldDaysAllowedForImportSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.OldDaysAllowedForImportSpinEdit.Location = New System.Drawing.Point(249, 84)
        Me.OldDaysAllowedForImportSpinEdit.Name = "OldDaysAllowedForImportSpinEdit"
        Me.OldDaysAllowedForImportSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OldDaysAllowedForImportSpinEdit.Properties.Mask.EditMask = "n0"
        Me.OldDaysAllowedForImportSpinEdit.Size = New System.Drawing.Size(151, 20)
        Me.OldDaysAllowedForImportSpinEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Dias de antigüedad permitidos para importación."
        ToolTipItem1.LeftIndent = 6
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Northwind Soluciones"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.OldDaysAllowedForImportSpinEdit.SuperTip = SuperToolTip1
        Me.OldDaysAllowedForImportSpinEdit.TabIndex = 21
        '
        'ImportedDirectoryButtonEdit
        '
        Me.ImportedDirectoryButtonEdit.Location = New System.Drawing.Point(249, 36)
        Me.ImportedDirectoryButtonEdit.Name = "ImportedDirectoryButtonEdit"
        Me.ImportedDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportedDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportedDirectoryButtonEdit.Size = New System.Drawing.Size(483, 20)
        Me.ImportedDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportedDirectoryButtonEdit.TabIndex = 20
        '
        'ImportInputDirectoryButtonEdit
        '
        Me.ImportInputDirectoryButtonEdit.Location = New System.Drawing.Point(249, 12)
        Me.ImportInputDirectoryButtonEdit.Name = "ImportInputDirectoryButtonEdit"
        Me.ImportInputDirectoryButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ImportInputDirectoryButtonEdit.Properties.MaxLength = 500
        Me.ImportInputDirectoryButtonEdit.Size = New System.Drawing.Size(483, 20)
        Me.ImportInputDirectoryButtonEdit.StyleController = Me.LayoutControl1
        Me.ImportInputDirectoryButtonEdit.TabIndex = 19
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem6, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.LayoutControlItem9, Me.LayoutControlItem10, Me.LayoutControlItem12, Me.LayoutControlItem8, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem7, Me.LayoutControlItem11, Me.LayoutControlItem13})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(744, 331)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ImportInputDirectoryButtonEdit
        Me.LayoutControlItem1.CustomizationFormText = "Directorio de Entrada Facturas a Importar :"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(724, 24)
        Me.LayoutControlItem1.Text = "Directorio de Entrada Facturas a Importar :"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(234, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.ImportedDirectoryButtonEdit
        Me.LayoutControlItem2.CustomizationFormText = "Directorio de Facturas Importadas :"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(724, 24)
        Me.LayoutControlItem2.Text = "Directorio de Facturas Importadas :"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(234, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.OldDaysAllowedForImportSpinEdit
        Me.LayoutControlItem3.CustomizationFormText = "Días de antigüedad permitidos para importación :"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(392, 24)
        Me.LayoutControlItem3.Text = "Días de antigüedad permitidos para importación :"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(234, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.ValidateXMLCheckEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 281)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(724, 30)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(392, 72)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(332, 24)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.AutoStartCheckEdit
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 189)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem9.Text = "LayoutControlItem9"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextToControlDistance = 0
        Me.LayoutControlItem9.TextVisible = False
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.CloseWhenFinishCheckEdit
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 212)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem10.Text = "LayoutControlItem10"
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextToControlDistance = 0
        Me.LayoutControlItem10.TextVisible = False
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.SendResultsToSuppliersCheckEdit
        Me.LayoutControlItem12.CustomizationFormText = "LayoutControlItem12"
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 235)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem12.Text = "LayoutControlItem12"
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem12.TextToControlDistance = 0
        Me.LayoutControlItem12.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.ImportProcessSortByComboBoxEdit
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(724, 24)
        Me.LayoutControlItem8.Text = "Facturas importadas organizarlas por:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(234, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.AllowImportUnauthorizedCheckEdit
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 143)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.ImportCFDIdentityCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 166)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.SendEmailResultsCheckEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(242, 24)
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.EmailForResultsTextEdit
        Me.LayoutControlItem11.CustomizationFormText = "Email:"
        Me.LayoutControlItem11.Location = New System.Drawing.Point(242, 96)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(482, 24)
        Me.LayoutControlItem11.Text = "Email:"
        Me.LayoutControlItem11.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(50, 20)
        Me.LayoutControlItem11.TextToControlDistance = 5
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.PDFRequiresCheckEdit
        Me.LayoutControlItem13.CustomizationFormText = "LayoutControlItem13"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 258)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(724, 23)
        Me.LayoutControlItem13.Text = "LayoutControlItem13"
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextToControlDistance = 0
        Me.LayoutControlItem13.TextVisible = False
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.Controls.Add(Me.linkVideoDemo)
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(563, 366)
        '
        'linkVideoDemo
        '
        Me.linkVideoDemo.AutoSize = True
        Me.linkVideoDemo.Location = New System.Drawing.Point(3, 23)
        Me.linkVideoDemo.Name = "linkVideoDemo"
        Me.linkVideoDemo.Size = New System.Drawing.Size(248, 13)
        Me.linkVideoDemo.TabIndex = 0
        Me.linkVideoDemo.TabStop = True
        Me.linkVideoDemo.Text = "Haga clic aquí para ver el video demo de ValidaNet"
        '
        'WizardPage1
        '
        Me.WizardPage1.Controls.Add(Me.BookHeaderXtraUserControl1)
        Me.WizardPage1.DescriptionText = "Configuracion de la empresa"
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.Size = New System.Drawing.Size(748, 354)
        Me.WizardPage1.Text = "Datos Generales"
        '
        'BookHeaderXtraUserControl1
        '
        Me.BookHeaderXtraUserControl1.Book = Nothing
        Me.BookHeaderXtraUserControl1.BookBindingSource = Nothing
        Me.BookHeaderXtraUserControl1.BookDataset = Nothing
        Me.BookHeaderXtraUserControl1.BookId = 0
        Me.BookHeaderXtraUserControl1.ComplementaryTemplateControls = Nothing
        Me.BookHeaderXtraUserControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BookHeaderXtraUserControl1.Fields = Nothing
        Me.BookHeaderXtraUserControl1.frmNotes = Nothing
        Me.BookHeaderXtraUserControl1.Location = New System.Drawing.Point(0, 0)
        Me.BookHeaderXtraUserControl1.Name = "BookHeaderXtraUserControl1"
        Me.BookHeaderXtraUserControl1.objDocumentUI = Nothing
        Me.BookHeaderXtraUserControl1.Pages = Nothing
        Me.BookHeaderXtraUserControl1.PredefinedFilter = ""
        Me.BookHeaderXtraUserControl1.ProgramMessageStaticBarItem = Nothing
        Me.BookHeaderXtraUserControl1.Size = New System.Drawing.Size(748, 354)
        Me.BookHeaderXtraUserControl1.TabIndex = 1
        Me.BookHeaderXtraUserControl1.TemplateId = 0
        '
        'xFEC670012
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC670012"
        Me.Text = "Asistente de Configuracion General de ValidaNet"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.GeneralConfigWizardPage.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.PDFRequiresCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendResultsToSuppliersCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailForResultsTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CloseWhenFinishCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoStartCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendEmailResultsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProcessSortByComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidateXMLCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllowImportUnauthorizedCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportCFDIdentityCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OldDaysAllowedForImportSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportInputDirectoryButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompletionWizardPage1.ResumeLayout(False)
        Me.CompletionWizardPage1.PerformLayout()
        Me.WizardPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents GeneralConfigWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ImportInputDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportedDirectoryButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OldDaysAllowedForImportSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AllowImportUnauthorizedCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidateXMLCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ImportCFDIdentityCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents WizardPage1 As DevExpress.XtraWizard.WizardPage
    Friend WithEvents BookHeaderXtraUserControl1 As WinForms.eBook.Controls.BookHeaderXtraUserControl
    Friend WithEvents ImportProcessSortByComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendResultsToSuppliersCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmailForResultsTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CloseWhenFinishCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents AutoStartCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SendEmailResultsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PDFRequiresCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents linkVideoDemo As LinkLabel
End Class
