<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC610011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC610011))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.TitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.YearBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.YearRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.MonthBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.MonthRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ImportCFDWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.SelectFilesWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.SelectFilesLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.SelectFilesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnSelectedId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSelectedFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemHyperLinkEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.FolderSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.FileSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.ValidateSchemaWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ValidateStructureLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.ValidateSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.XSDFileButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ValidatedFilesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ValidateFilesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CFDStructGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CFDStructRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.OriginalStringGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OriginalStringRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.CertificateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CertificateRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.FoliosGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FoliosRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.DigitalSealGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DigitalSealRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.BasicContentGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BasicContentRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnIsValid = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnResult = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemHyperLinkEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.XSDFileLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ValidateFilesLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SelectCFDWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ComprobantesLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.ImportCFDSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ValidateCFDSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImportInComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComprobantesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComprobantesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.VersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmisorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmisorNombreGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorNombreGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FechaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SubtotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IVAGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsValidGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MensajeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CFDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CfdFileNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ComprobantesGridLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportInLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportCFDWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportCFDWizardControl.SuspendLayout()
        Me.SelectFilesWizardPage.SuspendLayout()
        CType(Me.SelectFilesLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectFilesLayoutControl.SuspendLayout()
        CType(Me.SelectFilesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ValidateSchemaWizardPage.SuspendLayout()
        CType(Me.ValidateStructureLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ValidateStructureLayoutControl.SuspendLayout()
        CType(Me.XSDFileButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatedFilesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidateFilesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDStructRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginalStringRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertificateRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DigitalSealRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BasicContentRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XSDFileLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidateFilesLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectCFDWizardPage.SuspendLayout()
        CType(Me.ComprobantesLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComprobantesLayoutControl.SuspendLayout()
        CType(Me.ImportInComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComprobantesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComprobantesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComprobantesGridLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportInLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Version = "9.0.30729.1"
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Printer Search.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Security Security.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Security Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png")
        Me.LargeImageCollection.Images.SetKeyName(15, "Documents Down.png")
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MaxItemId = 27
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ReportNameRepositoryItemTextEdit, Me.YearRepositoryItemSpinEdit, Me.MonthRepositoryItemComboBox})
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 544)
        Me.barDockControlBottom.Size = New System.Drawing.Size(774, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 544)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 0)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 544)
        '
        'TitleBarStaticItem
        '
        Me.TitleBarStaticItem.Caption = "CONFIGURACION AVANZADA DE REPORTES"
        Me.TitleBarStaticItem.Id = 0
        Me.TitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.TitleBarStaticItem.LargeImageIndex = 0
        Me.TitleBarStaticItem.Name = "TitleBarStaticItem"
        Me.TitleBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.TitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Prueba"
        Me.BarLargeButtonItem1.Id = 1
        Me.BarLargeButtonItem1.LargeImageIndex = 0
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        '
        'FormTitleBarStaticItem
        '
        Me.FormTitleBarStaticItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.FormTitleBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.FormTitleBarStaticItem.Caption = "IMPORTACION DE COMPROBANTES XML"
        Me.FormTitleBarStaticItem.Id = 2
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.FormTitleBarStaticItem.Name = "FormTitleBarStaticItem"
        Me.FormTitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        Me.FormTitleBarStaticItem.Width = 32
        '
        'YearBarEditItem
        '
        Me.YearBarEditItem.Caption = "Año:"
        Me.YearBarEditItem.Edit = Me.YearRepositoryItemSpinEdit
        Me.YearBarEditItem.Id = 21
        Me.YearBarEditItem.Name = "YearBarEditItem"
        Me.YearBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.YearBarEditItem.Width = 75
        '
        'YearRepositoryItemSpinEdit
        '
        Me.YearRepositoryItemSpinEdit.AutoHeight = False
        Me.YearRepositoryItemSpinEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearRepositoryItemSpinEdit.Name = "YearRepositoryItemSpinEdit"
        '
        'MonthBarEditItem
        '
        Me.MonthBarEditItem.Caption = "Mes:"
        Me.MonthBarEditItem.Edit = Me.MonthRepositoryItemComboBox
        Me.MonthBarEditItem.Id = 22
        Me.MonthBarEditItem.Name = "MonthBarEditItem"
        Me.MonthBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.MonthBarEditItem.Width = 100
        '
        'MonthRepositoryItemComboBox
        '
        Me.MonthRepositoryItemComboBox.AutoHeight = False
        Me.MonthRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthRepositoryItemComboBox.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthRepositoryItemComboBox.Name = "MonthRepositoryItemComboBox"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar:"
        Me.SearchBarButtonItem.Id = 23
        Me.SearchBarButtonItem.ImageIndex = 0
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'ImportCFDWizardControl
        '
        Me.ImportCFDWizardControl.CancelText = "Cancelar"
        Me.ImportCFDWizardControl.Controls.Add(Me.WelcomeWizardPage)
        Me.ImportCFDWizardControl.Controls.Add(Me.SelectFilesWizardPage)
        Me.ImportCFDWizardControl.Controls.Add(Me.CompletionWizardPage1)
        Me.ImportCFDWizardControl.Controls.Add(Me.ValidateSchemaWizardPage)
        Me.ImportCFDWizardControl.Controls.Add(Me.SelectCFDWizardPage)
        Me.ImportCFDWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImportCFDWizardControl.FinishText = "&Finalizar"
        Me.ImportCFDWizardControl.HeaderImage = CType(resources.GetObject("ImportCFDWizardControl.HeaderImage"), System.Drawing.Image)
        Me.ImportCFDWizardControl.HelpText = "&Ayuda"
        Me.ImportCFDWizardControl.Image = CType(resources.GetObject("ImportCFDWizardControl.Image"), System.Drawing.Image)
        Me.ImportCFDWizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ImportCFDWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.ImportCFDWizardControl.Name = "ImportCFDWizardControl"
        Me.ImportCFDWizardControl.NextText = "&Siguiente >"
        Me.ImportCFDWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage, Me.SelectFilesWizardPage, Me.ValidateSchemaWizardPage, Me.SelectCFDWizardPage, Me.CompletionWizardPage1})
        Me.ImportCFDWizardControl.PreviousText = "< &Anterior"
        Me.ImportCFDWizardControl.Size = New System.Drawing.Size(774, 517)
        Me.ImportCFDWizardControl.Text = "Asistente para importar archivos XML"
        '
        'WelcomeWizardPage
        '
        Me.WelcomeWizardPage.IntroductionText = "Este asistente le guiara por los pasos mediante los cuales usted podra realizar u" & _
            "na importacion existosa de sus archivos XML como comprobantes dentro de @Factura" & _
            "k"
        Me.WelcomeWizardPage.Name = "WelcomeWizardPage"
        Me.WelcomeWizardPage.ProceedText = "Para continuar, presione Siguiente"
        Me.WelcomeWizardPage.Size = New System.Drawing.Size(557, 384)
        Me.WelcomeWizardPage.Text = "Bienvenido al asistente de importacion de CFDs"
        '
        'SelectFilesWizardPage
        '
        Me.SelectFilesWizardPage.Controls.Add(Me.SelectFilesLayoutControl)
        Me.SelectFilesWizardPage.DescriptionText = resources.GetString("SelectFilesWizardPage.DescriptionText")
        Me.SelectFilesWizardPage.Name = "SelectFilesWizardPage"
        Me.SelectFilesWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.SelectFilesWizardPage.Text = "Seleccion de archivos a importar"
        '
        'SelectFilesLayoutControl
        '
        Me.SelectFilesLayoutControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectFilesLayoutControl.Controls.Add(Me.SelectFilesGridControl)
        Me.SelectFilesLayoutControl.Controls.Add(Me.FolderSimpleButton)
        Me.SelectFilesLayoutControl.Controls.Add(Me.FileSimpleButton)
        Me.SelectFilesLayoutControl.Location = New System.Drawing.Point(62, 24)
        Me.SelectFilesLayoutControl.Name = "SelectFilesLayoutControl"
        Me.SelectFilesLayoutControl.Root = Me.LayoutControlGroup1
        Me.SelectFilesLayoutControl.Size = New System.Drawing.Size(615, 315)
        Me.SelectFilesLayoutControl.TabIndex = 0
        Me.SelectFilesLayoutControl.Text = "LayoutControl1"
        '
        'SelectFilesGridControl
        '
        Me.SelectFilesGridControl.Location = New System.Drawing.Point(12, 38)
        Me.SelectFilesGridControl.MainView = Me.GridView1
        Me.SelectFilesGridControl.Name = "SelectFilesGridControl"
        Me.SelectFilesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemHyperLinkEdit1})
        Me.SelectFilesGridControl.Size = New System.Drawing.Size(591, 265)
        Me.SelectFilesGridControl.TabIndex = 5
        Me.SelectFilesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnSelectedId, Me.GridColumnSelectedFileName})
        Me.GridView1.GridControl = Me.SelectFilesGridControl
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnSelectedId
        '
        Me.GridColumnSelectedId.Caption = "ID"
        Me.GridColumnSelectedId.FieldName = "NUM_DOC"
        Me.GridColumnSelectedId.Name = "GridColumnSelectedId"
        Me.GridColumnSelectedId.OptionsColumn.AllowEdit = False
        Me.GridColumnSelectedId.OptionsColumn.AllowFocus = False
        Me.GridColumnSelectedId.OptionsColumn.ReadOnly = True
        '
        'GridColumnSelectedFileName
        '
        Me.GridColumnSelectedFileName.Caption = "Archivo CFD"
        Me.GridColumnSelectedFileName.FieldName = "CfdFileName"
        Me.GridColumnSelectedFileName.Name = "GridColumnSelectedFileName"
        Me.GridColumnSelectedFileName.OptionsColumn.AllowEdit = False
        Me.GridColumnSelectedFileName.OptionsColumn.AllowFocus = False
        Me.GridColumnSelectedFileName.OptionsColumn.ReadOnly = True
        Me.GridColumnSelectedFileName.Visible = True
        Me.GridColumnSelectedFileName.VisibleIndex = 0
        Me.GridColumnSelectedFileName.Width = 584
        '
        'RepositoryItemHyperLinkEdit1
        '
        Me.RepositoryItemHyperLinkEdit1.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit1.Name = "RepositoryItemHyperLinkEdit1"
        Me.RepositoryItemHyperLinkEdit1.SingleClick = True
        '
        'FolderSimpleButton
        '
        Me.FolderSimpleButton.Location = New System.Drawing.Point(94, 12)
        Me.FolderSimpleButton.Name = "FolderSimpleButton"
        Me.FolderSimpleButton.Size = New System.Drawing.Size(76, 22)
        Me.FolderSimpleButton.StyleController = Me.SelectFilesLayoutControl
        Me.FolderSimpleButton.TabIndex = 7
        Me.FolderSimpleButton.Text = "Folder"
        '
        'FileSimpleButton
        '
        Me.FileSimpleButton.Location = New System.Drawing.Point(12, 12)
        Me.FileSimpleButton.Name = "FileSimpleButton"
        Me.FileSimpleButton.Size = New System.Drawing.Size(78, 22)
        Me.FileSimpleButton.StyleController = Me.SelectFilesLayoutControl
        Me.FileSimpleButton.TabIndex = 6
        Me.FileSimpleButton.Text = "Archivo"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.EmptySpaceItem1, Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(615, 315)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.FileSimpleButton
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(82, 26)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.FolderSimpleButton
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(82, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(80, 26)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(162, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(433, 26)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.SelectFilesGridControl
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(595, 269)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.FinishText = "Se ha completado el asistente de importacion de CFDs"
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.ProceedText = "Para finalizar el asistente, presione Finalizar"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(557, 384)
        Me.CompletionWizardPage1.Text = "Proceso de importacion de CFDs completo"
        '
        'ValidateSchemaWizardPage
        '
        Me.ValidateSchemaWizardPage.Controls.Add(Me.ValidateStructureLayoutControl)
        Me.ValidateSchemaWizardPage.DescriptionText = "Mediante esta opción se realizan varios pasos de validación de los requisitos min" & _
            "imos indispensables publicados en el SAT en el anexo 20."
        Me.ValidateSchemaWizardPage.Name = "ValidateSchemaWizardPage"
        Me.ValidateSchemaWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.ValidateSchemaWizardPage.Text = "Validacion de la parte fiscal"
        '
        'ValidateStructureLayoutControl
        '
        Me.ValidateStructureLayoutControl.Controls.Add(Me.ValidateSimpleButton)
        Me.ValidateStructureLayoutControl.Controls.Add(Me.XSDFileButtonEdit)
        Me.ValidateStructureLayoutControl.Controls.Add(Me.ValidatedFilesGridControl)
        Me.ValidateStructureLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValidateStructureLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.ValidateStructureLayoutControl.Name = "ValidateStructureLayoutControl"
        Me.ValidateStructureLayoutControl.Root = Me.LayoutControlGroup2
        Me.ValidateStructureLayoutControl.Size = New System.Drawing.Size(742, 372)
        Me.ValidateStructureLayoutControl.TabIndex = 0
        Me.ValidateStructureLayoutControl.Text = "LayoutControl2"
        '
        'ValidateSimpleButton
        '
        Me.ValidateSimpleButton.Location = New System.Drawing.Point(12, 36)
        Me.ValidateSimpleButton.Name = "ValidateSimpleButton"
        Me.ValidateSimpleButton.Size = New System.Drawing.Size(74, 22)
        Me.ValidateSimpleButton.StyleController = Me.ValidateStructureLayoutControl
        Me.ValidateSimpleButton.TabIndex = 1
        Me.ValidateSimpleButton.Text = "Validar"
        '
        'XSDFileButtonEdit
        '
        Me.XSDFileButtonEdit.Location = New System.Drawing.Point(76, 12)
        Me.XSDFileButtonEdit.MenuManager = Me.GeneralBarManager
        Me.XSDFileButtonEdit.Name = "XSDFileButtonEdit"
        Me.XSDFileButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.XSDFileButtonEdit.Size = New System.Drawing.Size(654, 20)
        Me.XSDFileButtonEdit.StyleController = Me.ValidateStructureLayoutControl
        ToolTipTitleItem1.Text = "Archivo XSD"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Indica el archivo XSD de esquema mediante el cual se validara la estructura de lo" & _
            "s archivos XML."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Sistemas Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.XSDFileButtonEdit.SuperTip = SuperToolTip1
        Me.XSDFileButtonEdit.TabIndex = 6
        '
        'ValidatedFilesGridControl
        '
        Me.ValidatedFilesGridControl.Location = New System.Drawing.Point(12, 62)
        Me.ValidatedFilesGridControl.MainView = Me.ValidateFilesGridView
        Me.ValidatedFilesGridControl.Name = "ValidatedFilesGridControl"
        Me.ValidatedFilesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemHyperLinkEdit2, Me.CFDStructRepositoryItemCheckEdit, Me.OriginalStringRepositoryItemCheckEdit, Me.CertificateRepositoryItemCheckEdit, Me.FoliosRepositoryItemCheckEdit, Me.DigitalSealRepositoryItemCheckEdit, Me.BasicContentRepositoryItemCheckEdit})
        Me.ValidatedFilesGridControl.Size = New System.Drawing.Size(718, 298)
        Me.ValidatedFilesGridControl.TabIndex = 6
        Me.ValidatedFilesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ValidateFilesGridView})
        '
        'ValidateFilesGridView
        '
        Me.ValidateFilesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnFileName, Me.CFDStructGridColumn, Me.OriginalStringGridColumn, Me.CertificateGridColumn, Me.FoliosGridColumn, Me.DigitalSealGridColumn, Me.BasicContentGridColumn, Me.GridColumnIsValid, Me.GridColumnResult})
        Me.ValidateFilesGridView.GridControl = Me.ValidatedFilesGridControl
        Me.ValidateFilesGridView.Name = "ValidateFilesGridView"
        Me.ValidateFilesGridView.OptionsView.ColumnAutoWidth = False
        Me.ValidateFilesGridView.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "ID"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.AllowFocus = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        '
        'GridColumnFileName
        '
        Me.GridColumnFileName.Caption = "Archivo CFD"
        Me.GridColumnFileName.FieldName = "CfdFileName"
        Me.GridColumnFileName.Name = "GridColumnFileName"
        Me.GridColumnFileName.OptionsColumn.AllowEdit = False
        Me.GridColumnFileName.OptionsColumn.AllowFocus = False
        Me.GridColumnFileName.OptionsColumn.ReadOnly = True
        Me.GridColumnFileName.Visible = True
        Me.GridColumnFileName.VisibleIndex = 0
        Me.GridColumnFileName.Width = 323
        '
        'CFDStructGridColumn
        '
        Me.CFDStructGridColumn.Caption = "Estructura"
        Me.CFDStructGridColumn.ColumnEdit = Me.CFDStructRepositoryItemCheckEdit
        Me.CFDStructGridColumn.FieldName = "CFDStruct"
        Me.CFDStructGridColumn.Name = "CFDStructGridColumn"
        Me.CFDStructGridColumn.OptionsColumn.AllowEdit = False
        Me.CFDStructGridColumn.OptionsColumn.AllowFocus = False
        Me.CFDStructGridColumn.OptionsColumn.ReadOnly = True
        Me.CFDStructGridColumn.Visible = True
        Me.CFDStructGridColumn.VisibleIndex = 1
        Me.CFDStructGridColumn.Width = 58
        '
        'CFDStructRepositoryItemCheckEdit
        '
        Me.CFDStructRepositoryItemCheckEdit.AutoHeight = False
        Me.CFDStructRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.CFDStructRepositoryItemCheckEdit.Name = "CFDStructRepositoryItemCheckEdit"
        Me.CFDStructRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        Me.CFDStructRepositoryItemCheckEdit.PictureGrayed = My.Resources.Disable
        Me.CFDStructRepositoryItemCheckEdit.PictureUnchecked = My.Resources.Error1
        '
        'OriginalStringGridColumn
        '
        Me.OriginalStringGridColumn.Caption = "Cadena Original"
        Me.OriginalStringGridColumn.ColumnEdit = Me.OriginalStringRepositoryItemCheckEdit
        Me.OriginalStringGridColumn.FieldName = "OriginalString"
        Me.OriginalStringGridColumn.Name = "OriginalStringGridColumn"
        Me.OriginalStringGridColumn.OptionsColumn.AllowEdit = False
        Me.OriginalStringGridColumn.OptionsColumn.AllowFocus = False
        Me.OriginalStringGridColumn.OptionsColumn.ReadOnly = True
        Me.OriginalStringGridColumn.Visible = True
        Me.OriginalStringGridColumn.VisibleIndex = 2
        Me.OriginalStringGridColumn.Width = 58
        '
        'OriginalStringRepositoryItemCheckEdit
        '
        Me.OriginalStringRepositoryItemCheckEdit.AutoHeight = False
        Me.OriginalStringRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.OriginalStringRepositoryItemCheckEdit.Name = "OriginalStringRepositoryItemCheckEdit"
        Me.OriginalStringRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        Me.OriginalStringRepositoryItemCheckEdit.PictureGrayed = My.Resources.Disable
        Me.OriginalStringRepositoryItemCheckEdit.PictureUnchecked = My.Resources.Error1
        '
        'CertificateGridColumn
        '
        Me.CertificateGridColumn.Caption = "CertificateGridColumn"
        Me.CertificateGridColumn.ColumnEdit = Me.CertificateRepositoryItemCheckEdit
        Me.CertificateGridColumn.FieldName = "Certificate"
        Me.CertificateGridColumn.Name = "CertificateGridColumn"
        Me.CertificateGridColumn.OptionsColumn.AllowEdit = False
        Me.CertificateGridColumn.OptionsColumn.AllowFocus = False
        Me.CertificateGridColumn.OptionsColumn.ReadOnly = True
        Me.CertificateGridColumn.Visible = True
        Me.CertificateGridColumn.VisibleIndex = 3
        Me.CertificateGridColumn.Width = 58
        '
        'CertificateRepositoryItemCheckEdit
        '
        Me.CertificateRepositoryItemCheckEdit.AutoHeight = False
        Me.CertificateRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.CertificateRepositoryItemCheckEdit.Name = "CertificateRepositoryItemCheckEdit"
        Me.CertificateRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        Me.CertificateRepositoryItemCheckEdit.PictureGrayed = My.Resources.Disable
        Me.CertificateRepositoryItemCheckEdit.PictureUnchecked = My.Resources.Error1
        '
        'FoliosGridColumn
        '
        Me.FoliosGridColumn.Caption = "Folios"
        Me.FoliosGridColumn.ColumnEdit = Me.FoliosRepositoryItemCheckEdit
        Me.FoliosGridColumn.FieldName = "Folios"
        Me.FoliosGridColumn.Name = "FoliosGridColumn"
        Me.FoliosGridColumn.OptionsColumn.AllowEdit = False
        Me.FoliosGridColumn.OptionsColumn.AllowFocus = False
        Me.FoliosGridColumn.OptionsColumn.ReadOnly = True
        Me.FoliosGridColumn.Visible = True
        Me.FoliosGridColumn.VisibleIndex = 4
        Me.FoliosGridColumn.Width = 58
        '
        'FoliosRepositoryItemCheckEdit
        '
        Me.FoliosRepositoryItemCheckEdit.AutoHeight = False
        Me.FoliosRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.FoliosRepositoryItemCheckEdit.Name = "FoliosRepositoryItemCheckEdit"
        Me.FoliosRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        Me.FoliosRepositoryItemCheckEdit.PictureGrayed = My.Resources.Disable
        Me.FoliosRepositoryItemCheckEdit.PictureUnchecked = My.Resources.Error1
        '
        'DigitalSealGridColumn
        '
        Me.DigitalSealGridColumn.Caption = "Sello Digital"
        Me.DigitalSealGridColumn.ColumnEdit = Me.DigitalSealRepositoryItemCheckEdit
        Me.DigitalSealGridColumn.FieldName = "DigitalSeal"
        Me.DigitalSealGridColumn.Name = "DigitalSealGridColumn"
        Me.DigitalSealGridColumn.OptionsColumn.AllowEdit = False
        Me.DigitalSealGridColumn.OptionsColumn.AllowFocus = False
        Me.DigitalSealGridColumn.OptionsColumn.ReadOnly = True
        Me.DigitalSealGridColumn.Visible = True
        Me.DigitalSealGridColumn.VisibleIndex = 5
        Me.DigitalSealGridColumn.Width = 58
        '
        'DigitalSealRepositoryItemCheckEdit
        '
        Me.DigitalSealRepositoryItemCheckEdit.AutoHeight = False
        Me.DigitalSealRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.DigitalSealRepositoryItemCheckEdit.Name = "DigitalSealRepositoryItemCheckEdit"
        Me.DigitalSealRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        Me.DigitalSealRepositoryItemCheckEdit.PictureGrayed = My.Resources.Disable
        Me.DigitalSealRepositoryItemCheckEdit.PictureUnchecked = My.Resources.Error1
        '
        'BasicContentGridColumn
        '
        Me.BasicContentGridColumn.Caption = "Contenido Básico"
        Me.BasicContentGridColumn.ColumnEdit = Me.BasicContentRepositoryItemCheckEdit
        Me.BasicContentGridColumn.FieldName = "BasicContent"
        Me.BasicContentGridColumn.Name = "BasicContentGridColumn"
        Me.BasicContentGridColumn.OptionsColumn.AllowEdit = False
        Me.BasicContentGridColumn.OptionsColumn.AllowFocus = False
        Me.BasicContentGridColumn.OptionsColumn.ReadOnly = True
        Me.BasicContentGridColumn.Width = 58
        '
        'BasicContentRepositoryItemCheckEdit
        '
        Me.BasicContentRepositoryItemCheckEdit.AutoHeight = False
        Me.BasicContentRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.BasicContentRepositoryItemCheckEdit.Name = "BasicContentRepositoryItemCheckEdit"
        Me.BasicContentRepositoryItemCheckEdit.PictureChecked = My.Resources.Check
        Me.BasicContentRepositoryItemCheckEdit.PictureGrayed = My.Resources.Disable
        Me.BasicContentRepositoryItemCheckEdit.PictureUnchecked = My.Resources.Error1
        '
        'GridColumnIsValid
        '
        Me.GridColumnIsValid.Caption = "Valida"
        Me.GridColumnIsValid.FieldName = "IsValid"
        Me.GridColumnIsValid.MaxWidth = 60
        Me.GridColumnIsValid.MinWidth = 60
        Me.GridColumnIsValid.Name = "GridColumnIsValid"
        Me.GridColumnIsValid.OptionsColumn.AllowEdit = False
        Me.GridColumnIsValid.OptionsColumn.AllowFocus = False
        Me.GridColumnIsValid.OptionsColumn.ReadOnly = True
        Me.GridColumnIsValid.UnboundType = DevExpress.Data.UnboundColumnType.[Boolean]
        Me.GridColumnIsValid.Visible = True
        Me.GridColumnIsValid.VisibleIndex = 6
        Me.GridColumnIsValid.Width = 60
        '
        'GridColumnResult
        '
        Me.GridColumnResult.Caption = "Mensaje"
        Me.GridColumnResult.ColumnEdit = Me.RepositoryItemHyperLinkEdit2
        Me.GridColumnResult.FieldName = "ResultMessage"
        Me.GridColumnResult.Name = "GridColumnResult"
        Me.GridColumnResult.Visible = True
        Me.GridColumnResult.VisibleIndex = 7
        Me.GridColumnResult.Width = 154
        '
        'RepositoryItemHyperLinkEdit2
        '
        Me.RepositoryItemHyperLinkEdit2.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit2.Name = "RepositoryItemHyperLinkEdit2"
        Me.RepositoryItemHyperLinkEdit2.SingleClick = True
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.XSDFileLayoutControlItem, Me.LayoutControlItem4, Me.ValidateFilesLayoutControlItem, Me.EmptySpaceItem2})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(742, 372)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup2"
        Me.LayoutControlGroup2.TextVisible = False
        '
        'XSDFileLayoutControlItem
        '
        Me.XSDFileLayoutControlItem.Control = Me.XSDFileButtonEdit
        Me.XSDFileLayoutControlItem.CustomizationFormText = "Archivo XSD:"
        Me.XSDFileLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.XSDFileLayoutControlItem.Name = "XSDFileLayoutControlItem"
        Me.XSDFileLayoutControlItem.Size = New System.Drawing.Size(722, 24)
        Me.XSDFileLayoutControlItem.Text = "Archivo XSD:"
        Me.XSDFileLayoutControlItem.TextSize = New System.Drawing.Size(62, 13)
        Me.XSDFileLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.ValidateSimpleButton
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(78, 26)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'ValidateFilesLayoutControlItem
        '
        Me.ValidateFilesLayoutControlItem.Control = Me.ValidatedFilesGridControl
        Me.ValidateFilesLayoutControlItem.CustomizationFormText = "Archivos Validados"
        Me.ValidateFilesLayoutControlItem.Location = New System.Drawing.Point(0, 50)
        Me.ValidateFilesLayoutControlItem.Name = "ValidateFilesLayoutControlItem"
        Me.ValidateFilesLayoutControlItem.Size = New System.Drawing.Size(722, 302)
        Me.ValidateFilesLayoutControlItem.Text = "Archivos Validados"
        Me.ValidateFilesLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ValidateFilesLayoutControlItem.TextToControlDistance = 0
        Me.ValidateFilesLayoutControlItem.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(78, 24)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(644, 26)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'SelectCFDWizardPage
        '
        Me.SelectCFDWizardPage.Controls.Add(Me.ComprobantesLayoutControl)
        Me.SelectCFDWizardPage.DescriptionText = "Proceso para verificar la información de los CFDs que van a ser dados de alta en " & _
            "facturak"
        Me.SelectCFDWizardPage.Name = "SelectCFDWizardPage"
        Me.SelectCFDWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.SelectCFDWizardPage.Text = "Validacion de archivos"
        '
        'ComprobantesLayoutControl
        '
        Me.ComprobantesLayoutControl.Controls.Add(Me.ImportCFDSimpleButton)
        Me.ComprobantesLayoutControl.Controls.Add(Me.ValidateCFDSimpleButton)
        Me.ComprobantesLayoutControl.Controls.Add(Me.ImportInComboBoxEdit)
        Me.ComprobantesLayoutControl.Controls.Add(Me.ComprobantesGridControl)
        Me.ComprobantesLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComprobantesLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.ComprobantesLayoutControl.Name = "ComprobantesLayoutControl"
        Me.ComprobantesLayoutControl.Root = Me.LayoutControlGroup3
        Me.ComprobantesLayoutControl.Size = New System.Drawing.Size(742, 372)
        Me.ComprobantesLayoutControl.TabIndex = 0
        Me.ComprobantesLayoutControl.Text = "LayoutControl3"
        '
        'ImportCFDSimpleButton
        '
        Me.ImportCFDSimpleButton.Location = New System.Drawing.Point(78, 36)
        Me.ImportCFDSimpleButton.Name = "ImportCFDSimpleButton"
        Me.ImportCFDSimpleButton.Size = New System.Drawing.Size(63, 22)
        Me.ImportCFDSimpleButton.StyleController = Me.ComprobantesLayoutControl
        Me.ImportCFDSimpleButton.TabIndex = 7
        Me.ImportCFDSimpleButton.Text = "Importar"
        '
        'ValidateCFDSimpleButton
        '
        Me.ValidateCFDSimpleButton.Location = New System.Drawing.Point(12, 36)
        Me.ValidateCFDSimpleButton.Name = "ValidateCFDSimpleButton"
        Me.ValidateCFDSimpleButton.Size = New System.Drawing.Size(62, 22)
        Me.ValidateCFDSimpleButton.StyleController = Me.ComprobantesLayoutControl
        ToolTipTitleItem3.Text = "Validar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Valida que los comprobantes que se desean importar no dupliquen o provoque errore" & _
            "s de integridad en el programa."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Sistemas Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ValidateCFDSimpleButton.SuperTip = SuperToolTip2
        Me.ValidateCFDSimpleButton.TabIndex = 6
        Me.ValidateCFDSimpleButton.Text = "Validar"
        '
        'ImportInComboBoxEdit
        '
        Me.ImportInComboBoxEdit.Location = New System.Drawing.Point(75, 12)
        Me.ImportInComboBoxEdit.MenuManager = Me.GeneralBarManager
        Me.ImportInComboBoxEdit.Name = "ImportInComboBoxEdit"
        Me.ImportInComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportInComboBoxEdit.Size = New System.Drawing.Size(655, 20)
        Me.ImportInComboBoxEdit.StyleController = Me.ComprobantesLayoutControl
        ToolTipTitleItem5.Text = "Importar En"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Indica en que seccion se desea importar los archivos XML que se especificaran."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Sistemas Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ImportInComboBoxEdit.SuperTip = SuperToolTip3
        Me.ImportInComboBoxEdit.TabIndex = 5
        '
        'ComprobantesGridControl
        '
        Me.ComprobantesGridControl.Location = New System.Drawing.Point(12, 62)
        Me.ComprobantesGridControl.MainView = Me.ComprobantesGridView
        Me.ComprobantesGridControl.MenuManager = Me.GeneralBarManager
        Me.ComprobantesGridControl.Name = "ComprobantesGridControl"
        Me.ComprobantesGridControl.Size = New System.Drawing.Size(718, 298)
        Me.ComprobantesGridControl.TabIndex = 4
        Me.ComprobantesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ComprobantesGridView})
        '
        'ComprobantesGridView
        '
        Me.ComprobantesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.VersionGridColumn, Me.EmisorRFCGridColumn, Me.EmisorNombreGridColumn, Me.ReceptorRFCGridColumn, Me.ReceptorNombreGridColumn, Me.SerieGridColumn, Me.FolioGridColumn, Me.FechaGridColumn, Me.SubtotalGridColumn, Me.IVAGridColumn, Me.TotalGridColumn, Me.IsValidGridColumn, Me.MensajeGridColumn, Me.CFDGridColumn, Me.CfdFileNameGridColumn})
        Me.ComprobantesGridView.GridControl = Me.ComprobantesGridControl
        Me.ComprobantesGridView.Name = "ComprobantesGridView"
        Me.ComprobantesGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComprobantesGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComprobantesGridView.OptionsBehavior.Editable = False
        Me.ComprobantesGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.ComprobantesGridView.OptionsView.ShowGroupPanel = False
        '
        'VersionGridColumn
        '
        Me.VersionGridColumn.Caption = "Version"
        Me.VersionGridColumn.FieldName = "Version"
        Me.VersionGridColumn.Name = "VersionGridColumn"
        Me.VersionGridColumn.OptionsColumn.AllowEdit = False
        Me.VersionGridColumn.OptionsColumn.AllowFocus = False
        Me.VersionGridColumn.OptionsColumn.ReadOnly = True
        Me.VersionGridColumn.Visible = True
        Me.VersionGridColumn.VisibleIndex = 0
        '
        'EmisorRFCGridColumn
        '
        Me.EmisorRFCGridColumn.Caption = "Emisor RFC"
        Me.EmisorRFCGridColumn.FieldName = "EmisorRFC"
        Me.EmisorRFCGridColumn.Name = "EmisorRFCGridColumn"
        Me.EmisorRFCGridColumn.OptionsColumn.AllowEdit = False
        Me.EmisorRFCGridColumn.OptionsColumn.AllowFocus = False
        Me.EmisorRFCGridColumn.OptionsColumn.ReadOnly = True
        Me.EmisorRFCGridColumn.Visible = True
        Me.EmisorRFCGridColumn.VisibleIndex = 1
        '
        'EmisorNombreGridColumn
        '
        Me.EmisorNombreGridColumn.Caption = "Emisor Nombre"
        Me.EmisorNombreGridColumn.FieldName = "EmisorNombre"
        Me.EmisorNombreGridColumn.Name = "EmisorNombreGridColumn"
        Me.EmisorNombreGridColumn.OptionsColumn.AllowEdit = False
        Me.EmisorNombreGridColumn.OptionsColumn.AllowFocus = False
        Me.EmisorNombreGridColumn.OptionsColumn.ReadOnly = True
        Me.EmisorNombreGridColumn.Visible = True
        Me.EmisorNombreGridColumn.VisibleIndex = 2
        '
        'ReceptorRFCGridColumn
        '
        Me.ReceptorRFCGridColumn.Caption = "Receptor RFC"
        Me.ReceptorRFCGridColumn.FieldName = "ReceptorRFC"
        Me.ReceptorRFCGridColumn.Name = "ReceptorRFCGridColumn"
        Me.ReceptorRFCGridColumn.OptionsColumn.AllowEdit = False
        Me.ReceptorRFCGridColumn.OptionsColumn.AllowFocus = False
        Me.ReceptorRFCGridColumn.OptionsColumn.ReadOnly = True
        Me.ReceptorRFCGridColumn.Visible = True
        Me.ReceptorRFCGridColumn.VisibleIndex = 3
        '
        'ReceptorNombreGridColumn
        '
        Me.ReceptorNombreGridColumn.Caption = "Receptor Nombre"
        Me.ReceptorNombreGridColumn.FieldName = "ReceptorNombre"
        Me.ReceptorNombreGridColumn.Name = "ReceptorNombreGridColumn"
        Me.ReceptorNombreGridColumn.OptionsColumn.AllowEdit = False
        Me.ReceptorNombreGridColumn.OptionsColumn.AllowFocus = False
        Me.ReceptorNombreGridColumn.OptionsColumn.ReadOnly = True
        Me.ReceptorNombreGridColumn.Visible = True
        Me.ReceptorNombreGridColumn.VisibleIndex = 4
        '
        'SerieGridColumn
        '
        Me.SerieGridColumn.Caption = "Serie"
        Me.SerieGridColumn.FieldName = "Serie"
        Me.SerieGridColumn.Name = "SerieGridColumn"
        Me.SerieGridColumn.OptionsColumn.AllowEdit = False
        Me.SerieGridColumn.OptionsColumn.AllowFocus = False
        Me.SerieGridColumn.OptionsColumn.ReadOnly = True
        Me.SerieGridColumn.Visible = True
        Me.SerieGridColumn.VisibleIndex = 5
        '
        'FolioGridColumn
        '
        Me.FolioGridColumn.Caption = "Folio"
        Me.FolioGridColumn.FieldName = "Folio"
        Me.FolioGridColumn.Name = "FolioGridColumn"
        Me.FolioGridColumn.OptionsColumn.AllowEdit = False
        Me.FolioGridColumn.OptionsColumn.AllowFocus = False
        Me.FolioGridColumn.OptionsColumn.ReadOnly = True
        Me.FolioGridColumn.Visible = True
        Me.FolioGridColumn.VisibleIndex = 6
        '
        'FechaGridColumn
        '
        Me.FechaGridColumn.Caption = "Fecha"
        Me.FechaGridColumn.FieldName = "Fecha"
        Me.FechaGridColumn.Name = "FechaGridColumn"
        Me.FechaGridColumn.OptionsColumn.AllowEdit = False
        Me.FechaGridColumn.OptionsColumn.AllowFocus = False
        Me.FechaGridColumn.OptionsColumn.ReadOnly = True
        Me.FechaGridColumn.Visible = True
        Me.FechaGridColumn.VisibleIndex = 7
        '
        'SubtotalGridColumn
        '
        Me.SubtotalGridColumn.Caption = "Subtotal"
        Me.SubtotalGridColumn.DisplayFormat.FormatString = "c2"
        Me.SubtotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SubtotalGridColumn.FieldName = "Subtotal"
        Me.SubtotalGridColumn.Name = "SubtotalGridColumn"
        Me.SubtotalGridColumn.OptionsColumn.AllowEdit = False
        Me.SubtotalGridColumn.OptionsColumn.AllowFocus = False
        Me.SubtotalGridColumn.OptionsColumn.ReadOnly = True
        Me.SubtotalGridColumn.Visible = True
        Me.SubtotalGridColumn.VisibleIndex = 8
        '
        'IVAGridColumn
        '
        Me.IVAGridColumn.Caption = "IVA"
        Me.IVAGridColumn.DisplayFormat.FormatString = "c2"
        Me.IVAGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.IVAGridColumn.FieldName = "Iva"
        Me.IVAGridColumn.Name = "IVAGridColumn"
        Me.IVAGridColumn.OptionsColumn.AllowEdit = False
        Me.IVAGridColumn.OptionsColumn.AllowFocus = False
        Me.IVAGridColumn.OptionsColumn.ReadOnly = True
        Me.IVAGridColumn.Visible = True
        Me.IVAGridColumn.VisibleIndex = 9
        '
        'TotalGridColumn
        '
        Me.TotalGridColumn.Caption = "Total"
        Me.TotalGridColumn.DisplayFormat.FormatString = "c2"
        Me.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.TotalGridColumn.FieldName = "Total"
        Me.TotalGridColumn.Name = "TotalGridColumn"
        Me.TotalGridColumn.OptionsColumn.AllowEdit = False
        Me.TotalGridColumn.OptionsColumn.AllowFocus = False
        Me.TotalGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalGridColumn.Visible = True
        Me.TotalGridColumn.VisibleIndex = 10
        '
        'IsValidGridColumn
        '
        Me.IsValidGridColumn.Caption = "Es Valida"
        Me.IsValidGridColumn.FieldName = "IsValid"
        Me.IsValidGridColumn.Name = "IsValidGridColumn"
        Me.IsValidGridColumn.OptionsColumn.AllowEdit = False
        Me.IsValidGridColumn.OptionsColumn.AllowFocus = False
        Me.IsValidGridColumn.OptionsColumn.ReadOnly = True
        Me.IsValidGridColumn.Visible = True
        Me.IsValidGridColumn.VisibleIndex = 11
        '
        'MensajeGridColumn
        '
        Me.MensajeGridColumn.Caption = "Mensaje"
        Me.MensajeGridColumn.FieldName = "Mensaje"
        Me.MensajeGridColumn.Name = "MensajeGridColumn"
        Me.MensajeGridColumn.OptionsColumn.AllowEdit = False
        Me.MensajeGridColumn.OptionsColumn.AllowFocus = False
        Me.MensajeGridColumn.OptionsColumn.ReadOnly = True
        Me.MensajeGridColumn.Visible = True
        Me.MensajeGridColumn.VisibleIndex = 12
        '
        'CFDGridColumn
        '
        Me.CFDGridColumn.Caption = "CFD"
        Me.CFDGridColumn.FieldName = "CFD"
        Me.CFDGridColumn.Name = "CFDGridColumn"
        Me.CFDGridColumn.OptionsColumn.AllowEdit = False
        Me.CFDGridColumn.OptionsColumn.AllowFocus = False
        Me.CFDGridColumn.OptionsColumn.ReadOnly = True
        '
        'CfdFileNameGridColumn
        '
        Me.CfdFileNameGridColumn.Caption = "Archivo"
        Me.CfdFileNameGridColumn.FieldName = "CFDFileName"
        Me.CfdFileNameGridColumn.Name = "CfdFileNameGridColumn"
        Me.CfdFileNameGridColumn.OptionsColumn.AllowEdit = False
        Me.CfdFileNameGridColumn.OptionsColumn.AllowFocus = False
        Me.CfdFileNameGridColumn.OptionsColumn.ReadOnly = True
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "LayoutControlGroup3"
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ComprobantesGridLayoutControlItem, Me.ImportInLayoutControlItem, Me.LayoutControlItem5, Me.EmptySpaceItem3, Me.LayoutControlItem6})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(742, 372)
        Me.LayoutControlGroup3.Text = "LayoutControlGroup3"
        Me.LayoutControlGroup3.TextVisible = False
        '
        'ComprobantesGridLayoutControlItem
        '
        Me.ComprobantesGridLayoutControlItem.Control = Me.ComprobantesGridControl
        Me.ComprobantesGridLayoutControlItem.CustomizationFormText = "LayoutControlItem5"
        Me.ComprobantesGridLayoutControlItem.Location = New System.Drawing.Point(0, 50)
        Me.ComprobantesGridLayoutControlItem.Name = "ComprobantesGridLayoutControlItem"
        Me.ComprobantesGridLayoutControlItem.Size = New System.Drawing.Size(722, 302)
        Me.ComprobantesGridLayoutControlItem.Text = "ComprobantesGridLayoutControlItem"
        Me.ComprobantesGridLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ComprobantesGridLayoutControlItem.TextToControlDistance = 0
        Me.ComprobantesGridLayoutControlItem.TextVisible = False
        '
        'ImportInLayoutControlItem
        '
        Me.ImportInLayoutControlItem.Control = Me.ImportInComboBoxEdit
        Me.ImportInLayoutControlItem.CustomizationFormText = "Importar En:"
        Me.ImportInLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportInLayoutControlItem.Name = "ImportInLayoutControlItem"
        Me.ImportInLayoutControlItem.Size = New System.Drawing.Size(722, 24)
        Me.ImportInLayoutControlItem.Text = "Importar En:"
        Me.ImportInLayoutControlItem.TextSize = New System.Drawing.Size(61, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.ValidateCFDSimpleButton
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(66, 26)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(133, 24)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(589, 26)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.ImportCFDSimpleButton
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(66, 24)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(67, 26)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'xFEC610011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.ImportCFDWizardControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC610011"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.ImportCFDWizardControl, 0)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportCFDWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportCFDWizardControl.ResumeLayout(False)
        Me.SelectFilesWizardPage.ResumeLayout(False)
        CType(Me.SelectFilesLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectFilesLayoutControl.ResumeLayout(False)
        CType(Me.SelectFilesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ValidateSchemaWizardPage.ResumeLayout(False)
        CType(Me.ValidateStructureLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ValidateStructureLayoutControl.ResumeLayout(False)
        CType(Me.XSDFileButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatedFilesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidateFilesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDStructRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginalStringRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertificateRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DigitalSealRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BasicContentRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XSDFileLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidateFilesLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectCFDWizardPage.ResumeLayout(False)
        CType(Me.ComprobantesLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComprobantesLayoutControl.ResumeLayout(False)
        CType(Me.ImportInComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComprobantesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComprobantesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComprobantesGridLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportInLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents YearBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents YearRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents MonthBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents MonthRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents ImportCFDWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents SelectFilesWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents SelectFilesLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents FolderSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FileSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SelectFilesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnSelectedId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSelectedFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemHyperLinkEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidateSchemaWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ValidateStructureLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents XSDFileButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents XSDFileLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidateSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidatedFilesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ValidateFilesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIsValid As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnResult As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemHyperLinkEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents ValidateFilesLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SelectCFDWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ComprobantesLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ComprobantesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ComprobantesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ComprobantesGridLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmisorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmisorNombreGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorNombreGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SubtotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IVAGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IsValidGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MensajeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImportInComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ImportInLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidateCFDSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ImportCFDSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CFDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CFDStructGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CFDStructRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents OriginalStringGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OriginalStringRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents CertificateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CertificateRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents FoliosGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FoliosRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DigitalSealGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DigitalSealRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents BasicContentGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BasicContentRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents VersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CfdFileNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
