<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC650010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC650010))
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
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.bbtnIniciar = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnDetener = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.bbtnSalir = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.stapVersion = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.txtSalida = New DevExpress.XtraEditors.TextEdit()
        Me.txtEntrada = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.txtSalida.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEntrada.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Location = New System.Drawing.Point(0, 488)
        Me.StatusMinetraXtraStatusBar.Version = "9.0.30729.1"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 130)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(774, 358)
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
        Me.GridColumnFile.Caption = "Archivo"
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
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnIniciar, Me.bbtnDetener, Me.bbtnSalir, Me.stapVersion})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MaxItemId = 4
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
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.stapVersion)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'stapVersion
        '
        Me.stapVersion.Caption = "Version v2.0.5"
        Me.stapVersion.Id = 3
        Me.stapVersion.Name = "stapVersion"
        Me.stapVersion.TextAlignment = System.Drawing.StringAlignment.Near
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
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 515)
        Me.barDockControlBottom.Size = New System.Drawing.Size(774, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 63)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 452)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(774, 63)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 452)
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Symbol Restricted_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Logout.png")
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.txtSalida)
        Me.PanelControl1.Controls.Add(Me.txtEntrada)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 63)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(774, 67)
        Me.PanelControl1.TabIndex = 15
        '
        'txtSalida
        '
        Me.txtSalida.Enabled = False
        Me.txtSalida.Location = New System.Drawing.Point(120, 32)
        Me.txtSalida.MenuManager = Me.BarManager1
        Me.txtSalida.Name = "txtSalida"
        Me.txtSalida.Size = New System.Drawing.Size(552, 20)
        Me.txtSalida.TabIndex = 3
        Me.txtSalida.TabStop = False
        Me.txtSalida.ToolTip = "Directorio de salida de facturas [Interfase]."
        '
        'txtEntrada
        '
        Me.txtEntrada.Enabled = False
        Me.txtEntrada.Location = New System.Drawing.Point(120, 9)
        Me.txtEntrada.MenuManager = Me.BarManager1
        Me.txtEntrada.Name = "txtEntrada"
        Me.txtEntrada.Size = New System.Drawing.Size(552, 20)
        Me.txtEntrada.TabIndex = 2
        Me.txtEntrada.TabStop = False
        Me.txtEntrada.ToolTip = "Directorio de entrada de facturas [Interfase]."
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(12, 35)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(92, 13)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "Directorio [Salida] :"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(102, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Directorio [Entrada] :"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC650010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEC650010"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        Me.Controls.SetChildIndex(Me.GridControl1, 0)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.txtSalida.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEntrada.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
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
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents bbtnIniciar As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnDetener As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents bbtnSalir As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents stapVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtSalida As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtEntrada As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
