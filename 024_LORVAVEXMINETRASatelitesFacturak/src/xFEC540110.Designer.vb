<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC540110
    Inherits DevExpress.XtraEditors.XtraForm

    'Form invalida a Dispose para limpiar la lista de componentes.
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
        Dim SuperToolTip27 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem27 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip28 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem28 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip29 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem29 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip30 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem33 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem30 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem34 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip31 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem35 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem31 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem36 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip32 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem37 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem32 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem38 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip33 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem39 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem33 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem40 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip34 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem41 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem34 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem42 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip35 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem43 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem35 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC540110))
        Me.components = New System.ComponentModel.Container()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.bbtnVistaPrevia = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnEnviar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.CopyOperationBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnCancelarFactura = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnCfdXml = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.AddendaBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnExportarExcel = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ExportarXMLBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnPagarFactura = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.BarStaticItem3 = New DevExpress.XtraBars.BarStaticItem()
        Me.sbpVersion = New DevExpress.XtraBars.BarStaticItem()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.benumAnio = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.BarStaticItem2 = New DevExpress.XtraBars.BarStaticItem()
        Me.becmbMes = New DevExpress.XtraBars.BarEditItem()
        Me.cmbMes = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.bbtnConsultar = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.SmallImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.bbtnSave = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnLoad = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.pnlHeader = New DevExpress.XtraEditors.PanelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.srcInformeInfoBindingSource = New System.Windows.Forms.BindingSource()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEmail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnPagado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUsuario = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbMes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2, Me.Bar3, Me.Bar1})
        Me.BarManager1.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Main", New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7"))})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.SmallImage
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnVistaPrevia, Me.bbtnEnviar, Me.bbtnCancelarFactura, Me.bbtnExportarExcel, Me.BarStaticItem1, Me.benumAnio, Me.BarStaticItem2, Me.becmbMes, Me.bbtnConsultar, Me.BarStaticItem3, Me.sbpVersion, Me.bbtnSave, Me.bbtnLoad, Me.bbtnCfdXml, Me.CopyOperationBarLargeButtonItem, Me.AddendaBarLargeButtonItem, Me.ExportarXMLBarLargeButtonItem, Me.bbtnPagarFactura, Me.BarButtonItem1})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 20
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemSpinEdit1, Me.cmbMes})
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnVistaPrevia), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnEnviar), New DevExpress.XtraBars.LinkPersistInfo(Me.CopyOperationBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnCancelarFactura), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnCfdXml), New DevExpress.XtraBars.LinkPersistInfo(Me.AddendaBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnExportarExcel, True), New DevExpress.XtraBars.LinkPersistInfo(Me.ExportarXMLBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnPagarFactura, True)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'bbtnVistaPrevia
        '
        Me.bbtnVistaPrevia.Caption = "Visualizar"
        Me.bbtnVistaPrevia.CategoryGuid = New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7")
        Me.bbtnVistaPrevia.Id = 0
        Me.bbtnVistaPrevia.LargeImageIndex = 0
        Me.bbtnVistaPrevia.Name = "bbtnVistaPrevia"
        ToolTipTitleItem27.Text = "Visualizar."
        ToolTipItem27.LeftIndent = 6
        ToolTipItem27.Text = "Vista previa del Comprobante seleccionado."
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = "EvmeVan."
        SuperToolTip27.Items.Add(ToolTipTitleItem27)
        SuperToolTip27.Items.Add(ToolTipItem27)
        SuperToolTip27.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip27.Items.Add(ToolTipTitleItem28)
        Me.bbtnVistaPrevia.SuperTip = SuperToolTip27
        '
        'bbtnEnviar
        '
        Me.bbtnEnviar.Caption = "ReEnviar Correo"
        Me.bbtnEnviar.CategoryGuid = New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7")
        Me.bbtnEnviar.Id = 1
        Me.bbtnEnviar.LargeImageIndex = 2
        Me.bbtnEnviar.Name = "bbtnEnviar"
        ToolTipTitleItem29.Text = "ReEnviar Correo."
        ToolTipItem28.LeftIndent = 6
        ToolTipItem28.Text = "Selecciona el Comprobante que se desea ReEnviar."
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = "EvmeVan."
        SuperToolTip28.Items.Add(ToolTipTitleItem29)
        SuperToolTip28.Items.Add(ToolTipItem28)
        SuperToolTip28.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip28.Items.Add(ToolTipTitleItem30)
        Me.bbtnEnviar.SuperTip = SuperToolTip28
        '
        'CopyOperationBarLargeButtonItem
        '
        Me.CopyOperationBarLargeButtonItem.Caption = "Copiar"
        Me.CopyOperationBarLargeButtonItem.Id = 15
        Me.CopyOperationBarLargeButtonItem.LargeImageIndex = 7
        Me.CopyOperationBarLargeButtonItem.Name = "CopyOperationBarLargeButtonItem"
        ToolTipTitleItem31.Text = "Copiar Prefactura."
        ToolTipItem29.LeftIndent = 6
        ToolTipItem29.Text = "Selecciona el/los Comprobantes que se desean copiar, para generar una prefactura " & _
    "con los mismos datos."
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = "EvmeVan."
        SuperToolTip29.Items.Add(ToolTipTitleItem31)
        SuperToolTip29.Items.Add(ToolTipItem29)
        SuperToolTip29.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip29.Items.Add(ToolTipTitleItem32)
        Me.CopyOperationBarLargeButtonItem.SuperTip = SuperToolTip29
        '
        'bbtnCancelarFactura
        '
        Me.bbtnCancelarFactura.Caption = "Cancelar"
        Me.bbtnCancelarFactura.CategoryGuid = New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7")
        Me.bbtnCancelarFactura.Id = 2
        Me.bbtnCancelarFactura.LargeImageIndex = 1
        Me.bbtnCancelarFactura.Name = "bbtnCancelarFactura"
        ToolTipTitleItem33.Text = "Cancelar Factura."
        ToolTipItem30.LeftIndent = 6
        ToolTipItem30.Text = "Cancelar los Comprobantes seleccionados."
        ToolTipTitleItem34.LeftIndent = 6
        ToolTipTitleItem34.Text = "EvmeVan."
        SuperToolTip30.Items.Add(ToolTipTitleItem33)
        SuperToolTip30.Items.Add(ToolTipItem30)
        SuperToolTip30.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip30.Items.Add(ToolTipTitleItem34)
        Me.bbtnCancelarFactura.SuperTip = SuperToolTip30
        '
        'bbtnCfdXml
        '
        Me.bbtnCfdXml.Caption = "Visor XML"
        Me.bbtnCfdXml.Id = 14
        Me.bbtnCfdXml.LargeImageIndex = 6
        Me.bbtnCfdXml.Name = "bbtnCfdXml"
        ToolTipTitleItem35.Text = "Visor XML."
        ToolTipItem31.LeftIndent = 6
        ToolTipItem31.Text = "Visualiza el XML del Comprobante seleccionado."
        ToolTipTitleItem36.LeftIndent = 6
        ToolTipTitleItem36.Text = "EvmeVan."
        SuperToolTip31.Items.Add(ToolTipTitleItem35)
        SuperToolTip31.Items.Add(ToolTipItem31)
        SuperToolTip31.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip31.Items.Add(ToolTipTitleItem36)
        Me.bbtnCfdXml.SuperTip = SuperToolTip31
        '
        'AddendaBarLargeButtonItem
        '
        Me.AddendaBarLargeButtonItem.Caption = "Addenda"
        Me.AddendaBarLargeButtonItem.Id = 16
        Me.AddendaBarLargeButtonItem.LargeImageIndex = 8
        Me.AddendaBarLargeButtonItem.Name = "AddendaBarLargeButtonItem"
        ToolTipTitleItem37.Text = "Addenda"
        ToolTipItem32.LeftIndent = 6
        ToolTipItem32.Text = "Selecciona el Comprobante del cual desea editar la addenda."
        ToolTipTitleItem38.LeftIndent = 6
        ToolTipTitleItem38.Text = "RalleNia"
        SuperToolTip32.Items.Add(ToolTipTitleItem37)
        SuperToolTip32.Items.Add(ToolTipItem32)
        SuperToolTip32.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip32.Items.Add(ToolTipTitleItem38)
        Me.AddendaBarLargeButtonItem.SuperTip = SuperToolTip32
        '
        'bbtnExportarExcel
        '
        Me.bbtnExportarExcel.Caption = "Exportar Excel"
        Me.bbtnExportarExcel.CategoryGuid = New System.Guid("cebe8de5-542c-44f0-b147-553b646fa9e7")
        Me.bbtnExportarExcel.Id = 3
        Me.bbtnExportarExcel.LargeImageIndex = 3
        Me.bbtnExportarExcel.Name = "bbtnExportarExcel"
        ToolTipTitleItem39.Text = "Exportar Excel."
        ToolTipItem33.LeftIndent = 6
        ToolTipItem33.Text = "Exporta a Excel el/los Comprobantes seleccionados."
        ToolTipTitleItem40.LeftIndent = 6
        ToolTipTitleItem40.Text = "EvmeVan."
        SuperToolTip33.Items.Add(ToolTipTitleItem39)
        SuperToolTip33.Items.Add(ToolTipItem33)
        SuperToolTip33.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip33.Items.Add(ToolTipTitleItem40)
        Me.bbtnExportarExcel.SuperTip = SuperToolTip33
        '
        'ExportarXMLBarLargeButtonItem
        '
        Me.ExportarXMLBarLargeButtonItem.Caption = "Exportar XML"
        Me.ExportarXMLBarLargeButtonItem.Id = 17
        Me.ExportarXMLBarLargeButtonItem.LargeImageIndex = 9
        Me.ExportarXMLBarLargeButtonItem.Name = "ExportarXMLBarLargeButtonItem"
        ToolTipTitleItem41.Text = "Exportar XML."
        ToolTipItem34.LeftIndent = 6
        ToolTipItem34.Text = "Exporta el XML de el/los Comprobantes seleccionados, a la ruta deseada."
        ToolTipTitleItem42.LeftIndent = 6
        ToolTipTitleItem42.Text = "EvmeVan."
        SuperToolTip34.Items.Add(ToolTipTitleItem41)
        SuperToolTip34.Items.Add(ToolTipItem34)
        SuperToolTip34.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip34.Items.Add(ToolTipTitleItem42)
        Me.ExportarXMLBarLargeButtonItem.SuperTip = SuperToolTip34
        '
        'bbtnPagarFactura
        '
        Me.bbtnPagarFactura.Caption = "Pagar Factura"
        Me.bbtnPagarFactura.Id = 18
        Me.bbtnPagarFactura.LargeImageIndex = 4
        Me.bbtnPagarFactura.Name = "bbtnPagarFactura"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem3), New DevExpress.XtraBars.LinkPersistInfo(Me.sbpVersion)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'BarStaticItem3
        '
        Me.BarStaticItem3.Caption = "xFEC54_0110"
        Me.BarStaticItem3.Id = 10
        Me.BarStaticItem3.Name = "BarStaticItem3"
        Me.BarStaticItem3.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'sbpVersion
        '
        Me.sbpVersion.Caption = "v2.0.0"
        Me.sbpVersion.Id = 11
        Me.sbpVersion.Name = "sbpVersion"
        Me.sbpVersion.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'Bar1
        '
        Me.Bar1.BarName = "Filtro"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 1
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem1), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.benumAnio, "", False, True, True, 69), New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem2), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.becmbMes, "", False, True, True, 118), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnConsultar), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.AllowRename = True
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Filtro"
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "Año:"
        Me.BarStaticItem1.Id = 5
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'benumAnio
        '
        Me.benumAnio.Caption = "anio"
        Me.benumAnio.Edit = Me.RepositoryItemSpinEdit1
        Me.benumAnio.Id = 6
        Me.benumAnio.Name = "benumAnio"
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemSpinEdit1.DisplayFormat.FormatString = "####"
        Me.RepositoryItemSpinEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemSpinEdit1.EditFormat.FormatString = "####"
        Me.RepositoryItemSpinEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemSpinEdit1.IsFloatValue = False
        Me.RepositoryItemSpinEdit1.Mask.EditMask = "####"
        Me.RepositoryItemSpinEdit1.MaxLength = 4
        Me.RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {2050, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.MinValue = New Decimal(New Integer() {2008, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'BarStaticItem2
        '
        Me.BarStaticItem2.Caption = "Mes:"
        Me.BarStaticItem2.Id = 7
        Me.BarStaticItem2.Name = "BarStaticItem2"
        Me.BarStaticItem2.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'becmbMes
        '
        Me.becmbMes.Caption = "mes"
        Me.becmbMes.Edit = Me.cmbMes
        Me.becmbMes.Id = 8
        Me.becmbMes.Name = "becmbMes"
        '
        'cmbMes
        '
        Me.cmbMes.AutoHeight = False
        Me.cmbMes.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbMes.DropDownRows = 12
        Me.cmbMes.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.cmbMes.Name = "cmbMes"
        Me.cmbMes.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'bbtnConsultar
        '
        Me.bbtnConsultar.Caption = "Consultar"
        Me.bbtnConsultar.Id = 9
        Me.bbtnConsultar.ImageIndex = 0
        Me.bbtnConsultar.Name = "bbtnConsultar"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Filtro"
        Me.BarButtonItem1.Id = 19
        Me.BarButtonItem1.ImageIndex = 1
        Me.BarButtonItem1.Name = "BarButtonItem1"
        ToolTipTitleItem43.Text = "Filtro"
        ToolTipItem35.LeftIndent = 6
        ToolTipItem35.Text = "Activa/Desactiva el auto-filtrado"
        SuperToolTip35.Items.Add(ToolTipTitleItem43)
        SuperToolTip35.Items.Add(ToolTipItem35)
        Me.BarButtonItem1.SuperTip = SuperToolTip35
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(698, 150)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 435)
        Me.barDockControlBottom.Size = New System.Drawing.Size(698, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 150)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 285)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(698, 150)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 285)
        '
        'SmallImage
        '
        Me.SmallImage.ImageStream = CType(resources.GetObject("SmallImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImage.Images.SetKeyName(0, "Symbol Search_16x16.png")
        Me.SmallImage.Images.SetKeyName(1, "FilterStart_16x16.png")
        '
        'bbtnSave
        '
        Me.bbtnSave.Caption = "Save"
        Me.bbtnSave.Id = 12
        Me.bbtnSave.LargeImageIndex = 4
        Me.bbtnSave.Name = "bbtnSave"
        Me.bbtnSave.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'bbtnLoad
        '
        Me.bbtnLoad.Caption = "Load"
        Me.bbtnLoad.Id = 13
        Me.bbtnLoad.LargeImageIndex = 5
        Me.bbtnLoad.Name = "bbtnLoad"
        Me.bbtnLoad.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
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
        '
        'pnlHeader
        '
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 150)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(698, 31)
        Me.pnlHeader.TabIndex = 4
        Me.pnlHeader.Visible = False
        '
        'GridControl1
        '
        Me.GridControl1.DataSource = Me.srcInformeInfoBindingSource
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 181)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.BarManager1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(698, 254)
        Me.GridControl1.TabIndex = 5
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'srcInformeInfoBindingSource
        '
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnEmail, Me.GridColumnSerie, Me.GridColumnFolio, Me.GridColumnFecha, Me.GridColumnRfc, Me.GridColumnRazonSocial, Me.GridColumnSubtotal, Me.GridColumnIva, Me.GridColumnTotal, Me.GridColumnCancelado, Me.GridColumnPagado, Me.GridColumnUsuario})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "Arrastre la columna por la que desea agrupar."
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IVA", Me.GridColumnIva, "")})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        '
        'GridColumnEmail
        '
        Me.GridColumnEmail.Caption = "Email"
        Me.GridColumnEmail.FieldName = "Email"
        Me.GridColumnEmail.Name = "GridColumnEmail"
        Me.GridColumnEmail.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Email", "{0}")})
        Me.GridColumnEmail.Visible = True
        Me.GridColumnEmail.VisibleIndex = 0
        '
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "FolioSeries"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        '
        'GridColumnFolio
        '
        Me.GridColumnFolio.Caption = "Folio"
        Me.GridColumnFolio.FieldName = "FolioNumber"
        Me.GridColumnFolio.Name = "GridColumnFolio"
        Me.GridColumnFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFolio.Visible = True
        Me.GridColumnFolio.VisibleIndex = 2
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "F. Facturacion"
        Me.GridColumnFecha.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "InvoiceDate"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 3
        '
        'GridColumnRfc
        '
        Me.GridColumnRfc.Caption = "RFC"
        Me.GridColumnRfc.FieldName = "ReceptorRFC"
        Me.GridColumnRfc.Name = "GridColumnRfc"
        Me.GridColumnRfc.OptionsColumn.AllowEdit = False
        Me.GridColumnRfc.OptionsColumn.ReadOnly = True
        Me.GridColumnRfc.Visible = True
        Me.GridColumnRfc.VisibleIndex = 4
        '
        'GridColumnRazonSocial
        '
        Me.GridColumnRazonSocial.Caption = "Razon Social"
        Me.GridColumnRazonSocial.FieldName = "ReceptorName"
        Me.GridColumnRazonSocial.Name = "GridColumnRazonSocial"
        Me.GridColumnRazonSocial.OptionsColumn.AllowEdit = False
        Me.GridColumnRazonSocial.OptionsColumn.ReadOnly = True
        Me.GridColumnRazonSocial.Visible = True
        Me.GridColumnRazonSocial.VisibleIndex = 5
        '
        'GridColumnSubtotal
        '
        Me.GridColumnSubtotal.Caption = "Subtotal"
        Me.GridColumnSubtotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSubtotal.FieldName = "SubTotal"
        Me.GridColumnSubtotal.Name = "GridColumnSubtotal"
        Me.GridColumnSubtotal.OptionsColumn.AllowEdit = False
        Me.GridColumnSubtotal.OptionsColumn.ReadOnly = True
        Me.GridColumnSubtotal.Visible = True
        Me.GridColumnSubtotal.VisibleIndex = 6
        '
        'GridColumnIva
        '
        Me.GridColumnIva.Caption = "IVA"
        Me.GridColumnIva.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnIva.FieldName = "IVA"
        Me.GridColumnIva.Name = "GridColumnIva"
        Me.GridColumnIva.OptionsColumn.AllowEdit = False
        Me.GridColumnIva.OptionsColumn.ReadOnly = True
        Me.GridColumnIva.Visible = True
        Me.GridColumnIva.VisibleIndex = 7
        '
        'GridColumnTotal
        '
        Me.GridColumnTotal.Caption = "Total"
        Me.GridColumnTotal.DisplayFormat.FormatString = "{0:c2}"
        Me.GridColumnTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnTotal.FieldName = "Total"
        Me.GridColumnTotal.Name = "GridColumnTotal"
        Me.GridColumnTotal.OptionsColumn.AllowEdit = False
        Me.GridColumnTotal.OptionsColumn.ReadOnly = True
        Me.GridColumnTotal.Visible = True
        Me.GridColumnTotal.VisibleIndex = 8
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.FieldName = "isCancelled"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.OptionsColumn.ReadOnly = True
        Me.GridColumnCancelado.Visible = True
        Me.GridColumnCancelado.VisibleIndex = 9
        '
        'GridColumnPagado
        '
        Me.GridColumnPagado.Caption = "Pagada"
        Me.GridColumnPagado.FieldName = "isPaid"
        Me.GridColumnPagado.Name = "GridColumnPagado"
        Me.GridColumnPagado.OptionsColumn.AllowEdit = False
        Me.GridColumnPagado.OptionsColumn.ReadOnly = True
        Me.GridColumnPagado.Visible = True
        Me.GridColumnPagado.VisibleIndex = 10
        '
        'GridColumnUsuario
        '
        Me.GridColumnUsuario.Caption = "Usuario"
        Me.GridColumnUsuario.FieldName = "USUARIO"
        Me.GridColumnUsuario.Name = "GridColumnUsuario"
        Me.GridColumnUsuario.OptionsColumn.AllowEdit = False
        Me.GridColumnUsuario.OptionsColumn.ReadOnly = True
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(313, 162)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 6
        Me.XtraProgressControl1.Value = 0
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC540110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 464)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.XtraProgressControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "xFEC540110"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturas Emitidas"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbMes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.srcInformeInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents bbtnVistaPrevia As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnEnviar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnCancelarFactura As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnExportarExcel As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents benumAnio As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents BarStaticItem2 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents becmbMes As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbMes As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents bbtnConsultar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SmallImage As DevExpress.Utils.ImageCollection
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEmail As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRazonSocial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents srcInformeInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents GridColumnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancelado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents BarStaticItem3 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents sbpVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bbtnSave As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnLoad As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents GridColumnUsuario As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bbtnCfdXml As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents CopyOperationBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents AddendaBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExportarXMLBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents GridColumnPagado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bbtnPagarFactura As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
