Imports System.Windows.Forms
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid.Columns


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC900010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ResourceFileManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC900010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.MercanciasButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ComplementoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComplementoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NUM_DOCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.VersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoOperacionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ClaveDePedimentoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CertificadoOrigenGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumCertificadoOrigenGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroExportadorConfiableGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IncotermGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SubdivisionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ObservacionesGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoCambioUSDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalUSDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmisorCurpGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorCurpGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorNumRegIdTribGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DestinatarioNumRegIdTribGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RfcGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DestinatarioCurpGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NombreGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CalleGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroExteriorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroInteriorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColoniaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocalidadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReferenciaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MunicipioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EstadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PaisGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CodigoPostalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MotivoTrasladoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CalleEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroExteriorEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroInteriorEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColoniaEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocalidadEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReferenciaEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MunicipioEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EstadoEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PaisEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CodigoPostalEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CalleReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroExteriorReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumeroInteriorReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColoniaReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocalidadReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReferenciaReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MunicipioReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EstadoReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PaisReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CodigoPostalReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PropietarioNumRegIdTribGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ResidenciaFiscalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementoGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem, Me.MercanciasButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ComplementoGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(ResourceFileManager.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'AgregarBarButtonItem
        '
        Me.AgregarBarButtonItem.Caption = "Agregar"
        Me.AgregarBarButtonItem.Id = 9
        Me.AgregarBarButtonItem.LargeImageIndex = 2
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        ToolTipTitleItem1.Text = "Agregar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Agrega la informacion de un nuevo complemento de comercio exterior."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Sistemas Ejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.AgregarBarButtonItem.SuperTip = SuperToolTip1
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 10
        Me.EditarBarButtonItem.LargeImageIndex = 4
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem5.Text = "Editar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Editar la configuración de un complemento de comercio exterior."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Sistemas Ejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem5)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem6)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip2
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 11
        Me.BorrarBarButtonItem.LargeImageIndex = 3
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        ToolTipTitleItem14.Text = "Borrar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Borrar la configuración del complemento de comercio exterior."
        ToolTipTitleItem15.LeftIndent = 6
        ToolTipTitleItem15.Text = "Sistemas Ejemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem14)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem15)
        Me.BorrarBarButtonItem.SuperTip = SuperToolTip3
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.MercanciasButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Adicionales"
        '
        'MercanciasButtonItem
        '
        Me.MercanciasButtonItem.Caption = "Mercancias"
        Me.MercanciasButtonItem.Id = 12
        Me.MercanciasButtonItem.LargeImageIndex = 5
        Me.MercanciasButtonItem.Name = "MercanciasButtonItem"
        ToolTipTitleItem9.Text = "Mercancias"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Agregar la configuración de la mercancia del comercio exterior."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Sistemas Ejemplo"
        SuperToolTip4.Items.Add(ToolTipTitleItem9)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem10)
        Me.MercanciasButtonItem.SuperTip = SuperToolTip4
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(ResourceFileManager.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Documents Add.png")
        Me.ImageCollection1.Images.SetKeyName(3, "Documents Delete.png")
        Me.ImageCollection1.Images.SetKeyName(4, "Documents Edit 2.png")
        Me.ImageCollection1.Images.SetKeyName(5, "Table Row Add Before.png")
        '
        'ComplementoGridControl
        '
        Me.ComplementoGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComplementoGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ComplementoGridControl.MainView = Me.ComplementoGridView
        Me.ComplementoGridControl.MenuManager = Me.RibbonControl
        Me.ComplementoGridControl.Name = "ComplementoGridControl"
        Me.ComplementoGridControl.Size = New System.Drawing.Size(780, 417)
        Me.ComplementoGridControl.TabIndex = 0
        Me.ComplementoGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ComplementoGridView})
        '
        'ComplementoGridView
        '
        Me.ComplementoGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.NUM_DOCGridColumn, Me.VersionGridColumn, Me.TipoOperacionGridColumn, Me.ClaveDePedimentoGridColumn, Me.CertificadoOrigenGridColumn, Me.NumCertificadoOrigenGridColumn, Me.NumeroExportadorConfiableGridColumn, Me.IncotermGridColumn, Me.SubdivisionGridColumn, Me.ObservacionesGridColumn, Me.TipoCambioUSDGridColumn, Me.TotalUSDGridColumn, Me.EmisorCurpGridColumn, Me.ReceptorCurpGridColumn, Me.ReceptorNumRegIdTribGridColumn, Me.DestinatarioNumRegIdTribGridColumn, Me.RfcGridColumn, Me.DestinatarioCurpGridColumn, Me.NombreGridColumn, Me.CalleGridColumn, Me.NumeroExteriorGridColumn, Me.NumeroInteriorGridColumn, Me.ColoniaGridColumn, Me.LocalidadGridColumn, Me.ReferenciaGridColumn, Me.MunicipioGridColumn, Me.EstadoGridColumn, Me.PaisGridColumn, Me.CodigoPostalGridColumn, Me.MotivoTrasladoGridColumn, Me.CalleEmisorGridColumn, Me.NumeroExteriorEmisorGridColumn, Me.NumeroInteriorEmisorGridColumn, Me.ColoniaEmisorGridColumn, Me.LocalidadEmisorGridColumn, Me.ReferenciaEmisorGridColumn, Me.MunicipioEmisorGridColumn, Me.EstadoEmisorGridColumn, Me.PaisEmisorGridColumn, Me.CodigoPostalEmisorGridColumn, Me.CalleReceptorGridColumn, Me.NumeroExteriorReceptorGridColumn, Me.NumeroInteriorReceptorGridColumn, Me.ColoniaReceptorGridColumn, Me.LocalidadReceptorGridColumn, Me.ReferenciaReceptorGridColumn, Me.MunicipioReceptorGridColumn, Me.EstadoReceptorGridColumn, Me.PaisReceptorGridColumn, Me.CodigoPostalReceptorGridColumn, Me.PropietarioNumRegIdTribGridColumn, Me.ResidenciaFiscalGridColumn})
        Me.ComplementoGridView.GridControl = Me.ComplementoGridControl
        Me.ComplementoGridView.GroupPanelText = "Arrastra una columna aqui si deseas agrupar en base a esa columna"
        Me.ComplementoGridView.Name = "ComplementoGridView"
        Me.ComplementoGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComplementoGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComplementoGridView.OptionsBehavior.Editable = False
        Me.ComplementoGridView.OptionsBehavior.[ReadOnly] = True
        Me.ComplementoGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.ComplementoGridView.OptionsView.ColumnAutoWidth = False
        '
        'NUM_DOCGridColumn
        '
        Me.NUM_DOCGridColumn.Caption = "NUM_DOC"
        Me.NUM_DOCGridColumn.FieldName = "NUM_DOC"
        Me.NUM_DOCGridColumn.Name = "NUM_DOCGridColumn"
        '
        'VersionGridColumn
        '
        Me.VersionGridColumn.Caption = "Version"
        Me.VersionGridColumn.FieldName = "Version"
        Me.VersionGridColumn.Name = "VersionGridColumn"
        Me.VersionGridColumn.Visible = True
        Me.VersionGridColumn.VisibleIndex = 0
        Me.VersionGridColumn.Width = 100
        '
        'TipoOperacionGridColumn
        '
        Me.TipoOperacionGridColumn.Caption = "Tipo Operacion"
        Me.TipoOperacionGridColumn.FieldName = "TipoOperacion"
        Me.TipoOperacionGridColumn.Name = "TipoOperacionGridColumn"
        Me.TipoOperacionGridColumn.Visible = True
        Me.TipoOperacionGridColumn.VisibleIndex = 1
        Me.TipoOperacionGridColumn.Width = 150
        '
        'ClaveDePedimentoGridColumn
        '
        Me.ClaveDePedimentoGridColumn.Caption = "Clave De Pedimento"
        Me.ClaveDePedimentoGridColumn.FieldName = "ClaveDePedimento"
        Me.ClaveDePedimentoGridColumn.Name = "ClaveDePedimentoGridColumn"
        Me.ClaveDePedimentoGridColumn.Visible = True
        Me.ClaveDePedimentoGridColumn.VisibleIndex = 2
        Me.ClaveDePedimentoGridColumn.Width = 200
        '
        'CertificadoOrigenGridColumn
        '
        Me.CertificadoOrigenGridColumn.Caption = "Certificado Origen"
        Me.CertificadoOrigenGridColumn.FieldName = "CertificadoOrigen"
        Me.CertificadoOrigenGridColumn.Name = "CertificadoOrigenGridColumn"
        Me.CertificadoOrigenGridColumn.Visible = True
        Me.CertificadoOrigenGridColumn.VisibleIndex = 3
        Me.CertificadoOrigenGridColumn.Width = 200
        '
        'NumCertificadoOrigenGridColumn
        '
        Me.NumCertificadoOrigenGridColumn.Caption = "Num Certificado Origen"
        Me.NumCertificadoOrigenGridColumn.FieldName = "NumCertificadoOrigen"
        Me.NumCertificadoOrigenGridColumn.Name = "NumCertificadoOrigenGridColumn"
        Me.NumCertificadoOrigenGridColumn.Visible = True
        Me.NumCertificadoOrigenGridColumn.VisibleIndex = 4
        Me.NumCertificadoOrigenGridColumn.Width = 200
        '
        'NumeroExportadorConfiableGridColumn
        '
        Me.NumeroExportadorConfiableGridColumn.Caption = "Numero Exportador Confiable"
        Me.NumeroExportadorConfiableGridColumn.FieldName = "NumeroExportadorConfiable"
        Me.NumeroExportadorConfiableGridColumn.Name = "NumeroExportadorConfiableGridColumn"
        Me.NumeroExportadorConfiableGridColumn.Visible = True
        Me.NumeroExportadorConfiableGridColumn.VisibleIndex = 5
        Me.NumeroExportadorConfiableGridColumn.Width = 200
        '
        'IncotermGridColumn
        '
        Me.IncotermGridColumn.Caption = "Incoterm"
        Me.IncotermGridColumn.FieldName = "Incoterm"
        Me.IncotermGridColumn.Name = "IncotermGridColumn"
        Me.IncotermGridColumn.Visible = True
        Me.IncotermGridColumn.VisibleIndex = 6
        Me.IncotermGridColumn.Width = 200
        '
        'SubdivisionGridColumn
        '
        Me.SubdivisionGridColumn.Caption = "Subdivision"
        Me.SubdivisionGridColumn.FieldName = "Subdivision"
        Me.SubdivisionGridColumn.Name = "SubdivisionGridColumn"
        Me.SubdivisionGridColumn.Visible = True
        Me.SubdivisionGridColumn.VisibleIndex = 7
        Me.SubdivisionGridColumn.Width = 200
        '
        'ObservacionesGridColumn
        '
        Me.ObservacionesGridColumn.Caption = "Observaciones"
        Me.ObservacionesGridColumn.FieldName = "Observaciones"
        Me.ObservacionesGridColumn.Name = "ObservacionesGridColumn"
        Me.ObservacionesGridColumn.Visible = True
        Me.ObservacionesGridColumn.VisibleIndex = 8
        Me.ObservacionesGridColumn.Width = 200
        '
        'TipoCambioUSDGridColumn
        '
        Me.TipoCambioUSDGridColumn.Caption = "Tipo Cambio USD"
        Me.TipoCambioUSDGridColumn.FieldName = "TipoCambioUSD"
        Me.TipoCambioUSDGridColumn.Name = "TipoCambioUSDGridColumn"
        Me.TipoCambioUSDGridColumn.Visible = True
        Me.TipoCambioUSDGridColumn.VisibleIndex = 9
        Me.TipoCambioUSDGridColumn.Width = 200
        '
        'TotalUSDGridColumn
        '
        Me.TotalUSDGridColumn.Caption = "Total USD"
        Me.TotalUSDGridColumn.FieldName = "TotalUSD"
        Me.TotalUSDGridColumn.Name = "TotalUSDGridColumn"
        Me.TotalUSDGridColumn.Visible = True
        Me.TotalUSDGridColumn.VisibleIndex = 10
        Me.TotalUSDGridColumn.Width = 200
        '
        'EmisorCurpGridColumn
        '
        Me.EmisorCurpGridColumn.Caption = "Emisor Curp"
        Me.EmisorCurpGridColumn.FieldName = "EmisorCurp"
        Me.EmisorCurpGridColumn.Name = "EmisorCurpGridColumn"
        Me.EmisorCurpGridColumn.Visible = True
        Me.EmisorCurpGridColumn.VisibleIndex = 11
        Me.EmisorCurpGridColumn.Width = 200
        '
        'ReceptorCurpGridColumn
        '
        Me.ReceptorCurpGridColumn.Caption = "Receptor Curp"
        Me.ReceptorCurpGridColumn.FieldName = "ReceptorCurp"
        Me.ReceptorCurpGridColumn.Name = "ReceptorCurpGridColumn"
        Me.ReceptorCurpGridColumn.Visible = True
        Me.ReceptorCurpGridColumn.VisibleIndex = 12
        Me.ReceptorCurpGridColumn.Width = 200
        '
        'ReceptorNumRegIdTribGridColumn
        '
        Me.ReceptorNumRegIdTribGridColumn.Caption = "Receptor NumRegIdTrib"
        Me.ReceptorNumRegIdTribGridColumn.FieldName = "ReceptorNumRegIdTrib"
        Me.ReceptorNumRegIdTribGridColumn.Name = "ReceptorNumRegIdTribGridColumn"
        Me.ReceptorNumRegIdTribGridColumn.Visible = True
        Me.ReceptorNumRegIdTribGridColumn.VisibleIndex = 13
        Me.ReceptorNumRegIdTribGridColumn.Width = 200
        '
        'DestinatarioNumRegIdTribGridColumn
        '
        Me.DestinatarioNumRegIdTribGridColumn.Caption = "Destinatario Num Reg Id Trib"
        Me.DestinatarioNumRegIdTribGridColumn.FieldName = "DestinatarioNumRegIdTrib"
        Me.DestinatarioNumRegIdTribGridColumn.Name = "DestinatarioNumRegIdTribGridColumn"
        Me.DestinatarioNumRegIdTribGridColumn.Visible = True
        Me.DestinatarioNumRegIdTribGridColumn.VisibleIndex = 14
        Me.DestinatarioNumRegIdTribGridColumn.Width = 200
        '
        'RfcGridColumn
        '
        Me.RfcGridColumn.Caption = "Destinatario Rfc"
        Me.RfcGridColumn.FieldName = "Rfc"
        Me.RfcGridColumn.Name = "RfcGridColumn"
        Me.RfcGridColumn.Visible = True
        Me.RfcGridColumn.VisibleIndex = 15
        Me.RfcGridColumn.Width = 200
        '
        'DestinatarioCurpGridColumn
        '
        Me.DestinatarioCurpGridColumn.Caption = "Destinatario Curp"
        Me.DestinatarioCurpGridColumn.FieldName = "DestinatarioCurp"
        Me.DestinatarioCurpGridColumn.Name = "DestinatarioCurpGridColumn"
        Me.DestinatarioCurpGridColumn.Visible = True
        Me.DestinatarioCurpGridColumn.VisibleIndex = 16
        Me.DestinatarioCurpGridColumn.Width = 200
        '
        'NombreGridColumn
        '
        Me.NombreGridColumn.Caption = "Destinatario Nombre"
        Me.NombreGridColumn.FieldName = "Nombre"
        Me.NombreGridColumn.Name = "NombreGridColumn"
        Me.NombreGridColumn.Visible = True
        Me.NombreGridColumn.VisibleIndex = 17
        Me.NombreGridColumn.Width = 200
        '
        'CalleGridColumn
        '
        Me.CalleGridColumn.Caption = "Calle"
        Me.CalleGridColumn.FieldName = "Calle"
        Me.CalleGridColumn.Name = "CalleGridColumn"
        Me.CalleGridColumn.Visible = True
        Me.CalleGridColumn.VisibleIndex = 18
        Me.CalleGridColumn.Width = 200
        '
        'NumeroExteriorGridColumn
        '
        Me.NumeroExteriorGridColumn.Caption = "Numero Exterior"
        Me.NumeroExteriorGridColumn.FieldName = "NumeroExterior"
        Me.NumeroExteriorGridColumn.Name = "NumeroExteriorGridColumn"
        Me.NumeroExteriorGridColumn.Visible = True
        Me.NumeroExteriorGridColumn.VisibleIndex = 19
        Me.NumeroExteriorGridColumn.Width = 200
        '
        'NumeroInteriorGridColumn
        '
        Me.NumeroInteriorGridColumn.Caption = "Numero Interior"
        Me.NumeroInteriorGridColumn.FieldName = "NumeroInterior"
        Me.NumeroInteriorGridColumn.Name = "NumeroInteriorGridColumn"
        Me.NumeroInteriorGridColumn.Visible = True
        Me.NumeroInteriorGridColumn.VisibleIndex = 20
        Me.NumeroInteriorGridColumn.Width = 200
        '
        'ColoniaGridColumn
        '
        Me.ColoniaGridColumn.Caption = "Colonia"
        Me.ColoniaGridColumn.FieldName = "Colonia"
        Me.ColoniaGridColumn.Name = "ColoniaGridColumn"
        Me.ColoniaGridColumn.Visible = True
        Me.ColoniaGridColumn.VisibleIndex = 21
        Me.ColoniaGridColumn.Width = 200
        '
        'LocalidadGridColumn
        '
        Me.LocalidadGridColumn.Caption = "Localidad"
        Me.LocalidadGridColumn.FieldName = "Localidad"
        Me.LocalidadGridColumn.Name = "LocalidadGridColumn"
        Me.LocalidadGridColumn.Visible = True
        Me.LocalidadGridColumn.VisibleIndex = 22
        Me.LocalidadGridColumn.Width = 200
        '
        'ReferenciaGridColumn
        '
        Me.ReferenciaGridColumn.Caption = "Referencia"
        Me.ReferenciaGridColumn.FieldName = "Referencia"
        Me.ReferenciaGridColumn.Name = "ReferenciaGridColumn"
        Me.ReferenciaGridColumn.Visible = True
        Me.ReferenciaGridColumn.VisibleIndex = 23
        Me.ReferenciaGridColumn.Width = 200
        '
        'MunicipioGridColumn
        '
        Me.MunicipioGridColumn.Caption = "Municipio"
        Me.MunicipioGridColumn.FieldName = "Municipio"
        Me.MunicipioGridColumn.Name = "MunicipioGridColumn"
        Me.MunicipioGridColumn.Visible = True
        Me.MunicipioGridColumn.VisibleIndex = 24
        Me.MunicipioGridColumn.Width = 200
        '
        'EstadoGridColumn
        '
        Me.EstadoGridColumn.Caption = "Estado"
        Me.EstadoGridColumn.FieldName = "Estado"
        Me.EstadoGridColumn.Name = "EstadoGridColumn"
        Me.EstadoGridColumn.Visible = True
        Me.EstadoGridColumn.VisibleIndex = 25
        Me.EstadoGridColumn.Width = 200
        '
        'PaisGridColumn
        '
        Me.PaisGridColumn.Caption = "Pais"
        Me.PaisGridColumn.FieldName = "Pais"
        Me.PaisGridColumn.Name = "PaisGridColumn"
        Me.PaisGridColumn.Visible = True
        Me.PaisGridColumn.VisibleIndex = 26
        Me.PaisGridColumn.Width = 200
        '
        'CodigoPostalGridColumn
        '
        Me.CodigoPostalGridColumn.Caption = "Codigo Postal"
        Me.CodigoPostalGridColumn.FieldName = "CodigoPostal"
        Me.CodigoPostalGridColumn.Name = "CodigoPostalGridColumn"
        Me.CodigoPostalGridColumn.Visible = True
        Me.CodigoPostalGridColumn.VisibleIndex = 27
        Me.CodigoPostalGridColumn.Width = 200
        '
        'MotivoTrasladoGridColumn
        '
        Me.MotivoTrasladoGridColumn.Caption = "Motivo Traslado"
        Me.MotivoTrasladoGridColumn.FieldName = "MotivoTraslado"
        Me.MotivoTrasladoGridColumn.Name = "MotivoTrasladoGridColumn"
        Me.MotivoTrasladoGridColumn.Visible = True
        Me.MotivoTrasladoGridColumn.VisibleIndex = 28
        '
        'CalleEmisorGridColumn
        '
        Me.CalleEmisorGridColumn.Caption = "Calle Emisor"
        Me.CalleEmisorGridColumn.FieldName = "CalleEmisor"
        Me.CalleEmisorGridColumn.Name = "CalleEmisorGridColumn"
        Me.CalleEmisorGridColumn.Visible = True
        Me.CalleEmisorGridColumn.VisibleIndex = 29
        '
        'NumeroExteriorEmisorGridColumn
        '
        Me.NumeroExteriorEmisorGridColumn.Caption = "Numero Exterior Emisor"
        Me.NumeroExteriorEmisorGridColumn.FieldName = "NumeroExteriorEmisor"
        Me.NumeroExteriorEmisorGridColumn.Name = "NumeroExteriorEmisorGridColumn"
        Me.NumeroExteriorEmisorGridColumn.Visible = True
        Me.NumeroExteriorEmisorGridColumn.VisibleIndex = 30
        '
        'NumeroInteriorEmisorGridColumn
        '
        Me.NumeroInteriorEmisorGridColumn.Caption = "Numero Interior Emisor"
        Me.NumeroInteriorEmisorGridColumn.FieldName = "NumeroInteriorEmisor"
        Me.NumeroInteriorEmisorGridColumn.Name = "NumeroInteriorEmisorGridColumn"
        Me.NumeroInteriorEmisorGridColumn.Visible = True
        Me.NumeroInteriorEmisorGridColumn.VisibleIndex = 31
        '
        'ColoniaEmisorGridColumn
        '
        Me.ColoniaEmisorGridColumn.Caption = "Colonia Emisor"
        Me.ColoniaEmisorGridColumn.FieldName = "ColoniaEmisor"
        Me.ColoniaEmisorGridColumn.Name = "ColoniaEmisorGridColumn"
        Me.ColoniaEmisorGridColumn.Visible = True
        Me.ColoniaEmisorGridColumn.VisibleIndex = 32
        '
        'LocalidadEmisorGridColumn
        '
        Me.LocalidadEmisorGridColumn.Caption = "Localidad Emisor"
        Me.LocalidadEmisorGridColumn.FieldName = "LocalidadEmisor"
        Me.LocalidadEmisorGridColumn.Name = "LocalidadEmisorGridColumn"
        Me.LocalidadEmisorGridColumn.Visible = True
        Me.LocalidadEmisorGridColumn.VisibleIndex = 33
        '
        'ReferenciaEmisorGridColumn
        '
        Me.ReferenciaEmisorGridColumn.Caption = "Referencia Emisor"
        Me.ReferenciaEmisorGridColumn.FieldName = "ReferenciaEmisor"
        Me.ReferenciaEmisorGridColumn.Name = "ReferenciaEmisorGridColumn"
        Me.ReferenciaEmisorGridColumn.Visible = True
        Me.ReferenciaEmisorGridColumn.VisibleIndex = 34
        '
        'MunicipioEmisorGridColumn
        '
        Me.MunicipioEmisorGridColumn.Caption = "Municipio Emisor"
        Me.MunicipioEmisorGridColumn.FieldName = "MunicipioEmisor"
        Me.MunicipioEmisorGridColumn.Name = "MunicipioEmisorGridColumn"
        Me.MunicipioEmisorGridColumn.Visible = True
        Me.MunicipioEmisorGridColumn.VisibleIndex = 35
        '
        'EstadoEmisorGridColumn
        '
        Me.EstadoEmisorGridColumn.Caption = "Estado Emisor"
        Me.EstadoEmisorGridColumn.FieldName = "EstadoEmisor"
        Me.EstadoEmisorGridColumn.Name = "EstadoEmisorGridColumn"
        Me.EstadoEmisorGridColumn.Visible = True
        Me.EstadoEmisorGridColumn.VisibleIndex = 36
        '
        'PaisEmisorGridColumn
        '
        Me.PaisEmisorGridColumn.Caption = "Pais Emisor"
        Me.PaisEmisorGridColumn.FieldName = "PaisEmisor"
        Me.PaisEmisorGridColumn.Name = "PaisEmisorGridColumn"
        Me.PaisEmisorGridColumn.Visible = True
        Me.PaisEmisorGridColumn.VisibleIndex = 37
        '
        'CodigoPostalEmisorGridColumn
        '
        Me.CodigoPostalEmisorGridColumn.Caption = "Codigo Postal Emisor"
        Me.CodigoPostalEmisorGridColumn.FieldName = "CodigoPostalEmisor"
        Me.CodigoPostalEmisorGridColumn.Name = "CodigoPostalEmisorGridColumn"
        Me.CodigoPostalEmisorGridColumn.Visible = True
        Me.CodigoPostalEmisorGridColumn.VisibleIndex = 38
        '
        'CalleReceptorGridColumn
        '
        Me.CalleReceptorGridColumn.Caption = "Calle Receptor"
        Me.CalleReceptorGridColumn.FieldName = "CalleReceptor"
        Me.CalleReceptorGridColumn.Name = "CalleReceptorGridColumn"
        Me.CalleReceptorGridColumn.Visible = True
        Me.CalleReceptorGridColumn.VisibleIndex = 39
        '
        'NumeroExteriorReceptorGridColumn
        '
        Me.NumeroExteriorReceptorGridColumn.Caption = "Numero Exterior Receptor"
        Me.NumeroExteriorReceptorGridColumn.FieldName = "NumeroExteriorReceptor"
        Me.NumeroExteriorReceptorGridColumn.Name = "NumeroExteriorReceptorGridColumn"
        Me.NumeroExteriorReceptorGridColumn.Visible = True
        Me.NumeroExteriorReceptorGridColumn.VisibleIndex = 40
        '
        'NumeroInteriorReceptorGridColumn
        '
        Me.NumeroInteriorReceptorGridColumn.Caption = "Numero Interior Receptor"
        Me.NumeroInteriorReceptorGridColumn.FieldName = "NumeroInteriorReceptor"
        Me.NumeroInteriorReceptorGridColumn.Name = "NumeroInteriorReceptorGridColumn"
        Me.NumeroInteriorReceptorGridColumn.Visible = True
        Me.NumeroInteriorReceptorGridColumn.VisibleIndex = 41
        '
        'ColoniaReceptorGridColumn
        '
        Me.ColoniaReceptorGridColumn.Caption = "Colonia Receptor"
        Me.ColoniaReceptorGridColumn.FieldName = "ColoniaReceptor"
        Me.ColoniaReceptorGridColumn.Name = "ColoniaReceptorGridColumn"
        Me.ColoniaReceptorGridColumn.Visible = True
        Me.ColoniaReceptorGridColumn.VisibleIndex = 42
        '
        'LocalidadReceptorGridColumn
        '
        Me.LocalidadReceptorGridColumn.Caption = "Localidad Receptor"
        Me.LocalidadReceptorGridColumn.FieldName = "LocalidadReceptor"
        Me.LocalidadReceptorGridColumn.Name = "LocalidadReceptorGridColumn"
        Me.LocalidadReceptorGridColumn.Visible = True
        Me.LocalidadReceptorGridColumn.VisibleIndex = 43
        '
        'ReferenciaReceptorGridColumn
        '
        Me.ReferenciaReceptorGridColumn.Caption = "Referencia Receptor"
        Me.ReferenciaReceptorGridColumn.FieldName = "ReferenciaReceptor"
        Me.ReferenciaReceptorGridColumn.Name = "ReferenciaReceptorGridColumn"
        Me.ReferenciaReceptorGridColumn.Visible = True
        Me.ReferenciaReceptorGridColumn.VisibleIndex = 44
        '
        'MunicipioReceptorGridColumn
        '
        Me.MunicipioReceptorGridColumn.Caption = "Municipio Receptor"
        Me.MunicipioReceptorGridColumn.FieldName = "MunicipioReceptor"
        Me.MunicipioReceptorGridColumn.Name = "MunicipioReceptorGridColumn"
        Me.MunicipioReceptorGridColumn.Visible = True
        Me.MunicipioReceptorGridColumn.VisibleIndex = 45
        '
        'EstadoReceptorGridColumn
        '
        Me.EstadoReceptorGridColumn.Caption = "Estado Receptor"
        Me.EstadoReceptorGridColumn.FieldName = "EstadoReceptor"
        Me.EstadoReceptorGridColumn.Name = "EstadoReceptorGridColumn"
        Me.EstadoReceptorGridColumn.Visible = True
        Me.EstadoReceptorGridColumn.VisibleIndex = 46
        '
        'PaisReceptorGridColumn
        '
        Me.PaisReceptorGridColumn.Caption = "Pais Receptor"
        Me.PaisReceptorGridColumn.FieldName = "PaisReceptor"
        Me.PaisReceptorGridColumn.Name = "PaisReceptorGridColumn"
        Me.PaisReceptorGridColumn.Visible = True
        Me.PaisReceptorGridColumn.VisibleIndex = 47
        '
        'CodigoPostalReceptorGridColumn
        '
        Me.CodigoPostalReceptorGridColumn.Caption = "Codigo Postal Receptor"
        Me.CodigoPostalReceptorGridColumn.FieldName = "CodigoPostalReceptor"
        Me.CodigoPostalReceptorGridColumn.Name = "CodigoPostalReceptorGridColumn"
        Me.CodigoPostalReceptorGridColumn.Visible = True
        Me.CodigoPostalReceptorGridColumn.VisibleIndex = 48
        '
        'PropietarioNumRegIdTribGridColumn
        '
        Me.PropietarioNumRegIdTribGridColumn.Caption = "Propietario NumRegIdTrib"
        Me.PropietarioNumRegIdTribGridColumn.FieldName = "PropietarioNumRegIdTrib"
        Me.PropietarioNumRegIdTribGridColumn.Name = "PropietarioNumRegIdTribGridColumn"
        Me.PropietarioNumRegIdTribGridColumn.Visible = True
        Me.PropietarioNumRegIdTribGridColumn.VisibleIndex = 49
        '
        'ResidenciaFiscalGridColumn
        '
        Me.ResidenciaFiscalGridColumn.Caption = "Propietario Residencia Fiscal"
        Me.ResidenciaFiscalGridColumn.FieldName = "ResidenciaFiscal"
        Me.ResidenciaFiscalGridColumn.Name = "ResidenciaFiscalGridColumn"
        Me.ResidenciaFiscalGridColumn.Visible = True
        Me.ResidenciaFiscalGridColumn.VisibleIndex = 50
        '
        'xFEC900010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC900010"
        Me.Text = "Comercio Exterior"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementoGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AgregarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As RibbonPage
    Friend WithEvents RibbonPageGroup1 As RibbonPageGroup
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents ComplementoGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ComplementoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BorrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VersionGridColumn As GridColumn
    Friend WithEvents TipoOperacionGridColumn As GridColumn
    Friend WithEvents ClaveDePedimentoGridColumn As GridColumn
    Friend WithEvents CertificadoOrigenGridColumn As GridColumn
    Friend WithEvents NumCertificadoOrigenGridColumn As GridColumn
    Friend WithEvents NumeroExportadorConfiableGridColumn As GridColumn
    Friend WithEvents IncotermGridColumn As GridColumn
    Friend WithEvents SubdivisionGridColumn As GridColumn
    Friend WithEvents ObservacionesGridColumn As GridColumn
    Friend WithEvents TipoCambioUSDGridColumn As GridColumn
    Friend WithEvents TotalUSDGridColumn As GridColumn
    Friend WithEvents EmisorCurpGridColumn As GridColumn
    Friend WithEvents ReceptorCurpGridColumn As GridColumn
    Friend WithEvents ReceptorNumRegIdTribGridColumn As GridColumn
    Friend WithEvents DestinatarioNumRegIdTribGridColumn As GridColumn
    Friend WithEvents RfcGridColumn As GridColumn
    Friend WithEvents DestinatarioCurpGridColumn As GridColumn
    Friend WithEvents NombreGridColumn As GridColumn
    Friend WithEvents CalleGridColumn As GridColumn
    Friend WithEvents NumeroExteriorGridColumn As GridColumn
    Friend WithEvents NumeroInteriorGridColumn As GridColumn
    Friend WithEvents ColoniaGridColumn As GridColumn
    Friend WithEvents LocalidadGridColumn As GridColumn
    Friend WithEvents ReferenciaGridColumn As GridColumn
    Friend WithEvents MunicipioGridColumn As GridColumn
    Friend WithEvents EstadoGridColumn As GridColumn
    Friend WithEvents PaisGridColumn As GridColumn
    Friend WithEvents CodigoPostalGridColumn As GridColumn
    Friend WithEvents MercanciasButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As RibbonPageGroup
    Friend WithEvents NUM_DOCGridColumn As GridColumn
    Friend WithEvents MotivoTrasladoGridColumn As GridColumn
    Friend WithEvents CalleEmisorGridColumn As GridColumn
    Friend WithEvents NumeroExteriorEmisorGridColumn As GridColumn
    Friend WithEvents NumeroInteriorEmisorGridColumn As GridColumn
    Friend WithEvents ColoniaEmisorGridColumn As GridColumn
    Friend WithEvents LocalidadEmisorGridColumn As GridColumn
    Friend WithEvents ReferenciaEmisorGridColumn As GridColumn
    Friend WithEvents MunicipioEmisorGridColumn As GridColumn
    Friend WithEvents EstadoEmisorGridColumn As GridColumn
    Friend WithEvents PaisEmisorGridColumn As GridColumn
    Friend WithEvents CodigoPostalEmisorGridColumn As GridColumn
    Friend WithEvents CalleReceptorGridColumn As GridColumn
    Friend WithEvents NumeroExteriorReceptorGridColumn As GridColumn
    Friend WithEvents NumeroInteriorReceptorGridColumn As GridColumn
    Friend WithEvents ColoniaReceptorGridColumn As GridColumn
    Friend WithEvents LocalidadReceptorGridColumn As GridColumn
    Friend WithEvents ReferenciaReceptorGridColumn As GridColumn
    Friend WithEvents MunicipioReceptorGridColumn As GridColumn
    Friend WithEvents EstadoReceptorGridColumn As GridColumn
    Friend WithEvents PaisReceptorGridColumn As GridColumn
    Friend WithEvents CodigoPostalReceptorGridColumn As GridColumn
    Friend WithEvents PropietarioNumRegIdTribGridColumn As GridColumn
    Friend WithEvents ResidenciaFiscalGridColumn As GridColumn
End Class
