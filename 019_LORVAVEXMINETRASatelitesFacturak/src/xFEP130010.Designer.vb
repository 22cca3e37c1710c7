<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEP130010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP130010))
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TitleBar = New DevExpress.XtraBars.Bar()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ToolsBar = New DevExpress.XtraBars.Bar()
        Me.bbtnIniciar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnDetener = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnSalir = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.TitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnMensaje = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFile = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnGuardado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCfd = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnImpreso = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnError = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AbrirInterfaseFacturakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CerrarInterfaseFacturakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CachedRpt_Fctrk_CFDsListado1 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.CachedRpt_Fctrk_CFDsListado2 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Version = "10.0.40219.1"
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.TitleBar, Me.ToolsBar})
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem1, Me.FormTitleBarStaticItem, Me.bbtnIniciar, Me.bbtnDetener, Me.bbtnSalir})
        Me.GeneralBarManager.LargeImages = Me.LargeImage
        Me.GeneralBarManager.MainMenu = Me.TitleBar
        Me.GeneralBarManager.MaxItemId = 21
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ReportNameRepositoryItemTextEdit})
        '
        'TitleBar
        '
        Me.TitleBar.BarName = "Main menu"
        Me.TitleBar.DockCol = 0
        Me.TitleBar.DockRow = 0
        Me.TitleBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.TitleBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.FormTitleBarStaticItem)})
        Me.TitleBar.OptionsBar.AllowQuickCustomization = False
        Me.TitleBar.OptionsBar.DrawDragBorder = False
        Me.TitleBar.OptionsBar.MultiLine = True
        Me.TitleBar.OptionsBar.UseWholeRow = True
        Me.TitleBar.Text = "Main menu"
        '
        'FormTitleBarStaticItem
        '
        Me.FormTitleBarStaticItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.FormTitleBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.FormTitleBarStaticItem.Caption = "@Facturak - Interfase"
        Me.FormTitleBarStaticItem.Id = 2
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.FormTitleBarStaticItem.Name = "FormTitleBarStaticItem"
        Me.FormTitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        Me.FormTitleBarStaticItem.Width = 32
        '
        'ToolsBar
        '
        Me.ToolsBar.BarName = "Tools"
        Me.ToolsBar.DockCol = 0
        Me.ToolsBar.DockRow = 1
        Me.ToolsBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.ToolsBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnIniciar), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnDetener), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnSalir)})
        Me.ToolsBar.OptionsBar.AllowQuickCustomization = False
        Me.ToolsBar.OptionsBar.DrawDragBorder = False
        Me.ToolsBar.OptionsBar.UseWholeRow = True
        Me.ToolsBar.Text = "Tools"
        '
        'bbtnIniciar
        '
        Me.bbtnIniciar.Caption = "Iniciar"
        Me.bbtnIniciar.Id = 18
        Me.bbtnIniciar.LargeImageIndex = 0
        Me.bbtnIniciar.Name = "bbtnIniciar"
        ToolTipTitleItem1.Text = "Iniciar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Inicie el proceso de interfaz con Facturak"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.bbtnIniciar.SuperTip = SuperToolTip1
        '
        'bbtnDetener
        '
        Me.bbtnDetener.Caption = "Detener"
        Me.bbtnDetener.Id = 19
        Me.bbtnDetener.LargeImageIndex = 1
        Me.bbtnDetener.Name = "bbtnDetener"
        ToolTipTitleItem3.Text = "Detener"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Detiene el proceso de interfaz con Facturak"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.bbtnDetener.SuperTip = SuperToolTip2
        '
        'bbtnSalir
        '
        Me.bbtnSalir.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbtnSalir.Caption = "Salir"
        Me.bbtnSalir.Id = 20
        Me.bbtnSalir.LargeImageIndex = 2
        Me.bbtnSalir.Name = "bbtnSalir"
        ToolTipTitleItem5.Text = "Salir"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Salir de esta pantalla"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.bbtnSalir.SuperTip = SuperToolTip3
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(774, 89)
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
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 89)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 455)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 89)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 455)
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
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Symbol Restricted_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Logout.png")
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'GeneralDefaultLookAndFeel
        '
        Me.GeneralDefaultLookAndFeel.LookAndFeel.SkinName = "Blue"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 89)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(774, 428)
        Me.GridControl1.TabIndex = 6
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnMensaje, Me.GridColumnFile, Me.GridColumnFecha, Me.GridColumnGuardado, Me.GridColumnCfd, Me.GridColumnImpreso, Me.GridColumnError})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "ID"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        '
        'GridColumnMensaje
        '
        Me.GridColumnMensaje.Caption = "Proceso"
        Me.GridColumnMensaje.FieldName = "Proceso"
        Me.GridColumnMensaje.Name = "GridColumnMensaje"
        Me.GridColumnMensaje.OptionsColumn.AllowEdit = False
        Me.GridColumnMensaje.OptionsColumn.ReadOnly = True
        Me.GridColumnMensaje.Visible = True
        Me.GridColumnMensaje.VisibleIndex = 0
        Me.GridColumnMensaje.Width = 281
        '
        'GridColumnFile
        '
        Me.GridColumnFile.Caption = "Remision"
        Me.GridColumnFile.FieldName = "Archivo"
        Me.GridColumnFile.Name = "GridColumnFile"
        Me.GridColumnFile.Visible = True
        Me.GridColumnFile.VisibleIndex = 1
        '
        'GridColumnFecha
        '
        Me.GridColumnFecha.Caption = "Fecha/Hora"
        Me.GridColumnFecha.DisplayFormat.FormatString = "d"
        Me.GridColumnFecha.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFecha.FieldName = "Fecha"
        Me.GridColumnFecha.Name = "GridColumnFecha"
        Me.GridColumnFecha.OptionsColumn.AllowEdit = False
        Me.GridColumnFecha.OptionsColumn.ReadOnly = True
        Me.GridColumnFecha.Visible = True
        Me.GridColumnFecha.VisibleIndex = 2
        Me.GridColumnFecha.Width = 70
        '
        'GridColumnGuardado
        '
        Me.GridColumnGuardado.Caption = "Guardado"
        Me.GridColumnGuardado.FieldName = "Guardado"
        Me.GridColumnGuardado.Name = "GridColumnGuardado"
        Me.GridColumnGuardado.OptionsColumn.AllowEdit = False
        Me.GridColumnGuardado.OptionsColumn.ReadOnly = True
        Me.GridColumnGuardado.Visible = True
        Me.GridColumnGuardado.VisibleIndex = 3
        Me.GridColumnGuardado.Width = 86
        '
        'GridColumnCfd
        '
        Me.GridColumnCfd.Caption = "CFD"
        Me.GridColumnCfd.FieldName = "CFD"
        Me.GridColumnCfd.Name = "GridColumnCfd"
        Me.GridColumnCfd.OptionsColumn.AllowEdit = False
        Me.GridColumnCfd.OptionsColumn.ReadOnly = True
        Me.GridColumnCfd.Visible = True
        Me.GridColumnCfd.VisibleIndex = 4
        Me.GridColumnCfd.Width = 86
        '
        'GridColumnImpreso
        '
        Me.GridColumnImpreso.Caption = "Impreso"
        Me.GridColumnImpreso.FieldName = "Impreso"
        Me.GridColumnImpreso.Name = "GridColumnImpreso"
        Me.GridColumnImpreso.OptionsColumn.AllowEdit = False
        Me.GridColumnImpreso.OptionsColumn.ReadOnly = True
        Me.GridColumnImpreso.Visible = True
        Me.GridColumnImpreso.VisibleIndex = 5
        Me.GridColumnImpreso.Width = 86
        '
        'GridColumnError
        '
        Me.GridColumnError.Caption = "Error"
        Me.GridColumnError.FieldName = "Error"
        Me.GridColumnError.Name = "GridColumnError"
        Me.GridColumnError.OptionsColumn.AllowEdit = False
        Me.GridColumnError.OptionsColumn.ReadOnly = True
        Me.GridColumnError.Visible = True
        Me.GridColumnError.VisibleIndex = 6
        Me.GridColumnError.Width = 54
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "La interfase @Facturak continua en operacion."
        Me.NotifyIcon1.BalloonTipTitle = "@Facturak"
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbrirInterfaseFacturakToolStripMenuItem, Me.CerrarInterfaseFacturakToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(209, 48)
        '
        'AbrirInterfaseFacturakToolStripMenuItem
        '
        Me.AbrirInterfaseFacturakToolStripMenuItem.Name = "AbrirInterfaseFacturakToolStripMenuItem"
        Me.AbrirInterfaseFacturakToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.AbrirInterfaseFacturakToolStripMenuItem.Text = "Abrir Interfase @Facturak"
        '
        'CerrarInterfaseFacturakToolStripMenuItem
        '
        Me.CerrarInterfaseFacturakToolStripMenuItem.Image = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Resources.Deleted
        Me.CerrarInterfaseFacturakToolStripMenuItem.Name = "CerrarInterfaseFacturakToolStripMenuItem"
        Me.CerrarInterfaseFacturakToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.CerrarInterfaseFacturakToolStripMenuItem.Text = "Cerrar Interfase @Facturak"
        '
        'xFEP130010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEP130010"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.GridControl1, 0)
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents TitleBar As DevExpress.XtraBars.Bar
    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ToolsBar As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMensaje As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFile As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFecha As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnGuardado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCfd As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnImpreso As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnError As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bbtnIniciar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents bbtnDetener As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnSalir As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AbrirInterfaseFacturakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CerrarInterfaseFacturakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Friend WithEvents CachedRpt_Fctrk_CFDsListado2 As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
End Class
