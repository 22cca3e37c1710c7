<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC860010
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
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC860010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.XtraTabControl = New DevExpress.XtraTab.XtraTabControl()
        Me.DescInmueblesXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.DescInmueblesTabularBookXtraUserControl = New LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl()
        Me.DatosOperacionXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.IvaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SubTotalTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MontoOperacionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NumInstrumentoNotarialTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.FechaInstNotarialTextEdit = New DevExpress.XtraEditors.DateEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem17 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem18 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem18 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem20 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem22 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem25 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem26 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem28 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem17 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem31 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem29 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem24 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem19 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem23 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem9 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DatosNotarioXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.CurpTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NumNotariaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.AdsripcionTextEdit = New DevExpress.XtraEditors.MemoEdit()
        Me.EntidadFederativaTextEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem7 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem8 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem10 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem11 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem12 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem13 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DatosEnajenantesXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.EnajenantesTabularBookXtraUserControl = New LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl()
        Me.DatosAdquirientesXtraTabPage = New DevExpress.XtraTab.XtraTabPage()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.AdquirientesTabularBookXtraUserControl = New LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl.SuspendLayout()
        Me.DescInmueblesXtraTabPage.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        Me.DatosOperacionXtraTabPage.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.IvaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubTotalTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MontoOperacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumInstrumentoNotarialTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaInstNotarialTextEdit.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaInstNotarialTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DatosNotarioXtraTabPage.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.CurpTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumNotariaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdsripcionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EntidadFederativaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DatosEnajenantesXtraTabPage.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        Me.DatosAdquirientesXtraTabPage.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 9
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl)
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
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Complemento"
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
        Me.SaveBarButtonItem.Id = 8
        Me.SaveBarButtonItem.LargeImageIndex = 0
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'XtraTabControl
        '
        Me.XtraTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl.Name = "XtraTabControl"
        Me.XtraTabControl.SelectedTabPage = Me.DescInmueblesXtraTabPage
        Me.XtraTabControl.Size = New System.Drawing.Size(780, 417)
        Me.XtraTabControl.TabIndex = 0
        Me.XtraTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.DescInmueblesXtraTabPage, Me.DatosOperacionXtraTabPage, Me.DatosNotarioXtraTabPage, Me.DatosEnajenantesXtraTabPage, Me.DatosAdquirientesXtraTabPage})
        '
        'DescInmueblesXtraTabPage
        '
        Me.DescInmueblesXtraTabPage.Controls.Add(Me.GroupControl1)
        Me.DescInmueblesXtraTabPage.Name = "DescInmueblesXtraTabPage"
        Me.DescInmueblesXtraTabPage.Size = New System.Drawing.Size(774, 389)
        Me.DescInmueblesXtraTabPage.Text = "Desc Inmuebles"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.DescInmueblesTabularBookXtraUserControl)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(774, 389)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Establece las descripciones del inmueble o inmuebles objeto del acto."
        '
        'DescInmueblesTabularBookXtraUserControl
        '
        Me.DescInmueblesTabularBookXtraUserControl.Book = Nothing
        Me.DescInmueblesTabularBookXtraUserControl.BookDataset = Nothing
        Me.DescInmueblesTabularBookXtraUserControl.BookId = 0
        Me.DescInmueblesTabularBookXtraUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescInmueblesTabularBookXtraUserControl.HeaderFields = Nothing
        Me.DescInmueblesTabularBookXtraUserControl.Location = New System.Drawing.Point(2, 21)
        Me.DescInmueblesTabularBookXtraUserControl.Name = "DescInmueblesTabularBookXtraUserControl"
        Me.DescInmueblesTabularBookXtraUserControl.PredefinedFilter = Nothing
        Me.DescInmueblesTabularBookXtraUserControl.Size = New System.Drawing.Size(770, 366)
        Me.DescInmueblesTabularBookXtraUserControl.TabIndex = 0
        Me.DescInmueblesTabularBookXtraUserControl.TemplateId = 0
        '
        'DatosOperacionXtraTabPage
        '
        Me.DatosOperacionXtraTabPage.Controls.Add(Me.LayoutControl2)
        Me.DatosOperacionXtraTabPage.Name = "DatosOperacionXtraTabPage"
        Me.DatosOperacionXtraTabPage.Size = New System.Drawing.Size(774, 389)
        Me.DatosOperacionXtraTabPage.Text = "Datos Operacion"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.IvaTextEdit)
        Me.LayoutControl2.Controls.Add(Me.SubTotalTextEdit)
        Me.LayoutControl2.Controls.Add(Me.MontoOperacionTextEdit)
        Me.LayoutControl2.Controls.Add(Me.NumInstrumentoNotarialTextEdit)
        Me.LayoutControl2.Controls.Add(Me.FechaInstNotarialTextEdit)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(774, 389)
        Me.LayoutControl2.TabIndex = 1
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'IvaTextEdit
        '
        Me.IvaTextEdit.Location = New System.Drawing.Point(185, 158)
        Me.IvaTextEdit.MenuManager = Me.RibbonControl
        Me.IvaTextEdit.Name = "IvaTextEdit"
        Me.IvaTextEdit.Properties.Mask.BeepOnError = True
        Me.IvaTextEdit.Properties.Mask.EditMask = "n"
        Me.IvaTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.IvaTextEdit.Size = New System.Drawing.Size(148, 20)
        Me.IvaTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem1.Text = "Municipio"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Atributo requerido que sirve para precisar el municipio o " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "delegación (en el caso del" &
    " Distrito Federal) en donde se da la " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ubicación del inmueble"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Northwind Sistemas"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.IvaTextEdit.SuperTip = SuperToolTip1
        Me.IvaTextEdit.TabIndex = 11
        '
        'SubTotalTextEdit
        '
        Me.SubTotalTextEdit.Location = New System.Drawing.Point(185, 124)
        Me.SubTotalTextEdit.MenuManager = Me.RibbonControl
        Me.SubTotalTextEdit.Name = "SubTotalTextEdit"
        Me.SubTotalTextEdit.Properties.Mask.BeepOnError = True
        Me.SubTotalTextEdit.Properties.Mask.EditMask = "c"
        Me.SubTotalTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.SubTotalTextEdit.Size = New System.Drawing.Size(148, 20)
        Me.SubTotalTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem3.Text = "SubTotal"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Atributo requerido para expresar el subtotal de la contraprestación " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o su valor en la " &
    "operación " & Global.Microsoft.VisualBasic.ChrW(13)
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Northwind Sistemas"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.SubTotalTextEdit.SuperTip = SuperToolTip2
        Me.SubTotalTextEdit.TabIndex = 10
        '
        'MontoOperacionTextEdit
        '
        Me.MontoOperacionTextEdit.Location = New System.Drawing.Point(185, 90)
        Me.MontoOperacionTextEdit.MenuManager = Me.RibbonControl
        Me.MontoOperacionTextEdit.Name = "MontoOperacionTextEdit"
        Me.MontoOperacionTextEdit.Properties.Mask.BeepOnError = True
        Me.MontoOperacionTextEdit.Properties.Mask.EditMask = "c"
        Me.MontoOperacionTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.MontoOperacionTextEdit.Size = New System.Drawing.Size(148, 20)
        Me.MontoOperacionTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem5.Text = "Monto Operacion"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Atributo requerido para expresar el monto de la contraprestación o " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "valor de la op" &
    "eración. " & Global.Microsoft.VisualBasic.ChrW(13)
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Northwind Sistemas"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.MontoOperacionTextEdit.SuperTip = SuperToolTip3
        Me.MontoOperacionTextEdit.TabIndex = 9
        '
        'NumInstrumentoNotarialTextEdit
        '
        Me.NumInstrumentoNotarialTextEdit.Location = New System.Drawing.Point(185, 22)
        Me.NumInstrumentoNotarialTextEdit.MenuManager = Me.RibbonControl
        Me.NumInstrumentoNotarialTextEdit.Name = "NumInstrumentoNotarialTextEdit"
        Me.NumInstrumentoNotarialTextEdit.Properties.MaxLength = 999999
        Me.NumInstrumentoNotarialTextEdit.Size = New System.Drawing.Size(211, 20)
        Me.NumInstrumentoNotarialTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem7.Text = "NumInstrumentoNotarial"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Atributo requerido que indica el número del instrumento Notarial " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "donde consta l" &
    "a operación " & Global.Microsoft.VisualBasic.ChrW(13)
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Northwind Sistemas"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.NumInstrumentoNotarialTextEdit.SuperTip = SuperToolTip4
        Me.NumInstrumentoNotarialTextEdit.TabIndex = 5
        '
        'FechaInstNotarialTextEdit
        '
        Me.FechaInstNotarialTextEdit.EditValue = Nothing
        Me.FechaInstNotarialTextEdit.Location = New System.Drawing.Point(185, 56)
        Me.FechaInstNotarialTextEdit.MenuManager = Me.RibbonControl
        Me.FechaInstNotarialTextEdit.Name = "FechaInstNotarialTextEdit"
        Me.FechaInstNotarialTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FechaInstNotarialTextEdit.Properties.Mask.EditMask = ""
        Me.FechaInstNotarialTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.FechaInstNotarialTextEdit.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FechaInstNotarialTextEdit.Size = New System.Drawing.Size(148, 20)
        Me.FechaInstNotarialTextEdit.StyleController = Me.LayoutControl2
        ToolTipTitleItem9.Text = "FechaInstNotarial"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Atributo requerido que indica la fecha de firma del instrumento " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Notarial ."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Northwind Sistemas"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.FechaInstNotarialTextEdit.SuperTip = SuperToolTip5
        Me.FechaInstNotarialTextEdit.TabIndex = 8
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem13, Me.LayoutControlItem15, Me.LayoutControlItem16, Me.LayoutControlItem17, Me.LayoutControlItem18, Me.EmptySpaceItem18, Me.EmptySpaceItem20, Me.EmptySpaceItem22, Me.EmptySpaceItem25, Me.EmptySpaceItem26, Me.EmptySpaceItem28, Me.EmptySpaceItem17, Me.EmptySpaceItem31, Me.EmptySpaceItem29, Me.EmptySpaceItem24, Me.EmptySpaceItem19, Me.EmptySpaceItem23, Me.EmptySpaceItem9})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(774, 389)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem13.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem13.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem13.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem13.Control = Me.NumInstrumentoNotarialTextEdit
        Me.LayoutControlItem13.CustomizationFormText = "Calle:"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(25, 10)
        Me.LayoutControlItem13.Name = "LayoutControlItem2"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(363, 24)
        Me.LayoutControlItem13.Text = "NumInstrumentoNotarial:"
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(144, 13)
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem15.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem15.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem15.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem15.Control = Me.FechaInstNotarialTextEdit
        Me.LayoutControlItem15.CustomizationFormText = "Colonia:"
        Me.LayoutControlItem15.Location = New System.Drawing.Point(25, 44)
        Me.LayoutControlItem15.Name = "LayoutControlItem5"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(300, 24)
        Me.LayoutControlItem15.Text = "Fecha Inst Notarial:"
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(144, 13)
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem16.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem16.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem16.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem16.Control = Me.MontoOperacionTextEdit
        Me.LayoutControlItem16.CustomizationFormText = "Localidad: "
        Me.LayoutControlItem16.Location = New System.Drawing.Point(25, 78)
        Me.LayoutControlItem16.Name = "LayoutControlItem6"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(300, 24)
        Me.LayoutControlItem16.Text = "Monto Operacion: "
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(144, 13)
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem17.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem17.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem17.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem17.Control = Me.SubTotalTextEdit
        Me.LayoutControlItem17.CustomizationFormText = "Referencia:"
        Me.LayoutControlItem17.Location = New System.Drawing.Point(25, 112)
        Me.LayoutControlItem17.Name = "LayoutControlItem7"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(300, 24)
        Me.LayoutControlItem17.Text = "Subtotal:"
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(144, 13)
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem18.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem18.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem18.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem18.Control = Me.IvaTextEdit
        Me.LayoutControlItem18.CustomizationFormText = "Municipio:"
        Me.LayoutControlItem18.Location = New System.Drawing.Point(25, 146)
        Me.LayoutControlItem18.Name = "LayoutControlItem8"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(300, 24)
        Me.LayoutControlItem18.Text = "IVA:"
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(144, 13)
        '
        'EmptySpaceItem18
        '
        Me.EmptySpaceItem18.AllowHotTrack = False
        Me.EmptySpaceItem18.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem18.Location = New System.Drawing.Point(626, 0)
        Me.EmptySpaceItem18.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem18.Size = New System.Drawing.Size(128, 369)
        Me.EmptySpaceItem18.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem18.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem20
        '
        Me.EmptySpaceItem20.AllowHotTrack = False
        Me.EmptySpaceItem20.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem20.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem20.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem20.Size = New System.Drawing.Size(25, 369)
        Me.EmptySpaceItem20.Text = "EmptySpaceItem6"
        Me.EmptySpaceItem20.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem22
        '
        Me.EmptySpaceItem22.AllowHotTrack = False
        Me.EmptySpaceItem22.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem22.Location = New System.Drawing.Point(25, 34)
        Me.EmptySpaceItem22.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem22.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem22.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem22.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem25
        '
        Me.EmptySpaceItem25.AllowHotTrack = False
        Me.EmptySpaceItem25.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem25.Location = New System.Drawing.Point(25, 68)
        Me.EmptySpaceItem25.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem25.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem25.Text = "EmptySpaceItem7"
        Me.EmptySpaceItem25.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem26
        '
        Me.EmptySpaceItem26.AllowHotTrack = False
        Me.EmptySpaceItem26.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem26.Location = New System.Drawing.Point(25, 102)
        Me.EmptySpaceItem26.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem26.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem26.Text = "EmptySpaceItem9"
        Me.EmptySpaceItem26.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem28
        '
        Me.EmptySpaceItem28.AllowHotTrack = False
        Me.EmptySpaceItem28.CustomizationFormText = "EmptySpaceItem11"
        Me.EmptySpaceItem28.Location = New System.Drawing.Point(25, 170)
        Me.EmptySpaceItem28.Name = "EmptySpaceItem11"
        Me.EmptySpaceItem28.Size = New System.Drawing.Size(601, 199)
        Me.EmptySpaceItem28.Text = "EmptySpaceItem11"
        Me.EmptySpaceItem28.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem17
        '
        Me.EmptySpaceItem17.AllowHotTrack = False
        Me.EmptySpaceItem17.CustomizationFormText = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Location = New System.Drawing.Point(25, 0)
        Me.EmptySpaceItem17.Name = "EmptySpaceItem17"
        Me.EmptySpaceItem17.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem17.Text = "EmptySpaceItem17"
        Me.EmptySpaceItem17.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem31
        '
        Me.EmptySpaceItem31.AllowHotTrack = False
        Me.EmptySpaceItem31.CustomizationFormText = "EmptySpaceItem13"
        Me.EmptySpaceItem31.Location = New System.Drawing.Point(325, 146)
        Me.EmptySpaceItem31.Name = "EmptySpaceItem13"
        Me.EmptySpaceItem31.Size = New System.Drawing.Size(301, 24)
        Me.EmptySpaceItem31.Text = "EmptySpaceItem13"
        Me.EmptySpaceItem31.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem29
        '
        Me.EmptySpaceItem29.AllowHotTrack = False
        Me.EmptySpaceItem29.CustomizationFormText = "EmptySpaceItem16"
        Me.EmptySpaceItem29.Location = New System.Drawing.Point(325, 112)
        Me.EmptySpaceItem29.Name = "EmptySpaceItem16"
        Me.EmptySpaceItem29.Size = New System.Drawing.Size(301, 24)
        Me.EmptySpaceItem29.Text = "EmptySpaceItem16"
        Me.EmptySpaceItem29.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem24
        '
        Me.EmptySpaceItem24.AllowHotTrack = False
        Me.EmptySpaceItem24.CustomizationFormText = "EmptySpaceItem12"
        Me.EmptySpaceItem24.Location = New System.Drawing.Point(325, 78)
        Me.EmptySpaceItem24.Name = "EmptySpaceItem12"
        Me.EmptySpaceItem24.Size = New System.Drawing.Size(301, 24)
        Me.EmptySpaceItem24.Text = "EmptySpaceItem12"
        Me.EmptySpaceItem24.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem19
        '
        Me.EmptySpaceItem19.AllowHotTrack = False
        Me.EmptySpaceItem19.CustomizationFormText = "EmptySpaceItem19"
        Me.EmptySpaceItem19.Location = New System.Drawing.Point(325, 44)
        Me.EmptySpaceItem19.Name = "EmptySpaceItem19"
        Me.EmptySpaceItem19.Size = New System.Drawing.Size(301, 24)
        Me.EmptySpaceItem19.Text = "EmptySpaceItem19"
        Me.EmptySpaceItem19.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem23
        '
        Me.EmptySpaceItem23.AllowHotTrack = False
        Me.EmptySpaceItem23.CustomizationFormText = "EmptySpaceItem23"
        Me.EmptySpaceItem23.Location = New System.Drawing.Point(388, 10)
        Me.EmptySpaceItem23.Name = "EmptySpaceItem23"
        Me.EmptySpaceItem23.Size = New System.Drawing.Size(238, 24)
        Me.EmptySpaceItem23.Text = "EmptySpaceItem23"
        Me.EmptySpaceItem23.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem9
        '
        Me.EmptySpaceItem9.AllowHotTrack = False
        Me.EmptySpaceItem9.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Location = New System.Drawing.Point(25, 136)
        Me.EmptySpaceItem9.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem9.Text = "EmptySpaceItem9"
        Me.EmptySpaceItem9.TextSize = New System.Drawing.Size(0, 0)
        '
        'DatosNotarioXtraTabPage
        '
        Me.DatosNotarioXtraTabPage.Controls.Add(Me.LayoutControl1)
        Me.DatosNotarioXtraTabPage.Name = "DatosNotarioXtraTabPage"
        Me.DatosNotarioXtraTabPage.Size = New System.Drawing.Size(774, 389)
        Me.DatosNotarioXtraTabPage.Text = "Datos Notario"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.CurpTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NumNotariaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.AdsripcionTextEdit)
        Me.LayoutControl1.Controls.Add(Me.EntidadFederativaTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(774, 389)
        Me.LayoutControl1.TabIndex = 2
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'CurpTextEdit
        '
        Me.CurpTextEdit.Location = New System.Drawing.Point(153, 22)
        Me.CurpTextEdit.MenuManager = Me.RibbonControl
        Me.CurpTextEdit.Name = "CurpTextEdit"
        Me.CurpTextEdit.Properties.MaxLength = 999999
        Me.CurpTextEdit.Size = New System.Drawing.Size(243, 20)
        Me.CurpTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = "CURP"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Atributo requerido para expresar la CURP del notario."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Northwind Sistemas"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.CurpTextEdit.SuperTip = SuperToolTip6
        Me.CurpTextEdit.TabIndex = 5
        '
        'NumNotariaTextEdit
        '
        Me.NumNotariaTextEdit.Location = New System.Drawing.Point(153, 56)
        Me.NumNotariaTextEdit.MenuManager = Me.RibbonControl
        Me.NumNotariaTextEdit.Name = "NumNotariaTextEdit"
        Me.NumNotariaTextEdit.Properties.DisplayFormat.FormatString = "d"
        Me.NumNotariaTextEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.NumNotariaTextEdit.Properties.EditFormat.FormatString = "d"
        Me.NumNotariaTextEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.NumNotariaTextEdit.Size = New System.Drawing.Size(242, 20)
        Me.NumNotariaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = "NumNotaria"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Atributo requerido para indicar el número de la Notaria que realizar " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "la operació" &
    "n."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Northwind Sistemas"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.NumNotariaTextEdit.SuperTip = SuperToolTip7
        Me.NumNotariaTextEdit.TabIndex = 8
        '
        'AdsripcionTextEdit
        '
        Me.AdsripcionTextEdit.Location = New System.Drawing.Point(153, 124)
        Me.AdsripcionTextEdit.MenuManager = Me.RibbonControl
        Me.AdsripcionTextEdit.Name = "AdsripcionTextEdit"
        Me.AdsripcionTextEdit.Properties.MaxLength = 250
        Me.AdsripcionTextEdit.Size = New System.Drawing.Size(372, 126)
        Me.AdsripcionTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = "SubTotal"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Atributo requerido para expresar el subtotal de la contraprestación " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o su valor en la " &
    "operación " & Global.Microsoft.VisualBasic.ChrW(13)
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Northwind Sistemas"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.AdsripcionTextEdit.SuperTip = SuperToolTip8
        Me.AdsripcionTextEdit.TabIndex = 10
        '
        'EntidadFederativaTextEdit
        '
        Me.EntidadFederativaTextEdit.Location = New System.Drawing.Point(153, 90)
        Me.EntidadFederativaTextEdit.MenuManager = Me.RibbonControl
        Me.EntidadFederativaTextEdit.Name = "EntidadFederativaTextEdit"
        Me.EntidadFederativaTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.EntidadFederativaTextEdit.Properties.Mask.BeepOnError = True
        Me.EntidadFederativaTextEdit.Properties.Mask.EditMask = "c"
        Me.EntidadFederativaTextEdit.Size = New System.Drawing.Size(370, 20)
        Me.EntidadFederativaTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem17.Text = "Entidad Federativa"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Entidad Federativa donde se ubica la Notaria conforme al catálogo " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "publicado en el" &
    " portal del SAT en internet. " & Global.Microsoft.VisualBasic.ChrW(13)
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Northwind Sistemas"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.EntidadFederativaTextEdit.SuperTip = SuperToolTip9
        Me.EntidadFederativaTextEdit.TabIndex = 9
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.EmptySpaceItem3, Me.EmptySpaceItem4, Me.EmptySpaceItem5, Me.EmptySpaceItem6, Me.EmptySpaceItem7, Me.EmptySpaceItem8, Me.EmptySpaceItem10, Me.EmptySpaceItem11, Me.EmptySpaceItem12, Me.EmptySpaceItem13})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(774, 389)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.CurpTextEdit
        Me.LayoutControlItem1.CustomizationFormText = "Calle:"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(25, 10)
        Me.LayoutControlItem1.Name = "LayoutControlItem2"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(363, 24)
        Me.LayoutControlItem1.Text = "CURP :"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(112, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.NumNotariaTextEdit
        Me.LayoutControlItem2.CustomizationFormText = "Colonia:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(25, 44)
        Me.LayoutControlItem2.Name = "LayoutControlItem5"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(362, 24)
        Me.LayoutControlItem2.Text = "NumNotaria:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(112, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.EntidadFederativaTextEdit
        Me.LayoutControlItem3.CustomizationFormText = "Localidad: "
        Me.LayoutControlItem3.Location = New System.Drawing.Point(25, 78)
        Me.LayoutControlItem3.Name = "LayoutControlItem6"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(490, 24)
        Me.LayoutControlItem3.Text = "Entidad Federativa :"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(112, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.AdsripcionTextEdit
        Me.LayoutControlItem4.CustomizationFormText = "Referencia:"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(25, 112)
        Me.LayoutControlItem4.Name = "LayoutControlItem7"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(492, 130)
        Me.LayoutControlItem4.Text = "Adscripcion:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(112, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(626, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(128, 369)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(25, 369)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem6"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(25, 34)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(25, 68)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem4.Text = "EmptySpaceItem7"
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem9"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(25, 102)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem9"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem10"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(25, 242)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem10"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem6.Text = "EmptySpaceItem10"
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem11"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(25, 252)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem11"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(601, 117)
        Me.EmptySpaceItem7.Text = "EmptySpaceItem11"
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem17"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(25, 0)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem17"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(601, 10)
        Me.EmptySpaceItem8.Text = "EmptySpaceItem17"
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem10
        '
        Me.EmptySpaceItem10.AllowHotTrack = False
        Me.EmptySpaceItem10.CustomizationFormText = "EmptySpaceItem16"
        Me.EmptySpaceItem10.Location = New System.Drawing.Point(517, 112)
        Me.EmptySpaceItem10.Name = "EmptySpaceItem16"
        Me.EmptySpaceItem10.Size = New System.Drawing.Size(109, 130)
        Me.EmptySpaceItem10.Text = "EmptySpaceItem16"
        Me.EmptySpaceItem10.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem11
        '
        Me.EmptySpaceItem11.AllowHotTrack = False
        Me.EmptySpaceItem11.CustomizationFormText = "EmptySpaceItem12"
        Me.EmptySpaceItem11.Location = New System.Drawing.Point(515, 78)
        Me.EmptySpaceItem11.Name = "EmptySpaceItem12"
        Me.EmptySpaceItem11.Size = New System.Drawing.Size(111, 24)
        Me.EmptySpaceItem11.Text = "EmptySpaceItem12"
        Me.EmptySpaceItem11.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem12
        '
        Me.EmptySpaceItem12.AllowHotTrack = False
        Me.EmptySpaceItem12.CustomizationFormText = "EmptySpaceItem19"
        Me.EmptySpaceItem12.Location = New System.Drawing.Point(387, 44)
        Me.EmptySpaceItem12.Name = "EmptySpaceItem19"
        Me.EmptySpaceItem12.Size = New System.Drawing.Size(239, 24)
        Me.EmptySpaceItem12.Text = "EmptySpaceItem19"
        Me.EmptySpaceItem12.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem13
        '
        Me.EmptySpaceItem13.AllowHotTrack = False
        Me.EmptySpaceItem13.CustomizationFormText = "EmptySpaceItem23"
        Me.EmptySpaceItem13.Location = New System.Drawing.Point(388, 10)
        Me.EmptySpaceItem13.Name = "EmptySpaceItem23"
        Me.EmptySpaceItem13.Size = New System.Drawing.Size(238, 24)
        Me.EmptySpaceItem13.Text = "EmptySpaceItem23"
        Me.EmptySpaceItem13.TextSize = New System.Drawing.Size(0, 0)
        '
        'DatosEnajenantesXtraTabPage
        '
        Me.DatosEnajenantesXtraTabPage.Controls.Add(Me.GroupControl2)
        Me.DatosEnajenantesXtraTabPage.Name = "DatosEnajenantesXtraTabPage"
        Me.DatosEnajenantesXtraTabPage.Size = New System.Drawing.Size(774, 389)
        Me.DatosEnajenantesXtraTabPage.Text = "Datos Enajenantes"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.EnajenantesTabularBookXtraUserControl)
        Me.GroupControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl2.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(774, 389)
        Me.GroupControl2.TabIndex = 1
        Me.GroupControl2.Text = "Establece los datos del enajenante o enajenantes"
        '
        'EnajenantesTabularBookXtraUserControl
        '
        Me.EnajenantesTabularBookXtraUserControl.Book = Nothing
        Me.EnajenantesTabularBookXtraUserControl.BookDataset = Nothing
        Me.EnajenantesTabularBookXtraUserControl.BookId = 0
        Me.EnajenantesTabularBookXtraUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnajenantesTabularBookXtraUserControl.HeaderFields = Nothing
        Me.EnajenantesTabularBookXtraUserControl.Location = New System.Drawing.Point(2, 21)
        Me.EnajenantesTabularBookXtraUserControl.Name = "EnajenantesTabularBookXtraUserControl"
        Me.EnajenantesTabularBookXtraUserControl.PredefinedFilter = Nothing
        Me.EnajenantesTabularBookXtraUserControl.Size = New System.Drawing.Size(770, 366)
        Me.EnajenantesTabularBookXtraUserControl.TabIndex = 0
        Me.EnajenantesTabularBookXtraUserControl.TemplateId = 0
        '
        'DatosAdquirientesXtraTabPage
        '
        Me.DatosAdquirientesXtraTabPage.Controls.Add(Me.GroupControl3)
        Me.DatosAdquirientesXtraTabPage.Name = "DatosAdquirientesXtraTabPage"
        Me.DatosAdquirientesXtraTabPage.Size = New System.Drawing.Size(774, 389)
        Me.DatosAdquirientesXtraTabPage.Text = "Datos Adquiriente"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.AdquirientesTabularBookXtraUserControl)
        Me.GroupControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl3.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(774, 389)
        Me.GroupControl3.TabIndex = 2
        Me.GroupControl3.Text = "Establece los datos del adquiriente o adquirientes "
        '
        'AdquirientesTabularBookXtraUserControl
        '
        Me.AdquirientesTabularBookXtraUserControl.Book = Nothing
        Me.AdquirientesTabularBookXtraUserControl.BookDataset = Nothing
        Me.AdquirientesTabularBookXtraUserControl.BookId = 0
        Me.AdquirientesTabularBookXtraUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdquirientesTabularBookXtraUserControl.HeaderFields = Nothing
        Me.AdquirientesTabularBookXtraUserControl.Location = New System.Drawing.Point(2, 21)
        Me.AdquirientesTabularBookXtraUserControl.Name = "AdquirientesTabularBookXtraUserControl"
        Me.AdquirientesTabularBookXtraUserControl.PredefinedFilter = Nothing
        Me.AdquirientesTabularBookXtraUserControl.Size = New System.Drawing.Size(770, 366)
        Me.AdquirientesTabularBookXtraUserControl.TabIndex = 0
        Me.AdquirientesTabularBookXtraUserControl.TemplateId = 0
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Save.png")
        '
        'xFEC860010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC860010"
        Me.Text = "Captura de complemento Notario"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl.ResumeLayout(False)
        Me.DescInmueblesXtraTabPage.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.DatosOperacionXtraTabPage.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.IvaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubTotalTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MontoOperacionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumInstrumentoNotarialTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaInstNotarialTextEdit.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaInstNotarialTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DatosNotarioXtraTabPage.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.CurpTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumNotariaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdsripcionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EntidadFederativaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DatosEnajenantesXtraTabPage.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.DatosAdquirientesXtraTabPage.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents XtraTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents DescInmueblesXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents DatosOperacionXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents DatosNotarioXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents DatosEnajenantesXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents IvaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SubTotalTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents MontoOperacionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NumInstrumentoNotarialTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem17 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem18 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem18 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem20 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem22 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem24 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem25 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem26 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem27 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem28 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem29 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem31 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents FechaInstNotarialTextEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents EmptySpaceItem19 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem17 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem23 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents DescInmueblesTabularBookXtraUserControl As LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents CurpTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NumNotariaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem7 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem8 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem10 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem11 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem12 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem13 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents AdsripcionTextEdit As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents EntidadFederativaTextEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents EnajenantesTabularBookXtraUserControl As LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl
    Friend WithEvents EmptySpaceItem9 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents DatosAdquirientesXtraTabPage As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents AdquirientesTabularBookXtraUserControl As LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
End Class
