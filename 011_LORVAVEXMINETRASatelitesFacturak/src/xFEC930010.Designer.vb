<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC930010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC930010))
        Dim SuperToolTip_A As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItemB As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItemS As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ValorDolaresTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CantidadAduanaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NoIdentificacionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ValorUnitarioAduanaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.FraccionArancelariaTextEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.UnidadAduanaTextEdit = New DevExpress.XtraEditors.ButtonEdit()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ValorDolaresTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CantidadAduanaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoIdentificacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValorUnitarioAduanaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FraccionArancelariaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnidadAduanaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 417)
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
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 9
        Me.SaveBarButtonItem.LargeImageIndex = 1
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ValorDolaresTextEdit)
        Me.LayoutControl1.Controls.Add(Me.CantidadAduanaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NoIdentificacionTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ValorUnitarioAduanaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.FraccionArancelariaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.UnidadAduanaTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(577, 338, 250, 350))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(780, 417)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ValorDolaresTextEdit
        '
        Me.ValorDolaresTextEdit.Location = New System.Drawing.Point(126, 132)
        Me.ValorDolaresTextEdit.MenuManager = Me.RibbonControl
        Me.ValorDolaresTextEdit.Name = "ValorDolaresTextEdit"
        Me.ValorDolaresTextEdit.Properties.Mask.EditMask = "\d+\.?\d{0,2}"
        Me.ValorDolaresTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.ValorDolaresTextEdit.Size = New System.Drawing.Size(333, 20)
        Me.ValorDolaresTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem14.Text = "Valor Dolares"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Atributo requerido que indica el valor total en dólares de Estados Unidos."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem14)
        SuperToolTip3.Items.Add(ToolTipItem13)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip3.Items.Add(ToolTipTitleItem16)
        Me.ValorDolaresTextEdit.SuperTip = SuperToolTip3
        Me.ValorDolaresTextEdit.TabIndex = 12
        '
        'CantidadAduanaTextEdit
        '
        Me.CantidadAduanaTextEdit.Location = New System.Drawing.Point(126, 60)
        Me.CantidadAduanaTextEdit.MenuManager = Me.RibbonControl
        Me.CantidadAduanaTextEdit.Name = "CantidadAduanaTextEdit"
        Me.CantidadAduanaTextEdit.Properties.Mask.EditMask = "[0-9]{1,14}(\.([0-9]{1,3}))?"
        Me.CantidadAduanaTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.CantidadAduanaTextEdit.Size = New System.Drawing.Size(333, 20)
        Me.CantidadAduanaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem17.Text = "Cantidad Aduana"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Atributo opcional para precisar la cantidad de bienes en la aduana conforme a la " &
    "UnidadAduana cuando en el nodo Comprobante:Conceptos:Concepto se hubiera registr" &
    "ado información comercial."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem17)
        SuperToolTip4.Items.Add(ToolTipItem14)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip4.Items.Add(ToolTipTitleItem18)
        Me.CantidadAduanaTextEdit.SuperTip = SuperToolTip4
        Me.CantidadAduanaTextEdit.TabIndex = 10
        '
        'NoIdentificacionTextEdit
        '
        Me.NoIdentificacionTextEdit.Location = New System.Drawing.Point(126, 12)
        Me.NoIdentificacionTextEdit.MenuManager = Me.RibbonControl
        Me.NoIdentificacionTextEdit.Name = "NoIdentificacionTextEdit"
        Me.NoIdentificacionTextEdit.Properties.Mask.EditMask = ".{0,100}"
        Me.NoIdentificacionTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.NoIdentificacionTextEdit.Size = New System.Drawing.Size(333, 20)
        Me.NoIdentificacionTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem19.Text = "No Identificación" & Global.Microsoft.VisualBasic.ChrW(13)
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Atributo requerido que sirve para expresar el número de parte, la clave de identi" &
    "ficación que asigna la empresa o el número de serie de la mercancía exportada."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem19)
        SuperToolTip5.Items.Add(ToolTipItem15)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip5.Items.Add(ToolTipTitleItem20)
        Me.NoIdentificacionTextEdit.SuperTip = SuperToolTip5
        Me.NoIdentificacionTextEdit.TabIndex = 7
        '
        'ValorUnitarioAduanaTextEdit
        '
        Me.ValorUnitarioAduanaTextEdit.Location = New System.Drawing.Point(126, 108)
        Me.ValorUnitarioAduanaTextEdit.MenuManager = Me.RibbonControl
        Me.ValorUnitarioAduanaTextEdit.Name = "ValorUnitarioAduanaTextEdit"
        Me.ValorUnitarioAduanaTextEdit.Properties.Mask.EditMask = "[0-9]{1,16}(\.([0-9]{1,2}))?"
        Me.ValorUnitarioAduanaTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.ValorUnitarioAduanaTextEdit.Size = New System.Drawing.Size(333, 20)
        Me.ValorUnitarioAduanaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem21.Text = "Valor Unitario Aduana"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Atributo opcional para precisar el valor o precio unitario del bien en la aduana." &
    " Se expresa en dólares de Estados Unidos (USD)."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem21)
        SuperToolTip6.Items.Add(ToolTipItem16)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip6.Items.Add(ToolTipTitleItem22)
        Me.ValorUnitarioAduanaTextEdit.SuperTip = SuperToolTip6
        Me.ValorUnitarioAduanaTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem4, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem8, Me.EmptySpaceItem2, Me.LayoutControlItem9, Me.EmptySpaceItem5})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(780, 417)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ValorUnitarioAduanaTextEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem1.Text = "Valor Unitario Aduana: "
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(111, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.Control = Me.NoIdentificacionTextEdit
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem4.Text = "No Identificación: "
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(111, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.FraccionArancelariaTextEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem6.Text = "Fraccion Arancelaria: "
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(111, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.CantidadAduanaTextEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem7.Text = "Cantidad Aduana: "
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(111, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.UnidadAduanaTextEdit
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem8.Text = "Unidad Aduana: "
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(111, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 144)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(451, 253)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem9.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem9.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem9.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem9.Control = Me.ValorDolaresTextEdit
        Me.LayoutControlItem9.CustomizationFormText = "Municipio: "
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(451, 24)
        Me.LayoutControlItem9.Text = "Valor Dolares: "
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(111, 13)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(451, 0)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(309, 397)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        '
        'FraccionArancelariaTextEdit
        '
        Me.FraccionArancelariaTextEdit.Location = New System.Drawing.Point(126, 36)
        Me.FraccionArancelariaTextEdit.MenuManager = Me.RibbonControl
        Me.FraccionArancelariaTextEdit.Name = "FraccionArancelariaTextEdit"
        Me.FraccionArancelariaTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FraccionArancelariaTextEdit.Size = New System.Drawing.Size(333, 20)
        Me.FraccionArancelariaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem23.Text = "Fracción Arancelaria"
        ToolTipItemB.LeftIndent = 6
        ToolTipItemB.Text = resources.GetString("ToolTipItem5.Text")
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "Rallenia"
        SuperToolTip_A.Items.Add(ToolTipTitleItem23)
        SuperToolTip_A.Items.Add(ToolTipItemB)
        SuperToolTip_A.Items.Add(ToolTipSeparatorItemS)
        SuperToolTip_A.Items.Add(ToolTipTitleItem24)
        Me.FraccionArancelariaTextEdit.SuperTip = SuperToolTip_A
        Me.FraccionArancelariaTextEdit.TabIndex = 9
        '
        'UnidadAduanaTextEdit
        '
        Me.UnidadAduanaTextEdit.Location = New System.Drawing.Point(126, 84)
        Me.UnidadAduanaTextEdit.MenuManager = Me.RibbonControl
        Me.UnidadAduanaTextEdit.Name = "UnidadAduanaTextEdit"
        Me.UnidadAduanaTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.UnidadAduanaTextEdit.Size = New System.Drawing.Size(333, 20)
        Me.UnidadAduanaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Unidad Aduana"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Atributo opcional para precisar la unidad de medida aplicable para la cantidad ex" &
    "presada en la mercancía en la aduana."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.UnidadAduanaTextEdit.SuperTip = SuperToolTip1
        Me.UnidadAduanaTextEdit.TabIndex = 11
        '
        'xFEC930010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC930010"
        Me.Text = "Mercancia"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ValorDolaresTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CantidadAduanaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoIdentificacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValorUnitarioAduanaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FraccionArancelariaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnidadAduanaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents CantidadAduanaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NoIdentificacionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ValorUnitarioAduanaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ValorDolaresTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents FraccionArancelariaTextEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents UnidadAduanaTextEdit As DevExpress.XtraEditors.ButtonEdit
End Class
