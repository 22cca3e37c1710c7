<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC580010
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC580010))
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
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.GeneralSmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ExitBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemProgressBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.HelpBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemXML = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemVerXML = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportCFDIsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Export2ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RibbonPageGeneral = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupGeneral = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonStatusBar = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.ClientPanel = New DevExpress.XtraEditors.PanelControl()
        Me.GridControlInvoices = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnEmisorRFC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEmisorRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnReceptorRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnReceptorRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipoComprobante = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFechaTimbrado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIVA = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCFDXML = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FilterPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.DuplicatedFoliosSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.FinalDateDateEdit = New DevExpress.XtraEditors.DateEdit()
        Me.FinalDateLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InitialDateDateEdit = New DevExpress.XtraEditors.DateEdit()
        Me.InitialDateLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.SearchSimpleButtonRFC = New DevExpress.XtraEditors.SimpleButton()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GridControlInvoices, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilterPanelControl.SuspendLayout()
        CType(Me.FinalDateDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FinalDateDateEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialDateDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialDateDateEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Images = Me.GeneralSmallImageCollection
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl.ExpandCollapseItem, Me.RibbonControl.SearchEditItem, Me.FormNameBarStaticItem, Me.ExitBarButtonItem, Me.VersionBarStaticItem, Me.UserNameBarStaticItem, Me.ProgramMessageBarStaticItem, Me.ProgressBarEditItem, Me.HelpBarButtonItem, Me.BarButtonItemXML, Me.BarButtonItemVerXML, Me.ImportCFDIsBarButtonItem, Me.PreviewBarButtonItem, Me.Export2ExcelBarButtonItem, Me.SearchBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl.MaxItemId = 14
        Me.RibbonControl.Name = "RibbonControl"
        Me.RibbonControl.PageHeaderItemLinks.Add(Me.HelpBarButtonItem)
        Me.RibbonControl.PageHeaderItemLinks.Add(Me.ExitBarButtonItem, "SALIR")
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageGeneral})
        Me.RibbonControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemProgressBar1})
        Me.RibbonControl.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2013
        Me.RibbonControl.Size = New System.Drawing.Size(776, 141)
        Me.RibbonControl.StatusBar = Me.RibbonStatusBar
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'FormNameBarStaticItem
        '
        Me.FormNameBarStaticItem.Caption = "FormName"
        Me.FormNameBarStaticItem.Description = "FormName"
        Me.FormNameBarStaticItem.Id = 0
        Me.FormNameBarStaticItem.ImageOptions.ImageIndex = 2
        Me.FormNameBarStaticItem.ItemAppearance.Normal.Options.UseBorderColor = True
        Me.FormNameBarStaticItem.Name = "FormNameBarStaticItem"
        Me.FormNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        ToolTipTitleItem1.Text = "Nombre de la forma"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Indica el nombre de esta forma, cada forma tiene su identificador unico, esto le " & _
    "puede ayudar a identificar la forma en la cual tiene dudas o para reportar probl" & _
    "emas."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Contoso"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.FormNameBarStaticItem.SuperTip = SuperToolTip1
        '
        'ExitBarButtonItem
        '
        Me.ExitBarButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitBarButtonItem.Caption = "Salir"
        Me.ExitBarButtonItem.Description = "Exit the form"
        Me.ExitBarButtonItem.Id = 1
        Me.ExitBarButtonItem.ImageOptions.ImageIndex = 0
        Me.ExitBarButtonItem.Name = "ExitBarButtonItem"
        ToolTipTitleItem3.Text = "Salir"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Salir de la pantalla actual."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Contoso"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ExitBarButtonItem.SuperTip = SuperToolTip2
        '
        'VersionBarStaticItem
        '
        Me.VersionBarStaticItem.Caption = "VersionNumber"
        Me.VersionBarStaticItem.Description = "Program version"
        Me.VersionBarStaticItem.Id = 2
        Me.VersionBarStaticItem.Name = "VersionBarStaticItem"
        ToolTipTitleItem5.Text = "Version del programa"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Indica la version actual del programa"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Contoso"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.VersionBarStaticItem.SuperTip = SuperToolTip3
        '
        'UserNameBarStaticItem
        '
        Me.UserNameBarStaticItem.Caption = "UserName"
        Me.UserNameBarStaticItem.Description = "User name"
        Me.UserNameBarStaticItem.Id = 3
        Me.UserNameBarStaticItem.ImageOptions.ImageIndex = 1
        Me.UserNameBarStaticItem.Name = "UserNameBarStaticItem"
        Me.UserNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        ToolTipTitleItem7.Text = "Nombre del usuario"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Indica el usuario con el cual inicio sesion."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Contoso"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.UserNameBarStaticItem.SuperTip = SuperToolTip4
        '
        'ProgramMessageBarStaticItem
        '
        Me.ProgramMessageBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.ProgramMessageBarStaticItem.Caption = "ProgramMessage"
        Me.ProgramMessageBarStaticItem.Description = "Program message"
        Me.ProgramMessageBarStaticItem.Id = 4
        Me.ProgramMessageBarStaticItem.Name = "ProgramMessageBarStaticItem"
        ToolTipTitleItem9.Text = "Mensaje del programa"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Es el area de mensajes del programa, sirve para que el programa le envie mensajes" & _
    " de estado o ayudas para su captura."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Contoso"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.ProgramMessageBarStaticItem.SuperTip = SuperToolTip5
        '
        'ProgressBarEditItem
        '
        Me.ProgressBarEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ProgressBarEditItem.Edit = Me.RepositoryItemProgressBar1
        Me.ProgressBarEditItem.Id = 5
        Me.ProgressBarEditItem.Name = "ProgressBarEditItem"
        '
        'RepositoryItemProgressBar1
        '
        Me.RepositoryItemProgressBar1.Name = "RepositoryItemProgressBar1"
        '
        'HelpBarButtonItem
        '
        Me.HelpBarButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.HelpBarButtonItem.Caption = "Ayuda"
        Me.HelpBarButtonItem.Description = "Abre la ayuda de esta pantalla."
        Me.HelpBarButtonItem.Id = 6
        Me.HelpBarButtonItem.ImageOptions.ImageIndex = 3
        Me.HelpBarButtonItem.Name = "HelpBarButtonItem"
        ToolTipTitleItem11.Text = "Ayuda"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Abre la ayuda de esta pantalla."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Contoso"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.HelpBarButtonItem.SuperTip = SuperToolTip6
        '
        'BarButtonItemXML
        '
        Me.BarButtonItemXML.Caption = "Exportar XML"
        Me.BarButtonItemXML.Id = 7
        Me.BarButtonItemXML.ImageOptions.LargeImageIndex = 9
        Me.BarButtonItemXML.Name = "BarButtonItemXML"
        ToolTipTitleItem13.Text = "Exportar XML"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Exporta el XML de el/los Comprobantes seleccionados, a la ruta deseada."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Contoso"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.BarButtonItemXML.SuperTip = SuperToolTip7
        '
        'BarButtonItemVerXML
        '
        Me.BarButtonItemVerXML.Caption = "Visualizar XML"
        Me.BarButtonItemVerXML.Id = 8
        Me.BarButtonItemVerXML.ImageOptions.LargeImageIndex = 6
        Me.BarButtonItemVerXML.Name = "BarButtonItemVerXML"
        ToolTipTitleItem15.Text = "Visor XML"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Visualiza el XML del Comprobante seleccionado."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Contoso"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.BarButtonItemVerXML.SuperTip = SuperToolTip8
        '
        'ImportCFDIsBarButtonItem
        '
        Me.ImportCFDIsBarButtonItem.Caption = "Importar CFDIs"
        Me.ImportCFDIsBarButtonItem.Description = "Importa los cfdis seleccionados a la base de datos."
        Me.ImportCFDIsBarButtonItem.Id = 10
        Me.ImportCFDIsBarButtonItem.ImageOptions.LargeImageIndex = 5
        Me.ImportCFDIsBarButtonItem.Name = "ImportCFDIsBarButtonItem"
        ToolTipTitleItem17.Text = "Importar CFDIs"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Importa los cfdis seleccionados a la base de datos."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Contoso"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ImportCFDIsBarButtonItem.SuperTip = SuperToolTip9
        Me.ImportCFDIsBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 11
        Me.PreviewBarButtonItem.ImageOptions.LargeImageIndex = 14
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'Export2ExcelBarButtonItem
        '
        Me.Export2ExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.Export2ExcelBarButtonItem.Id = 12
        Me.Export2ExcelBarButtonItem.ImageOptions.LargeImageIndex = 13
        Me.Export2ExcelBarButtonItem.Name = "Export2ExcelBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 13
        Me.SearchBarButtonItem.ImageOptions.LargeImageIndex = 15
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Mail Send Recieve 2_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Symbol Up 2.png")
        Me.LargeImage.Images.SetKeyName(6, "XML Data 1_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Copy.png")
        Me.LargeImage.Images.SetKeyName(8, "Table Row Add Before.png")
        Me.LargeImage.Images.SetKeyName(9, "iconoxml.jpg")
        Me.LargeImage.Images.SetKeyName(10, "exit_32_hot.png")
        Me.LargeImage.Images.SetKeyName(11, "Help.png")
        Me.LargeImage.Images.SetKeyName(12, "Printing-and-Publishing.png")
        Me.LargeImage.Images.SetKeyName(13, "Excel.png")
        Me.LargeImage.Images.SetKeyName(14, "Printer.png")
        Me.LargeImage.Images.SetKeyName(15, "Search.png")
        '
        'RibbonPageGeneral
        '
        Me.RibbonPageGeneral.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupGeneral, Me.RibbonPageGroup1})
        Me.RibbonPageGeneral.Name = "RibbonPageGeneral"
        Me.RibbonPageGeneral.Text = "General"
        '
        'RibbonPageGroupGeneral
        '
        Me.RibbonPageGroupGeneral.ItemLinks.Add(Me.BarButtonItemVerXML)
        Me.RibbonPageGroupGeneral.ItemLinks.Add(Me.BarButtonItemXML)
        Me.RibbonPageGroupGeneral.ItemLinks.Add(Me.ImportCFDIsBarButtonItem)
        Me.RibbonPageGroupGeneral.Name = "RibbonPageGroupGeneral"
        Me.RibbonPageGroupGeneral.Text = "General"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.Export2ExcelBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'RibbonStatusBar
        '
        Me.RibbonStatusBar.ItemLinks.Add(Me.FormNameBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.VersionBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.UserNameBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.ProgramMessageBarStaticItem)
        Me.RibbonStatusBar.Location = New System.Drawing.Point(0, 555)
        Me.RibbonStatusBar.Name = "RibbonStatusBar"
        Me.RibbonStatusBar.Ribbon = Me.RibbonControl
        Me.RibbonStatusBar.Size = New System.Drawing.Size(776, 24)
        '
        'ClientPanel
        '
        Me.ClientPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ClientPanel.Controls.Add(Me.GridControlInvoices)
        Me.ClientPanel.Controls.Add(Me.FilterPanelControl)
        Me.ClientPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Name = "ClientPanel"
        Me.ClientPanel.Size = New System.Drawing.Size(776, 414)
        Me.ClientPanel.TabIndex = 2
        '
        'GridControlInvoices
        '
        Me.GridControlInvoices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControlInvoices.Location = New System.Drawing.Point(0, 36)
        Me.GridControlInvoices.MainView = Me.GridView1
        Me.GridControlInvoices.MenuManager = Me.RibbonControl
        Me.GridControlInvoices.Name = "GridControlInvoices"
        Me.GridControlInvoices.Size = New System.Drawing.Size(776, 378)
        Me.GridControlInvoices.TabIndex = 9
        Me.GridControlInvoices.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnEmisorRFC, Me.GridColumnEmisorRazonSocial, Me.GridColumnReceptorRfc, Me.GridColumnReceptorRazonSocial, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnTipoComprobante, Me.GridColumnFechaTimbrado, Me.GridColumnUUID, Me.GridColumnSubTotal, Me.GridColumnIVA, Me.GridColumnTotal, Me.GridColumnCFDXML})
        Me.GridView1.GridControl = Me.GridControlInvoices
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'GridColumnEmisorRFC
        '
        Me.GridColumnEmisorRFC.Caption = "Emisor RFC"
        Me.GridColumnEmisorRFC.FieldName = "EmisorRfc"
        Me.GridColumnEmisorRFC.Name = "GridColumnEmisorRFC"
        Me.GridColumnEmisorRFC.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumnEmisorRFC.Visible = True
        Me.GridColumnEmisorRFC.VisibleIndex = 0
        '
        'GridColumnEmisorRazonSocial
        '
        Me.GridColumnEmisorRazonSocial.Caption = "Emisor Razón Social"
        Me.GridColumnEmisorRazonSocial.FieldName = "EmisorRazonSocial"
        Me.GridColumnEmisorRazonSocial.Name = "GridColumnEmisorRazonSocial"
        Me.GridColumnEmisorRazonSocial.Visible = True
        Me.GridColumnEmisorRazonSocial.VisibleIndex = 1
        '
        'GridColumnReceptorRfc
        '
        Me.GridColumnReceptorRfc.Caption = "Receptor RFC"
        Me.GridColumnReceptorRfc.FieldName = "ReceptorRfc"
        Me.GridColumnReceptorRfc.Name = "GridColumnReceptorRfc"
        Me.GridColumnReceptorRfc.Visible = True
        Me.GridColumnReceptorRfc.VisibleIndex = 2
        '
        'GridColumnReceptorRazonSocial
        '
        Me.GridColumnReceptorRazonSocial.Caption = "Receptor Razon Social"
        Me.GridColumnReceptorRazonSocial.FieldName = "ReceptorRazonSocial"
        Me.GridColumnReceptorRazonSocial.Name = "GridColumnReceptorRazonSocial"
        Me.GridColumnReceptorRazonSocial.Visible = True
        Me.GridColumnReceptorRazonSocial.VisibleIndex = 3
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "Serie"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 4
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "Folio"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 5
        '
        'GridColumnTipoComprobante
        '
        Me.GridColumnTipoComprobante.Caption = "Tipo de Comprobante"
        Me.GridColumnTipoComprobante.FieldName = "TipoComprobante"
        Me.GridColumnTipoComprobante.Name = "GridColumnTipoComprobante"
        Me.GridColumnTipoComprobante.Visible = True
        Me.GridColumnTipoComprobante.VisibleIndex = 6
        '
        'GridColumnFechaTimbrado
        '
        Me.GridColumnFechaTimbrado.Caption = "F. de Timbrado"
        Me.GridColumnFechaTimbrado.FieldName = "FechaTimbrado"
        Me.GridColumnFechaTimbrado.Name = "GridColumnFechaTimbrado"
        Me.GridColumnFechaTimbrado.Visible = True
        Me.GridColumnFechaTimbrado.VisibleIndex = 7
        '
        'GridColumnUUID
        '
        Me.GridColumnUUID.Caption = "UUID"
        Me.GridColumnUUID.FieldName = "UUID"
        Me.GridColumnUUID.Name = "GridColumnUUID"
        Me.GridColumnUUID.Visible = True
        Me.GridColumnUUID.VisibleIndex = 8
        '
        'GridColumnSubTotal
        '
        Me.GridColumnSubTotal.Caption = "SubTotal"
        Me.GridColumnSubTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubTotal.FieldName = "Subtotal"
        Me.GridColumnSubTotal.Name = "GridColumnSubTotal"
        Me.GridColumnSubTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", "{0:c2}")})
        Me.GridColumnSubTotal.Visible = True
        Me.GridColumnSubTotal.VisibleIndex = 9
        '
        'GridColumnIVA
        '
        Me.GridColumnIVA.Caption = "I.V.A."
        Me.GridColumnIVA.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIVA.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIVA.FieldName = "Iva"
        Me.GridColumnIVA.Name = "GridColumnIVA"
        Me.GridColumnIVA.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", "{0:c2}")})
        Me.GridColumnIVA.Visible = True
        Me.GridColumnIVA.VisibleIndex = 10
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 11
        '
        'GridColumnCFDXML
        '
        Me.GridColumnCFDXML.Caption = "XML"
        Me.GridColumnCFDXML.FieldName = "CFDXML"
        Me.GridColumnCFDXML.Name = "GridColumnCFDXML"
        '
        'FilterPanelControl
        '
        Me.FilterPanelControl.Controls.Add(Me.DuplicatedFoliosSimpleButton)
        Me.FilterPanelControl.Controls.Add(Me.FinalDateDateEdit)
        Me.FilterPanelControl.Controls.Add(Me.FinalDateLabelControl)
        Me.FilterPanelControl.Controls.Add(Me.InitialDateDateEdit)
        Me.FilterPanelControl.Controls.Add(Me.InitialDateLabelControl)
        Me.FilterPanelControl.Controls.Add(Me.SearchSimpleButtonRFC)
        Me.FilterPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilterPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.FilterPanelControl.Name = "FilterPanelControl"
        Me.FilterPanelControl.Size = New System.Drawing.Size(776, 36)
        Me.FilterPanelControl.TabIndex = 8
        '
        'DuplicatedFoliosSimpleButton
        '
        Me.DuplicatedFoliosSimpleButton.Location = New System.Drawing.Point(458, 7)
        Me.DuplicatedFoliosSimpleButton.Name = "DuplicatedFoliosSimpleButton"
        Me.DuplicatedFoliosSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.DuplicatedFoliosSimpleButton.TabIndex = 7
        Me.DuplicatedFoliosSimpleButton.Text = "Folios Dobles"
        '
        'FinalDateDateEdit
        '
        Me.FinalDateDateEdit.EditValue = Nothing
        Me.FinalDateDateEdit.Location = New System.Drawing.Point(261, 8)
        Me.FinalDateDateEdit.MenuManager = Me.RibbonControl
        Me.FinalDateDateEdit.Name = "FinalDateDateEdit"
        Me.FinalDateDateEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FinalDateDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FinalDateDateEdit.Properties.MinValue = New Date(2020, 12, 1, 0, 0, 0, 0)
        Me.FinalDateDateEdit.Size = New System.Drawing.Size(100, 20)
        Me.FinalDateDateEdit.TabIndex = 6
        '
        'FinalDateLabelControl
        '
        Me.FinalDateLabelControl.Location = New System.Drawing.Point(197, 11)
        Me.FinalDateLabelControl.Name = "FinalDateLabelControl"
        Me.FinalDateLabelControl.Size = New System.Drawing.Size(58, 13)
        Me.FinalDateLabelControl.TabIndex = 5
        Me.FinalDateLabelControl.Text = "Fecha Final:"
        '
        'InitialDateDateEdit
        '
        Me.InitialDateDateEdit.EditValue = Nothing
        Me.InitialDateDateEdit.Location = New System.Drawing.Point(81, 8)
        Me.InitialDateDateEdit.MenuManager = Me.RibbonControl
        Me.InitialDateDateEdit.Name = "InitialDateDateEdit"
        Me.InitialDateDateEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.InitialDateDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.InitialDateDateEdit.Properties.MinValue = New Date(2020, 12, 1, 0, 0, 0, 0)
        Me.InitialDateDateEdit.Size = New System.Drawing.Size(100, 20)
        Me.InitialDateDateEdit.TabIndex = 4
        '
        'InitialDateLabelControl
        '
        Me.InitialDateLabelControl.Location = New System.Drawing.Point(12, 11)
        Me.InitialDateLabelControl.Name = "InitialDateLabelControl"
        Me.InitialDateLabelControl.Size = New System.Drawing.Size(63, 13)
        Me.InitialDateLabelControl.TabIndex = 3
        Me.InitialDateLabelControl.Text = "Fecha Inicial:"
        '
        'SearchSimpleButtonRFC
        '
        Me.SearchSimpleButtonRFC.Location = New System.Drawing.Point(376, 6)
        Me.SearchSimpleButtonRFC.Name = "SearchSimpleButtonRFC"
        Me.SearchSimpleButtonRFC.Size = New System.Drawing.Size(75, 23)
        Me.SearchSimpleButtonRFC.TabIndex = 2
        Me.SearchSimpleButtonRFC.Text = "Todos"
        '
        'xFEC580010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.Controls.Add(Me.ClientPanel)
        Me.Controls.Add(Me.RibbonStatusBar)
        Me.Controls.Add(Me.RibbonControl)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC580010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC580010"
        Me.Ribbon = Me.RibbonControl
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusBar = Me.RibbonStatusBar
        Me.Text = "CFDI General"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GridControlInvoices, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilterPanelControl.ResumeLayout(False)
        Me.FilterPanelControl.PerformLayout()
        CType(Me.FinalDateDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FinalDateDateEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialDateDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialDateDateEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonStatusBar As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Public WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Public WithEvents ClientPanel As DevExpress.XtraEditors.PanelControl
    Public WithEvents ExitBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Public WithEvents GeneralSmallImageCollection As DevExpress.Utils.ImageCollection
    Public WithEvents UserNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents VersionBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgressBarEditItem As DevExpress.XtraBars.BarEditItem
    Public WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Public WithEvents FormNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents HelpBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents BarButtonItemXML As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGeneral As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupGeneral As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControlInvoices As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents FilterPanelControl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SearchSimpleButtonRFC As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridColumnEmisorRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEmisorRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnReceptorRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnReceptorRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoComprobante As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFechaTimbrado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnUUID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIVA As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BarButtonItemVerXML As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridColumnCFDXML As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FinalDateDateEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents InitialDateDateEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents InitialDateLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents FinalDateLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DuplicatedFoliosSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImportCFDIsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Export2ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
