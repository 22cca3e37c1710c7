<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC800010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC800010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.PendientesxEmitirBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PendienteenviarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExitBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.NevaFacturaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FacturasEmitidasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FacturasCanceladasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection()
        Me.OptionsNavBarControl = New DevExpress.XtraNavBar.NavBarControl()
        Me.OptionsNavBarGroup = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NuevaFacturaNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.PendienteEmitirNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.PendienteEnviarNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.FacturasEmitidasNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.FacturasCanceladasNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.XtraMinetraToolBar1 = New LORVAVEX.MINETRA.WinForms.XtraMinetraToolBar()
        Me.ExitNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OptionsNavBarControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl.ExpandCollapseItem, Me.PendientesxEmitirBarButtonItem, Me.PendienteenviarBarButtonItem, Me.ExitBarButtonItem, Me.NevaFacturaBarButtonItem, Me.FacturasEmitidasBarButtonItem, Me.FacturasCanceladasBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl.MaxItemId = 7
        Me.RibbonControl.Name = "RibbonControl"
        Me.RibbonControl.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl.Size = New System.Drawing.Size(841, 49)
        '
        'PendientesxEmitirBarButtonItem
        '
        Me.PendientesxEmitirBarButtonItem.Caption = "Pendiente por Emitir"
        Me.PendientesxEmitirBarButtonItem.Id = 1
        Me.PendientesxEmitirBarButtonItem.LargeImageIndex = 1
        Me.PendientesxEmitirBarButtonItem.Name = "PendientesxEmitirBarButtonItem"
        '
        'PendienteenviarBarButtonItem
        '
        Me.PendienteenviarBarButtonItem.Caption = "Pendientes por Enviar"
        Me.PendienteenviarBarButtonItem.Id = 2
        Me.PendienteenviarBarButtonItem.LargeImageIndex = 2
        Me.PendienteenviarBarButtonItem.Name = "PendienteenviarBarButtonItem"
        '
        'ExitBarButtonItem
        '
        Me.ExitBarButtonItem.Caption = "Salir"
        Me.ExitBarButtonItem.Id = 3
        Me.ExitBarButtonItem.LargeImageIndex = 18
        Me.ExitBarButtonItem.Name = "ExitBarButtonItem"
        '
        'NevaFacturaBarButtonItem
        '
        Me.NevaFacturaBarButtonItem.Caption = "Nueva Factura"
        Me.NevaFacturaBarButtonItem.Id = 4
        Me.NevaFacturaBarButtonItem.LargeImageIndex = 0
        Me.NevaFacturaBarButtonItem.Name = "NevaFacturaBarButtonItem"
        '
        'FacturasEmitidasBarButtonItem
        '
        Me.FacturasEmitidasBarButtonItem.Caption = "Facturas Emitidas"
        Me.FacturasEmitidasBarButtonItem.Id = 5
        Me.FacturasEmitidasBarButtonItem.LargeImageIndex = 3
        Me.FacturasEmitidasBarButtonItem.Name = "FacturasEmitidasBarButtonItem"
        '
        'FacturasCanceladasBarButtonItem
        '
        Me.FacturasCanceladasBarButtonItem.Caption = "Facturas Canceladas"
        Me.FacturasCanceladasBarButtonItem.Id = 6
        Me.FacturasCanceladasBarButtonItem.LargeImageIndex = 4
        Me.FacturasCanceladasBarButtonItem.Name = "FacturasCanceladasBarButtonItem"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Documents New_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Documents Timestamp_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Documents Check Out_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Documents Check_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Documents Delete_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Perspective Save Configuration_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Group_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Shipping 2.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Software.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Bank 2 Add_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Building_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Graphic-Design_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Industrial_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "Industrial-2_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "Mathematics_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(15, "Printing-and-Publishing_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(16, "Security_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(17, "Mail List.png")
        Me.LargeImageCollection.Images.SetKeyName(18, "Logout.png")
        Me.LargeImageCollection.Images.SetKeyName(19, "Document Forward.png")
        Me.LargeImageCollection.Images.SetKeyName(20, "XML Data 2.png")
        Me.LargeImageCollection.Images.SetKeyName(21, "Documents Down.png")
        Me.LargeImageCollection.Images.SetKeyName(22, "Hard Drive Configuration.png")
        Me.LargeImageCollection.Images.SetKeyName(23, "Robot.png")
        Me.LargeImageCollection.Images.SetKeyName(24, "Warning.png")
        Me.LargeImageCollection.Images.SetKeyName(25, "Robot Configuration.png")
        Me.LargeImageCollection.Images.SetKeyName(26, "Global Settings.png")
        Me.LargeImageCollection.Images.SetKeyName(27, "Symbol Configuration.png")
        '
        'OptionsNavBarControl
        '
        Me.OptionsNavBarControl.ActiveGroup = Me.OptionsNavBarGroup
        Me.OptionsNavBarControl.ContentButtonHint = Nothing
        Me.OptionsNavBarControl.Dock = System.Windows.Forms.DockStyle.Left
        Me.OptionsNavBarControl.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.OptionsNavBarGroup})
        Me.OptionsNavBarControl.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.NuevaFacturaNavBarItem, Me.PendienteEmitirNavBarItem, Me.FacturasCanceladasNavBarItem, Me.PendienteEnviarNavBarItem, Me.FacturasEmitidasNavBarItem, Me.ExitNavBarItem})
        Me.OptionsNavBarControl.LargeImages = Me.LargeImageCollection
        Me.OptionsNavBarControl.Location = New System.Drawing.Point(0, 49)
        Me.OptionsNavBarControl.Name = "OptionsNavBarControl"
        Me.OptionsNavBarControl.OptionsNavPane.ExpandedWidth = 140
        Me.OptionsNavBarControl.PaintStyleKind = DevExpress.XtraNavBar.NavBarViewKind.NavigationPane
        Me.OptionsNavBarControl.Size = New System.Drawing.Size(140, 568)
        Me.OptionsNavBarControl.StoreDefaultPaintStyleName = True
        Me.OptionsNavBarControl.TabIndex = 3
        '
        'OptionsNavBarGroup
        '
        Me.OptionsNavBarGroup.Caption = "Opciones Generales"
        Me.OptionsNavBarGroup.Expanded = True
        Me.OptionsNavBarGroup.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.LargeIconsList
        Me.OptionsNavBarGroup.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.NuevaFacturaNavBarItem), New DevExpress.XtraNavBar.NavBarItemLink(Me.PendienteEmitirNavBarItem), New DevExpress.XtraNavBar.NavBarItemLink(Me.PendienteEnviarNavBarItem), New DevExpress.XtraNavBar.NavBarItemLink(Me.FacturasEmitidasNavBarItem), New DevExpress.XtraNavBar.NavBarItemLink(Me.FacturasCanceladasNavBarItem), New DevExpress.XtraNavBar.NavBarItemLink(Me.ExitNavBarItem)})
        Me.OptionsNavBarGroup.Name = "OptionsNavBarGroup"
        '
        'NuevaFacturaNavBarItem
        '
        Me.NuevaFacturaNavBarItem.Caption = "Nueva Factura"
        Me.NuevaFacturaNavBarItem.LargeImageIndex = 0
        Me.NuevaFacturaNavBarItem.Name = "NuevaFacturaNavBarItem"
        '
        'PendienteEmitirNavBarItem
        '
        Me.PendienteEmitirNavBarItem.Caption = "Pendiente de Emitir"
        Me.PendienteEmitirNavBarItem.Hint = "Edite su perfil de seguridad."
        Me.PendienteEmitirNavBarItem.LargeImageIndex = 1
        Me.PendienteEmitirNavBarItem.Name = "PendienteEmitirNavBarItem"
        '
        'PendienteEnviarNavBarItem
        '
        Me.PendienteEnviarNavBarItem.Caption = "Pendiente de Enviar"
        Me.PendienteEnviarNavBarItem.Hint = "Administración de las licencias de minetra"
        Me.PendienteEnviarNavBarItem.LargeImageIndex = 2
        Me.PendienteEnviarNavBarItem.Name = "PendienteEnviarNavBarItem"
        '
        'FacturasEmitidasNavBarItem
        '
        Me.FacturasEmitidasNavBarItem.Caption = "Facturas Emitidas"
        Me.FacturasEmitidasNavBarItem.LargeImageIndex = 3
        Me.FacturasEmitidasNavBarItem.Name = "FacturasEmitidasNavBarItem"
        '
        'FacturasCanceladasNavBarItem
        '
        Me.FacturasCanceladasNavBarItem.Caption = "Facturas Canceladas"
        Me.FacturasCanceladasNavBarItem.Hint = "Acceda al módulo de administración de bibliotecas de minetra."
        Me.FacturasCanceladasNavBarItem.LargeImageIndex = 4
        Me.FacturasCanceladasNavBarItem.Name = "FacturasCanceladasNavBarItem"
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.XtraMinetraToolBar1.keyDescriptions = New String() {"Configuración de Permisos", "Configuración General", "Configuración books", "Usuarios y contraseñas", "Licencia y proyectos", "Configuración de ejecutables", "Configuración de menus", "___ Consulta bitacora"}
        Me.XtraMinetraToolBar1.keyNames = New String() {"F2", "F5", "F6", "F8", "F9", "F10", "F12", "Ctrl>+<B"}
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(794, 49)
        Me.XtraMinetraToolBar1.Name = "XtraMinetraToolBar1"
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 568)
        Me.XtraMinetraToolBar1.TabIndex = 6
        '
        'ExitNavBarItem
        '
        Me.ExitNavBarItem.Caption = "Salir"
        Me.ExitNavBarItem.Hint = "Salir de esta pantalla"
        Me.ExitNavBarItem.LargeImageIndex = 18
        Me.ExitNavBarItem.Name = "ExitNavBarItem"
        '
        'ToolTipTitleItem7
        '
        ToolTipTitleItem7.Text = "Salir"
        '
        'ToolTipItem2
        '
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Salir de la pantalla actual y regresa a la pantalla principal."
        '
        'ToolTipTitleItem8
        '
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Sistemas Ejemplo"
        '
        'SuperToolTip1
        '
        SuperToolTip1.Items.Add(ToolTipTitleItem7)
        SuperToolTip1.Items.Add(ToolTipItem2)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip1.Items.Add(ToolTipTitleItem8)
        Me.ExitNavBarItem.SuperTip = SuperToolTip1
        '
        'xFEC800010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(841, 617)
        Me.Controls.Add(Me.XtraMinetraToolBar1)
        Me.Controls.Add(Me.OptionsNavBarControl)
        Me.Controls.Add(Me.RibbonControl)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "xFEC800010"
        Me.Ribbon = Me.RibbonControl
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OptionsNavBarControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents PendientesxEmitirBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PendienteenviarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExitBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NevaFacturaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasEmitidasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FacturasCanceladasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents OptionsNavBarControl As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents OptionsNavBarGroup As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents NuevaFacturaNavBarItem As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents PendienteEmitirNavBarItem As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents FacturasCanceladasNavBarItem As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents PendienteEnviarNavBarItem As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents FacturasEmitidasNavBarItem As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents XtraMinetraToolBar1 As LORVAVEX.MINETRA.WinForms.XtraMinetraToolBar
    Friend WithEvents ExitNavBarItem As DevExpress.XtraNavBar.NavBarItem
End Class
