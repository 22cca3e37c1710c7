<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEP150010
    Inherits DevExpress.XtraEditors.XtraForm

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
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP150010))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.bbtnIniciar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnDetener = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnSalir = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.stapForm = New DevExpress.XtraBars.BarStaticItem()
        Me.stapVersion = New DevExpress.XtraBars.BarStaticItem()
        Me.stapProyect = New DevExpress.XtraBars.BarStaticItem()
        Me.stapInterfase = New DevExpress.XtraBars.BarStaticItem()
        Me.stapTime = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.tmrTime = New System.Windows.Forms.Timer(Me.components)
        Me.InformationPanelControl = New DevExpress.XtraEditors.PanelControl()
        Me.InterfaseInformationLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.ProcessedPathTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ImportPathTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportPathLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProcessedPathLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RepositoryItemHyperLinkEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.CFDStructRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.OriginalStringRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.CertificateRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.FoliosRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.DigitalSealRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.BasicContentRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.IsValidRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ImportedRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ResultMessageRepositoryItemMemoEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AbrirInterfaseFacturakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CerrarInterfaseFacturakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XtraImportCFDGrid1 = New eFacturasWinForms.XtraImportCFDGrid()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InformationPanelControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InformationPanelControl.SuspendLayout()
        CType(Me.InterfaseInformationLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InterfaseInformationLayoutControl.SuspendLayout()
        CType(Me.ProcessedPathTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportPathTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportPathLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessedPathLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDStructRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginalStringRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertificateRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DigitalSealRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BasicContentRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IsValidRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ResultMessageRepositoryItemMemoEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnIniciar, Me.bbtnDetener, Me.bbtnSalir, Me.stapVersion, Me.stapForm, Me.stapInterfase, Me.stapTime, Me.stapProyect})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MaxItemId = 9
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar1
        '
        Me.Bar1.BarName = "Tools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnIniciar), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnDetener), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnSalir)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Tools"
        '
        'bbtnIniciar
        '
        Me.bbtnIniciar.Caption = "Iniciar"
        Me.bbtnIniciar.Id = 0
        Me.bbtnIniciar.LargeImageIndex = 0
        Me.bbtnIniciar.Name = "bbtnIniciar"
        '
        'bbtnDetener
        '
        Me.bbtnDetener.Caption = "Detener"
        Me.bbtnDetener.Id = 1
        Me.bbtnDetener.LargeImageIndex = 1
        Me.bbtnDetener.Name = "bbtnDetener"
        '
        'bbtnSalir
        '
        Me.bbtnSalir.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbtnSalir.Caption = "Salir"
        Me.bbtnSalir.Id = 2
        Me.bbtnSalir.LargeImageIndex = 2
        Me.bbtnSalir.Name = "bbtnSalir"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.stapForm), New DevExpress.XtraBars.LinkPersistInfo(Me.stapVersion), New DevExpress.XtraBars.LinkPersistInfo(Me.stapProyect), New DevExpress.XtraBars.LinkPersistInfo(Me.stapInterfase), New DevExpress.XtraBars.LinkPersistInfo(Me.stapTime)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'stapForm
        '
        Me.stapForm.Caption = "xFRMNAME"
        Me.stapForm.Id = 4
        Me.stapForm.Name = "stapForm"
        Me.stapForm.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'stapVersion
        '
        Me.stapVersion.Caption = "Version v2.0.5"
        Me.stapVersion.Id = 3
        Me.stapVersion.Name = "stapVersion"
        Me.stapVersion.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'stapProyect
        '
        Me.stapProyect.Caption = "Proyecto"
        Me.stapProyect.Id = 8
        Me.stapProyect.Name = "stapProyect"
        Me.stapProyect.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'stapInterfase
        '
        Me.stapInterfase.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.stapInterfase.Caption = "Interfase"
        Me.stapInterfase.Id = 6
        Me.stapInterfase.Name = "stapInterfase"
        Me.stapInterfase.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'stapTime
        '
        Me.stapTime.Caption = "Hora"
        Me.stapTime.Id = 7
        Me.stapTime.Name = "stapTime"
        Me.stapTime.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 63)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 513)
        Me.barDockControlBottom.Size = New System.Drawing.Size(774, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 63)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 450)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 63)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 450)
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Symbol Restricted_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Logout.png")
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "La interfase @Facturak continua en operacion."
        Me.NotifyIcon1.BalloonTipTitle = "@Facturak"
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon"
        Me.NotifyIcon1.Visible = True
        '
        'tmrTime
        '
        Me.tmrTime.Interval = 1000
        '
        'InformationPanelControl
        '
        Me.InformationPanelControl.Controls.Add(Me.InterfaseInformationLayoutControl)
        Me.InformationPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.InformationPanelControl.Location = New System.Drawing.Point(0, 63)
        Me.InformationPanelControl.Name = "InformationPanelControl"
        Me.InformationPanelControl.Size = New System.Drawing.Size(774, 74)
        Me.InformationPanelControl.TabIndex = 4
        '
        'InterfaseInformationLayoutControl
        '
        Me.InterfaseInformationLayoutControl.Controls.Add(Me.ProcessedPathTextEdit)
        Me.InterfaseInformationLayoutControl.Controls.Add(Me.ImportPathTextEdit)
        Me.InterfaseInformationLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InterfaseInformationLayoutControl.Location = New System.Drawing.Point(2, 2)
        Me.InterfaseInformationLayoutControl.Name = "InterfaseInformationLayoutControl"
        Me.InterfaseInformationLayoutControl.Root = Me.LayoutControlGroup1
        Me.InterfaseInformationLayoutControl.Size = New System.Drawing.Size(770, 70)
        Me.InterfaseInformationLayoutControl.TabIndex = 9
        Me.InterfaseInformationLayoutControl.Text = "LayoutControl1"
        '
        'ProcessedPathTextEdit
        '
        Me.ProcessedPathTextEdit.Location = New System.Drawing.Point(120, 36)
        Me.ProcessedPathTextEdit.MenuManager = Me.BarManager1
        Me.ProcessedPathTextEdit.Name = "ProcessedPathTextEdit"
        Me.ProcessedPathTextEdit.Properties.ReadOnly = True
        Me.ProcessedPathTextEdit.Size = New System.Drawing.Size(638, 20)
        Me.ProcessedPathTextEdit.StyleController = Me.InterfaseInformationLayoutControl
        ToolTipTitleItem17.Text = "Directorio de Sailda"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Directorio al cual se moverán los XML de los CFDs que la interfaz ya ha procesado." &
    ""
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Fabrikam Sistemas"
        SuperToolTip5.Items.Add(ToolTipTitleItem17)
        SuperToolTip5.Items.Add(ToolTipItem17)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem18)
        Me.ProcessedPathTextEdit.SuperTip = SuperToolTip5
        Me.ProcessedPathTextEdit.TabIndex = 5
        '
        'ImportPathTextEdit
        '
        Me.ImportPathTextEdit.Location = New System.Drawing.Point(120, 12)
        Me.ImportPathTextEdit.MenuManager = Me.BarManager1
        Me.ImportPathTextEdit.Name = "ImportPathTextEdit"
        Me.ImportPathTextEdit.Properties.ReadOnly = True
        Me.ImportPathTextEdit.Size = New System.Drawing.Size(638, 20)
        Me.ImportPathTextEdit.StyleController = Me.InterfaseInformationLayoutControl
        ToolTipTitleItem11.Text = "Directorio de Entrada"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Directorio donde se encuentran los XML que la interfase debe importar."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Fabrikam Sistemas"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem11)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.ImportPathTextEdit.SuperTip = SuperToolTip6
        Me.ImportPathTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportPathLayoutControlItem, Me.ProcessedPathLayoutControlItem})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(770, 70)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ImportPathLayoutControlItem
        '
        Me.ImportPathLayoutControlItem.Control = Me.ImportPathTextEdit
        Me.ImportPathLayoutControlItem.CustomizationFormText = "Directorio de Entrada:"
        Me.ImportPathLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ImportPathLayoutControlItem.Name = "ImportPathLayoutControlItem"
        Me.ImportPathLayoutControlItem.Size = New System.Drawing.Size(750, 24)
        Me.ImportPathLayoutControlItem.Text = "Directorio de Entrada:"
        Me.ImportPathLayoutControlItem.TextSize = New System.Drawing.Size(106, 13)
        '
        'ProcessedPathLayoutControlItem
        '
        Me.ProcessedPathLayoutControlItem.Control = Me.ProcessedPathTextEdit
        Me.ProcessedPathLayoutControlItem.CustomizationFormText = "Directorio de Salida:"
        Me.ProcessedPathLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ProcessedPathLayoutControlItem.Name = "ProcessedPathLayoutControlItem"
        Me.ProcessedPathLayoutControlItem.Size = New System.Drawing.Size(750, 26)
        Me.ProcessedPathLayoutControlItem.Text = "Directorio de Salida:"
        Me.ProcessedPathLayoutControlItem.TextSize = New System.Drawing.Size(106, 13)
        '
        'RepositoryItemHyperLinkEdit2
        '
        Me.RepositoryItemHyperLinkEdit2.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit2.Name = "RepositoryItemHyperLinkEdit2"
        Me.RepositoryItemHyperLinkEdit2.SingleClick = True
        '
        'CFDStructRepositoryItemCheckEdit
        '
        Me.CFDStructRepositoryItemCheckEdit.AutoHeight = False
        Me.CFDStructRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.CFDStructRepositoryItemCheckEdit.Name = "CFDStructRepositoryItemCheckEdit"
        '
        'OriginalStringRepositoryItemCheckEdit
        '
        Me.OriginalStringRepositoryItemCheckEdit.AutoHeight = False
        Me.OriginalStringRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.OriginalStringRepositoryItemCheckEdit.Name = "OriginalStringRepositoryItemCheckEdit"
        '
        'CertificateRepositoryItemCheckEdit
        '
        Me.CertificateRepositoryItemCheckEdit.AutoHeight = False
        Me.CertificateRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.CertificateRepositoryItemCheckEdit.Name = "CertificateRepositoryItemCheckEdit"
        '
        'FoliosRepositoryItemCheckEdit
        '
        Me.FoliosRepositoryItemCheckEdit.AutoHeight = False
        Me.FoliosRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.FoliosRepositoryItemCheckEdit.Name = "FoliosRepositoryItemCheckEdit"
        '
        'DigitalSealRepositoryItemCheckEdit
        '
        Me.DigitalSealRepositoryItemCheckEdit.AutoHeight = False
        Me.DigitalSealRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.DigitalSealRepositoryItemCheckEdit.Name = "DigitalSealRepositoryItemCheckEdit"
        '
        'BasicContentRepositoryItemCheckEdit
        '
        Me.BasicContentRepositoryItemCheckEdit.AutoHeight = False
        Me.BasicContentRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.BasicContentRepositoryItemCheckEdit.Name = "BasicContentRepositoryItemCheckEdit"
        '
        'IsValidRepositoryItemCheckEdit
        '
        Me.IsValidRepositoryItemCheckEdit.AutoHeight = False
        Me.IsValidRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.IsValidRepositoryItemCheckEdit.Name = "IsValidRepositoryItemCheckEdit"
        '
        'ImportedRepositoryItemCheckEdit
        '
        Me.ImportedRepositoryItemCheckEdit.AutoHeight = False
        Me.ImportedRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.ImportedRepositoryItemCheckEdit.Name = "ImportedRepositoryItemCheckEdit"
        '
        'ResultMessageRepositoryItemMemoEdit
        '
        Me.ResultMessageRepositoryItemMemoEdit.Name = "ResultMessageRepositoryItemMemoEdit"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbrirInterfaseFacturakToolStripMenuItem, Me.CerrarInterfaseFacturakToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(214, 48)
        '
        'AbrirInterfaseFacturakToolStripMenuItem
        '
        Me.AbrirInterfaseFacturakToolStripMenuItem.Name = "AbrirInterfaseFacturakToolStripMenuItem"
        Me.AbrirInterfaseFacturakToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.AbrirInterfaseFacturakToolStripMenuItem.Text = "Abrir Interfase @Facturak"
        '
        'CerrarInterfaseFacturakToolStripMenuItem
        '
        Me.CerrarInterfaseFacturakToolStripMenuItem.Name = "CerrarInterfaseFacturakToolStripMenuItem"
        Me.CerrarInterfaseFacturakToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.CerrarInterfaseFacturakToolStripMenuItem.Text = "Cerrar Interfase @Facturak"
        '
        'XtraImportCFDGrid1
        '
        Me.XtraImportCFDGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraImportCFDGrid1.Location = New System.Drawing.Point(0, 137)
        Me.XtraImportCFDGrid1.Name = "XtraImportCFDGrid1"
        Me.XtraImportCFDGrid1.ShowValidationColums = True
        Me.XtraImportCFDGrid1.Size = New System.Drawing.Size(774, 376)
        Me.XtraImportCFDGrid1.TabIndex = 5
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEP150010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(774, 542)
        Me.Controls.Add(Me.XtraImportCFDGrid1)
        Me.Controls.Add(Me.InformationPanelControl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFEP150010"
        Me.Text = "xFEP150010"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InformationPanelControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InformationPanelControl.ResumeLayout(False)
        CType(Me.InterfaseInformationLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InterfaseInformationLayoutControl.ResumeLayout(False)
        CType(Me.ProcessedPathTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportPathTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportPathLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessedPathLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDStructRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginalStringRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertificateRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DigitalSealRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BasicContentRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IsValidRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ResultMessageRepositoryItemMemoEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents bbtnIniciar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnDetener As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnSalir As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents stapForm As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents stapVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents stapProyect As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents stapInterfase As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents stapTime As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents tmrTime As System.Windows.Forms.Timer
    Friend WithEvents InformationPanelControl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents RepositoryItemHyperLinkEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents CFDStructRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents OriginalStringRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents CertificateRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents FoliosRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DigitalSealRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents BasicContentRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents IsValidRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents ImportedRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents ResultMessageRepositoryItemMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AbrirInterfaseFacturakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CerrarInterfaseFacturakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InterfaseInformationLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ImportPathTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ImportPathLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProcessedPathTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ProcessedPathLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents XtraImportCFDGrid1 As eFacturasWinForms.XtraImportCFDGrid
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
