<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC610013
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC610013))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem13 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem17 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem19 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem21 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem21 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.RibbonPageGeneral = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveAndFinishBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.FileBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DirectoryBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.StartProcessBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ValidateBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SendResponseBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EliminarBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintValidationBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ProcessedPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.ComboBoxEditStatus = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ImportDirectionComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SimpleButtonFiltrar = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportDirectionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemTipo = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProcessedLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEditStatus.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportDirectionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportDirectionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemTipo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessedLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FileBarLargeButtonItem, Me.DirectoryBarLargeButtonItem, Me.StartProcessBarLargeButtonItem, Me.ValidateBarLargeButtonItem, Me.ImportBarLargeButtonItem, Me.SendResponseBarLargeButtonItem, Me.SaveAndFinishBarLargeButtonItem, Me.EliminarBarLargeButtonItem, Me.ReportBarLargeButtonItem, Me.PrintValidationBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 17
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageGeneral})
        Me.RibbonControl.Size = New System.Drawing.Size(845, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(845, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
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
        Me.LargeImageCollection.Images.SetKeyName(15, "XML Data List 2.png")
        Me.LargeImageCollection.Images.SetKeyName(16, "Documents Search.png")
        Me.LargeImageCollection.Images.SetKeyName(17, "XML Data 2.png")
        Me.LargeImageCollection.Images.SetKeyName(18, "Documents Down.png")
        Me.LargeImageCollection.Images.SetKeyName(19, "Folder 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(20, "File Documents Add.png")
        Me.LargeImageCollection.Images.SetKeyName(21, "Symbol Check 2.png")
        Me.LargeImageCollection.Images.SetKeyName(22, "File Sharing 3.png")
        Me.LargeImageCollection.Images.SetKeyName(23, "Report.png")
        Me.LargeImageCollection.Images.SetKeyName(24, "Email Send.png")
        Me.LargeImageCollection.Images.SetKeyName(25, "Navigation Next.png")
        Me.LargeImageCollection.Images.SetKeyName(26, "Symbol Delete 2.png")
        Me.LargeImageCollection.Images.SetKeyName(27, "Save.png")
        '
        'RibbonPageGeneral
        '
        Me.RibbonPageGeneral.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2, Me.RibbonPageGroupPrincipal})
        Me.RibbonPageGeneral.Name = "RibbonPageGeneral"
        Me.RibbonPageGeneral.Text = "Importaciones"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveAndFinishBarLargeButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Terminar"
        '
        'SaveAndFinishBarLargeButtonItem
        '
        Me.SaveAndFinishBarLargeButtonItem.Caption = "Terminar"
        Me.SaveAndFinishBarLargeButtonItem.Id = 13
        Me.SaveAndFinishBarLargeButtonItem.LargeImageIndex = 27
        Me.SaveAndFinishBarLargeButtonItem.Name = "SaveAndFinishBarLargeButtonItem"
        ToolTipTitleItem3.Text = "Terminar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Guardar los resultados de la importacion y termina esta sesion para poder iniciar" & _
    " una nueva sesion de importacion."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem3)
        SuperToolTip1.Items.Add(ToolTipItem3)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem4)
        Me.SaveAndFinishBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.FileBarLargeButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.DirectoryBarLargeButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Ruta"
        '
        'FileBarLargeButtonItem
        '
        Me.FileBarLargeButtonItem.Caption = "Archivo"
        Me.FileBarLargeButtonItem.Id = 7
        Me.FileBarLargeButtonItem.LargeImageIndex = 20
        Me.FileBarLargeButtonItem.Name = "FileBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Archivo"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Utiliza este boton para seleccionar el archivo XML a importar."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip2.Items.Add(ToolTipTitleItem1)
        SuperToolTip2.Items.Add(ToolTipItem1)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        Me.FileBarLargeButtonItem.SuperTip = SuperToolTip2
        '
        'DirectoryBarLargeButtonItem
        '
        Me.DirectoryBarLargeButtonItem.Caption = "Directorio"
        Me.DirectoryBarLargeButtonItem.Id = 8
        Me.DirectoryBarLargeButtonItem.LargeImageIndex = 19
        Me.DirectoryBarLargeButtonItem.Name = "DirectoryBarLargeButtonItem"
        ToolTipTitleItem5.Text = "Directorio"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Utiliza esta opcion para seleccionar un directorio en el cual se encuentran los X" & _
    "ML que se tomaran para la importacion."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Rallenia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem5)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.DirectoryBarLargeButtonItem.SuperTip = SuperToolTip3
        '
        'RibbonPageGroupPrincipal
        '
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.StartProcessBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.ValidateBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.ImportBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.SendResponseBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.EliminarBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.ReportBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.PrintValidationBarButtonItem)
        Me.RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        Me.RibbonPageGroupPrincipal.Text = "Principal"
        '
        'StartProcessBarLargeButtonItem
        '
        Me.StartProcessBarLargeButtonItem.Caption = "Iniciar"
        Me.StartProcessBarLargeButtonItem.Id = 9
        Me.StartProcessBarLargeButtonItem.LargeImageIndex = 25
        Me.StartProcessBarLargeButtonItem.Name = "StartProcessBarLargeButtonItem"
        ToolTipTitleItem7.Text = "Iniciar"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Inicia el proceso de importación ejecutando todos los pasos de forma automática."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Rallenia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem7)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.StartProcessBarLargeButtonItem.SuperTip = SuperToolTip4
        Me.StartProcessBarLargeButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ValidateBarLargeButtonItem
        '
        Me.ValidateBarLargeButtonItem.Caption = "Validar"
        Me.ValidateBarLargeButtonItem.Id = 10
        Me.ValidateBarLargeButtonItem.LargeImageIndex = 21
        Me.ValidateBarLargeButtonItem.Name = "ValidateBarLargeButtonItem"
        ToolTipTitleItem9.Text = "Validar"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Valida los archivos que haya seleccionado para el proceso de validacion."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Rallenia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem9)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.ValidateBarLargeButtonItem.SuperTip = SuperToolTip5
        '
        'ImportBarLargeButtonItem
        '
        Me.ImportBarLargeButtonItem.Caption = "Importar"
        Me.ImportBarLargeButtonItem.Id = 11
        Me.ImportBarLargeButtonItem.LargeImageIndex = 18
        Me.ImportBarLargeButtonItem.Name = "ImportBarLargeButtonItem"
        ToolTipTitleItem11.Text = "Importar"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Ejecuta el proceso de importacion. Se importaran todas aquellas facturas que haya" & _
    "n pasado de forma satisfactoria el proceso de validación."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Rallenia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem11)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.ImportBarLargeButtonItem.SuperTip = SuperToolTip6
        '
        'SendResponseBarLargeButtonItem
        '
        Me.SendResponseBarLargeButtonItem.Caption = "Respuesta"
        Me.SendResponseBarLargeButtonItem.Id = 12
        Me.SendResponseBarLargeButtonItem.LargeImageIndex = 24
        Me.SendResponseBarLargeButtonItem.Name = "SendResponseBarLargeButtonItem"
        ToolTipTitleItem13.Text = "Respuesta"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Enviar la respuesta de los resultados de la importacion a los distribuidores."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Rallenia"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem13)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.SendResponseBarLargeButtonItem.SuperTip = SuperToolTip7
        '
        'EliminarBarLargeButtonItem
        '
        Me.EliminarBarLargeButtonItem.Caption = "Eliminar"
        Me.EliminarBarLargeButtonItem.Enabled = False
        Me.EliminarBarLargeButtonItem.Id = 14
        Me.EliminarBarLargeButtonItem.LargeImageIndex = 26
        Me.EliminarBarLargeButtonItem.Name = "EliminarBarLargeButtonItem"
        ToolTipTitleItem15.Text = "Eliminar"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Herramienta para eliminar todos los XML inválidos."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Rallenia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem15)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.EliminarBarLargeButtonItem.SuperTip = SuperToolTip8
        '
        'ReportBarLargeButtonItem
        '
        Me.ReportBarLargeButtonItem.Caption = "Reporte"
        Me.ReportBarLargeButtonItem.Id = 15
        Me.ReportBarLargeButtonItem.LargeImageIndex = 23
        Me.ReportBarLargeButtonItem.Name = "ReportBarLargeButtonItem"
        ToolTipTitleItem17.Text = "Reporte"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Visualiza en un reporte el resultado del proceso de validacion e importacion de X" & _
    "ML."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Rallenia"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem17)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ReportBarLargeButtonItem.SuperTip = SuperToolTip9
        '
        'PrintValidationBarButtonItem
        '
        Me.PrintValidationBarButtonItem.Caption = "Imprimir Validación"
        Me.PrintValidationBarButtonItem.Id = 16
        Me.PrintValidationBarButtonItem.LargeImageIndex = 7
        Me.PrintValidationBarButtonItem.Name = "PrintValidationBarButtonItem"
        ToolTipTitleItem19.Text = "Imprimir Validación"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = "Muestra una pantalla previa a la impresión de la validación del registro seleccio" & _
    "nado."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "RalleNia"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem19)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem19)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.PrintValidationBarButtonItem.SuperTip = SuperToolTip10
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ProcessedPathButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.ComboBoxEditStatus)
        Me.LayoutControl1.Controls.Add(Me.ImportDirectionComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.SimpleButtonFiltrar)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(236, 259, 250, 350)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(845, 77)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ProcessedPathButtonEdit
        '
        Me.ProcessedPathButtonEdit.Location = New System.Drawing.Point(140, 38)
        Me.ProcessedPathButtonEdit.MenuManager = Me.RibbonControl
        Me.ProcessedPathButtonEdit.Name = "ProcessedPathButtonEdit"
        Me.ProcessedPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProcessedPathButtonEdit.Size = New System.Drawing.Size(693, 20)
        Me.ProcessedPathButtonEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem21.Text = "Directorio de procesados"
        ToolTipItem21.LeftIndent = 6
        ToolTipItem21.Text = "En este campo se muestra la ruta del directorio a donde se moverán los archivos d" & _
    "espues de correr el proceso de importación."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "Rallenia"
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem21)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem21)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.ProcessedPathButtonEdit.SuperTip = SuperToolTip11
        Me.ProcessedPathButtonEdit.TabIndex = 7
        '
        'ComboBoxEditStatus
        '
        Me.ComboBoxEditStatus.Location = New System.Drawing.Point(306, 12)
        Me.ComboBoxEditStatus.MenuManager = Me.RibbonControl
        Me.ComboBoxEditStatus.Name = "ComboBoxEditStatus"
        Me.ComboBoxEditStatus.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEditStatus.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEditStatus.Size = New System.Drawing.Size(94, 20)
        Me.ComboBoxEditStatus.StyleController = Me.LayoutControl1
        Me.ComboBoxEditStatus.TabIndex = 5
        '
        'ImportDirectionComboBoxEdit
        '
        Me.ImportDirectionComboBoxEdit.Location = New System.Drawing.Point(81, 12)
        Me.ImportDirectionComboBoxEdit.MenuManager = Me.RibbonControl
        Me.ImportDirectionComboBoxEdit.Name = "ImportDirectionComboBoxEdit"
        Me.ImportDirectionComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImportDirectionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ImportDirectionComboBoxEdit.Size = New System.Drawing.Size(116, 20)
        Me.ImportDirectionComboBoxEdit.StyleController = Me.LayoutControl1
        Me.ImportDirectionComboBoxEdit.TabIndex = 4
        '
        'SimpleButtonFiltrar
        '
        Me.SimpleButtonFiltrar.Location = New System.Drawing.Point(404, 12)
        Me.SimpleButtonFiltrar.Name = "SimpleButtonFiltrar"
        Me.SimpleButtonFiltrar.Size = New System.Drawing.Size(111, 22)
        Me.SimpleButtonFiltrar.StyleController = Me.LayoutControl1
        Me.SimpleButtonFiltrar.TabIndex = 6
        Me.SimpleButtonFiltrar.Text = "Buscar"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportDirectionLayoutControlItem, Me.LayoutControlItemTipo, Me.LayoutControlItem3, Me.ProcessedLayoutControlItem, Me.SimpleSeparator1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(845, 77)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ImportDirectionLayoutControlItem
        '
        Me.ImportDirectionLayoutControlItem.Control = Me.ImportDirectionComboBoxEdit
        Me.ImportDirectionLayoutControlItem.CustomizationFormText = "Importar en :"
        Me.ImportDirectionLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportDirectionLayoutControlItem.Name = "ImportDirectionLayoutControlItem"
        Me.ImportDirectionLayoutControlItem.Size = New System.Drawing.Size(189, 26)
        Me.ImportDirectionLayoutControlItem.Text = "Importar en :"
        Me.ImportDirectionLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.ImportDirectionLayoutControlItem.TextSize = New System.Drawing.Size(64, 13)
        Me.ImportDirectionLayoutControlItem.TextToControlDistance = 5
        '
        'LayoutControlItemTipo
        '
        Me.LayoutControlItemTipo.Control = Me.ComboBoxEditStatus
        Me.LayoutControlItemTipo.CustomizationFormText = "Estado de Facturas :"
        Me.LayoutControlItemTipo.Location = New System.Drawing.Point(189, 0)
        Me.LayoutControlItemTipo.Name = "LayoutControlItemTipo"
        Me.LayoutControlItemTipo.Size = New System.Drawing.Size(203, 26)
        Me.LayoutControlItemTipo.Text = "Estado de Facturas :"
        Me.LayoutControlItemTipo.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItemTipo.TextSize = New System.Drawing.Size(100, 13)
        Me.LayoutControlItemTipo.TextToControlDistance = 5
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.SimpleButtonFiltrar
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(392, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(115, 26)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'ProcessedLayoutControlItem
        '
        Me.ProcessedLayoutControlItem.Control = Me.ProcessedPathButtonEdit
        Me.ProcessedLayoutControlItem.CustomizationFormText = "LayoutControlItem4"
        Me.ProcessedLayoutControlItem.Location = New System.Drawing.Point(0, 26)
        Me.ProcessedLayoutControlItem.Name = "ProcessedLayoutControlItem"
        Me.ProcessedLayoutControlItem.Size = New System.Drawing.Size(825, 31)
        Me.ProcessedLayoutControlItem.Text = "Directorio de procesados :"
        Me.ProcessedLayoutControlItem.TextSize = New System.Drawing.Size(126, 13)
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(507, 0)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(318, 26)
        Me.SimpleSeparator1.Text = "SimpleSeparator1"
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(359, 229)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(126, 121)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 12
        Me.XtraProgressControl1.Value = 0
        Me.XtraProgressControl1.Visible = False
        '
        'xFEC610013
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(845, 579)
        Me.Controls.Add(Me.XtraProgressControl1)
        Me.Name = "xFEC610013"
        Me.Text = "Importación de facturas XML"
        Me.TransparencyKey = System.Drawing.Color.Red
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        Me.Controls.SetChildIndex(Me.XtraProgressControl1, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ProcessedPathButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEditStatus.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportDirectionComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportDirectionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemTipo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessedLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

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
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
End Class
