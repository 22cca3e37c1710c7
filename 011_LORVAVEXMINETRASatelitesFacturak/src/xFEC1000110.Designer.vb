<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1000110
    Inherits WinForms.eBookGeneralRibbonForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1000110))
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.GridControlPagos = New DevExpress.XtraGrid.GridControl()
        Me.GridViewPagos = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn_NUm_DOC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_UUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_FolioSeries = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_FolioNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_CertificateSerialNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_InvoiceDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_FechaTimbrado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_OperationBookId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_OperationId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_ReceptorRFC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_ReceptorName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_Valido = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.SimpleButtonBuscar = New DevExpress.XtraEditors.SimpleButton()
        Me.DateEditFHAFIN = New DevExpress.XtraEditors.DateEdit()
        Me.DateEditFHAINI = New DevExpress.XtraEditors.DateEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RibbonPageHerramientas = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupHerramientas = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemTimbrar = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.GridControlPagos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewPagos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.DateEditFHAFIN.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditFHAFIN.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditFHAINI.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditFHAINI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemTimbrar})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageHerramientas})
        Me.RibbonControl.Size = New System.Drawing.Size(813, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(813, 438)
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
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GridControlPagos)
        Me.LayoutControl1.Controls.Add(Me.PanelControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(813, 438)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'GridControlPagos
        '
        Me.GridControlPagos.Location = New System.Drawing.Point(2, 37)
        Me.GridControlPagos.MainView = Me.GridViewPagos
        Me.GridControlPagos.MenuManager = Me.RibbonControl
        Me.GridControlPagos.Name = "GridControlPagos"
        Me.GridControlPagos.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.GridControlPagos.Size = New System.Drawing.Size(809, 399)
        Me.GridControlPagos.TabIndex = 5
        Me.GridControlPagos.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewPagos})
        '
        'GridViewPagos
        '
        Me.GridViewPagos.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn_NUm_DOC, Me.GridColumn_UUID, Me.GridColumn_FolioSeries, Me.GridColumn_FolioNumber, Me.GridColumn_CertificateSerialNumber, Me.GridColumn_InvoiceDate, Me.GridColumn_FechaTimbrado, Me.GridColumn_OperationBookId, Me.GridColumn_OperationId, Me.GridColumn_ReceptorRFC, Me.GridColumn_ReceptorName, Me.GridColumn_Valido})
        Me.GridViewPagos.GridControl = Me.GridControlPagos
        Me.GridViewPagos.Name = "GridViewPagos"
        Me.GridViewPagos.OptionsView.ColumnAutoWidth = False
        Me.GridViewPagos.OptionsView.ShowFooter = True
        '
        'GridColumn_NUm_DOC
        '
        Me.GridColumn_NUm_DOC.Caption = "Id"
        Me.GridColumn_NUm_DOC.FieldName = "NUM_DOC"
        Me.GridColumn_NUm_DOC.Name = "GridColumn_NUm_DOC"
        Me.GridColumn_NUm_DOC.OptionsColumn.AllowEdit = False
        Me.GridColumn_NUm_DOC.OptionsColumn.ReadOnly = True
        '
        'GridColumn_UUID
        '
        Me.GridColumn_UUID.Caption = "UUID"
        Me.GridColumn_UUID.FieldName = "UUID"
        Me.GridColumn_UUID.Name = "GridColumn_UUID"
        Me.GridColumn_UUID.OptionsColumn.AllowEdit = False
        Me.GridColumn_UUID.OptionsColumn.ReadOnly = True
        Me.GridColumn_UUID.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "UUID", "{0}")})
        Me.GridColumn_UUID.Visible = True
        Me.GridColumn_UUID.VisibleIndex = 0
        Me.GridColumn_UUID.Width = 150
        '
        'GridColumn_FolioSeries
        '
        Me.GridColumn_FolioSeries.Caption = "Serie"
        Me.GridColumn_FolioSeries.FieldName = "FolioSeries"
        Me.GridColumn_FolioSeries.Name = "GridColumn_FolioSeries"
        Me.GridColumn_FolioSeries.OptionsColumn.AllowEdit = False
        Me.GridColumn_FolioSeries.OptionsColumn.ReadOnly = True
        Me.GridColumn_FolioSeries.Visible = True
        Me.GridColumn_FolioSeries.VisibleIndex = 1
        Me.GridColumn_FolioSeries.Width = 93
        '
        'GridColumn_FolioNumber
        '
        Me.GridColumn_FolioNumber.Caption = "Folio"
        Me.GridColumn_FolioNumber.FieldName = "FolioNumber"
        Me.GridColumn_FolioNumber.Name = "GridColumn_FolioNumber"
        Me.GridColumn_FolioNumber.OptionsColumn.AllowEdit = False
        Me.GridColumn_FolioNumber.OptionsColumn.ReadOnly = True
        Me.GridColumn_FolioNumber.Visible = True
        Me.GridColumn_FolioNumber.VisibleIndex = 2
        Me.GridColumn_FolioNumber.Width = 97
        '
        'GridColumn_CertificateSerialNumber
        '
        Me.GridColumn_CertificateSerialNumber.Caption = "CertificateSerialNumber"
        Me.GridColumn_CertificateSerialNumber.FieldName = "CertificateSerialNumber"
        Me.GridColumn_CertificateSerialNumber.Name = "GridColumn_CertificateSerialNumber"
        Me.GridColumn_CertificateSerialNumber.OptionsColumn.AllowEdit = False
        Me.GridColumn_CertificateSerialNumber.OptionsColumn.ReadOnly = True
        Me.GridColumn_CertificateSerialNumber.Visible = True
        Me.GridColumn_CertificateSerialNumber.VisibleIndex = 3
        Me.GridColumn_CertificateSerialNumber.Width = 132
        '
        'GridColumn_InvoiceDate
        '
        Me.GridColumn_InvoiceDate.Caption = "Fecha Facturación"
        Me.GridColumn_InvoiceDate.FieldName = "InvoiceDate"
        Me.GridColumn_InvoiceDate.Name = "GridColumn_InvoiceDate"
        Me.GridColumn_InvoiceDate.OptionsColumn.AllowEdit = False
        Me.GridColumn_InvoiceDate.OptionsColumn.ReadOnly = True
        Me.GridColumn_InvoiceDate.Visible = True
        Me.GridColumn_InvoiceDate.VisibleIndex = 4
        Me.GridColumn_InvoiceDate.Width = 111
        '
        'GridColumn_FechaTimbrado
        '
        Me.GridColumn_FechaTimbrado.Caption = "Fecha Timbrado"
        Me.GridColumn_FechaTimbrado.FieldName = "FechaTimbrado"
        Me.GridColumn_FechaTimbrado.Name = "GridColumn_FechaTimbrado"
        Me.GridColumn_FechaTimbrado.OptionsColumn.AllowEdit = False
        Me.GridColumn_FechaTimbrado.OptionsColumn.ReadOnly = True
        Me.GridColumn_FechaTimbrado.Visible = True
        Me.GridColumn_FechaTimbrado.VisibleIndex = 5
        Me.GridColumn_FechaTimbrado.Width = 124
        '
        'GridColumn_OperationBookId
        '
        Me.GridColumn_OperationBookId.Caption = "BookId"
        Me.GridColumn_OperationBookId.FieldName = "OperationBookId"
        Me.GridColumn_OperationBookId.Name = "GridColumn_OperationBookId"
        Me.GridColumn_OperationBookId.OptionsColumn.AllowEdit = False
        Me.GridColumn_OperationBookId.OptionsColumn.ReadOnly = True
        '
        'GridColumn_OperationId
        '
        Me.GridColumn_OperationId.Caption = "OperationId"
        Me.GridColumn_OperationId.FieldName = "OperationId"
        Me.GridColumn_OperationId.Name = "GridColumn_OperationId"
        Me.GridColumn_OperationId.OptionsColumn.AllowEdit = False
        Me.GridColumn_OperationId.OptionsColumn.ReadOnly = True
        '
        'GridColumn_ReceptorRFC
        '
        Me.GridColumn_ReceptorRFC.Caption = "RFC"
        Me.GridColumn_ReceptorRFC.FieldName = "ReceptorRFC"
        Me.GridColumn_ReceptorRFC.Name = "GridColumn_ReceptorRFC"
        Me.GridColumn_ReceptorRFC.OptionsColumn.AllowEdit = False
        Me.GridColumn_ReceptorRFC.OptionsColumn.ReadOnly = True
        Me.GridColumn_ReceptorRFC.Visible = True
        Me.GridColumn_ReceptorRFC.VisibleIndex = 6
        Me.GridColumn_ReceptorRFC.Width = 150
        '
        'GridColumn_ReceptorName
        '
        Me.GridColumn_ReceptorName.Caption = "Razón Social"
        Me.GridColumn_ReceptorName.FieldName = "ReceptorName"
        Me.GridColumn_ReceptorName.Name = "GridColumn_ReceptorName"
        Me.GridColumn_ReceptorName.OptionsColumn.AllowEdit = False
        Me.GridColumn_ReceptorName.OptionsColumn.ReadOnly = True
        Me.GridColumn_ReceptorName.Visible = True
        Me.GridColumn_ReceptorName.VisibleIndex = 7
        Me.GridColumn_ReceptorName.Width = 200
        '
        'GridColumn_Valido
        '
        Me.GridColumn_Valido.Caption = "EstaEnSAT"
        Me.GridColumn_Valido.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumn_Valido.FieldName = "Valido"
        Me.GridColumn_Valido.Name = "GridColumn_Valido"
        Me.GridColumn_Valido.OptionsColumn.AllowEdit = False
        Me.GridColumn_Valido.OptionsColumn.ReadOnly = True
        Me.GridColumn_Valido.Visible = True
        Me.GridColumn_Valido.VisibleIndex = 8
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = CType(resources.GetObject("RepositoryItemCheckEdit1.ImageOptions.ImageChecked"), System.Drawing.Image)
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageGrayed = CType(resources.GetObject("RepositoryItemCheckEdit1.ImageOptions.ImageGrayed"), System.Drawing.Image)
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageUnchecked = CType(resources.GetObject("RepositoryItemCheckEdit1.ImageOptions.ImageUnchecked"), System.Drawing.Image)
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LayoutControl2)
        Me.PanelControl1.Location = New System.Drawing.Point(2, 2)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(809, 31)
        Me.PanelControl1.TabIndex = 4
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.SimpleButtonBuscar)
        Me.LayoutControl2.Controls.Add(Me.DateEditFHAFIN)
        Me.LayoutControl2.Controls.Add(Me.DateEditFHAINI)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(512, 645, 650, 400))
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(805, 27)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'SimpleButtonBuscar
        '
        Me.SimpleButtonBuscar.Location = New System.Drawing.Point(557, 2)
        Me.SimpleButtonBuscar.Name = "SimpleButtonBuscar"
        Me.SimpleButtonBuscar.Size = New System.Drawing.Size(76, 22)
        Me.SimpleButtonBuscar.StyleController = Me.LayoutControl2
        Me.SimpleButtonBuscar.TabIndex = 6
        Me.SimpleButtonBuscar.Text = "Buscar"
        '
        'DateEditFHAFIN
        '
        Me.DateEditFHAFIN.EditValue = Nothing
        Me.DateEditFHAFIN.Location = New System.Drawing.Point(360, 2)
        Me.DateEditFHAFIN.MenuManager = Me.RibbonControl
        Me.DateEditFHAFIN.Name = "DateEditFHAFIN"
        Me.DateEditFHAFIN.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditFHAFIN.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditFHAFIN.Properties.DisplayFormat.FormatString = "yyyy-MM-dd"
        Me.DateEditFHAFIN.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditFHAFIN.Properties.EditFormat.FormatString = "yyyy-MM-dd"
        Me.DateEditFHAFIN.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditFHAFIN.Properties.Mask.EditMask = "yyyy-MM-dd"
        Me.DateEditFHAFIN.Size = New System.Drawing.Size(193, 20)
        Me.DateEditFHAFIN.StyleController = Me.LayoutControl2
        Me.DateEditFHAFIN.TabIndex = 5
        '
        'DateEditFHAINI
        '
        Me.DateEditFHAINI.EditValue = Nothing
        Me.DateEditFHAINI.Location = New System.Drawing.Point(88, 2)
        Me.DateEditFHAINI.MenuManager = Me.RibbonControl
        Me.DateEditFHAINI.Name = "DateEditFHAINI"
        Me.DateEditFHAINI.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditFHAINI.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditFHAINI.Properties.DisplayFormat.FormatString = "yyyy-MM-dd"
        Me.DateEditFHAINI.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditFHAINI.Properties.EditFormat.FormatString = "yyyy-MM-dd"
        Me.DateEditFHAINI.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditFHAINI.Properties.Mask.EditMask = "yyyy-MM-dd"
        Me.DateEditFHAINI.Size = New System.Drawing.Size(192, 20)
        Me.DateEditFHAINI.StyleController = Me.LayoutControl2
        Me.DateEditFHAINI.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.EmptySpaceItem1, Me.EmptySpaceItem2})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(805, 27)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.Control = Me.DateEditFHAINI
        Me.LayoutControlItem3.Location = New System.Drawing.Point(10, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(272, 27)
        Me.LayoutControlItem3.Text = "Fecha Inicial:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(73, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.Control = Me.DateEditFHAFIN
        Me.LayoutControlItem4.Location = New System.Drawing.Point(282, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(273, 27)
        Me.LayoutControlItem4.Text = "Fecha Final:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(73, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.SimpleButtonBuscar
        Me.LayoutControlItem5.Location = New System.Drawing.Point(555, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(80, 27)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(635, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(170, 27)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(10, 27)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(813, 438)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.PanelControl1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(813, 35)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.GridControlPagos
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 35)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(813, 403)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'RibbonPageHerramientas
        '
        Me.RibbonPageHerramientas.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupHerramientas})
        Me.RibbonPageHerramientas.Name = "RibbonPageHerramientas"
        Me.RibbonPageHerramientas.Text = "Herramientas"
        '
        'RibbonPageGroupHerramientas
        '
        Me.RibbonPageGroupHerramientas.ItemLinks.Add(Me.BarButtonItemTimbrar)
        Me.RibbonPageGroupHerramientas.Name = "RibbonPageGroupHerramientas"
        Me.RibbonPageGroupHerramientas.Text = "Herramientas"
        '
        'BarButtonItemTimbrar
        '
        Me.BarButtonItemTimbrar.Caption = "Re-Timbrar"
        Me.BarButtonItemTimbrar.Id = 10
        Me.BarButtonItemTimbrar.ImageOptions.LargeImageIndex = 2
        Me.BarButtonItemTimbrar.Name = "BarButtonItemTimbrar"
        Me.BarButtonItemTimbrar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Timbrar32x32.png")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.AddIcon, "AddIcon", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 3)
        Me.ImageCollection1.Images.SetKeyName(3, "AddIcon")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.CollapeRigthIcon24x24, "CollapeRigthIcon24x24", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 4)
        Me.ImageCollection1.Images.SetKeyName(4, "CollapeRigthIcon24x24")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.DelIcon, "DelIcon", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 5)
        Me.ImageCollection1.Images.SetKeyName(5, "DelIcon")
        Me.ImageCollection1.InsertImage(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources.draw_24, "draw_24", GetType(Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources.Resources), 6)
        Me.ImageCollection1.Images.SetKeyName(6, "draw_24")
        '
        'SplashScreenManager1
        '
        Me.SplashScreenManager1.ClosingDelay = 500
        '
        'xFEC1000110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(813, 599)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC1000110"
        Me.Text = "Timbrar Complementos de Pago en Estado de Prueba"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.GridControlPagos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewPagos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.DateEditFHAFIN.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditFHAFIN.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditFHAINI.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditFHAINI.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents BarButtonItemTimbrar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageHerramientas As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupHerramientas As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents GridControlPagos As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewPagos As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents SimpleButtonBuscar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DateEditFHAFIN As DevExpress.XtraEditors.DateEdit
    Friend WithEvents DateEditFHAINI As DevExpress.XtraEditors.DateEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GridColumn_NUm_DOC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_UUID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_FolioSeries As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_FolioNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_CertificateSerialNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_InvoiceDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_FechaTimbrado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_OperationBookId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_OperationId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_ReceptorRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_ReceptorName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents GridColumn_Valido As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
