<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC610015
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC610015))
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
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
        LargeImageCollection = New DevExpress.Utils.ImageCollection(components)
        DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(components)
        RibbonPageGeneral = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        FileBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        DirectoryBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        StartProcessBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        ValidateBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        ValForBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        ImportBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        ForzarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        SendResponseBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        EliminarBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        ReportBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        PrintValidationBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        SaveAndFinishBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        ProcessedPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        ComboBoxEditStatus = New DevExpress.XtraEditors.ComboBoxEdit()
        ImportDirectionComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        SimpleButtonFiltrar = New DevExpress.XtraEditors.SimpleButton()
        LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        ImportDirectionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItemTipo = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        ProcessedLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        XtraImportCFDGrid1 = New XtraImportCFDGrid()
        CachedRpt_Fctrk_CFDsListado1 = New CachedRpt_Fctrk_CFDsListado()
        CachedRpt_Fctrk_CFDsListado2 = New CachedRpt_Fctrk_CFDsListado()
        CachedRpt_Fctrk_CFDsListado3 = New CachedRpt_Fctrk_CFDsListado()
        CachedRpt_Fctrk_CFDsListado4 = New CachedRpt_Fctrk_CFDsListado()
        CachedRpt_Fctrk_CFDsListado5 = New CachedRpt_Fctrk_CFDsListado()
        CachedRpt_Fctrk_CFDsListado6 = New CachedRpt_Fctrk_CFDsListado()
        CachedRpt_Fctrk_CFDsListado7 = New CachedRpt_Fctrk_CFDsListado()
        SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        CType(RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        ClientPanel.SuspendLayout()
        CType(GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        LayoutControl1.SuspendLayout()
        CType(ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ComboBoxEditStatus.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportDirectionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportDirectionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItemTipo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ProcessedLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        'RibbonControl
        '
        RibbonControl.ExpandCollapseItem.Id = 0
        RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {FileBarLargeButtonItem, DirectoryBarLargeButtonItem, StartProcessBarLargeButtonItem, ValidateBarLargeButtonItem, ImportBarLargeButtonItem, SendResponseBarLargeButtonItem, SaveAndFinishBarLargeButtonItem, EliminarBarLargeButtonItem, ReportBarLargeButtonItem, PrintValidationBarButtonItem, ForzarBarButtonItem, ValForBarButtonItem})
        RibbonControl.LargeImages = LargeImageCollection
        RibbonControl.MaxItemId = 19
        RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {RibbonPageGeneral})
        RibbonControl.Size = New System.Drawing.Size(845, 131)
        RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        ClientPanel.Controls.Add(XtraImportCFDGrid1)
        ClientPanel.Controls.Add(LayoutControl1)
        ClientPanel.Location = New System.Drawing.Point(0, 131)
        ClientPanel.Size = New System.Drawing.Size(845, 417)
        '
        'GeneralSmallImageCollection
        '
        GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'LargeImageCollection
        '
        LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png")
        LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png")
        LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png")
        LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png")
        LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png")
        LargeImageCollection.Images.SetKeyName(7, "Printer.png")
        LargeImageCollection.Images.SetKeyName(8, "Printer Search.png")
        LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png")
        LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png")
        LargeImageCollection.Images.SetKeyName(11, "Security Security.png")
        LargeImageCollection.Images.SetKeyName(12, "Security Delete.png")
        LargeImageCollection.Images.SetKeyName(13, "add_24.png")
        LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png")
        LargeImageCollection.Images.SetKeyName(15, "XML Data List 2.png")
        LargeImageCollection.Images.SetKeyName(16, "Documents Search.png")
        LargeImageCollection.Images.SetKeyName(17, "XML Data 2.png")
        LargeImageCollection.Images.SetKeyName(18, "Documents Down.png")
        LargeImageCollection.Images.SetKeyName(19, "Folder 2 Add.png")
        LargeImageCollection.Images.SetKeyName(20, "File Documents Add.png")
        LargeImageCollection.Images.SetKeyName(21, "Symbol Check 2.png")
        LargeImageCollection.Images.SetKeyName(22, "File Sharing 3.png")
        LargeImageCollection.Images.SetKeyName(23, "Report.png")
        LargeImageCollection.Images.SetKeyName(24, "Email Send.png")
        LargeImageCollection.Images.SetKeyName(25, "Navigation Next.png")
        LargeImageCollection.Images.SetKeyName(26, "Symbol Delete 2.png")
        LargeImageCollection.Images.SetKeyName(27, "Save.png")
        '
        'RibbonPageGeneral
        '
        RibbonPageGeneral.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {RibbonPageGroup2, RibbonPageGroupPrincipal, RibbonPageGroup1})
        RibbonPageGeneral.Name = "RibbonPageGeneral"
        RibbonPageGeneral.Text = "Importaciones"
        '
        'RibbonPageGroup2
        '
        RibbonPageGroup2.ItemLinks.Add(FileBarLargeButtonItem)
        RibbonPageGroup2.ItemLinks.Add(DirectoryBarLargeButtonItem)
        RibbonPageGroup2.Name = "RibbonPageGroup2"
        RibbonPageGroup2.Text = "Ruta"
        '
        'FileBarLargeButtonItem
        '
        FileBarLargeButtonItem.Caption = "Archivo"
        FileBarLargeButtonItem.Id = 7
        FileBarLargeButtonItem.LargeImageIndex = 20
        FileBarLargeButtonItem.Name = "FileBarLargeButtonItem"
        ToolTipTitleItem10.Text = "Archivo"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Utiliza este boton para seleccionar el archivo XML a importar."
        ToolTipTitleItem11.LeftIndent = 6
        ToolTipTitleItem11.Text = "Rallenia"
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        SuperToolTip5.Items.Add(ToolTipItem9)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip5.Items.Add(ToolTipTitleItem11)
        FileBarLargeButtonItem.SuperTip = SuperToolTip5
        '
        'DirectoryBarLargeButtonItem
        '
        DirectoryBarLargeButtonItem.Caption = "Directorio"
        DirectoryBarLargeButtonItem.Id = 8
        DirectoryBarLargeButtonItem.LargeImageIndex = 19
        DirectoryBarLargeButtonItem.Name = "DirectoryBarLargeButtonItem"
        ToolTipTitleItem12.Text = "Directorio"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Utiliza esta opcion para seleccionar un directorio en el cual se encuentran los X" &
    "ML que se tomaran para la importacion."
        ToolTipTitleItem13.LeftIndent = 6
        ToolTipTitleItem13.Text = "Rallenia"
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        SuperToolTip6.Items.Add(ToolTipItem10)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip6.Items.Add(ToolTipTitleItem13)
        DirectoryBarLargeButtonItem.SuperTip = SuperToolTip6
        '
        'RibbonPageGroupPrincipal
        '
        RibbonPageGroupPrincipal.ItemLinks.Add(StartProcessBarLargeButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(ValidateBarLargeButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(ValForBarButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(ImportBarLargeButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(ForzarBarButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(SendResponseBarLargeButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(EliminarBarLargeButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(ReportBarLargeButtonItem)
        RibbonPageGroupPrincipal.ItemLinks.Add(PrintValidationBarButtonItem)
        RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        RibbonPageGroupPrincipal.Text = "Principal"
        '
        'StartProcessBarLargeButtonItem
        '
        StartProcessBarLargeButtonItem.Caption = "Iniciar"
        StartProcessBarLargeButtonItem.Id = 9
        StartProcessBarLargeButtonItem.LargeImageIndex = 25
        StartProcessBarLargeButtonItem.Name = "StartProcessBarLargeButtonItem"
        ToolTipTitleItem14.Text = "Iniciar"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Inicia el proceso de importación ejecutando todos los pasos de forma automática."
        ToolTipTitleItem15.LeftIndent = 6
        ToolTipTitleItem15.Text = "Rallenia"
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        SuperToolTip7.Items.Add(ToolTipItem11)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip7.Items.Add(ToolTipTitleItem15)
        StartProcessBarLargeButtonItem.SuperTip = SuperToolTip7
        StartProcessBarLargeButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ValidateBarLargeButtonItem
        '
        ValidateBarLargeButtonItem.Caption = "Validar e Importar"
        ValidateBarLargeButtonItem.Id = 10
        ValidateBarLargeButtonItem.LargeImageIndex = 21
        ValidateBarLargeButtonItem.Name = "ValidateBarLargeButtonItem"
        ToolTipTitleItem16.Text = "Validar"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Valida los archivos que haya seleccionado para el proceso de validacion."
        ToolTipTitleItem17.LeftIndent = 6
        ToolTipTitleItem17.Text = "Rallenia"
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        SuperToolTip8.Items.Add(ToolTipItem12)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip8.Items.Add(ToolTipTitleItem17)
        ValidateBarLargeButtonItem.SuperTip = SuperToolTip8
        '
        'ValForBarButtonItem
        '
        ValForBarButtonItem.Caption = "Validar y Forzar"
        ValForBarButtonItem.Id = 18
        ValForBarButtonItem.LargeImageIndex = 14
        ValForBarButtonItem.Name = "ValForBarButtonItem"
        ValForBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ImportBarLargeButtonItem
        '
        ImportBarLargeButtonItem.Caption = "Importar"
        ImportBarLargeButtonItem.Id = 11
        ImportBarLargeButtonItem.LargeImageIndex = 18
        ImportBarLargeButtonItem.Name = "ImportBarLargeButtonItem"
        ToolTipTitleItem18.Text = "Importar"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Ejecuta el proceso de importacion. Se importaran todas aquellas facturas que haya" &
    "n pasado de forma satisfactoria el proceso de validación."
        ToolTipTitleItem19.LeftIndent = 6
        ToolTipTitleItem19.Text = "Rallenia"
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        SuperToolTip9.Items.Add(ToolTipItem13)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip9.Items.Add(ToolTipTitleItem19)
        ImportBarLargeButtonItem.SuperTip = SuperToolTip9
        ImportBarLargeButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ForzarBarButtonItem
        '
        ForzarBarButtonItem.Caption = "Forzar Importacion"
        ForzarBarButtonItem.Id = 17
        ForzarBarButtonItem.LargeImageIndex = 14
        ForzarBarButtonItem.Name = "ForzarBarButtonItem"
        ForzarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'SendResponseBarLargeButtonItem
        '
        SendResponseBarLargeButtonItem.Caption = "Respuesta"
        SendResponseBarLargeButtonItem.Id = 12
        SendResponseBarLargeButtonItem.LargeImageIndex = 24
        SendResponseBarLargeButtonItem.Name = "SendResponseBarLargeButtonItem"
        ToolTipTitleItem20.Text = "Respuesta"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Enviar la respuesta de los resultados de la importacion a los distribuidores."
        ToolTipTitleItem21.LeftIndent = 6
        ToolTipTitleItem21.Text = "Rallenia"
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        SuperToolTip10.Items.Add(ToolTipItem14)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip10.Items.Add(ToolTipTitleItem21)
        SendResponseBarLargeButtonItem.SuperTip = SuperToolTip10
        SendResponseBarLargeButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'EliminarBarLargeButtonItem
        '
        EliminarBarLargeButtonItem.Caption = "Eliminar"
        EliminarBarLargeButtonItem.Enabled = False
        EliminarBarLargeButtonItem.Id = 14
        EliminarBarLargeButtonItem.LargeImageIndex = 26
        EliminarBarLargeButtonItem.Name = "EliminarBarLargeButtonItem"
        ToolTipTitleItem22.Text = "Eliminar"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Herramienta para eliminar todos los XML inválidos."
        ToolTipTitleItem23.LeftIndent = 6
        ToolTipTitleItem23.Text = "Rallenia"
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        SuperToolTip11.Items.Add(ToolTipItem15)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip11.Items.Add(ToolTipTitleItem23)
        EliminarBarLargeButtonItem.SuperTip = SuperToolTip11
        '
        'ReportBarLargeButtonItem
        '
        ReportBarLargeButtonItem.Caption = "Reporte"
        ReportBarLargeButtonItem.Id = 15
        ReportBarLargeButtonItem.LargeImageIndex = 23
        ReportBarLargeButtonItem.Name = "ReportBarLargeButtonItem"
        ToolTipTitleItem24.Text = "Reporte"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Visualiza en un reporte el resultado del proceso de validacion e importacion de X" &
    "ML."
        ToolTipTitleItem25.LeftIndent = 6
        ToolTipTitleItem25.Text = "Rallenia"
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        SuperToolTip12.Items.Add(ToolTipItem16)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip12.Items.Add(ToolTipTitleItem25)
        ReportBarLargeButtonItem.SuperTip = SuperToolTip12
        '
        'PrintValidationBarButtonItem
        '
        PrintValidationBarButtonItem.Caption = "Imprimir Validación"
        PrintValidationBarButtonItem.Id = 16
        PrintValidationBarButtonItem.LargeImageIndex = 7
        PrintValidationBarButtonItem.Name = "PrintValidationBarButtonItem"
        ToolTipTitleItem26.Text = "Imprimir Validación"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Muestra una pantalla previa a la impresión de la validación del registro seleccio" &
    "nado."
        ToolTipTitleItem27.LeftIndent = 6
        ToolTipTitleItem27.Text = "RalleNia"
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        SuperToolTip13.Items.Add(ToolTipItem17)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip13.Items.Add(ToolTipTitleItem27)
        PrintValidationBarButtonItem.SuperTip = SuperToolTip13
        '
        'RibbonPageGroup1
        '
        RibbonPageGroup1.ItemLinks.Add(SaveAndFinishBarLargeButtonItem)
        RibbonPageGroup1.Name = "RibbonPageGroup1"
        RibbonPageGroup1.Text = "Terminar"
        '
        'SaveAndFinishBarLargeButtonItem
        '
        SaveAndFinishBarLargeButtonItem.Caption = "Terminar"
        SaveAndFinishBarLargeButtonItem.Id = 13
        SaveAndFinishBarLargeButtonItem.LargeImageIndex = 27
        SaveAndFinishBarLargeButtonItem.Name = "SaveAndFinishBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Terminar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Guardar los resultados de la importacion y termina esta sesion para poder iniciar" &
    " una nueva sesion de importacion."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        SaveAndFinishBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'LayoutControl1
        '
        LayoutControl1.Controls.Add(ProcessedPathButtonEdit)
        LayoutControl1.Controls.Add(ComboBoxEditStatus)
        LayoutControl1.Controls.Add(ImportDirectionComboBoxEdit)
        LayoutControl1.Controls.Add(SimpleButtonFiltrar)
        LayoutControl1.Dock = System.Windows.Forms.DockStyle.Top
        LayoutControl1.Location = New System.Drawing.Point(0, 0)
        LayoutControl1.Name = "LayoutControl1"
        LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(236, 259, 250, 350)
        LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        LayoutControl1.Root = LayoutControlGroup1
        LayoutControl1.Size = New System.Drawing.Size(845, 77)
        LayoutControl1.TabIndex = 0
        LayoutControl1.Text = "LayoutControl1"
        '
        'ProcessedPathButtonEdit
        '
        ProcessedPathButtonEdit.Location = New System.Drawing.Point(140, 38)
        ProcessedPathButtonEdit.MenuManager = RibbonControl
        ProcessedPathButtonEdit.Name = "ProcessedPathButtonEdit"
        ProcessedPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        ProcessedPathButtonEdit.Size = New System.Drawing.Size(693, 20)
        ProcessedPathButtonEdit.StyleController = LayoutControl1
        ToolTipTitleItem3.Text = "Directorio de procesados"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "En este campo se muestra la ruta del directorio a donde se moverán los archivos d" &
    "espues de correr el proceso de importación."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Rallenia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        ProcessedPathButtonEdit.SuperTip = SuperToolTip2
        ProcessedPathButtonEdit.TabIndex = 7
        '
        'ComboBoxEditStatus
        '
        ComboBoxEditStatus.Location = New System.Drawing.Point(306, 12)
        ComboBoxEditStatus.MenuManager = RibbonControl
        ComboBoxEditStatus.Name = "ComboBoxEditStatus"
        ComboBoxEditStatus.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        ComboBoxEditStatus.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        ComboBoxEditStatus.Size = New System.Drawing.Size(94, 20)
        ComboBoxEditStatus.StyleController = LayoutControl1
        ComboBoxEditStatus.TabIndex = 5
        '
        'ImportDirectionComboBoxEdit
        '
        ImportDirectionComboBoxEdit.Location = New System.Drawing.Point(81, 12)
        ImportDirectionComboBoxEdit.MenuManager = RibbonControl
        ImportDirectionComboBoxEdit.Name = "ImportDirectionComboBoxEdit"
        ImportDirectionComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        ImportDirectionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        ImportDirectionComboBoxEdit.Size = New System.Drawing.Size(116, 20)
        ImportDirectionComboBoxEdit.StyleController = LayoutControl1
        ImportDirectionComboBoxEdit.TabIndex = 4
        '
        'SimpleButtonFiltrar
        '
        SimpleButtonFiltrar.Location = New System.Drawing.Point(404, 12)
        SimpleButtonFiltrar.Name = "SimpleButtonFiltrar"
        SimpleButtonFiltrar.Size = New System.Drawing.Size(111, 22)
        SimpleButtonFiltrar.StyleController = LayoutControl1
        SimpleButtonFiltrar.TabIndex = 6
        SimpleButtonFiltrar.Text = "Buscar"
        '
        'LayoutControlGroup1
        '
        LayoutControlGroup1.CustomizationFormText = "Root"
        LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        LayoutControlGroup1.GroupBordersVisible = False
        LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {ImportDirectionLayoutControlItem, LayoutControlItemTipo, LayoutControlItem3, ProcessedLayoutControlItem, SimpleSeparator1})
        LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        LayoutControlGroup1.Name = "Root"
        LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        LayoutControlGroup1.Size = New System.Drawing.Size(845, 77)
        LayoutControlGroup1.Text = "Root"
        LayoutControlGroup1.TextVisible = False
        '
        'ImportDirectionLayoutControlItem
        '
        ImportDirectionLayoutControlItem.Control = ImportDirectionComboBoxEdit
        ImportDirectionLayoutControlItem.CustomizationFormText = "Importar en :"
        ImportDirectionLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        ImportDirectionLayoutControlItem.Name = "ImportDirectionLayoutControlItem"
        ImportDirectionLayoutControlItem.Size = New System.Drawing.Size(189, 26)
        ImportDirectionLayoutControlItem.Text = "Importar en :"
        ImportDirectionLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        ImportDirectionLayoutControlItem.TextSize = New System.Drawing.Size(64, 13)
        ImportDirectionLayoutControlItem.TextToControlDistance = 5
        '
        'LayoutControlItemTipo
        '
        LayoutControlItemTipo.Control = ComboBoxEditStatus
        LayoutControlItemTipo.CustomizationFormText = "Estado de Facturas :"
        LayoutControlItemTipo.Location = New System.Drawing.Point(189, 0)
        LayoutControlItemTipo.Name = "LayoutControlItemTipo"
        LayoutControlItemTipo.Size = New System.Drawing.Size(203, 26)
        LayoutControlItemTipo.Text = "Estado de Facturas :"
        LayoutControlItemTipo.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        LayoutControlItemTipo.TextSize = New System.Drawing.Size(100, 13)
        LayoutControlItemTipo.TextToControlDistance = 5
        '
        'LayoutControlItem3
        '
        LayoutControlItem3.Control = SimpleButtonFiltrar
        LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        LayoutControlItem3.Location = New System.Drawing.Point(392, 0)
        LayoutControlItem3.Name = "LayoutControlItem3"
        LayoutControlItem3.Size = New System.Drawing.Size(115, 26)
        LayoutControlItem3.Text = "LayoutControlItem3"
        LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        LayoutControlItem3.TextToControlDistance = 0
        LayoutControlItem3.TextVisible = False
        '
        'ProcessedLayoutControlItem
        '
        ProcessedLayoutControlItem.Control = ProcessedPathButtonEdit
        ProcessedLayoutControlItem.CustomizationFormText = "LayoutControlItem4"
        ProcessedLayoutControlItem.Location = New System.Drawing.Point(0, 26)
        ProcessedLayoutControlItem.Name = "ProcessedLayoutControlItem"
        ProcessedLayoutControlItem.Size = New System.Drawing.Size(825, 31)
        ProcessedLayoutControlItem.Text = "Directorio de procesados :"
        ProcessedLayoutControlItem.TextSize = New System.Drawing.Size(126, 13)
        '
        'SimpleSeparator1
        '
        SimpleSeparator1.AllowHotTrack = False
        SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        SimpleSeparator1.Location = New System.Drawing.Point(507, 0)
        SimpleSeparator1.Name = "SimpleSeparator1"
        SimpleSeparator1.Size = New System.Drawing.Size(318, 26)
        SimpleSeparator1.Text = "SimpleSeparator1"
        '
        'XtraImportCFDGrid1
        '
        XtraImportCFDGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        XtraImportCFDGrid1.Location = New System.Drawing.Point(0, 77)
        XtraImportCFDGrid1.Name = "XtraImportCFDGrid1"
        XtraImportCFDGrid1.ShowValidationColums = True
        XtraImportCFDGrid1.Size = New System.Drawing.Size(845, 340)
        XtraImportCFDGrid1.TabIndex = 10
        '
        'XtraProgressControl1
        '
        XtraProgressControl1.Location = New System.Drawing.Point(359, 229)
        XtraProgressControl1.MaxValue = 100
        XtraProgressControl1.MinValue = 0
        XtraProgressControl1.Name = "XtraProgressControl1"
        XtraProgressControl1.ShowPorcentage = False
        XtraProgressControl1.Size = New System.Drawing.Size(126, 121)
        XtraProgressControl1.Step = 0
        XtraProgressControl1.TabIndex = 12
        XtraProgressControl1.Value = 0
        XtraProgressControl1.Visible = False
        '
        'xFEC610015
        '
        AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        ClientSize = New System.Drawing.Size(845, 579)
        Controls.Add(XtraProgressControl1)
        Name = "xFEC610015"
        Text = "Importación de facturas XML"
        TransparencyKey = System.Drawing.Color.Red
        WindowState = System.Windows.Forms.FormWindowState.Maximized
        Controls.SetChildIndex(RibbonControl, 0)
        Controls.SetChildIndex(ClientPanel, 0)
        Controls.SetChildIndex(XtraProgressControl1, 0)
        CType(RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        ClientPanel.ResumeLayout(False)
        CType(GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        LayoutControl1.ResumeLayout(False)
        CType(ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ComboBoxEditStatus.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ImportDirectionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ImportDirectionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItemTipo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ProcessedLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub
    Friend WithEvents FileBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DirectoryBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents StartProcessBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ValidateBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SendResponseBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroupPrincipal As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SaveAndFinishBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EliminarBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents XtraImportCFDGrid1 As XtraImportCFDGrid
    Friend WithEvents SimpleButtonFiltrar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComboBoxEditStatus As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ImportDirectionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemTipo As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProcessedPathButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ProcessedLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Public WithEvents ImportDirectionComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Public WithEvents RibbonPageGeneral As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado2 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado3 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado4 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado5 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado6 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents PrintValidationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CachedRpt_Fctrk_CFDsListado7 As CachedRpt_Fctrk_CFDsListado
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents ForzarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ValForBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
End Class
