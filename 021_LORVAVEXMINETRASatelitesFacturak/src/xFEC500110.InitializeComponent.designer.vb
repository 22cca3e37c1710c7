Partial Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC500110))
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
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.OpcionesRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnNuevo = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnEditar = New DevExpress.XtraBars.BarButtonItem()
        Me.EliminarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintPreviewBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AdjuntarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EnviarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AddendaBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.sbiComplementos = New DevExpress.XtraBars.BarSubItem()
        Me.NotariosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.iComplementoAutosNuevos = New DevExpress.XtraBars.BarButtonItem()
        Me.AutosUsadosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ServiciosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ComExtBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.INEBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PagoTerceroBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LeyendaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.sbiRelacionDocumentos = New DevExpress.XtraBars.BarSubItem()
        Me.NotaCreditoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AnticipoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnCFD = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.searchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.NotasFacturaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportarPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RelacionadosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PagosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmailGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNoControl = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCurrency = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCash = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IDFacturaFijaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PeriodicidadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NotaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl()
        Me.NavBarGroup1 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroupControlContainer1 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControlAvailabeFolios = New DevExpress.XtraEditors.LabelControl()
        Me.btnConsultar = New DevExpress.XtraEditors.SimpleButton()
        Me.chkcmbSerie = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.LabelControlSerie = New DevExpress.XtraEditors.LabelControl()
        Me.cmbOperacionType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControlOperation = New DevExpress.XtraEditors.LabelControl()
        Me.NavBarItem1 = New DevExpress.XtraNavBar.NavBarItem()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavBarControl1.SuspendLayout()
        Me.NavBarGroupControlContainer1.SuspendLayout()
        CType(Me.chkcmbSerie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbOperacionType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnNuevo, Me.bbtnEditar, Me.PrintPreviewBarLargeButtonItem, Me.AddendaBarLargeButtonItem, Me.bbtnCFD, Me.bbtnExcel, Me.PreviewBarButtonItem, Me.searchBarButtonItem, Me.NotariosBarButtonItem, Me.AutosUsadosBarButtonItem, Me.ServiciosBarButtonItem, Me.sbiComplementos, Me.iComplementoAutosNuevos, Me.ComExtBarButtonItem, Me.INEBarButtonItem, Me.PagosBarButtonItem, Me.RelacionadosBarButtonItem, Me.EliminarBarButtonItem, Me.sbiRelacionDocumentos, Me.NotaCreditoBarButtonItem, Me.AnticipoBarButtonItem, Me.BarButtonItem1, Me.PagoTerceroBarButtonItem, Me.LeyendaBarButtonItem, Me.NotasFacturaBarButtonItem, Me.EnviarBarButtonItem, Me.ExportarPDFBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.RibbonControl.MaxItemId = 46
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OpcionesRibbonPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(1244, 171)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.NavBarControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 171)
        Me.ClientPanel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.ClientPanel.Size = New System.Drawing.Size(1244, 512)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "xml_data_1.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "xml_data_2.png")
        '
        'OpcionesRibbonPage
        '
        Me.OpcionesRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupPrincipal, Me.RibbonPageGroup3, Me.RibbonPageGroup2, Me.RibbonPageGroup1})
        Me.OpcionesRibbonPage.Name = "OpcionesRibbonPage"
        Me.OpcionesRibbonPage.Text = "Opciones"
        '
        'RibbonPageGroupPrincipal
        '
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.bbtnNuevo)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.bbtnEditar)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.EliminarBarButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.PrintPreviewBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.AdjuntarBarButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.EnviarBarButtonItem)
        Me.RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        Me.RibbonPageGroupPrincipal.Text = "Principal"
        '
        'bbtnNuevo
        '
        Me.bbtnNuevo.Caption = "Nuevo"
        Me.bbtnNuevo.Id = 7
        Me.bbtnNuevo.ImageOptions.LargeImageIndex = 0
        Me.bbtnNuevo.Name = "bbtnNuevo"
        ToolTipTitleItem1.Text = "Nuevo"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Mediante esta opcion usted podra capturar una nueva prefactura."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Sistemas Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.bbtnNuevo.SuperTip = SuperToolTip1
        '
        'bbtnEditar
        '
        Me.bbtnEditar.Caption = "Editar"
        Me.bbtnEditar.Id = 8
        Me.bbtnEditar.ImageOptions.LargeImageIndex = 1
        Me.bbtnEditar.Name = "bbtnEditar"
        ToolTipTitleItem3.Text = "Editar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Permite editar la factura seleccionada."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Sistemas Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.bbtnEditar.SuperTip = SuperToolTip2
        '
        'EliminarBarButtonItem
        '
        Me.EliminarBarButtonItem.Caption = "Eliminar"
        Me.EliminarBarButtonItem.Id = 32
        Me.EliminarBarButtonItem.ImageOptions.LargeImageIndex = 13
        Me.EliminarBarButtonItem.Name = "EliminarBarButtonItem"
        '
        'PrintPreviewBarLargeButtonItem
        '
        Me.PrintPreviewBarLargeButtonItem.Caption = "Vista Previa"
        Me.PrintPreviewBarLargeButtonItem.Id = 9
        Me.PrintPreviewBarLargeButtonItem.ImageOptions.LargeImageIndex = 5
        Me.PrintPreviewBarLargeButtonItem.Name = "PrintPreviewBarLargeButtonItem"
        ToolTipTitleItem5.Text = "Vista Previa"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Opción para mostrar en pantalla un ejemplo de como quedaría la factura si se est" &
    "a se emite. Algunos datos no aparecerán o salen con la leyenda ""Esto es una pref" &
    "actura""."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Sistemas Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.PrintPreviewBarLargeButtonItem.SuperTip = SuperToolTip3
        '
        'AdjuntarBarButtonItem
        '
        Me.AdjuntarBarButtonItem.Caption = "Adjuntar Pedido"
        Me.AdjuntarBarButtonItem.Id = 43
        Me.AdjuntarBarButtonItem.ImageOptions.Image = My.Resources.Resources.attachment_16x16
        Me.AdjuntarBarButtonItem.ImageOptions.LargeImage = My.Resources.Resources.attachment_32x32
        Me.AdjuntarBarButtonItem.Name = "AdjuntarBarButtonItem"
        Me.AdjuntarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'EnviarBarButtonItem
        '
        Me.EnviarBarButtonItem.Caption = "Enviar"
        Me.EnviarBarButtonItem.Id = 44
        Me.EnviarBarButtonItem.ImageOptions.SvgImage = CType(resources.GetObject("EnviarBarButtonItem.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.EnviarBarButtonItem.Name = "EnviarBarButtonItem"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.AddendaBarLargeButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.sbiComplementos)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.sbiRelacionDocumentos)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Adicionales"
        '
        'AddendaBarLargeButtonItem
        '
        Me.AddendaBarLargeButtonItem.Caption = "Addenda"
        Me.AddendaBarLargeButtonItem.Id = 10
        Me.AddendaBarLargeButtonItem.ImageOptions.LargeImageIndex = 4
        Me.AddendaBarLargeButtonItem.Name = "AddendaBarLargeButtonItem"
        ToolTipTitleItem7.Text = "Addenda"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Edita los datos extras que se utilizaran para generar la addenda de este comprob" &
    "ante."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Sistemas Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.AddendaBarLargeButtonItem.SuperTip = SuperToolTip4
        '
        'sbiComplementos
        '
        Me.sbiComplementos.Caption = "Complemento"
        Me.sbiComplementos.Id = 22
        Me.sbiComplementos.ImageOptions.LargeImageIndex = 11
        Me.sbiComplementos.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.NotariosBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.iComplementoAutosNuevos, False), New DevExpress.XtraBars.LinkPersistInfo(Me.AutosUsadosBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ServiciosBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ComExtBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.INEBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.PagoTerceroBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.LeyendaBarButtonItem)})
        Me.sbiComplementos.Name = "sbiComplementos"
        '
        'NotariosBarButtonItem
        '
        Me.NotariosBarButtonItem.Caption = "Complemento Notarios"
        Me.NotariosBarButtonItem.Id = 16
        Me.NotariosBarButtonItem.ImageOptions.ImageIndex = 4
        Me.NotariosBarButtonItem.ImageOptions.LargeImageIndex = 11
        Me.NotariosBarButtonItem.Name = "NotariosBarButtonItem"
        '
        'iComplementoAutosNuevos
        '
        Me.iComplementoAutosNuevos.Caption = "Complemento Autos Nuevos"
        Me.iComplementoAutosNuevos.Id = 23
        Me.iComplementoAutosNuevos.ImageOptions.ImageIndex = 5
        Me.iComplementoAutosNuevos.Name = "iComplementoAutosNuevos"
        '
        'AutosUsadosBarButtonItem
        '
        Me.AutosUsadosBarButtonItem.Caption = "Complemento Autos Usados"
        Me.AutosUsadosBarButtonItem.Id = 20
        Me.AutosUsadosBarButtonItem.ImageOptions.ImageIndex = 4
        Me.AutosUsadosBarButtonItem.ImageOptions.LargeImageIndex = 11
        Me.AutosUsadosBarButtonItem.Name = "AutosUsadosBarButtonItem"
        '
        'ServiciosBarButtonItem
        '
        Me.ServiciosBarButtonItem.Caption = "Servicios Parciales de Construcción"
        Me.ServiciosBarButtonItem.Id = 21
        Me.ServiciosBarButtonItem.ImageOptions.ImageIndex = 5
        Me.ServiciosBarButtonItem.ImageOptions.LargeImageIndex = 11
        Me.ServiciosBarButtonItem.Name = "ServiciosBarButtonItem"
        '
        'ComExtBarButtonItem
        '
        Me.ComExtBarButtonItem.Caption = "Complemento Comercio Exterior"
        Me.ComExtBarButtonItem.Id = 24
        Me.ComExtBarButtonItem.ImageOptions.ImageIndex = 4
        Me.ComExtBarButtonItem.ImageOptions.LargeImageIndex = 11
        Me.ComExtBarButtonItem.Name = "ComExtBarButtonItem"
        '
        'INEBarButtonItem
        '
        Me.INEBarButtonItem.Caption = "Complemento INE"
        Me.INEBarButtonItem.Id = 25
        Me.INEBarButtonItem.ImageOptions.ImageIndex = 5
        Me.INEBarButtonItem.ImageOptions.LargeImageIndex = 11
        Me.INEBarButtonItem.Name = "INEBarButtonItem"
        '
        'PagoTerceroBarButtonItem
        '
        Me.PagoTerceroBarButtonItem.Caption = "Complemento Pago Tercero"
        Me.PagoTerceroBarButtonItem.Id = 41
        Me.PagoTerceroBarButtonItem.ImageOptions.ImageIndex = 4
        Me.PagoTerceroBarButtonItem.Name = "PagoTerceroBarButtonItem"
        '
        'LeyendaBarButtonItem
        '
        Me.LeyendaBarButtonItem.Caption = "Complemento Leyendas Fiscales"
        Me.LeyendaBarButtonItem.Id = 42
        Me.LeyendaBarButtonItem.ImageOptions.ImageIndex = 5
        Me.LeyendaBarButtonItem.Name = "LeyendaBarButtonItem"
        '
        'sbiRelacionDocumentos
        '
        Me.sbiRelacionDocumentos.Caption = "Relación de Documentos"
        Me.sbiRelacionDocumentos.Id = 37
        Me.sbiRelacionDocumentos.ImageOptions.LargeImageIndex = 12
        Me.sbiRelacionDocumentos.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.NotaCreditoBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.AnticipoBarButtonItem)})
        Me.sbiRelacionDocumentos.Name = "sbiRelacionDocumentos"
        '
        'NotaCreditoBarButtonItem
        '
        Me.NotaCreditoBarButtonItem.Caption = "General"
        Me.NotaCreditoBarButtonItem.Id = 38
        Me.NotaCreditoBarButtonItem.Name = "NotaCreditoBarButtonItem"
        '
        'AnticipoBarButtonItem
        '
        Me.AnticipoBarButtonItem.Caption = "Anticipos"
        Me.AnticipoBarButtonItem.Id = 39
        Me.AnticipoBarButtonItem.Name = "AnticipoBarButtonItem"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Calendarizar Prefactura"
        Me.BarButtonItem1.Id = 40
        Me.BarButtonItem1.ImageOptions.LargeImageIndex = 14
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.BarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.bbtnCFD)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Generar"
        '
        'bbtnCFD
        '
        Me.bbtnCFD.Caption = "Generar Factura Electrónica"
        Me.bbtnCFD.Id = 11
        Me.bbtnCFD.ImageOptions.LargeImageIndex = 2
        Me.bbtnCFD.Name = "bbtnCFD"
        ToolTipTitleItem9.Text = "Generar Factura Electrónica"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Opción para generar la factura electrónica del (los) documento(os) seleccionado(" &
    "s). Para CFDi es necesario estar conectado a Internet."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Sistemas Ejemplo"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.bbtnCFD.SuperTip = SuperToolTip5
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbtnExcel)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.searchBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.NotasFacturaBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExportarPDFBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 13
        Me.PreviewBarButtonItem.ImageOptions.LargeImageIndex = 9
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'bbtnExcel
        '
        Me.bbtnExcel.Caption = "Exportar Excel"
        Me.bbtnExcel.Id = 12
        Me.bbtnExcel.ImageOptions.LargeImageIndex = 8
        Me.bbtnExcel.Name = "bbtnExcel"
        ToolTipTitleItem11.Text = "Exportar"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Exportar a excel la vista actual."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Sistemas Ejemplo"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.bbtnExcel.SuperTip = SuperToolTip6
        '
        'searchBarButtonItem
        '
        Me.searchBarButtonItem.Caption = "Buscar"
        Me.searchBarButtonItem.Id = 15
        Me.searchBarButtonItem.ImageOptions.LargeImageIndex = 10
        Me.searchBarButtonItem.Name = "searchBarButtonItem"
        '
        'NotasFacturaBarButtonItem
        '
        Me.NotasFacturaBarButtonItem.Caption = "Notas de Factura"
        Me.NotasFacturaBarButtonItem.Id = 43
        Me.NotasFacturaBarButtonItem.ImageOptions.Image = CType(resources.GetObject("NotasFacturaBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.NotasFacturaBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("NotasFacturaBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.NotasFacturaBarButtonItem.Name = "NotasFacturaBarButtonItem"
        ToolTipTitleItem13.Text = "Notas de Factura"
        ToolTipItem7.Text = "Agrega una nota relacionada a la factura selecionada."
        ToolTipTitleItem14.Text = "Sistemas Ejemplo"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.NotasFacturaBarButtonItem.SuperTip = SuperToolTip7
        '
        'ExportarPDFBarButtonItem
        '
        Me.ExportarPDFBarButtonItem.Caption = "Exportar PDF"
        Me.ExportarPDFBarButtonItem.Id = 45
        Me.ExportarPDFBarButtonItem.Name = "ExportarPDFBarButtonItem"
        '
        'RelacionadosBarButtonItem
        '
        Me.RelacionadosBarButtonItem.Caption = "Relacionar Documentos"
        Me.RelacionadosBarButtonItem.Id = 31
        Me.RelacionadosBarButtonItem.ImageOptions.LargeImageIndex = 12
        Me.RelacionadosBarButtonItem.Name = "RelacionadosBarButtonItem"
        '
        'PagosBarButtonItem
        '
        Me.PagosBarButtonItem.Caption = "Complemento Pagos"
        Me.PagosBarButtonItem.Id = 30
        Me.PagosBarButtonItem.ImageOptions.ImageIndex = 4
        Me.PagosBarButtonItem.Name = "PagosBarButtonItem"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "DocumentsAdd_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Edit 2_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Barcode Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Table Row Add Before.png")
        Me.LargeImage.Images.SetKeyName(5, "Documents Search.png")
        Me.LargeImage.Images.SetKeyName(6, "exit_32_hot.png")
        Me.LargeImage.Images.SetKeyName(7, "Help.png")
        Me.LargeImage.Images.SetKeyName(8, "Excel.png")
        Me.LargeImage.Images.SetKeyName(9, "Printer.png")
        Me.LargeImage.Images.SetKeyName(10, "Search.png")
        Me.LargeImage.Images.SetKeyName(11, "Order.png")
        Me.LargeImage.Images.SetKeyName(12, "Document 2 Attach.png")
        Me.LargeImage.Images.SetKeyName(13, "Symbol Delete.png")
        Me.LargeImage.Images.SetKeyName(14, "image.png")
        '
        'DefaultLookAndFeel1
        '
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridControl1.Location = New System.Drawing.Point(279, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(965, 512)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.EmailGridColumn, Me.SerieGridColumn, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumnUsuario, Me.GridColumnNoControl, Me.GridColumnCurrency, Me.GridColumnCash, Me.IDFacturaFijaGridColumn, Me.PeriodicidadGridColumn, Me.NotaGridColumn})
        Me.GridView1.DetailHeight = 431
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "NUM_DOC"
        Me.IdGridColumn.MinWidth = 23
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.AllowEdit = False
        Me.IdGridColumn.OptionsColumn.AllowFocus = False
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "NUM_DOC", "{0}")})
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 1
        Me.IdGridColumn.Width = 87
        '
        'EmailGridColumn
        '
        Me.EmailGridColumn.Caption = "Email"
        Me.EmailGridColumn.FieldName = "Email"
        Me.EmailGridColumn.MinWidth = 25
        Me.EmailGridColumn.Name = "EmailGridColumn"
        Me.EmailGridColumn.Visible = True
        Me.EmailGridColumn.VisibleIndex = 0
        Me.EmailGridColumn.Width = 94
        '
        'SerieGridColumn
        '
        Me.SerieGridColumn.Caption = "Serie"
        Me.SerieGridColumn.FieldName = "Serie"
        Me.SerieGridColumn.MinWidth = 23
        Me.SerieGridColumn.Name = "SerieGridColumn"
        Me.SerieGridColumn.OptionsColumn.AllowEdit = False
        Me.SerieGridColumn.OptionsColumn.AllowFocus = False
        Me.SerieGridColumn.OptionsColumn.ReadOnly = True
        Me.SerieGridColumn.Visible = True
        Me.SerieGridColumn.VisibleIndex = 2
        Me.SerieGridColumn.Width = 87
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "F. Elaboración"
        Me.GridColumn3.FieldName = "FHA_ALTA"
        Me.GridColumn3.MinWidth = 23
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.OptionsColumn.AllowFocus = False
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 3
        Me.GridColumn3.Width = 87
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "R.F.C."
        Me.GridColumn4.FieldName = "RFC"
        Me.GridColumn4.MinWidth = 23
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.OptionsColumn.AllowFocus = False
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 4
        Me.GridColumn4.Width = 87
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Razón Social"
        Me.GridColumn5.FieldName = "RazonSocial"
        Me.GridColumn5.MinWidth = 23
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.OptionsColumn.AllowFocus = False
        Me.GridColumn5.OptionsColumn.ReadOnly = True
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 5
        Me.GridColumn5.Width = 87
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Ciudad"
        Me.GridColumn6.FieldName = "Municipio"
        Me.GridColumn6.MinWidth = 23
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.OptionsColumn.AllowFocus = False
        Me.GridColumn6.OptionsColumn.ReadOnly = True
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 6
        Me.GridColumn6.Width = 87
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Estado"
        Me.GridColumn7.FieldName = "Estado"
        Me.GridColumn7.MinWidth = 23
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.OptionsColumn.AllowFocus = False
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 7
        Me.GridColumn7.Width = 87
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "Lugar de Expedición"
        Me.GridColumn8.FieldName = "ExpedidoEn"
        Me.GridColumn8.MinWidth = 23
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        Me.GridColumn8.OptionsColumn.AllowFocus = False
        Me.GridColumn8.OptionsColumn.ReadOnly = True
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 8
        Me.GridColumn8.Width = 87
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "SubTotal"
        Me.GridColumn9.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumn9.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn9.FieldName = "TOT_Importe"
        Me.GridColumn9.MinWidth = 23
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.AllowEdit = False
        Me.GridColumn9.OptionsColumn.AllowFocus = False
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOT_Importe", "{0:c2}")})
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 9
        Me.GridColumn9.Width = 87
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "I.V.A."
        Me.GridColumn10.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumn10.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn10.FieldName = "IVACalculado"
        Me.GridColumn10.MinWidth = 23
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.OptionsColumn.AllowEdit = False
        Me.GridColumn10.OptionsColumn.AllowFocus = False
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVACalculado", "{0:c2}")})
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 10
        Me.GridColumn10.Width = 87
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Total"
        Me.GridColumn11.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumn11.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn11.FieldName = "TotalaPagar"
        Me.GridColumn11.MinWidth = 23
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.OptionsColumn.AllowFocus = False
        Me.GridColumn11.OptionsColumn.ReadOnly = True
        Me.GridColumn11.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalaPagar", "{0:c2}")})
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 11
        Me.GridColumn11.Width = 87
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.MinWidth = 23
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
        Me.GridColumnUsuario.OptionsColumn.AllowFocus = False
        Me.GridColumnUsuario.OptionsColumn.ReadOnly = True
        Me.GridColumnUsuario.Width = 87
        '
        'GridColumnNoControl
        '
        Me.GridColumnNoControl.Caption = "No. Control"
        Me.GridColumnNoControl.FieldName = "NoControl"
        Me.GridColumnNoControl.MinWidth = 23
        Me.GridColumnNoControl.Name = "GridColumnNoControl"
        Me.GridColumnNoControl.OptionsColumn.AllowEdit = False
        Me.GridColumnNoControl.OptionsColumn.AllowFocus = False
        Me.GridColumnNoControl.OptionsColumn.ReadOnly = True
        Me.GridColumnNoControl.Width = 87
        '
        'GridColumnCurrency
        '
        Me.GridColumnCurrency.Caption = "Moneda"
        Me.GridColumnCurrency.FieldName = "Moneda"
        Me.GridColumnCurrency.MinWidth = 23
        Me.GridColumnCurrency.Name = "GridColumnCurrency"
        Me.GridColumnCurrency.OptionsColumn.AllowEdit = False
        Me.GridColumnCurrency.OptionsColumn.ReadOnly = True
        Me.GridColumnCurrency.Width = 87
        '
        'GridColumnCash
        '
        Me.GridColumnCash.Caption = "Tipo de Cambio"
        Me.GridColumnCash.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnCash.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnCash.FieldName = "Paridad"
        Me.GridColumnCash.MinWidth = 23
        Me.GridColumnCash.Name = "GridColumnCash"
        Me.GridColumnCash.OptionsColumn.AllowEdit = False
        Me.GridColumnCash.OptionsColumn.ReadOnly = True
        Me.GridColumnCash.Width = 87
        '
        'IDFacturaFijaGridColumn
        '
        Me.IDFacturaFijaGridColumn.Caption = "IDFacturaFija"
        Me.IDFacturaFijaGridColumn.FieldName = "IDFacturaFija"
        Me.IDFacturaFijaGridColumn.MinWidth = 23
        Me.IDFacturaFijaGridColumn.Name = "IDFacturaFijaGridColumn"
        Me.IDFacturaFijaGridColumn.OptionsColumn.AllowEdit = False
        Me.IDFacturaFijaGridColumn.OptionsColumn.ReadOnly = True
        Me.IDFacturaFijaGridColumn.Visible = True
        Me.IDFacturaFijaGridColumn.VisibleIndex = 12
        Me.IDFacturaFijaGridColumn.Width = 87
        '
        'PeriodicidadGridColumn
        '
        Me.PeriodicidadGridColumn.Caption = "Periodicidad"
        Me.PeriodicidadGridColumn.FieldName = "Periodicidad"
        Me.PeriodicidadGridColumn.MinWidth = 23
        Me.PeriodicidadGridColumn.Name = "PeriodicidadGridColumn"
        Me.PeriodicidadGridColumn.OptionsColumn.AllowEdit = False
        Me.PeriodicidadGridColumn.OptionsColumn.ReadOnly = True
        Me.PeriodicidadGridColumn.Visible = True
        Me.PeriodicidadGridColumn.VisibleIndex = 13
        Me.PeriodicidadGridColumn.Width = 87
        '
        'NotaGridColumn
        '
        Me.NotaGridColumn.Caption = "Nota"
        Me.NotaGridColumn.FieldName = "NOTA"
        Me.NotaGridColumn.MinWidth = 23
        Me.NotaGridColumn.Name = "NotaGridColumn"
        Me.NotaGridColumn.OptionsColumn.AllowEdit = False
        Me.NotaGridColumn.OptionsColumn.ReadOnly = True
        Me.NotaGridColumn.Visible = True
        Me.NotaGridColumn.VisibleIndex = 14
        Me.NotaGridColumn.Width = 87
        '
        'NavBarControl1
        '
        Me.NavBarControl1.ActiveGroup = Me.NavBarGroup1
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer1)
        Me.NavBarControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NavBarGroup1})
        Me.NavBarControl1.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.NavBarItem1})
        Me.NavBarControl1.Location = New System.Drawing.Point(0, 0)
        Me.NavBarControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = 279
        Me.NavBarControl1.Size = New System.Drawing.Size(279, 512)
        Me.NavBarControl1.TabIndex = 1
        Me.NavBarControl1.Text = "NavBarControl1"
        Me.NavBarControl1.Visible = False
        '
        'NavBarGroup1
        '
        Me.NavBarGroup1.Caption = "Busqueda/Filtro"
        Me.NavBarGroup1.ControlContainer = Me.NavBarGroupControlContainer1
        Me.NavBarGroup1.Expanded = True
        Me.NavBarGroup1.GroupClientHeight = 172
        Me.NavBarGroup1.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.NavBarGroup1.Name = "NavBarGroup1"
        '
        'NavBarGroupControlContainer1
        '
        Me.NavBarGroupControlContainer1.Controls.Add(Me.LabelControl1)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.LabelControlAvailabeFolios)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.btnConsultar)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.chkcmbSerie)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.LabelControlSerie)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.cmbOperacionType)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.LabelControlOperation)
        Me.NavBarGroupControlContainer1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NavBarGroupControlContainer1.Name = "NavBarGroupControlContainer1"
        Me.NavBarGroupControlContainer1.Size = New System.Drawing.Size(279, 172)
        Me.NavBarGroupControlContainer1.TabIndex = 0
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.BackColor = System.Drawing.Color.White
        Me.LabelControl1.Appearance.Options.UseBackColor = True
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.LabelControl1.Location = New System.Drawing.Point(125, 108)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(128, 27)
        Me.LabelControl1.TabIndex = 6
        '
        'LabelControlAvailabeFolios
        '
        Me.LabelControlAvailabeFolios.Location = New System.Drawing.Point(13, 113)
        Me.LabelControlAvailabeFolios.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControlAvailabeFolios.Name = "LabelControlAvailabeFolios"
        Me.LabelControlAvailabeFolios.Size = New System.Drawing.Size(110, 16)
        Me.LabelControlAvailabeFolios.TabIndex = 5
        Me.LabelControlAvailabeFolios.Text = "Folios Disponibles :"
        '
        'btnConsultar
        '
        Me.btnConsultar.Location = New System.Drawing.Point(86, 66)
        Me.btnConsultar.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnConsultar.Name = "btnConsultar"
        Me.btnConsultar.Size = New System.Drawing.Size(167, 28)
        Me.btnConsultar.TabIndex = 4
        Me.btnConsultar.Text = "Consultar"
        '
        'chkcmbSerie
        '
        Me.chkcmbSerie.Location = New System.Drawing.Point(86, 33)
        Me.chkcmbSerie.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkcmbSerie.MenuManager = Me.RibbonControl
        Me.chkcmbSerie.Name = "chkcmbSerie"
        Me.chkcmbSerie.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.chkcmbSerie.Size = New System.Drawing.Size(167, 22)
        Me.chkcmbSerie.TabIndex = 3
        '
        'LabelControlSerie
        '
        Me.LabelControlSerie.Location = New System.Drawing.Point(13, 37)
        Me.LabelControlSerie.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControlSerie.Name = "LabelControlSerie"
        Me.LabelControlSerie.Size = New System.Drawing.Size(39, 16)
        Me.LabelControlSerie.TabIndex = 2
        Me.LabelControlSerie.Text = "Serie :"
        '
        'cmbOperacionType
        '
        Me.cmbOperacionType.Location = New System.Drawing.Point(86, 5)
        Me.cmbOperacionType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmbOperacionType.MenuManager = Me.RibbonControl
        Me.cmbOperacionType.Name = "cmbOperacionType"
        Me.cmbOperacionType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbOperacionType.Size = New System.Drawing.Size(167, 22)
        Me.cmbOperacionType.TabIndex = 1
        '
        'LabelControlOperation
        '
        Me.LabelControlOperation.Location = New System.Drawing.Point(13, 9)
        Me.LabelControlOperation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControlOperation.Name = "LabelControlOperation"
        Me.LabelControlOperation.Size = New System.Drawing.Size(67, 16)
        Me.LabelControlOperation.TabIndex = 0
        Me.LabelControlOperation.Text = "Operación :"
        '
        'NavBarItem1
        '
        Me.NavBarItem1.Caption = "NavBarItem1"
        Me.NavBarItem1.Name = "NavBarItem1"
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(369, 153)
        Me.XtraProgressControl1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(175, 185)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 3
        Me.XtraProgressControl1.Value = 0
        Me.XtraProgressControl1.Visible = False
        '
        'SplashScreenManager1
        '
        '
        'xFEC500110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1244, 713)
        Me.DescripcionFormulario = "Formulario que permite ver las prefacturas antes de ser timbradas"
        Me.FechaCreacionFormulario = New Date(2010, 2, 2, 0, 0, 0, 0)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC500110.IconOptions.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.Name = "xFEC500110"
        Me.ProgramadorAutor = "Ing. Carlos Ruiz Medina"
        Me.Text = "Facturas pendientes por emitir"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavBarControl1.ResumeLayout(False)
        Me.NavBarGroupControlContainer1.ResumeLayout(False)
        Me.NavBarGroupControlContainer1.PerformLayout()
        CType(Me.chkcmbSerie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbOperacionType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
