<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFEC700011
    Inherits WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC700011))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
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
        Me.RibbonPageOpciones = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupDocumentOptions = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemSave = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.SmallImageStatus = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.AddendaGeneralCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.TipoComprobanteButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LabelControlInstruccion3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControlInstruccion2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControlInstruccion = New DevExpress.XtraEditors.LabelControl()
        Me.ButtonEditXMLFile = New DevExpress.XtraEditors.ButtonEdit()
        Me.TextEditNombre = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditRFC = New DevExpress.XtraEditors.TextEdit()
        Me.AddendaTypeLookupEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.AddendaViewLookupEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.AddendaBookLookupEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.AddendaComplementoCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SimpleButtonAddRfc = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItemRFC = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemName = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemXMLFile = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemAdendaBook = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemAddendaView = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemAddendaComplemento = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItemAddendaType = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TipoComprobanteLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.AddendaGeneralCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoComprobanteButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEditXMLFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditNombre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AddendaTypeLookupEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AddendaViewLookupEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AddendaBookLookupEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AddendaComplementoCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemRFC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemXMLFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemAdendaBook, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemAddendaView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemAddendaComplemento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemAddendaType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoComprobanteLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemSave})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageOpciones})
        Me.RibbonControl.Size = New System.Drawing.Size(776, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(776, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'RibbonPageOpciones
        '
        Me.RibbonPageOpciones.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupDocumentOptions})
        Me.RibbonPageOpciones.Name = "RibbonPageOpciones"
        Me.RibbonPageOpciones.Text = "Opciones del documento"
        '
        'RibbonPageGroupDocumentOptions
        '
        Me.RibbonPageGroupDocumentOptions.ItemLinks.Add(Me.BarButtonItemSave)
        Me.RibbonPageGroupDocumentOptions.Name = "RibbonPageGroupDocumentOptions"
        '
        'BarButtonItemSave
        '
        Me.BarButtonItemSave.Caption = "Guardar"
        Me.BarButtonItemSave.Id = 7
        Me.BarButtonItemSave.LargeImageIndex = 30
        Me.BarButtonItemSave.Name = "BarButtonItemSave"
        ToolTipTitleItem1.Text = "Guardar Documento"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Almacena los datos capturador o editados dentro del sistema."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItemSave.SuperTip = SuperToolTip1
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents New_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Timestamp_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Documents Check Out_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "Documents Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Perspective Save Configuration_32x32.png")
        Me.LargeImage.Images.SetKeyName(6, "Group_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Shipping 2.png")
        Me.LargeImage.Images.SetKeyName(8, "Software.png")
        Me.LargeImage.Images.SetKeyName(9, "Bank 2 Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(10, "Building_32x32.png")
        Me.LargeImage.Images.SetKeyName(11, "Graphic-Design_32x32.png")
        Me.LargeImage.Images.SetKeyName(12, "Industrial_32x32.png")
        Me.LargeImage.Images.SetKeyName(13, "Industrial-2_32x32.png")
        Me.LargeImage.Images.SetKeyName(14, "Mathematics_32x32.png")
        Me.LargeImage.Images.SetKeyName(15, "Printing-and-Publishing_32x32.png")
        Me.LargeImage.Images.SetKeyName(16, "Security_32x32.png")
        Me.LargeImage.Images.SetKeyName(17, "Mail List.png")
        Me.LargeImage.Images.SetKeyName(18, "Logout.png")
        Me.LargeImage.Images.SetKeyName(19, "Document Forward.png")
        Me.LargeImage.Images.SetKeyName(20, "XML Data 2.png")
        Me.LargeImage.Images.SetKeyName(21, "Documents Down.png")
        Me.LargeImage.Images.SetKeyName(22, "Hard Drive Configuration.png")
        Me.LargeImage.Images.SetKeyName(23, "Robot.png")
        Me.LargeImage.Images.SetKeyName(24, "Warning.png")
        Me.LargeImage.Images.SetKeyName(25, "Robot Configuration.png")
        Me.LargeImage.Images.SetKeyName(26, "Global Settings.png")
        Me.LargeImage.Images.SetKeyName(27, "Symbol Configuration.png")
        Me.LargeImage.Images.SetKeyName(28, "Documents Edit 2.png")
        Me.LargeImage.Images.SetKeyName(29, "Save 2.png")
        Me.LargeImage.Images.SetKeyName(30, "Save.png")
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageSize = New System.Drawing.Size(12, 12)
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Robot Configuration.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.AddendaGeneralCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoComprobanteButtonEdit)
        Me.LayoutControl1.Controls.Add(Me.LabelControlInstruccion3)
        Me.LayoutControl1.Controls.Add(Me.LabelControlInstruccion2)
        Me.LayoutControl1.Controls.Add(Me.LabelControlInstruccion)
        Me.LayoutControl1.Controls.Add(Me.ButtonEditXMLFile)
        Me.LayoutControl1.Controls.Add(Me.TextEditNombre)
        Me.LayoutControl1.Controls.Add(Me.TextEditRFC)
        Me.LayoutControl1.Controls.Add(Me.AddendaTypeLookupEdit)
        Me.LayoutControl1.Controls.Add(Me.AddendaViewLookupEdit)
        Me.LayoutControl1.Controls.Add(Me.AddendaBookLookupEdit)
        Me.LayoutControl1.Controls.Add(Me.AddendaComplementoCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SimpleButtonAddRfc)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(782, 312, 449, 469)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(776, 417)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'AddendaGeneralCheckEdit
        '
        Me.AddendaGeneralCheckEdit.Location = New System.Drawing.Point(623, 12)
        Me.AddendaGeneralCheckEdit.MenuManager = Me.RibbonControl
        Me.AddendaGeneralCheckEdit.Name = "AddendaGeneralCheckEdit"
        Me.AddendaGeneralCheckEdit.Properties.Caption = "¿Es Addenda General?"
        Me.AddendaGeneralCheckEdit.Size = New System.Drawing.Size(141, 19)
        Me.AddendaGeneralCheckEdit.StyleController = Me.LayoutControl1
        Me.AddendaGeneralCheckEdit.TabIndex = 16
        '
        'TipoComprobanteButtonEdit
        '
        Me.TipoComprobanteButtonEdit.Location = New System.Drawing.Point(106, 62)
        Me.TipoComprobanteButtonEdit.MenuManager = Me.RibbonControl
        Me.TipoComprobanteButtonEdit.Name = "TipoComprobanteButtonEdit"
        Me.TipoComprobanteButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TipoComprobanteButtonEdit.Properties.ReadOnly = True
        Me.TipoComprobanteButtonEdit.Size = New System.Drawing.Size(658, 20)
        Me.TipoComprobanteButtonEdit.StyleController = Me.LayoutControl1
        Me.TipoComprobanteButtonEdit.TabIndex = 15
        '
        'LabelControlInstruccion3
        '
        Me.LabelControlInstruccion3.Location = New System.Drawing.Point(287, 158)
        Me.LabelControlInstruccion3.Name = "LabelControlInstruccion3"
        Me.LabelControlInstruccion3.Size = New System.Drawing.Size(108, 13)
        Me.LabelControlInstruccion3.StyleController = Me.LayoutControl1
        Me.LabelControlInstruccion3.TabIndex = 14
        Me.LabelControlInstruccion3.Text = "ctrl + supr para borrar"
        '
        'LabelControlInstruccion2
        '
        Me.LabelControlInstruccion2.Location = New System.Drawing.Point(287, 134)
        Me.LabelControlInstruccion2.Name = "LabelControlInstruccion2"
        Me.LabelControlInstruccion2.Size = New System.Drawing.Size(108, 13)
        Me.LabelControlInstruccion2.StyleController = Me.LayoutControl1
        Me.LabelControlInstruccion2.TabIndex = 13
        Me.LabelControlInstruccion2.Text = "ctrl + supr para borrar"
        '
        'LabelControlInstruccion
        '
        Me.LabelControlInstruccion.Location = New System.Drawing.Point(287, 110)
        Me.LabelControlInstruccion.Name = "LabelControlInstruccion"
        Me.LabelControlInstruccion.Size = New System.Drawing.Size(108, 13)
        Me.LabelControlInstruccion.StyleController = Me.LayoutControl1
        Me.LabelControlInstruccion.TabIndex = 12
        Me.LabelControlInstruccion.Text = "ctrl + supr para borrar"
        '
        'ButtonEditXMLFile
        '
        Me.ButtonEditXMLFile.EnterMoveNextControl = True
        Me.ButtonEditXMLFile.Location = New System.Drawing.Point(106, 86)
        Me.ButtonEditXMLFile.MenuManager = Me.RibbonControl
        Me.ButtonEditXMLFile.Name = "ButtonEditXMLFile"
        Me.ButtonEditXMLFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.F8), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.ButtonEditXMLFile.Size = New System.Drawing.Size(658, 20)
        Me.ButtonEditXMLFile.StyleController = Me.LayoutControl1
        Me.ButtonEditXMLFile.TabIndex = 6
        '
        'TextEditNombre
        '
        Me.TextEditNombre.EnterMoveNextControl = True
        Me.TextEditNombre.Location = New System.Drawing.Point(106, 38)
        Me.TextEditNombre.MenuManager = Me.RibbonControl
        Me.TextEditNombre.Name = "TextEditNombre"
        Me.TextEditNombre.Properties.AllowFocused = False
        Me.TextEditNombre.Size = New System.Drawing.Size(363, 20)
        Me.TextEditNombre.StyleController = Me.LayoutControl1
        Me.TextEditNombre.TabIndex = 5
        '
        'TextEditRFC
        '
        Me.TextEditRFC.Location = New System.Drawing.Point(106, 12)
        Me.TextEditRFC.MenuManager = Me.RibbonControl
        Me.TextEditRFC.Name = "TextEditRFC"
        Me.TextEditRFC.Size = New System.Drawing.Size(137, 20)
        Me.TextEditRFC.StyleController = Me.LayoutControl1
        Me.TextEditRFC.TabIndex = 4
        '
        'AddendaTypeLookupEdit
        '
        Me.AddendaTypeLookupEdit.EditValue = CType(0, Short)
        Me.AddendaTypeLookupEdit.EnterMoveNextControl = True
        Me.AddendaTypeLookupEdit.Location = New System.Drawing.Point(106, 110)
        Me.AddendaTypeLookupEdit.MenuManager = Me.RibbonControl
        Me.AddendaTypeLookupEdit.Name = "AddendaTypeLookupEdit"
        Me.AddendaTypeLookupEdit.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.AddendaTypeLookupEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AddendaTypeLookupEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("NUM_DOC", "Id", 5, DevExpress.Utils.FormatType.None, "", False, DevExpress.Utils.HorzAlignment.[Default]), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("code", "Código"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("description", "Descripción")})
        Me.AddendaTypeLookupEdit.Properties.NullText = "0"
        Me.AddendaTypeLookupEdit.Properties.NullValuePrompt = "0"
        Me.AddendaTypeLookupEdit.Properties.NullValuePromptShowForEmptyValue = True
        Me.AddendaTypeLookupEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.AddendaTypeLookupEdit.Size = New System.Drawing.Size(177, 20)
        Me.AddendaTypeLookupEdit.StyleController = Me.LayoutControl1
        Me.AddendaTypeLookupEdit.TabIndex = 7
        '
        'AddendaViewLookupEdit
        '
        Me.AddendaViewLookupEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AddendaViewLookupEdit.EnterMoveNextControl = True
        Me.AddendaViewLookupEdit.Location = New System.Drawing.Point(106, 158)
        Me.AddendaViewLookupEdit.MenuManager = Me.RibbonControl
        Me.AddendaViewLookupEdit.Name = "AddendaViewLookupEdit"
        Me.AddendaViewLookupEdit.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.AddendaViewLookupEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AddendaViewLookupEdit.Properties.NullText = "0"
        Me.AddendaViewLookupEdit.Properties.NullValuePrompt = "0"
        Me.AddendaViewLookupEdit.Properties.NullValuePromptShowForEmptyValue = True
        Me.AddendaViewLookupEdit.Size = New System.Drawing.Size(177, 20)
        Me.AddendaViewLookupEdit.StyleController = Me.LayoutControl1
        Me.AddendaViewLookupEdit.TabIndex = 9
        '
        'AddendaBookLookupEdit
        '
        Me.AddendaBookLookupEdit.EditValue = "0"
        Me.AddendaBookLookupEdit.EnterMoveNextControl = True
        Me.AddendaBookLookupEdit.Location = New System.Drawing.Point(106, 134)
        Me.AddendaBookLookupEdit.MenuManager = Me.RibbonControl
        Me.AddendaBookLookupEdit.Name = "AddendaBookLookupEdit"
        Me.AddendaBookLookupEdit.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.AddendaBookLookupEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AddendaBookLookupEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("cve_bloq", "Id", 20, DevExpress.Utils.FormatType.None, "", False, DevExpress.Utils.HorzAlignment.[Default]), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("des_bloq", "Nombre")})
        Me.AddendaBookLookupEdit.Properties.NullText = "0"
        Me.AddendaBookLookupEdit.Properties.NullValuePrompt = "0"
        Me.AddendaBookLookupEdit.Properties.NullValuePromptShowForEmptyValue = True
        Me.AddendaBookLookupEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.AddendaBookLookupEdit.Size = New System.Drawing.Size(177, 20)
        Me.AddendaBookLookupEdit.StyleController = Me.LayoutControl1
        Me.AddendaBookLookupEdit.TabIndex = 8
        '
        'AddendaComplementoCheckEdit
        '
        Me.AddendaComplementoCheckEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AddendaComplementoCheckEdit.EnterMoveNextControl = True
        Me.AddendaComplementoCheckEdit.Location = New System.Drawing.Point(12, 182)
        Me.AddendaComplementoCheckEdit.MenuManager = Me.RibbonControl
        Me.AddendaComplementoCheckEdit.Name = "AddendaComplementoCheckEdit"
        Me.AddendaComplementoCheckEdit.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.[Default]
        Me.AddendaComplementoCheckEdit.Properties.Caption = "¿Es Complemento Detallista?"
        Me.AddendaComplementoCheckEdit.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered
        Me.AddendaComplementoCheckEdit.Properties.NullText = "0"
        Me.AddendaComplementoCheckEdit.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.AddendaComplementoCheckEdit.Size = New System.Drawing.Size(271, 19)
        Me.AddendaComplementoCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "¿Es Complemento Detallista?"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Indica si la addenda debe agregarse en la seccion de complemento detallista (HEB," &
    " Liverpool, etc)"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.AddendaComplementoCheckEdit.SuperTip = SuperToolTip2
        Me.AddendaComplementoCheckEdit.TabIndex = 10
        '
        'SimpleButtonAddRfc
        '
        Me.SimpleButtonAddRfc.Location = New System.Drawing.Point(247, 12)
        Me.SimpleButtonAddRfc.Name = "SimpleButtonAddRfc"
        Me.SimpleButtonAddRfc.Size = New System.Drawing.Size(109, 22)
        Me.SimpleButtonAddRfc.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Alta de RFC"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Guarda la información de nuevos clientes en el sistema."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Rallenia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.SimpleButtonAddRfc.SuperTip = SuperToolTip3
        Me.SimpleButtonAddRfc.TabIndex = 11
        Me.SimpleButtonAddRfc.Text = "Alta RFC"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItemRFC, Me.LayoutControlItemName, Me.LayoutControlItemXMLFile, Me.LayoutControlItemAdendaBook, Me.LayoutControlItemAddendaView, Me.LayoutControlItemAddendaComplemento, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.LayoutControlGroup2, Me.LayoutControlItemAddendaType, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.EmptySpaceItem3, Me.EmptySpaceItem5, Me.EmptySpaceItem6, Me.LayoutControlItem4, Me.LayoutControlItem1, Me.TipoComprobanteLayoutControlItem, Me.LayoutControlItem5})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(776, 417)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItemRFC
        '
        Me.LayoutControlItemRFC.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemRFC.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemRFC.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemRFC.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemRFC.Control = Me.TextEditRFC
        Me.LayoutControlItemRFC.CustomizationFormText = "RFC :"
        Me.LayoutControlItemRFC.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemRFC.Name = "LayoutControlItemRFC"
        Me.LayoutControlItemRFC.Size = New System.Drawing.Size(235, 26)
        Me.LayoutControlItemRFC.Text = "RFC :"
        Me.LayoutControlItemRFC.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItemName
        '
        Me.LayoutControlItemName.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemName.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemName.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemName.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemName.Control = Me.TextEditNombre
        Me.LayoutControlItemName.CustomizationFormText = "Nombre :"
        Me.LayoutControlItemName.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItemName.Name = "LayoutControlItemName"
        Me.LayoutControlItemName.Size = New System.Drawing.Size(461, 24)
        Me.LayoutControlItemName.Text = "Nombre :"
        Me.LayoutControlItemName.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItemXMLFile
        '
        Me.LayoutControlItemXMLFile.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemXMLFile.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemXMLFile.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemXMLFile.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemXMLFile.Control = Me.ButtonEditXMLFile
        Me.LayoutControlItemXMLFile.CustomizationFormText = "Archivo :"
        Me.LayoutControlItemXMLFile.Location = New System.Drawing.Point(0, 74)
        Me.LayoutControlItemXMLFile.Name = "LayoutControlItemXMLFile"
        Me.LayoutControlItemXMLFile.Size = New System.Drawing.Size(756, 24)
        Me.LayoutControlItemXMLFile.Text = "Archivo XML :"
        Me.LayoutControlItemXMLFile.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItemAdendaBook
        '
        Me.LayoutControlItemAdendaBook.Control = Me.AddendaBookLookupEdit
        Me.LayoutControlItemAdendaBook.CustomizationFormText = "Book de Addenda :"
        Me.LayoutControlItemAdendaBook.Location = New System.Drawing.Point(0, 122)
        Me.LayoutControlItemAdendaBook.Name = "LayoutControlItemAdendaBook"
        Me.LayoutControlItemAdendaBook.Size = New System.Drawing.Size(275, 24)
        Me.LayoutControlItemAdendaBook.Text = "Book de Addenda :"
        Me.LayoutControlItemAdendaBook.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItemAddendaView
        '
        Me.LayoutControlItemAddendaView.Control = Me.AddendaViewLookupEdit
        Me.LayoutControlItemAddendaView.CustomizationFormText = "Vista de Addenda :"
        Me.LayoutControlItemAddendaView.Location = New System.Drawing.Point(0, 146)
        Me.LayoutControlItemAddendaView.Name = "LayoutControlItemAddendaView"
        Me.LayoutControlItemAddendaView.Size = New System.Drawing.Size(275, 24)
        Me.LayoutControlItemAddendaView.Text = "Vista de Addenda :"
        Me.LayoutControlItemAddendaView.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItemAddendaComplemento
        '
        Me.LayoutControlItemAddendaComplemento.Control = Me.AddendaComplementoCheckEdit
        Me.LayoutControlItemAddendaComplemento.CustomizationFormText = "Es Addenda/Complemento :"
        Me.LayoutControlItemAddendaComplemento.Location = New System.Drawing.Point(0, 170)
        Me.LayoutControlItemAddendaComplemento.Name = "LayoutControlItemAddendaComplemento"
        Me.LayoutControlItemAddendaComplemento.Size = New System.Drawing.Size(275, 23)
        Me.LayoutControlItemAddendaComplemento.Text = "Es Addenda/Complemento :"
        Me.LayoutControlItemAddendaComplemento.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemAddendaComplemento.TextToControlDistance = 0
        Me.LayoutControlItemAddendaComplemento.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(348, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(263, 26)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(461, 26)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(295, 24)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.AllowDrawBackground = False
        Me.LayoutControlGroup2.AllowHide = False
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem4})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(397, 98)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(359, 299)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup2"
        Me.LayoutControlGroup2.TextVisible = False
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(359, 299)
        Me.EmptySpaceItem4.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItemAddendaType
        '
        Me.LayoutControlItemAddendaType.Control = Me.AddendaTypeLookupEdit
        Me.LayoutControlItemAddendaType.CustomizationFormText = "Tipo de Addenda :"
        Me.LayoutControlItemAddendaType.Location = New System.Drawing.Point(0, 98)
        Me.LayoutControlItemAddendaType.Name = "LayoutControlItemAddendaType"
        Me.LayoutControlItemAddendaType.Size = New System.Drawing.Size(275, 24)
        Me.LayoutControlItemAddendaType.Text = "Tipo de Addenda :"
        Me.LayoutControlItemAddendaType.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.LabelControlInstruccion
        Me.LayoutControlItem2.CustomizationFormText = "ctrl + supr para borrar"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(275, 98)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(122, 24)
        Me.LayoutControlItem2.Text = "ctrl + supr para borrar"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.LabelControlInstruccion2
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(275, 122)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(122, 24)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 193)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(397, 204)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(275, 170)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(122, 23)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(387, 146)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(10, 24)
        Me.EmptySpaceItem6.Text = "EmptySpaceItem6"
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.LabelControlInstruccion3
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(275, 146)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(112, 24)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.SimpleButtonAddRfc
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(235, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(113, 26)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'TipoComprobanteLayoutControlItem
        '
        Me.TipoComprobanteLayoutControlItem.Control = Me.TipoComprobanteButtonEdit
        Me.TipoComprobanteLayoutControlItem.CustomizationFormText = "Tipo Comprobante:"
        Me.TipoComprobanteLayoutControlItem.Location = New System.Drawing.Point(0, 50)
        Me.TipoComprobanteLayoutControlItem.Name = "TipoComprobanteLayoutControlItem"
        Me.TipoComprobanteLayoutControlItem.Size = New System.Drawing.Size(756, 24)
        Me.TipoComprobanteLayoutControlItem.Text = "Tipo Comprobante:"
        Me.TipoComprobanteLayoutControlItem.TextSize = New System.Drawing.Size(92, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.AddendaGeneralCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(611, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(145, 26)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'xFEC700011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.Name = "xFEC700011"
        Me.Text = "Captura de Addenda"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.AddendaGeneralCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoComprobanteButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEditXMLFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditNombre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AddendaTypeLookupEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AddendaViewLookupEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AddendaBookLookupEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AddendaComplementoCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemRFC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemXMLFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemAdendaBook, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemAddendaView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemAddendaComplemento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemAddendaType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoComprobanteLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarButtonItemSave As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageOpciones As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupDocumentOptions As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents TextEditNombre As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditRFC As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItemRFC As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemName As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ButtonEditXMLFile As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlItemXMLFile As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemAddendaType As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemAdendaBook As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemAddendaView As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItemAddendaComplemento As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleButtonAddRfc As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AddendaBookLookupEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents AddendaTypeLookupEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControlInstruccion2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControlInstruccion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents AddendaViewLookupEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControlInstruccion3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AddendaComplementoCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents TipoComprobanteButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents TipoComprobanteLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AddendaGeneralCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
End Class
