<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC500510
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC500510))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.BarLargeButtonItemPrint = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.FormBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UsuarioBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.MensajeBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SerieTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.HuespedTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SalidaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EntradaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.HabitacionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MetodoPagoComboBox = New System.Windows.Forms.ComboBox()
        Me.FormaPagoComboBox = New System.Windows.Forms.ComboBox()
        Me.EmailTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CuentaPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CondicionesPagoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CodigoPostalTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PaisTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LocalidadTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EstadoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MunicipioTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ColoniaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ReferenciaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NoInteriorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NoExteriorTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CalleTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RazonSocialTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RfcTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItemRfc = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItemCalle = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemNoExterior = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemNoInterior = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemReferencia = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemColonia = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemEstado = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemLocalidad = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemMunicipio = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemPais = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemCodigoPostal = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemCondicionesPago = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItemCuentaPago = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItemEmail = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem7 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem8 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemRazonSocial = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem20 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem21 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem22 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem9 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem10 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem23 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.btnCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.txtDocumento = New DevExpress.XtraEditors.TextEdit()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPageSelect = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPageDetails = New DevExpress.XtraTab.XtraTabPage()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.SerieTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HuespedTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalidaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EntradaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HabitacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CuentaPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CondicionesPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodigoPostalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaisTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocalidadTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EstadoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MunicipioTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColoniaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReferenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoInteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoExteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CalleTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RazonSocialTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RfcTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemRfc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCalle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemNoExterior, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemNoInterior, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemReferencia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemColonia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemEstado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemLocalidad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemMunicipio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemPais, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCodigoPostal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCondicionesPago, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCuentaPago, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemRazonSocial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.txtDocumento.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPageSelect.SuspendLayout()
        Me.XtraTabPageDetails.SuspendLayout()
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
        Me.BarManager1.Images = Me.SmallImageCollection
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarLargeButtonItemPrint, Me.FormBarStaticItem, Me.VersionBarStaticItem, Me.UsuarioBarStaticItem, Me.MensajeBarStaticItem})
        Me.BarManager1.LargeImages = Me.LargeImage
        Me.BarManager1.MaxItemId = 6
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar1
        '
        Me.Bar1.BarName = "Herramientas"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarLargeButtonItemPrint)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Herramientas"
        '
        'BarLargeButtonItemPrint
        '
        Me.BarLargeButtonItemPrint.Caption = "Imprimir"
        Me.BarLargeButtonItemPrint.Id = 0
        Me.BarLargeButtonItemPrint.LargeImageIndex = 0
        Me.BarLargeButtonItemPrint.Name = "BarLargeButtonItemPrint"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Barra de estado"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.FormBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.VersionBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.UsuarioBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.MensajeBarStaticItem)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Barra de estado"
        '
        'FormBarStaticItem
        '
        Me.FormBarStaticItem.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.FormBarStaticItem.Caption = "xFEC500510"
        Me.FormBarStaticItem.Id = 2
        Me.FormBarStaticItem.ImageIndex = 0
        Me.FormBarStaticItem.Name = "FormBarStaticItem"
        Me.FormBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.FormBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'VersionBarStaticItem
        '
        Me.VersionBarStaticItem.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.VersionBarStaticItem.Caption = "Version"
        Me.VersionBarStaticItem.Id = 3
        Me.VersionBarStaticItem.Name = "VersionBarStaticItem"
        Me.VersionBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'UsuarioBarStaticItem
        '
        Me.UsuarioBarStaticItem.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.UsuarioBarStaticItem.Caption = "Usuario"
        Me.UsuarioBarStaticItem.Id = 4
        Me.UsuarioBarStaticItem.ImageIndex = 1
        Me.UsuarioBarStaticItem.Name = "UsuarioBarStaticItem"
        Me.UsuarioBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.UsuarioBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        Me.UsuarioBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'MensajeBarStaticItem
        '
        Me.MensajeBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.MensajeBarStaticItem.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.MensajeBarStaticItem.Caption = "Mensajes"
        Me.MensajeBarStaticItem.Id = 5
        Me.MensajeBarStaticItem.ImageIndex = 2
        Me.MensajeBarStaticItem.Name = "MensajeBarStaticItem"
        Me.MensajeBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.MensajeBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        Me.MensajeBarStaticItem.Width = 32
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(752, 65)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 479)
        Me.barDockControlBottom.Size = New System.Drawing.Size(752, 29)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 65)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 414)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(752, 65)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 414)
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "win_32_hot.png")
        Me.SmallImageCollection.Images.SetKeyName(1, "user_32_hot.png")
        Me.SmallImageCollection.Images.SetKeyName(2, "inf_32.png")
        Me.SmallImageCollection.Images.SetKeyName(3, "zoom_16.png")
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "PrinterStart.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SerieTextEdit)
        Me.LayoutControl1.Controls.Add(Me.HuespedTextEdit)
        Me.LayoutControl1.Controls.Add(Me.SalidaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.EntradaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.HabitacionTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MetodoPagoComboBox)
        Me.LayoutControl1.Controls.Add(Me.FormaPagoComboBox)
        Me.LayoutControl1.Controls.Add(Me.EmailTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CuentaPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CondicionesPagoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CodigoPostalTextEdit)
        Me.LayoutControl1.Controls.Add(Me.PaisTextEdit)
        Me.LayoutControl1.Controls.Add(Me.LocalidadTextEdit)
        Me.LayoutControl1.Controls.Add(Me.EstadoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MunicipioTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ColoniaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ReferenciaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NoInteriorTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NoExteriorTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CalleTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RazonSocialTextEdit)
        Me.LayoutControl1.Controls.Add(Me.RfcTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(531, 0, 250, 350))
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(746, 386)
        Me.LayoutControl1.TabIndex = 4
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'SerieTextEdit
        '
        Me.SerieTextEdit.Location = New System.Drawing.Point(684, 12)
        Me.SerieTextEdit.MenuManager = Me.BarManager1
        Me.SerieTextEdit.Name = "SerieTextEdit"
        Me.SerieTextEdit.Size = New System.Drawing.Size(50, 20)
        Me.SerieTextEdit.StyleController = Me.LayoutControl1
        Me.SerieTextEdit.TabIndex = 39
        '
        'HuespedTextEdit
        '
        Me.HuespedTextEdit.Location = New System.Drawing.Point(132, 180)
        Me.HuespedTextEdit.MenuManager = Me.BarManager1
        Me.HuespedTextEdit.Name = "HuespedTextEdit"
        Me.HuespedTextEdit.Size = New System.Drawing.Size(602, 20)
        Me.HuespedTextEdit.StyleController = Me.LayoutControl1
        Me.HuespedTextEdit.TabIndex = 38
        '
        'SalidaTextEdit
        '
        Me.SalidaTextEdit.Location = New System.Drawing.Point(625, 156)
        Me.SalidaTextEdit.MenuManager = Me.BarManager1
        Me.SalidaTextEdit.Name = "SalidaTextEdit"
        Me.SalidaTextEdit.Properties.Appearance.Options.UseTextOptions = True
        Me.SalidaTextEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SalidaTextEdit.Size = New System.Drawing.Size(109, 20)
        Me.SalidaTextEdit.StyleController = Me.LayoutControl1
        Me.SalidaTextEdit.TabIndex = 37
        '
        'EntradaTextEdit
        '
        Me.EntradaTextEdit.Location = New System.Drawing.Point(389, 156)
        Me.EntradaTextEdit.MenuManager = Me.BarManager1
        Me.EntradaTextEdit.Name = "EntradaTextEdit"
        Me.EntradaTextEdit.Properties.Appearance.Options.UseTextOptions = True
        Me.EntradaTextEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.EntradaTextEdit.Size = New System.Drawing.Size(84, 20)
        Me.EntradaTextEdit.StyleController = Me.LayoutControl1
        Me.EntradaTextEdit.TabIndex = 36
        '
        'HabitacionTextEdit
        '
        Me.HabitacionTextEdit.Location = New System.Drawing.Point(132, 156)
        Me.HabitacionTextEdit.MenuManager = Me.BarManager1
        Me.HabitacionTextEdit.Name = "HabitacionTextEdit"
        Me.HabitacionTextEdit.Size = New System.Drawing.Size(50, 20)
        Me.HabitacionTextEdit.StyleController = Me.LayoutControl1
        Me.HabitacionTextEdit.TabIndex = 35
        '
        'MetodoPagoComboBox
        '
        Me.MetodoPagoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MetodoPagoComboBox.FormattingEnabled = True
        Me.MetodoPagoComboBox.Location = New System.Drawing.Point(132, 302)
        Me.MetodoPagoComboBox.Name = "MetodoPagoComboBox"
        Me.MetodoPagoComboBox.Size = New System.Drawing.Size(342, 21)
        Me.MetodoPagoComboBox.TabIndex = 32
        '
        'FormaPagoComboBox
        '
        Me.FormaPagoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormaPagoComboBox.FormattingEnabled = True
        Me.FormaPagoComboBox.Location = New System.Drawing.Point(132, 277)
        Me.FormaPagoComboBox.Name = "FormaPagoComboBox"
        Me.FormaPagoComboBox.Size = New System.Drawing.Size(342, 21)
        Me.FormaPagoComboBox.TabIndex = 30
        '
        'EmailTextEdit
        '
        Me.EmailTextEdit.Location = New System.Drawing.Point(132, 327)
        Me.EmailTextEdit.MenuManager = Me.BarManager1
        Me.EmailTextEdit.Name = "EmailTextEdit"
        Me.EmailTextEdit.Size = New System.Drawing.Size(602, 20)
        Me.EmailTextEdit.StyleController = Me.LayoutControl1
        Me.EmailTextEdit.TabIndex = 34
        '
        'CuentaPagoTextEdit
        '
        Me.CuentaPagoTextEdit.Location = New System.Drawing.Point(598, 302)
        Me.CuentaPagoTextEdit.MenuManager = Me.BarManager1
        Me.CuentaPagoTextEdit.Name = "CuentaPagoTextEdit"
        Me.CuentaPagoTextEdit.Properties.MaxLength = 5
        Me.CuentaPagoTextEdit.Size = New System.Drawing.Size(63, 20)
        Me.CuentaPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CuentaPagoTextEdit.TabIndex = 33
        '
        'CondicionesPagoTextEdit
        '
        Me.CondicionesPagoTextEdit.Location = New System.Drawing.Point(598, 277)
        Me.CondicionesPagoTextEdit.MenuManager = Me.BarManager1
        Me.CondicionesPagoTextEdit.Name = "CondicionesPagoTextEdit"
        Me.CondicionesPagoTextEdit.Properties.MaxLength = 50
        Me.CondicionesPagoTextEdit.Size = New System.Drawing.Size(136, 20)
        Me.CondicionesPagoTextEdit.StyleController = Me.LayoutControl1
        Me.CondicionesPagoTextEdit.TabIndex = 31
        '
        'CodigoPostalTextEdit
        '
        Me.CodigoPostalTextEdit.Location = New System.Drawing.Point(623, 132)
        Me.CodigoPostalTextEdit.MenuManager = Me.BarManager1
        Me.CodigoPostalTextEdit.Name = "CodigoPostalTextEdit"
        Me.CodigoPostalTextEdit.Size = New System.Drawing.Size(111, 20)
        Me.CodigoPostalTextEdit.StyleController = Me.LayoutControl1
        Me.CodigoPostalTextEdit.TabIndex = 16
        '
        'PaisTextEdit
        '
        Me.PaisTextEdit.Location = New System.Drawing.Point(386, 132)
        Me.PaisTextEdit.MenuManager = Me.BarManager1
        Me.PaisTextEdit.Name = "PaisTextEdit"
        Me.PaisTextEdit.Size = New System.Drawing.Size(85, 20)
        Me.PaisTextEdit.StyleController = Me.LayoutControl1
        Me.PaisTextEdit.TabIndex = 15
        '
        'LocalidadTextEdit
        '
        Me.LocalidadTextEdit.Location = New System.Drawing.Point(386, 108)
        Me.LocalidadTextEdit.MenuManager = Me.BarManager1
        Me.LocalidadTextEdit.Name = "LocalidadTextEdit"
        Me.LocalidadTextEdit.Size = New System.Drawing.Size(85, 20)
        Me.LocalidadTextEdit.StyleController = Me.LayoutControl1
        Me.LocalidadTextEdit.TabIndex = 14
        '
        'EstadoTextEdit
        '
        Me.EstadoTextEdit.Location = New System.Drawing.Point(132, 132)
        Me.EstadoTextEdit.MenuManager = Me.BarManager1
        Me.EstadoTextEdit.Name = "EstadoTextEdit"
        Me.EstadoTextEdit.Size = New System.Drawing.Size(103, 20)
        Me.EstadoTextEdit.StyleController = Me.LayoutControl1
        Me.EstadoTextEdit.TabIndex = 13
        '
        'MunicipioTextEdit
        '
        Me.MunicipioTextEdit.Location = New System.Drawing.Point(623, 108)
        Me.MunicipioTextEdit.MenuManager = Me.BarManager1
        Me.MunicipioTextEdit.Name = "MunicipioTextEdit"
        Me.MunicipioTextEdit.Size = New System.Drawing.Size(111, 20)
        Me.MunicipioTextEdit.StyleController = Me.LayoutControl1
        Me.MunicipioTextEdit.TabIndex = 12
        '
        'ColoniaTextEdit
        '
        Me.ColoniaTextEdit.Location = New System.Drawing.Point(132, 108)
        Me.ColoniaTextEdit.MenuManager = Me.BarManager1
        Me.ColoniaTextEdit.Name = "ColoniaTextEdit"
        Me.ColoniaTextEdit.Size = New System.Drawing.Size(103, 20)
        Me.ColoniaTextEdit.StyleController = Me.LayoutControl1
        Me.ColoniaTextEdit.TabIndex = 11
        '
        'ReferenciaTextEdit
        '
        Me.ReferenciaTextEdit.Location = New System.Drawing.Point(595, 84)
        Me.ReferenciaTextEdit.MenuManager = Me.BarManager1
        Me.ReferenciaTextEdit.Name = "ReferenciaTextEdit"
        Me.ReferenciaTextEdit.Size = New System.Drawing.Size(139, 20)
        Me.ReferenciaTextEdit.StyleController = Me.LayoutControl1
        Me.ReferenciaTextEdit.TabIndex = 10
        '
        'NoInteriorTextEdit
        '
        Me.NoInteriorTextEdit.Location = New System.Drawing.Point(359, 84)
        Me.NoInteriorTextEdit.MenuManager = Me.BarManager1
        Me.NoInteriorTextEdit.Name = "NoInteriorTextEdit"
        Me.NoInteriorTextEdit.Size = New System.Drawing.Size(112, 20)
        Me.NoInteriorTextEdit.StyleController = Me.LayoutControl1
        Me.NoInteriorTextEdit.TabIndex = 9
        '
        'NoExteriorTextEdit
        '
        Me.NoExteriorTextEdit.Location = New System.Drawing.Point(132, 84)
        Me.NoExteriorTextEdit.MenuManager = Me.BarManager1
        Me.NoExteriorTextEdit.Name = "NoExteriorTextEdit"
        Me.NoExteriorTextEdit.Size = New System.Drawing.Size(103, 20)
        Me.NoExteriorTextEdit.StyleController = Me.LayoutControl1
        Me.NoExteriorTextEdit.TabIndex = 8
        '
        'CalleTextEdit
        '
        Me.CalleTextEdit.Location = New System.Drawing.Point(132, 60)
        Me.CalleTextEdit.MenuManager = Me.BarManager1
        Me.CalleTextEdit.Name = "CalleTextEdit"
        Me.CalleTextEdit.Size = New System.Drawing.Size(602, 20)
        Me.CalleTextEdit.StyleController = Me.LayoutControl1
        Me.CalleTextEdit.TabIndex = 7
        '
        'RazonSocialTextEdit
        '
        Me.RazonSocialTextEdit.Location = New System.Drawing.Point(132, 36)
        Me.RazonSocialTextEdit.MenuManager = Me.BarManager1
        Me.RazonSocialTextEdit.Name = "RazonSocialTextEdit"
        Me.RazonSocialTextEdit.Size = New System.Drawing.Size(602, 20)
        Me.RazonSocialTextEdit.StyleController = Me.LayoutControl1
        Me.RazonSocialTextEdit.TabIndex = 6
        '
        'RfcTextEdit
        '
        Me.RfcTextEdit.Location = New System.Drawing.Point(132, 12)
        Me.RfcTextEdit.MenuManager = Me.BarManager1
        Me.RfcTextEdit.Name = "RfcTextEdit"
        Me.RfcTextEdit.Size = New System.Drawing.Size(166, 20)
        Me.RfcTextEdit.StyleController = Me.LayoutControl1
        Me.RfcTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItemRfc, Me.EmptySpaceItem1, Me.LayoutControlItemCalle, Me.LayoutControlItemNoExterior, Me.LayoutControlItemNoInterior, Me.LayoutControlItemReferencia, Me.LayoutControlItemColonia, Me.LayoutControlItemEstado, Me.LayoutControlItemLocalidad, Me.LayoutControlItemMunicipio, Me.LayoutControlItemPais, Me.LayoutControlItemCodigoPostal, Me.LayoutControlItemCondicionesPago, Me.EmptySpaceItem2, Me.EmptySpaceItem3, Me.LayoutControlItemCuentaPago, Me.EmptySpaceItem4, Me.LayoutControlItemEmail, Me.EmptySpaceItem5, Me.EmptySpaceItem6, Me.EmptySpaceItem7, Me.EmptySpaceItem8, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItemRazonSocial, Me.LayoutControlItem8, Me.LayoutControlItem20, Me.LayoutControlItem21, Me.LayoutControlItem22, Me.EmptySpaceItem9, Me.EmptySpaceItem10, Me.LayoutControlItem23})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(746, 386)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItemRfc
        '
        Me.LayoutControlItemRfc.Control = Me.RfcTextEdit
        Me.LayoutControlItemRfc.CustomizationFormText = "RFC:"
        Me.LayoutControlItemRfc.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemRfc.Name = "LayoutControlItemRfc"
        Me.LayoutControlItemRfc.Size = New System.Drawing.Size(290, 24)
        Me.LayoutControlItemRfc.Text = "RFC:"
        Me.LayoutControlItemRfc.TextSize = New System.Drawing.Size(118, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(290, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(262, 24)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItemCalle
        '
        Me.LayoutControlItemCalle.Control = Me.CalleTextEdit
        Me.LayoutControlItemCalle.CustomizationFormText = "Calle:"
        Me.LayoutControlItemCalle.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItemCalle.Name = "LayoutControlItemCalle"
        Me.LayoutControlItemCalle.Size = New System.Drawing.Size(726, 24)
        Me.LayoutControlItemCalle.Text = "Calle:"
        Me.LayoutControlItemCalle.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemNoExterior
        '
        Me.LayoutControlItemNoExterior.Control = Me.NoExteriorTextEdit
        Me.LayoutControlItemNoExterior.CustomizationFormText = "No. Exterior:"
        Me.LayoutControlItemNoExterior.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItemNoExterior.Name = "LayoutControlItemNoExterior"
        Me.LayoutControlItemNoExterior.Size = New System.Drawing.Size(227, 24)
        Me.LayoutControlItemNoExterior.Text = "No. Exterior:"
        Me.LayoutControlItemNoExterior.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemNoInterior
        '
        Me.LayoutControlItemNoInterior.Control = Me.NoInteriorTextEdit
        Me.LayoutControlItemNoInterior.CustomizationFormText = "No. Interior:"
        Me.LayoutControlItemNoInterior.Location = New System.Drawing.Point(227, 72)
        Me.LayoutControlItemNoInterior.Name = "LayoutControlItemNoInterior"
        Me.LayoutControlItemNoInterior.Size = New System.Drawing.Size(236, 24)
        Me.LayoutControlItemNoInterior.Text = "No. Interior:"
        Me.LayoutControlItemNoInterior.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemReferencia
        '
        Me.LayoutControlItemReferencia.Control = Me.ReferenciaTextEdit
        Me.LayoutControlItemReferencia.CustomizationFormText = "Referencia:"
        Me.LayoutControlItemReferencia.Location = New System.Drawing.Point(463, 72)
        Me.LayoutControlItemReferencia.Name = "LayoutControlItemReferencia"
        Me.LayoutControlItemReferencia.Size = New System.Drawing.Size(263, 24)
        Me.LayoutControlItemReferencia.Text = "Referencia:"
        Me.LayoutControlItemReferencia.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemColonia
        '
        Me.LayoutControlItemColonia.Control = Me.ColoniaTextEdit
        Me.LayoutControlItemColonia.CustomizationFormText = "Colonia: "
        Me.LayoutControlItemColonia.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItemColonia.Name = "LayoutControlItemColonia"
        Me.LayoutControlItemColonia.Size = New System.Drawing.Size(227, 24)
        Me.LayoutControlItemColonia.Text = "Colonia: "
        Me.LayoutControlItemColonia.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemEstado
        '
        Me.LayoutControlItemEstado.Control = Me.EstadoTextEdit
        Me.LayoutControlItemEstado.CustomizationFormText = "Estado:"
        Me.LayoutControlItemEstado.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItemEstado.Name = "LayoutControlItemEstado"
        Me.LayoutControlItemEstado.Size = New System.Drawing.Size(227, 24)
        Me.LayoutControlItemEstado.Text = "Estado:"
        Me.LayoutControlItemEstado.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemLocalidad
        '
        Me.LayoutControlItemLocalidad.Control = Me.LocalidadTextEdit
        Me.LayoutControlItemLocalidad.CustomizationFormText = "Localidad:"
        Me.LayoutControlItemLocalidad.Location = New System.Drawing.Point(254, 96)
        Me.LayoutControlItemLocalidad.Name = "LayoutControlItemLocalidad"
        Me.LayoutControlItemLocalidad.Size = New System.Drawing.Size(209, 24)
        Me.LayoutControlItemLocalidad.Text = "Localidad:"
        Me.LayoutControlItemLocalidad.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemMunicipio
        '
        Me.LayoutControlItemMunicipio.Control = Me.MunicipioTextEdit
        Me.LayoutControlItemMunicipio.CustomizationFormText = "Municipio:"
        Me.LayoutControlItemMunicipio.Location = New System.Drawing.Point(491, 96)
        Me.LayoutControlItemMunicipio.Name = "LayoutControlItemMunicipio"
        Me.LayoutControlItemMunicipio.Size = New System.Drawing.Size(235, 24)
        Me.LayoutControlItemMunicipio.Text = "Municipio:"
        Me.LayoutControlItemMunicipio.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemPais
        '
        Me.LayoutControlItemPais.Control = Me.PaisTextEdit
        Me.LayoutControlItemPais.CustomizationFormText = "Pais:"
        Me.LayoutControlItemPais.Location = New System.Drawing.Point(254, 120)
        Me.LayoutControlItemPais.Name = "LayoutControlItemPais"
        Me.LayoutControlItemPais.Size = New System.Drawing.Size(209, 24)
        Me.LayoutControlItemPais.Text = "Pais:"
        Me.LayoutControlItemPais.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemCodigoPostal
        '
        Me.LayoutControlItemCodigoPostal.Control = Me.CodigoPostalTextEdit
        Me.LayoutControlItemCodigoPostal.CustomizationFormText = "Codigo Postal:"
        Me.LayoutControlItemCodigoPostal.Location = New System.Drawing.Point(491, 120)
        Me.LayoutControlItemCodigoPostal.Name = "LayoutControlItemCodigoPostal"
        Me.LayoutControlItemCodigoPostal.Size = New System.Drawing.Size(235, 24)
        Me.LayoutControlItemCodigoPostal.Text = "Codigo Postal:"
        Me.LayoutControlItemCodigoPostal.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemCondicionesPago
        '
        Me.LayoutControlItemCondicionesPago.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItemCondicionesPago.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItemCondicionesPago.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemCondicionesPago.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemCondicionesPago.Control = Me.CondicionesPagoTextEdit
        Me.LayoutControlItemCondicionesPago.CustomizationFormText = "LayoutControlItem15"
        Me.LayoutControlItemCondicionesPago.Location = New System.Drawing.Point(466, 265)
        Me.LayoutControlItemCondicionesPago.Name = "LayoutControlItemCondicionesPago"
        Me.LayoutControlItemCondicionesPago.Size = New System.Drawing.Size(260, 25)
        Me.LayoutControlItemCondicionesPago.Text = "Condiciones de Pago:"
        Me.LayoutControlItemCondicionesPago.TextSize = New System.Drawing.Size(118, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 192)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(726, 73)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 339)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(726, 27)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItemCuentaPago
        '
        Me.LayoutControlItemCuentaPago.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItemCuentaPago.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItemCuentaPago.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemCuentaPago.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemCuentaPago.Control = Me.CuentaPagoTextEdit
        Me.LayoutControlItemCuentaPago.CustomizationFormText = "No. Cuenta de Pago:"
        Me.LayoutControlItemCuentaPago.Location = New System.Drawing.Point(466, 290)
        Me.LayoutControlItemCuentaPago.Name = "LayoutControlItemCuentaPago"
        Me.LayoutControlItemCuentaPago.Size = New System.Drawing.Size(187, 25)
        Me.LayoutControlItemCuentaPago.Text = "No. Cuenta de Pago:"
        Me.LayoutControlItemCuentaPago.TextSize = New System.Drawing.Size(118, 13)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(653, 290)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(73, 25)
        Me.EmptySpaceItem4.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItemEmail
        '
        Me.LayoutControlItemEmail.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItemEmail.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemEmail.Control = Me.EmailTextEdit
        Me.LayoutControlItemEmail.CustomizationFormText = "Email:"
        Me.LayoutControlItemEmail.Location = New System.Drawing.Point(0, 315)
        Me.LayoutControlItemEmail.Name = "LayoutControlItemEmail"
        Me.LayoutControlItemEmail.Size = New System.Drawing.Size(726, 24)
        Me.LayoutControlItemEmail.Text = "Email:"
        Me.LayoutControlItemEmail.TextSize = New System.Drawing.Size(118, 13)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(227, 96)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(27, 24)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(463, 96)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(28, 24)
        Me.EmptySpaceItem6.Text = "EmptySpaceItem6"
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(227, 120)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(27, 24)
        Me.EmptySpaceItem7.Text = "EmptySpaceItem7"
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(463, 120)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(28, 24)
        Me.EmptySpaceItem8.Text = "EmptySpaceItem8"
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.FormaPagoComboBox
        Me.LayoutControlItem1.CustomizationFormText = "Forma de Pago"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 265)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(466, 25)
        Me.LayoutControlItem1.Text = "Forma de Pago"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.MetodoPagoComboBox
        Me.LayoutControlItem2.CustomizationFormText = "Metodo de Pago:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 290)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(466, 25)
        Me.LayoutControlItem2.Text = "Metodo de Pago:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItemRazonSocial
        '
        Me.LayoutControlItemRazonSocial.Control = Me.RazonSocialTextEdit
        Me.LayoutControlItemRazonSocial.CustomizationFormText = "Razón Social:"
        Me.LayoutControlItemRazonSocial.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItemRazonSocial.Name = "LayoutControlItemRazonSocial"
        Me.LayoutControlItemRazonSocial.Size = New System.Drawing.Size(726, 24)
        Me.LayoutControlItemRazonSocial.Text = "Razón Social:"
        Me.LayoutControlItemRazonSocial.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.HabitacionTextEdit
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(174, 24)
        Me.LayoutControlItem8.Text = "Habitación:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.EntradaTextEdit
        Me.LayoutControlItem20.CustomizationFormText = "F. Entrada:"
        Me.LayoutControlItem20.Location = New System.Drawing.Point(257, 144)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(208, 24)
        Me.LayoutControlItem20.Text = "F. Entrada:"
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.SalidaTextEdit
        Me.LayoutControlItem21.CustomizationFormText = "F. Salida:"
        Me.LayoutControlItem21.Location = New System.Drawing.Point(493, 144)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(233, 24)
        Me.LayoutControlItem21.Text = "F. Salida:"
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.HuespedTextEdit
        Me.LayoutControlItem22.CustomizationFormText = "Huesped:"
        Me.LayoutControlItem22.Location = New System.Drawing.Point(0, 168)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Size = New System.Drawing.Size(726, 24)
        Me.LayoutControlItem22.Text = "Huesped:"
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(118, 13)
        '
        'EmptySpaceItem9
        '
        Me.EmptySpaceItem9.AllowHotTrack = False
        Me.EmptySpaceItem9.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Location = New System.Drawing.Point(174, 144)
        Me.EmptySpaceItem9.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Size = New System.Drawing.Size(83, 24)
        Me.EmptySpaceItem9.Text = "EmptySpaceItem9"
        Me.EmptySpaceItem9.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem10
        '
        Me.EmptySpaceItem10.AllowHotTrack = False
        Me.EmptySpaceItem10.CustomizationFormText = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Location = New System.Drawing.Point(465, 144)
        Me.EmptySpaceItem10.Name = "EmptySpaceItem10"
        Me.EmptySpaceItem10.Size = New System.Drawing.Size(28, 24)
        Me.EmptySpaceItem10.Text = "EmptySpaceItem10"
        Me.EmptySpaceItem10.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.SerieTextEdit
        Me.LayoutControlItem23.CustomizationFormText = "Serie:"
        Me.LayoutControlItem23.Location = New System.Drawing.Point(552, 0)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(174, 24)
        Me.LayoutControlItem23.Text = "Serie:"
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(118, 13)
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.btnCancelar)
        Me.GroupControl1.Controls.Add(Me.btnAceptar)
        Me.GroupControl1.Controls.Add(Me.txtDocumento)
        Me.GroupControl1.Location = New System.Drawing.Point(220, 143)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(310, 113)
        Me.GroupControl1.TabIndex = 2
        Me.GroupControl1.Text = "Seleccione Documento"
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(188, 70)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 30)
        Me.btnCancelar.TabIndex = 5
        Me.btnCancelar.Text = "Cancelar"
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(78, 70)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(104, 30)
        Me.btnAceptar.TabIndex = 4
        Me.btnAceptar.Text = "Aceptar"
        '
        'txtDocumento
        '
        Me.txtDocumento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocumento.Location = New System.Drawing.Point(18, 28)
        Me.txtDocumento.MenuManager = Me.BarManager1
        Me.txtDocumento.Name = "txtDocumento"
        Me.txtDocumento.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDocumento.Properties.Appearance.Options.UseFont = True
        Me.txtDocumento.Size = New System.Drawing.Size(274, 26)
        Me.txtDocumento.TabIndex = 3
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 65)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPageSelect
        Me.XtraTabControl1.Size = New System.Drawing.Size(752, 414)
        Me.XtraTabControl1.TabIndex = 1
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPageSelect, Me.XtraTabPageDetails})
        '
        'XtraTabPageSelect
        '
        Me.XtraTabPageSelect.Controls.Add(Me.GroupControl1)
        Me.XtraTabPageSelect.Name = "XtraTabPageSelect"
        Me.XtraTabPageSelect.Size = New System.Drawing.Size(746, 386)
        Me.XtraTabPageSelect.Text = "Facturas"
        '
        'XtraTabPageDetails
        '
        Me.XtraTabPageDetails.Controls.Add(Me.LayoutControl1)
        Me.XtraTabPageDetails.Name = "XtraTabPageDetails"
        Me.XtraTabPageDetails.PageEnabled = False
        Me.XtraTabPageDetails.Size = New System.Drawing.Size(746, 386)
        Me.XtraTabPageDetails.Text = "Detalles"
        '
        'xFEC500510
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(752, 508)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC500510"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Facturak"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.SerieTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HuespedTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalidaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EntradaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HabitacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CuentaPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CondicionesPagoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodigoPostalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaisTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocalidadTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EstadoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MunicipioTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColoniaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReferenciaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoInteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoExteriorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CalleTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RazonSocialTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RfcTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemRfc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCalle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemNoExterior, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemNoInterior, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemReferencia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemColonia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemEstado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemLocalidad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemMunicipio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemPais, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCodigoPostal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCondicionesPago, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCuentaPago, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemRazonSocial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.txtDocumento.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPageSelect.ResumeLayout(False)
        Me.XtraTabPageDetails.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents NoExteriorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CalleTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RazonSocialTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RfcTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItemRfc As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemRazonSocial As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItemCalle As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemNoExterior As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LocalidadTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EstadoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents MunicipioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ColoniaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ReferenciaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NoInteriorTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItemNoInterior As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemReferencia As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemColonia As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemMunicipio As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemEstado As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemLocalidad As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CodigoPostalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PaisTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItemPais As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemCodigoPostal As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CondicionesPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItemCondicionesPago As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents CuentaPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItemCuentaPago As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmailTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItemEmail As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BarLargeButtonItemPrint As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem7 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem8 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtDocumento As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnAceptar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPageDetails As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPageSelect As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FormBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents VersionBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents UsuarioBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents MensajeBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents FormaPagoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MetodoPagoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents HuespedTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SalidaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EntradaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents HabitacionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem20 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem21 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem22 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem9 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem10 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SerieTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem23 As DevExpress.XtraLayout.LayoutControlItem
End Class
