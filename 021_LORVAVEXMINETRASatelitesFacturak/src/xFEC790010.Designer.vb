Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports DevExpress.XtraLayout
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.WinForms.eBook.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC790010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC790010))
        Dim SerieInfo1 As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GeneralWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.DatosEmpresaWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.BookHeaderXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.eBook.Controls.BookHeaderXtraUserControl()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.VideoLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.GeneralConfigWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.CFDVersionComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.RegimenFiscalTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem16 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem17 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.CertificadosWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.DeleteCertificatesSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XCertificados1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.xCertificados()
        Me.AddCertificatesSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AddCertificatesWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.AgregarCertificados1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.AgregarCertificados()
        Me.AddFoliosWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.AgregarSerie_Folios1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.AgregarSerie_Folios()
        Me.FoliosWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.XFolios1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.xFolios()
        Me.AddFoliosSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.Folios33WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.XFolios2 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.xFolios()
        Me.AddFolios33SimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AddFolios33WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ControlFoliosWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnFechaCompra = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCantidad = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerialKeyDET = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FoliosRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnApprovalYear = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnApprovalNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFirstFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnLastFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.CompradosTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DisponiblesTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ConsumidosTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.RegimenFiscalLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CFDVersionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEdit12 = New DevExpress.XtraEditors.TextEdit()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EnProduccionCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.PSECFDIComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem4 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EmptySpaceItem7 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnDescripcion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumnFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemButtonEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.GridColumnPreview = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.EmptySpaceItem8 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem10 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem11 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem12 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem13 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralWizardControl.SuspendLayout()
        Me.DatosEmpresaWizardPage.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        Me.CompletionWizardPage1.SuspendLayout()
        Me.GeneralConfigWizardPage.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDVersionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RegimenFiscalTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CertificadosWizardPage.SuspendLayout()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AddCertificatesWizardPage.SuspendLayout()
        Me.AddFoliosWizardPage.SuspendLayout()
        Me.FoliosWizardPage.SuspendLayout()
        Me.Folios33WizardPage.SuspendLayout()
        Me.ControlFoliosWizardPage.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.CompradosTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisponiblesTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConsumidosTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RegimenFiscalLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDVersionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit12.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EnProduccionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PSECFDIComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(788, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GeneralWizardControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(788, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'GeneralWizardControl
        '
        Me.GeneralWizardControl.Controls.Add(Me.WelcomeWizardPage1)
        Me.GeneralWizardControl.Controls.Add(Me.DatosEmpresaWizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.CompletionWizardPage1)
        Me.GeneralWizardControl.Controls.Add(Me.GeneralConfigWizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.CertificadosWizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.AddCertificatesWizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.AddFoliosWizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.FoliosWizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.Folios33WizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.AddFolios33WizardPage)
        Me.GeneralWizardControl.Controls.Add(Me.ControlFoliosWizardPage)
        Me.GeneralWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralWizardControl.FinishText = "&Finalizar"
        Me.GeneralWizardControl.HelpText = "&Ayuda"
        Me.GeneralWizardControl.Image = My.Resources.Resources.LogoMinetra
        Me.GeneralWizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.GeneralWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.GeneralWizardControl.Name = "GeneralWizardControl"
        Me.GeneralWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.DatosEmpresaWizardPage, Me.GeneralConfigWizardPage, Me.CertificadosWizardPage, Me.AddCertificatesWizardPage, Me.FoliosWizardPage, Me.AddFoliosWizardPage, Me.Folios33WizardPage, Me.AddFolios33WizardPage, Me.ControlFoliosWizardPage, Me.CompletionWizardPage1})
        Me.GeneralWizardControl.PreviousText = "< &Regresar"
        Me.GeneralWizardControl.Size = New System.Drawing.Size(788, 499)
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = "Bienvenido a Facturak" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "El siguient" & _
            "e asistente le guiara paso a paso, para poder realizar adecuadamente la configura" & _
            "cion del sistema de facturación electrónica." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = "Haga clic en ""Siguiente"" para continuar con el asistente."
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(571, 366)
        Me.WelcomeWizardPage1.Text = "Bienvenido al Asistente de configuración de Facturak"
        '
        'DatosEmpresaWizardPage
        '
        Me.DatosEmpresaWizardPage.Controls.Add(Me.GroupControl1)
        Me.DatosEmpresaWizardPage.DescriptionText = "En esta seccion del asistente se llenaran los campos con forme a los datos de la e" & _
            "mpresa emisora de la factura."
        Me.DatosEmpresaWizardPage.Name = "DatosEmpresaWizardPage"
        Me.DatosEmpresaWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.DatosEmpresaWizardPage.Text = "Asistente de Facturak"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.BookHeaderXtraUserControl1)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(756, 354)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Datos de la empresa"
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
        Me.BookHeaderXtraUserControl1.Location = New System.Drawing.Point(2, 21)
        Me.BookHeaderXtraUserControl1.Name = "BookHeaderXtraUserControl1"
        Me.BookHeaderXtraUserControl1.objDocumentUI = Nothing
        Me.BookHeaderXtraUserControl1.Pages = Nothing
        Me.BookHeaderXtraUserControl1.PredefinedFilter = ""
        Me.BookHeaderXtraUserControl1.ProgramMessageStaticBarItem = Nothing
        Me.BookHeaderXtraUserControl1.Size = New System.Drawing.Size(752, 331)
        Me.BookHeaderXtraUserControl1.TabIndex = 0
        Me.BookHeaderXtraUserControl1.TemplateId = 0
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.AllowCancel = False
        Me.CompletionWizardPage1.Controls.Add(Me.VideoLinkLabel)
        Me.CompletionWizardPage1.Controls.Add(Me.LabelControl1)
        Me.CompletionWizardPage1.FinishText = "Ha terminado satisfactoria mente el asistente de configuración de Facturak." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "En cualquie" & _
            "r momento puede cambiar la configuración del sistema entrando en la configuración" & _
            " general de Facturak." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.ProceedText = "Para cerrar el asistente haga clic en ""Finalizar"""
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(571, 366)
        Me.CompletionWizardPage1.Text = "Finalizo el asistente "
        '
        'VideoLinkLabel
        '
        Me.VideoLinkLabel.AutoSize = True
        Me.VideoLinkLabel.Location = New System.Drawing.Point(31, 86)
        Me.VideoLinkLabel.Name = "VideoLinkLabel"
        Me.VideoLinkLabel.Size = New System.Drawing.Size(161, 13)
        Me.VideoLinkLabel.TabIndex = 1
        Me.VideoLinkLabel.TabStop = True
        Me.VideoLinkLabel.Text = "Para ver el video haga click Aqui"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(4, 66)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(464, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Empiece a utilizar facturak. Para más información le invitamos vel el video ilustr" & _
            "ativo de Facturak."
        '
        'GeneralConfigWizardPage
        '
        Me.GeneralConfigWizardPage.Controls.Add(Me.GroupControl3)
        Me.GeneralConfigWizardPage.DescriptionText = "Esta seccion establece las configuraciones necesarias para el sistema de facturaci" & _
            "ón."
        Me.GeneralConfigWizardPage.Name = "GeneralConfigWizardPage"
        Me.GeneralConfigWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.GeneralConfigWizardPage.Text = "Configuración General (Facturak)"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.LayoutControl1)
        Me.GroupControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl3.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(756, 354)
        Me.GroupControl3.TabIndex = 0
        Me.GroupControl3.Text = "Configuración general"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.CheckEdit1)
        Me.LayoutControl1.Controls.Add(Me.CFDVersionComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.RegimenFiscalTextBox)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 21)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup3
        Me.LayoutControl1.Size = New System.Drawing.Size(752, 331)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(379, 12)
        Me.CheckEdit1.MenuManager = Me.RibbonControl
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = "En produccion"
        Me.CheckEdit1.Size = New System.Drawing.Size(209, 19)
        Me.CheckEdit1.StyleController = Me.LayoutControl1
        Me.CheckEdit1.TabIndex = 25
        '
        'CFDVersionComboBoxEdit
        '
        Me.CFDVersionComboBoxEdit.Location = New System.Drawing.Point(103, 12)
        Me.CFDVersionComboBoxEdit.Name = "CFDVersionComboBoxEdit"
        Me.CFDVersionComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CFDVersionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.CFDVersionComboBoxEdit.Size = New System.Drawing.Size(272, 20)
        Me.CFDVersionComboBoxEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Versión CFD"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Seleccione la version de CFD."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Rallenia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem7)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.CFDVersionComboBoxEdit.SuperTip = SuperToolTip4
        Me.CFDVersionComboBoxEdit.TabIndex = 23
        '
        'RegimenFiscalTextBox
        '
        Me.RegimenFiscalTextBox.Location = New System.Drawing.Point(103, 36)
        Me.RegimenFiscalTextBox.Name = "RegimenFiscalTextBox"
        Me.RegimenFiscalTextBox.Properties.MaxLength = 500
        Me.RegimenFiscalTextBox.Size = New System.Drawing.Size(485, 20)
        Me.RegimenFiscalTextBox.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "Régimen Fiscal"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Nuevo requerimiento solicitado para las versiones 2.2 y 3.2 de CFD y CFDi respect" & _
            "ivamente."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Rallenia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem9)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.RegimenFiscalTextBox.SuperTip = SuperToolTip5
        Me.RegimenFiscalTextBox.TabIndex = 24
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "LayoutControlGroup3"
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem3, Me.LayoutControlItem9, Me.LayoutControlItem2, Me.EmptySpaceItem16, Me.EmptySpaceItem17})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(752, 331)
        Me.LayoutControlGroup3.Text = "LayoutControlGroup3"
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.RegimenFiscalTextBox
        Me.LayoutControlItem3.CustomizationFormText = "Regimen Fiscal :"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(580, 24)
        Me.LayoutControlItem3.Text = "Regimen Fiscal :"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(89, 13)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem9.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem9.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem9.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem9.Control = Me.CFDVersionComboBoxEdit
        Me.LayoutControlItem9.CustomizationFormText = "Version de CFD :"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(367, 24)
        Me.LayoutControlItem9.Text = "Version de CFD :"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(89, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.CheckEdit1
        Me.LayoutControlItem2.CustomizationFormText = "En produccion"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(367, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(213, 24)
        Me.LayoutControlItem2.Text = "En produccion"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem16
        '
        Me.EmptySpaceItem16.AllowHotTrack = False
        Me.EmptySpaceItem16.CustomizationFormText = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Location = New System.Drawing.Point(0, 48)
        Me.EmptySpaceItem16.Name = "EmptySpaceItem16"
        Me.EmptySpaceItem16.Size = New System.Drawing.Size(580, 263)
        Me.EmptySpaceItem16.Text = "EmptySpaceItem16"
        Me.EmptySpaceItem16.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem17
        '
        Me.EmptySpaceItem17.AllowHotTrack = False
        Me.EmptySpaceItem17.CustomizationFormText = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Location = New System.Drawing.Point(580, 0)
        Me.EmptySpaceItem17.Name = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Size = New System.Drawing.Size(152, 311)
        Me.EmptySpaceItem17.Text = "EmptySpaceItem17"
        Me.EmptySpaceItem17.TextSize = New System.Drawing.Size(0, 0)
        '
        'CertificadosWizardPage
        '
        Me.CertificadosWizardPage.Controls.Add(Me.DeleteCertificatesSimpleButton)
        Me.CertificadosWizardPage.Controls.Add(Me.XCertificados1)
        Me.CertificadosWizardPage.Controls.Add(Me.AddCertificatesSimpleButton)
        Me.CertificadosWizardPage.DescriptionText = "Muestra un listado con los certificados que se tienen configurados."
        Me.CertificadosWizardPage.Name = "CertificadosWizardPage"
        Me.CertificadosWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.CertificadosWizardPage.Text = "Configuracion de Certificados"
        '
        'DeleteCertificatesSimpleButton
        '
        Me.DeleteCertificatesSimpleButton.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.DeleteCertificatesSimpleButton.Appearance.Options.UseBackColor = True
        Me.DeleteCertificatesSimpleButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.DeleteCertificatesSimpleButton.ImageIndex = 3
        Me.DeleteCertificatesSimpleButton.ImageList = Me.LargeImageCollection
        Me.DeleteCertificatesSimpleButton.Location = New System.Drawing.Point(106, 4)
        Me.DeleteCertificatesSimpleButton.Name = "DeleteCertificatesSimpleButton"
        Me.DeleteCertificatesSimpleButton.Size = New System.Drawing.Size(96, 51)
        Me.DeleteCertificatesSimpleButton.TabIndex = 8
        Me.DeleteCertificatesSimpleButton.Text = "Eliminar"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "1360976396_plus_64.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "1360976385_Add.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "1363321495_Plus__Orange.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "1363321558_Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "1363341079_safe_mail.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "1363341108_office-addressbook.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Document 2 Edit.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Document Add.png")
        '
        'XCertificados1
        '
        Me.XCertificados1.Location = New System.Drawing.Point(0, 61)
        Me.XCertificados1.Name = "XCertificados1"
        Me.XCertificados1.Size = New System.Drawing.Size(747, 287)
        Me.XCertificados1.TabIndex = 7
        '
        'AddCertificatesSimpleButton
        '
        Me.AddCertificatesSimpleButton.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.AddCertificatesSimpleButton.Appearance.Options.UseBackColor = True
        Me.AddCertificatesSimpleButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.AddCertificatesSimpleButton.ImageIndex = 0
        Me.AddCertificatesSimpleButton.ImageList = Me.LargeImageCollection
        Me.AddCertificatesSimpleButton.Location = New System.Drawing.Point(4, 4)
        Me.AddCertificatesSimpleButton.Name = "AddCertificatesSimpleButton"
        Me.AddCertificatesSimpleButton.Size = New System.Drawing.Size(96, 51)
        Me.AddCertificatesSimpleButton.TabIndex = 1
        Me.AddCertificatesSimpleButton.Text = "Agregar"
        '
        'AddCertificatesWizardPage
        '
        Me.AddCertificatesWizardPage.Controls.Add(Me.AgregarCertificados1)
        Me.AddCertificatesWizardPage.DescriptionText = "Establece los archivos .Cer y .key Proporcionados anteriormente."
        Me.AddCertificatesWizardPage.Name = "AddCertificatesWizardPage"
        Me.AddCertificatesWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.AddCertificatesWizardPage.Text = "Configuracion de Certificados"
        Me.AddCertificatesWizardPage.Visible = False
        '
        'AgregarCertificados1
        '
        Me.AgregarCertificados1.Appearance.ForeColor = System.Drawing.Color.Black
        Me.AgregarCertificados1.Appearance.Options.UseForeColor = True
        Me.AgregarCertificados1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AgregarCertificados1.Location = New System.Drawing.Point(0, 0)
        Me.AgregarCertificados1.Name = "AgregarCertificados1"
        Me.AgregarCertificados1.Size = New System.Drawing.Size(756, 354)
        Me.AgregarCertificados1.TabIndex = 9
        '
        'AddFoliosWizardPage
        '
        Me.AddFoliosWizardPage.Controls.Add(Me.AgregarSerie_Folios1)
        Me.AddFoliosWizardPage.DescriptionText = "Completa la informacion solicitada para continuar con la configuracion de Folios."
        Me.AddFoliosWizardPage.Name = "AddFoliosWizardPage"
        Me.AddFoliosWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.AddFoliosWizardPage.Text = "Configuración de Folios"
        Me.AddFoliosWizardPage.Visible = False
        '
        'AgregarSerie_Folios1
        '
        Me.AgregarSerie_Folios1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AgregarSerie_Folios1.Location = New System.Drawing.Point(0, 0)
        Me.AgregarSerie_Folios1.Name = "AgregarSerie_Folios1"
        SerieInfo1.Active = True
        SerieInfo1.ApprovalNumber = 0
        SerieInfo1.ApprovalYear = 0
        SerieInfo1.BookId = 0
        SerieInfo1.FirstFolio = CType(0, Long)
        SerieInfo1.Id = 0
        SerieInfo1.IsRetencion = False
        SerieInfo1.LastFolio = CType(0, Long)
        SerieInfo1.NextFolio = CType(0, Long)
        SerieInfo1.OmitirFactura = False
        SerieInfo1.Rfc = ""
        SerieInfo1.SerialKey = ""
        SerieInfo1.Serie = ""
        SerieInfo1.TimbraFactura = ""
        SerieInfo1.XmlFolios = Nothing
        Me.AgregarSerie_Folios1.SerieInfo = SerieInfo1
        Me.AgregarSerie_Folios1.Size = New System.Drawing.Size(756, 354)
        Me.AgregarSerie_Folios1.TabIndex = 0
        '
        'FoliosWizardPage
        '
        Me.FoliosWizardPage.Controls.Add(Me.XFolios1)
        Me.FoliosWizardPage.Controls.Add(Me.AddFoliosSimpleButton)
        Me.FoliosWizardPage.DescriptionText = "Muestra un listado con los folios configurados."
        Me.FoliosWizardPage.Name = "FoliosWizardPage"
        Me.FoliosWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.FoliosWizardPage.Text = "Configuración de Folios"
        '
        'XFolios1
        '
        Me.XFolios1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.XFolios1.Location = New System.Drawing.Point(0, 60)
        Me.XFolios1.Name = "XFolios1"
        Me.XFolios1.Size = New System.Drawing.Size(756, 294)
        Me.XFolios1.TabIndex = 11
        '
        'AddFoliosSimpleButton
        '
        Me.AddFoliosSimpleButton.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.AddFoliosSimpleButton.Appearance.Options.UseBackColor = True
        Me.AddFoliosSimpleButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.AddFoliosSimpleButton.ImageIndex = 0
        Me.AddFoliosSimpleButton.ImageList = Me.LargeImageCollection
        Me.AddFoliosSimpleButton.Location = New System.Drawing.Point(3, 3)
        Me.AddFoliosSimpleButton.Name = "AddFoliosSimpleButton"
        Me.AddFoliosSimpleButton.Size = New System.Drawing.Size(96, 51)
        Me.AddFoliosSimpleButton.TabIndex = 9
        Me.AddFoliosSimpleButton.Text = "Agregar"
        '
        'Folios33WizardPage
        '
        Me.Folios33WizardPage.Controls.Add(Me.XFolios2)
        Me.Folios33WizardPage.Controls.Add(Me.AddFolios33SimpleButton)
        Me.Folios33WizardPage.DescriptionText = "Muestra un listado con los folios configurados."
        Me.Folios33WizardPage.Name = "Folios33WizardPage"
        Me.Folios33WizardPage.Size = New System.Drawing.Size(756, 354)
        Me.Folios33WizardPage.Text = "Configuración de Folios CFD 3.3"
        '
        'XFolios2
        '
        Me.XFolios2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.XFolios2.Location = New System.Drawing.Point(0, 60)
        Me.XFolios2.Name = "XFolios2"
        Me.XFolios2.Size = New System.Drawing.Size(756, 294)
        Me.XFolios2.TabIndex = 13
        '
        'AddFolios33SimpleButton
        '
        Me.AddFolios33SimpleButton.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.AddFolios33SimpleButton.Appearance.Options.UseBackColor = True
        Me.AddFolios33SimpleButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.AddFolios33SimpleButton.ImageIndex = 0
        Me.AddFolios33SimpleButton.ImageList = Me.LargeImageCollection
        Me.AddFolios33SimpleButton.Location = New System.Drawing.Point(3, 2)
        Me.AddFolios33SimpleButton.Name = "AddFolios33SimpleButton"
        Me.AddFolios33SimpleButton.Size = New System.Drawing.Size(96, 51)
        Me.AddFolios33SimpleButton.TabIndex = 12
        Me.AddFolios33SimpleButton.Text = "Agregar"
        '
        'AddFolios33WizardPage
        '
        Me.AddFolios33WizardPage.DescriptionText = "Completa la informacion solicitada para continuar con la configuracion de Folios."
        Me.AddFolios33WizardPage.Name = "AddFolios33WizardPage"
        Me.AddFolios33WizardPage.Size = New System.Drawing.Size(756, 354)
        Me.AddFolios33WizardPage.Text = "Configuración de folios CFDI 3.3"
        '
        'ControlFoliosWizardPage
        '
        Me.ControlFoliosWizardPage.Controls.Add(Me.SimpleButton2)
        Me.ControlFoliosWizardPage.Controls.Add(Me.SimpleButton1)
        Me.ControlFoliosWizardPage.Controls.Add(Me.PanelControl2)
        Me.ControlFoliosWizardPage.Controls.Add(Me.PanelControl1)
        Me.ControlFoliosWizardPage.DescriptionText = "Descarga y compra de folios"
        Me.ControlFoliosWizardPage.Name = "ControlFoliosWizardPage"
        Me.ControlFoliosWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.ControlFoliosWizardPage.Text = "Control de Folios"
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.SimpleButton2.Appearance.Options.UseBackColor = True
        Me.SimpleButton2.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.SimpleButton2.ImageIndex = 6
        Me.SimpleButton2.ImageList = Me.LargeImageCollection
        Me.SimpleButton2.Location = New System.Drawing.Point(143, 3)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(131, 51)
        Me.SimpleButton2.TabIndex = 14
        Me.SimpleButton2.Text = "Comprar Folios"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.SimpleButton1.Appearance.Options.UseBackColor = True
        Me.SimpleButton1.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.SimpleButton1.ImageIndex = 7
        Me.SimpleButton1.ImageList = Me.LargeImageCollection
        Me.SimpleButton1.Location = New System.Drawing.Point(3, 3)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(134, 51)
        Me.SimpleButton1.TabIndex = 13
        Me.SimpleButton1.Text = "Descargar Folios"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Location = New System.Drawing.Point(0, 127)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(753, 224)
        Me.PanelControl2.TabIndex = 3
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView2
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.FoliosRepositoryItemProgressBar, Me.RepositoryItemTextEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(749, 220)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2, Me.GridView3})
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnFechaCompra, Me.GridColumnCantidad, Me.GridColumnSerialKeyDET})
        Me.GridView2.GridControl = Me.GridControl1
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.Editable = False
        Me.GridView2.OptionsView.ShowGroupPanel = False
        '
        'GridColumnFechaCompra
        '
        Me.GridColumnFechaCompra.Caption = "Fecha"
        Me.GridColumnFechaCompra.DisplayFormat.FormatString = "d"
        Me.GridColumnFechaCompra.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFechaCompra.FieldName = "FechaCompra"
        Me.GridColumnFechaCompra.Name = "GridColumnFechaCompra"
        Me.GridColumnFechaCompra.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaCompra.OptionsColumn.ReadOnly = True
        Me.GridColumnFechaCompra.Visible = True
        Me.GridColumnFechaCompra.VisibleIndex = 0
        Me.GridColumnFechaCompra.Width = 20
        '
        'GridColumnCantidad
        '
        Me.GridColumnCantidad.Caption = "Cantidad"
        Me.GridColumnCantidad.FieldName = "Cantidad"
        Me.GridColumnCantidad.Name = "GridColumnCantidad"
        Me.GridColumnCantidad.OptionsColumn.AllowEdit = False
        Me.GridColumnCantidad.OptionsColumn.ReadOnly = True
        Me.GridColumnCantidad.Visible = True
        Me.GridColumnCantidad.VisibleIndex = 1
        Me.GridColumnCantidad.Width = 20
        '
        'GridColumnSerialKeyDET
        '
        Me.GridColumnSerialKeyDET.Caption = "SerialKey"
        Me.GridColumnSerialKeyDET.FieldName = "SerialKeyDET"
        Me.GridColumnSerialKeyDET.Name = "GridColumnSerialKeyDET"
        Me.GridColumnSerialKeyDET.OptionsColumn.AllowEdit = False
        Me.GridColumnSerialKeyDET.OptionsColumn.ReadOnly = True
        Me.GridColumnSerialKeyDET.Visible = True
        Me.GridColumnSerialKeyDET.VisibleIndex = 2
        Me.GridColumnSerialKeyDET.Width = 20
        '
        'FoliosRepositoryItemProgressBar
        '
        Me.FoliosRepositoryItemProgressBar.Name = "FoliosRepositoryItemProgressBar"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'GridView3
        '
        Me.GridView3.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnApprovalYear, Me.GridColumnApprovalNumber, Me.GridColumnFirstFolio, Me.GridColumnLastFolio})
        Me.GridView3.GridControl = Me.GridControl1
        Me.GridView3.Name = "GridView3"
        Me.GridView3.OptionsBehavior.Editable = False
        Me.GridView3.OptionsView.ShowGroupPanel = False
        '
        'GridColumnApprovalYear
        '
        Me.GridColumnApprovalYear.Caption = "Año de Aprobación"
        Me.GridColumnApprovalYear.FieldName = "ApprovalYear"
        Me.GridColumnApprovalYear.Name = "GridColumnApprovalYear"
        Me.GridColumnApprovalYear.OptionsColumn.AllowEdit = False
        Me.GridColumnApprovalYear.OptionsColumn.ReadOnly = True
        Me.GridColumnApprovalYear.Visible = True
        Me.GridColumnApprovalYear.VisibleIndex = 1
        '
        'GridColumnApprovalNumber
        '
        Me.GridColumnApprovalNumber.Caption = "No. de Aprobación"
        Me.GridColumnApprovalNumber.FieldName = "ApprovalNumber"
        Me.GridColumnApprovalNumber.Name = "GridColumnApprovalNumber"
        Me.GridColumnApprovalNumber.OptionsColumn.AllowEdit = False
        Me.GridColumnApprovalNumber.OptionsColumn.ReadOnly = True
        Me.GridColumnApprovalNumber.Visible = True
        Me.GridColumnApprovalNumber.VisibleIndex = 0
        '
        'GridColumnFirstFolio
        '
        Me.GridColumnFirstFolio.Caption = "Folio Inicial"
        Me.GridColumnFirstFolio.FieldName = "FirstFolio"
        Me.GridColumnFirstFolio.Name = "GridColumnFirstFolio"
        Me.GridColumnFirstFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFirstFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFirstFolio.Visible = True
        Me.GridColumnFirstFolio.VisibleIndex = 2
        '
        'GridColumnLastFolio
        '
        Me.GridColumnLastFolio.Caption = "Folio Final"
        Me.GridColumnLastFolio.FieldName = "LastFolio"
        Me.GridColumnLastFolio.Name = "GridColumnLastFolio"
        Me.GridColumnLastFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnLastFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnLastFolio.Visible = True
        Me.GridColumnLastFolio.VisibleIndex = 3
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.CompradosTextEdit)
        Me.PanelControl1.Controls.Add(Me.DisponiblesTextEdit)
        Me.PanelControl1.Controls.Add(Me.ConsumidosTextEdit)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Location = New System.Drawing.Point(21, 54)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(702, 74)
        Me.PanelControl1.TabIndex = 2
        '
        'CompradosTextEdit
        '
        Me.CompradosTextEdit.EditValue = "100000"
        Me.CompradosTextEdit.Enabled = False
        Me.CompradosTextEdit.Location = New System.Drawing.Point(12, 33)
        Me.CompradosTextEdit.MenuManager = Me.RibbonControl
        Me.CompradosTextEdit.Name = "CompradosTextEdit"
        Me.CompradosTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompradosTextEdit.Properties.Appearance.Options.UseFont = True
        Me.CompradosTextEdit.Properties.DisplayFormat.FormatString = "###,##0"
        Me.CompradosTextEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.CompradosTextEdit.Properties.EditFormat.FormatString = "###,##0"
        Me.CompradosTextEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.CompradosTextEdit.Size = New System.Drawing.Size(167, 26)
        Me.CompradosTextEdit.TabIndex = 5
        '
        'DisponiblesTextEdit
        '
        Me.DisponiblesTextEdit.Enabled = False
        Me.DisponiblesTextEdit.Location = New System.Drawing.Point(504, 31)
        Me.DisponiblesTextEdit.MenuManager = Me.RibbonControl
        Me.DisponiblesTextEdit.Name = "DisponiblesTextEdit"
        Me.DisponiblesTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisponiblesTextEdit.Properties.Appearance.Options.UseFont = True
        Me.DisponiblesTextEdit.Size = New System.Drawing.Size(167, 26)
        Me.DisponiblesTextEdit.TabIndex = 4
        '
        'ConsumidosTextEdit
        '
        Me.ConsumidosTextEdit.Enabled = False
        Me.ConsumidosTextEdit.Location = New System.Drawing.Point(277, 33)
        Me.ConsumidosTextEdit.MenuManager = Me.RibbonControl
        Me.ConsumidosTextEdit.Name = "ConsumidosTextEdit"
        Me.ConsumidosTextEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConsumidosTextEdit.Properties.Appearance.Options.UseFont = True
        Me.ConsumidosTextEdit.Size = New System.Drawing.Size(167, 26)
        Me.ConsumidosTextEdit.TabIndex = 3
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl3.Location = New System.Drawing.Point(528, 0)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(120, 25)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Disponibles"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl2.Location = New System.Drawing.Point(294, 0)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(127, 25)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "Consumidos"
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl4.Location = New System.Drawing.Point(12, 0)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(152, 25)
        Me.LabelControl4.TabIndex = 0
        Me.LabelControl4.Text = "Total de Folios"
        '
        'RegimenFiscalLayoutControlItem
        '
        Me.RegimenFiscalLayoutControlItem.CustomizationFormText = "Régimen Fiscal (Aplica a partir del 2012) :"
        Me.RegimenFiscalLayoutControlItem.Location = New System.Drawing.Point(0, 163)
        Me.RegimenFiscalLayoutControlItem.Name = "RegimenFiscalLayoutControlItem"
        Me.RegimenFiscalLayoutControlItem.Size = New System.Drawing.Size(587, 24)
        Me.RegimenFiscalLayoutControlItem.Text = "Régimen Fiscal (Aplica a partir del 2012) :"
        Me.RegimenFiscalLayoutControlItem.TextSize = New System.Drawing.Size(212, 13)
        Me.RegimenFiscalLayoutControlItem.TextToControlDistance = 5
        '
        'CFDVersionLayoutControlItem
        '
        Me.CFDVersionLayoutControlItem.CustomizationFormText = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.Location = New System.Drawing.Point(0, 20)
        Me.CFDVersionLayoutControlItem.Name = "CFDVersionLayoutControlItem"
        Me.CFDVersionLayoutControlItem.Size = New System.Drawing.Size(334, 24)
        Me.CFDVersionLayoutControlItem.Text = "Versión CFD :"
        Me.CFDVersionLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.CFDVersionLayoutControlItem.TextSize = New System.Drawing.Size(65, 13)
        Me.CFDVersionLayoutControlItem.TextToControlDistance = 5
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.CustomizationFormText = "Versión CFD :"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 20)
        Me.LayoutControlItem1.Name = "CFDVersionLayoutControlItem"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(334, 24)
        Me.LayoutControlItem1.Text = "Versión CFD :"
        Me.LayoutControlItem1.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(65, 13)
        Me.LayoutControlItem1.TextToControlDistance = 5
        '
        'TextEdit12
        '
        Me.TextEdit12.Location = New System.Drawing.Point(0, 0)
        Me.TextEdit12.MenuManager = Me.RibbonControl
        Me.TextEdit12.Name = "TextEdit12"
        Me.TextEdit12.Size = New System.Drawing.Size(100, 20)
        Me.TextEdit12.TabIndex = 5
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 72)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(688, 164)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = False
        Me.SimpleLabelItem1.AppearanceItemCaption.BackColor = System.Drawing.Color.LightGray
        Me.SimpleLabelItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseBackColor = True
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem1.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SimpleLabelItem1.AppearanceItemCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.SimpleLabelItem1.CustomizationFormText = "General"
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(0, 0)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(728, 20)
        Me.SimpleLabelItem1.Text = "General"
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(212, 16)
        '
        'EnProduccionCheckEdit
        '
        Me.EnProduccionCheckEdit.Location = New System.Drawing.Point(12, 60)
        Me.EnProduccionCheckEdit.Name = "EnProduccionCheckEdit"
        Me.EnProduccionCheckEdit.Properties.Caption = "En Producción"
        Me.EnProduccionCheckEdit.Size = New System.Drawing.Size(727, 19)
        Me.EnProduccionCheckEdit.TabIndex = 16
        '
        'PSECFDIComboBoxEdit
        '
        Me.PSECFDIComboBoxEdit.Location = New System.Drawing.Point(212, 60)
        Me.PSECFDIComboBoxEdit.Name = "PSECFDIComboBoxEdit"
        Me.PSECFDIComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PSECFDIComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.PSECFDIComboBoxEdit.Size = New System.Drawing.Size(527, 20)
        ToolTipTitleItem11.Text = "Proveedor de Servicios de Emision de Comprobantes Fiscales Digitales por Internet"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Elige con que proveedor de servicios de emision de comprobantes fiscales se solic" & _
            "itará el Timbre Fiscal."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Rallenia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem10)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.PSECFDIComboBoxEdit.SuperTip = SuperToolTip6
        Me.PSECFDIComboBoxEdit.TabIndex = 15
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(376, 66)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(355, 24)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(513, 66)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(218, 24)
        Me.EmptySpaceItem6.Text = "EmptySpaceItem6"
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem4
        '
        Me.SimpleLabelItem4.AllowHotTrack = False
        Me.SimpleLabelItem4.CustomizationFormText = "LabelSimpleLabelItem4"
        Me.SimpleLabelItem4.Location = New System.Drawing.Point(0, 159)
        Me.SimpleLabelItem4.Name = "SimpleLabelItem4"
        Me.SimpleLabelItem4.Size = New System.Drawing.Size(740, 153)
        Me.SimpleLabelItem4.Text = "LabelSimpleLabelItem4"
        Me.SimpleLabelItem4.TextSize = New System.Drawing.Size(198, 13)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(721, 42)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(10, 90)
        Me.EmptySpaceItem7.Text = "EmptySpaceItem7"
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnDescripcion, Me.GridColumnTipo, Me.GridColumnFileName, Me.GridColumnPreview})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowAlways
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        Me.GridColumnId.Visible = True
        Me.GridColumnId.VisibleIndex = 0
        Me.GridColumnId.Width = 25
        '
        'GridColumnDescripcion
        '
        Me.GridColumnDescripcion.Caption = "Descripción"
        Me.GridColumnDescripcion.FieldName = "TypeDescription"
        Me.GridColumnDescripcion.Name = "GridColumnDescripcion"
        Me.GridColumnDescripcion.OptionsColumn.AllowEdit = False
        Me.GridColumnDescripcion.OptionsColumn.ReadOnly = True
        Me.GridColumnDescripcion.Visible = True
        Me.GridColumnDescripcion.VisibleIndex = 1
        Me.GridColumnDescripcion.Width = 250
        '
        'GridColumnTipo
        '
        Me.GridColumnTipo.Caption = "Tipo"
        Me.GridColumnTipo.ColumnEdit = Me.RepositoryItemComboBox1
        Me.GridColumnTipo.FieldName = "ReportType"
        Me.GridColumnTipo.Name = "GridColumnTipo"
        Me.GridColumnTipo.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowOnlyInEditor
        Me.GridColumnTipo.Visible = True
        Me.GridColumnTipo.VisibleIndex = 2
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Items.AddRange(New Object() {"Rptx", "Rpt"})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.NullText = "Rptx"
        Me.RepositoryItemComboBox1.NullValuePromptShowForEmptyValue = True
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumnFileName
        '
        Me.GridColumnFileName.Caption = "Plantilla"
        Me.GridColumnFileName.ColumnEdit = Me.RepositoryItemButtonEdit1
        Me.GridColumnFileName.FieldName = "ReportName"
        Me.GridColumnFileName.Name = "GridColumnFileName"
        Me.GridColumnFileName.Visible = True
        Me.GridColumnFileName.VisibleIndex = 3
        Me.GridColumnFileName.Width = 225
        '
        'RepositoryItemButtonEdit1
        '
        Me.RepositoryItemButtonEdit1.AutoHeight = False
        Me.RepositoryItemButtonEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemButtonEdit1.Name = "RepositoryItemButtonEdit1"
        Me.RepositoryItemButtonEdit1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumnPreview
        '
        Me.GridColumnPreview.Caption = "Vista Previa"
        Me.GridColumnPreview.FieldName = "GridColumnPreview"
        Me.GridColumnPreview.Name = "GridColumnPreview"
        Me.GridColumnPreview.Width = 25
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(486, 192)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(235, 48)
        Me.EmptySpaceItem8.Text = "EmptySpaceItem8"
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem10
        '
        Me.EmptySpaceItem10.AllowHotTrack = False
        Me.EmptySpaceItem10.CustomizationFormText = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Location = New System.Drawing.Point(721, 42)
        Me.EmptySpaceItem10.Name = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Size = New System.Drawing.Size(10, 260)
        Me.EmptySpaceItem10.Text = "EmptySpaceItem10"
        Me.EmptySpaceItem10.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem11
        '
        Me.EmptySpaceItem11.AllowHotTrack = False
        Me.EmptySpaceItem11.CustomizationFormText = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem11.Name = "EmptySpaceItem11"
        Me.EmptySpaceItem11.Size = New System.Drawing.Size(251, 27)
        Me.EmptySpaceItem11.Text = "EmptySpaceItem11"
        Me.EmptySpaceItem11.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem12
        '
        Me.EmptySpaceItem12.AllowHotTrack = False
        Me.EmptySpaceItem12.CustomizationFormText = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Location = New System.Drawing.Point(0, 27)
        Me.EmptySpaceItem12.Name = "EmptySpaceItem12"
        Me.EmptySpaceItem12.Size = New System.Drawing.Size(251, 35)
        Me.EmptySpaceItem12.Text = "EmptySpaceItem12"
        Me.EmptySpaceItem12.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem11, Me.EmptySpaceItem12})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(456, 192)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(275, 110)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        '
        'EmptySpaceItem13
        '
        Me.EmptySpaceItem13.AllowHotTrack = False
        Me.EmptySpaceItem13.CustomizationFormText = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Location = New System.Drawing.Point(721, 150)
        Me.EmptySpaceItem13.Name = "EmptySpaceItem13"
        Me.EmptySpaceItem13.Size = New System.Drawing.Size(10, 152)
        Me.EmptySpaceItem13.Text = "EmptySpaceItem13"
        Me.EmptySpaceItem13.TextSize = New System.Drawing.Size(0, 0)
        '
        'xFEC790010
        '
        Me.Appearance.ForeColor = System.Drawing.Color.BlanchedAlmond
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(788, 579)
        Me.Controls.Add(Me.EnProduccionCheckEdit)
        Me.Controls.Add(Me.PSECFDIComboBoxEdit)
        Me.Controls.Add(Me.TextEdit12)
        Me.Name = "xFEC790010"
        Me.Text = "Asistente de configuracion inicial de Facturak"
        Me.Controls.SetChildIndex(Me.TextEdit12, 0)
        Me.Controls.SetChildIndex(Me.PSECFDIComboBoxEdit, 0)
        Me.Controls.SetChildIndex(Me.EnProduccionCheckEdit, 0)
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralWizardControl.ResumeLayout(False)
        Me.DatosEmpresaWizardPage.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.CompletionWizardPage1.ResumeLayout(False)
        Me.CompletionWizardPage1.PerformLayout()
        Me.GeneralConfigWizardPage.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDVersionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RegimenFiscalTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CertificadosWizardPage.ResumeLayout(False)
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AddCertificatesWizardPage.ResumeLayout(False)
        Me.AddFoliosWizardPage.ResumeLayout(False)
        Me.FoliosWizardPage.ResumeLayout(False)
        Me.Folios33WizardPage.ResumeLayout(False)
        Me.ControlFoliosWizardPage.ResumeLayout(False)
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.CompradosTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisponiblesTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConsumidosTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RegimenFiscalLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDVersionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit12.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EnProduccionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PSECFDIComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GeneralWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents DatosEmpresaWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents RegimenFiscalLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CFDVersionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TextEdit12 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem1 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EnProduccionCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PSECFDIComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem4 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem7 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnDescripcion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumnFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemButtonEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents GridColumnPreview As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BookHeaderXtraUserControl1 As LORVAVEX.MINETRA.WinForms.eBook.Controls.BookHeaderXtraUserControl
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents OpenFileDialog2 As OpenFileDialog
    Friend WithEvents EmptySpaceItem8 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem10 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem11 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem12 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem13 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GeneralConfigWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CFDVersionComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents RegimenFiscalTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CertificadosWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents EmptySpaceItem16 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem17 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents AddCertificatesSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents XCertificados1 As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.xCertificados
    Friend WithEvents AddCertificatesWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents AgregarCertificados1 As AgregarCertificados
    Friend WithEvents DeleteCertificatesSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddFoliosWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents FoliosWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents AddFoliosSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XFolios1 As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.xFolios
    Friend WithEvents AgregarSerie_Folios1 As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.AgregarSerie_Folios
    Friend WithEvents VideoLinkLabel As LinkLabel
    Friend WithEvents LabelControl1 As LabelControl
    Friend WithEvents Folios33WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents XFolios2 As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Controls.xFolios
    Friend WithEvents AddFolios33SimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddFolios33WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ControlFoliosWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents CompradosTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DisponiblesTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ConsumidosTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnFechaCompra As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCantidad As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerialKeyDET As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FoliosRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridView3 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnApprovalYear As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnApprovalNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFirstFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnLastFolio As DevExpress.XtraGrid.Columns.GridColumn
End Class
