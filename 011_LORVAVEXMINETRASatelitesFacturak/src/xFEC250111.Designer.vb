<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFEC250111
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC250111))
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
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RibbonPageGeneral = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupPrincipal = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarLargeButtonItemCampos = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SendByOutlookCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.IdReportMinetra = New DevExpress.XtraEditors.TextEdit()
        Me.BodyHtmlEditor = New LORVAVEX.MINETRA.WinForms.HTMLEditor()
        Me.SendByWebServiceCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SubjectTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EmailTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DisplayNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SendXMLFileCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SendPDFFileCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OperationTypeLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.OperationTypeLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DisplayNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmailLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SubjectLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BodyLayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.IdReportMinetraLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BodyLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.SendByOutlookCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdReportMinetra.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendByWebServiceCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubjectTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendXMLFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendPDFFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationTypeLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationTypeLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubjectLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BodyLayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdReportMinetraLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BodyLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarLargeButtonItem, Me.BarLargeButtonItemCampos})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageGeneral})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
        Me.SmallImageCollection.Images.SetKeyName(1, "Email Edit 2.png")
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Save 2.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Printer Search.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(11, "Security Security.png")
        Me.LargeImageCollection.Images.SetKeyName(12, "Security Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(13, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png")
        Me.LargeImageCollection.Images.SetKeyName(15, "Documents Down.png")
        '
        'RibbonPageGeneral
        '
        Me.RibbonPageGeneral.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupPrincipal})
        Me.RibbonPageGeneral.Name = "RibbonPageGeneral"
        Me.RibbonPageGeneral.Text = "General"
        '
        'RibbonPageGroupPrincipal
        '
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.SaveBarLargeButtonItem)
        Me.RibbonPageGroupPrincipal.ItemLinks.Add(Me.BarLargeButtonItemCampos)
        Me.RibbonPageGroupPrincipal.Name = "RibbonPageGroupPrincipal"
        Me.RibbonPageGroupPrincipal.Text = "Principal"
        '
        'SaveBarLargeButtonItem
        '
        Me.SaveBarLargeButtonItem.Caption = "Guardar"
        Me.SaveBarLargeButtonItem.Id = 7
        Me.SaveBarLargeButtonItem.ImageOptions.LargeImageIndex = 1
        Me.SaveBarLargeButtonItem.Name = "SaveBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Guardar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Se almacena la configuracion actual en la base de datos."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SaveBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'BarLargeButtonItemCampos
        '
        Me.BarLargeButtonItemCampos.Caption = "Campos"
        Me.BarLargeButtonItemCampos.Id = 8
        Me.BarLargeButtonItemCampos.ImageOptions.LargeImageIndex = 4
        Me.BarLargeButtonItemCampos.Name = "BarLargeButtonItemCampos"
        ToolTipTitleItem3.Text = "Campos Especiales"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Muestra los diferentes campos que puede llevar la plantilla de correo al momento" & _
    " de mandar la factura. IMPORTANTE: Deben ser escritos exactamente como vienen en" & _
    " el listado."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Rallenia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BarLargeButtonItemCampos.SuperTip = SuperToolTip2
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SendByOutlookCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.CheckEdit1)
        Me.LayoutControl1.Controls.Add(Me.IdReportMinetra)
        Me.LayoutControl1.Controls.Add(Me.BodyHtmlEditor)
        Me.LayoutControl1.Controls.Add(Me.SendByWebServiceCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SubjectTextEdit)
        Me.LayoutControl1.Controls.Add(Me.EmailTextEdit)
        Me.LayoutControl1.Controls.Add(Me.DisplayNameTextEdit)
        Me.LayoutControl1.Controls.Add(Me.SendXMLFileCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.SendPDFFileCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.OperationTypeLookUpEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(1128, 330, 250, 350))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(782, 418)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'SendByOutlookCheckEdit
        '
        Me.SendByOutlookCheckEdit.Location = New System.Drawing.Point(431, 108)
        Me.SendByOutlookCheckEdit.MenuManager = Me.RibbonControl
        Me.SendByOutlookCheckEdit.Name = "SendByOutlookCheckEdit"
        Me.SendByOutlookCheckEdit.Properties.Caption = "Enviar por Outlook"
        Me.SendByOutlookCheckEdit.Size = New System.Drawing.Size(158, 19)
        Me.SendByOutlookCheckEdit.StyleController = Me.LayoutControl1
        Me.SendByOutlookCheckEdit.TabIndex = 14
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(12, 387)
        Me.CheckEdit1.MenuManager = Me.RibbonControl
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = "Enviar por WebService."
        Me.CheckEdit1.Size = New System.Drawing.Size(758, 19)
        Me.CheckEdit1.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Enviar correo por WebService"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Esto lo puede usar para cuando tiene problemas de conectividad con el correo por " & _
    "puertos cerrados. No es recomendable pero lo puede usar como una alternativa."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Rallenia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.CheckEdit1.SuperTip = SuperToolTip3
        Me.CheckEdit1.TabIndex = 13
        '
        'IdReportMinetra
        '
        Me.IdReportMinetra.Location = New System.Drawing.Point(720, 108)
        Me.IdReportMinetra.MenuManager = Me.RibbonControl
        Me.IdReportMinetra.Name = "IdReportMinetra"
        Me.IdReportMinetra.Properties.ReadOnly = True
        Me.IdReportMinetra.Size = New System.Drawing.Size(50, 20)
        Me.IdReportMinetra.StyleController = Me.LayoutControl1
        Me.IdReportMinetra.TabIndex = 12
        '
        'BodyHtmlEditor
        '
        Me.BodyHtmlEditor.BodyBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BodyHtmlEditor.BodyInnerHTML = Nothing
        Me.BodyHtmlEditor.BodyInnerText = Nothing
        Me.BodyHtmlEditor.Document = Nothing
        Me.BodyHtmlEditor.Location = New System.Drawing.Point(24, 162)
        Me.BodyHtmlEditor.Name = "BodyHtmlEditor"
        Me.BodyHtmlEditor.Size = New System.Drawing.Size(734, 209)
        Me.BodyHtmlEditor.TabIndex = 11
        '
        'SendByWebServiceCheckEdit
        '
        Me.SendByWebServiceCheckEdit.Location = New System.Drawing.Point(270, 108)
        Me.SendByWebServiceCheckEdit.MenuManager = Me.RibbonControl
        Me.SendByWebServiceCheckEdit.Name = "SendByWebServiceCheckEdit"
        Me.SendByWebServiceCheckEdit.Properties.Caption = "Enviar por WebService."
        Me.SendByWebServiceCheckEdit.Size = New System.Drawing.Size(157, 19)
        Me.SendByWebServiceCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Enviar correo por WebService"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Esto lo puede usar para cuando tiene problemas de conectividad con el correo por " & _
    "puertos cerrados. No es recomendable pero lo puede usar como una alternativa."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Rallenia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.SendByWebServiceCheckEdit.SuperTip = SuperToolTip4
        Me.SendByWebServiceCheckEdit.TabIndex = 10
        '
        'SubjectTextEdit
        '
        Me.SubjectTextEdit.Location = New System.Drawing.Point(139, 84)
        Me.SubjectTextEdit.MenuManager = Me.RibbonControl
        Me.SubjectTextEdit.Name = "SubjectTextEdit"
        Me.SubjectTextEdit.Properties.MaxLength = 200
        Me.SubjectTextEdit.Size = New System.Drawing.Size(631, 20)
        Me.SubjectTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "Asunto"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Título del correo electrónico."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Rallenia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.SubjectTextEdit.SuperTip = SuperToolTip5
        Me.SubjectTextEdit.TabIndex = 7
        '
        'EmailTextEdit
        '
        Me.EmailTextEdit.Location = New System.Drawing.Point(139, 60)
        Me.EmailTextEdit.MenuManager = Me.RibbonControl
        Me.EmailTextEdit.Name = "EmailTextEdit"
        Me.EmailTextEdit.Properties.MaxLength = 80
        Me.EmailTextEdit.Size = New System.Drawing.Size(631, 20)
        Me.EmailTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = "E-Mail"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Dirección de correo electrónico."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Rallenia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.EmailTextEdit.SuperTip = SuperToolTip6
        Me.EmailTextEdit.TabIndex = 6
        '
        'DisplayNameTextEdit
        '
        Me.DisplayNameTextEdit.Location = New System.Drawing.Point(139, 36)
        Me.DisplayNameTextEdit.MenuManager = Me.RibbonControl
        Me.DisplayNameTextEdit.Name = "DisplayNameTextEdit"
        Me.DisplayNameTextEdit.Properties.MaxLength = 50
        Me.DisplayNameTextEdit.Size = New System.Drawing.Size(631, 20)
        Me.DisplayNameTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = "Nombre a desplegar"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Nombre del remitente que se desplegará en el correo electrónico."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Rallenia"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.DisplayNameTextEdit.SuperTip = SuperToolTip7
        Me.DisplayNameTextEdit.TabIndex = 5
        '
        'SendXMLFileCheckEdit
        '
        Me.SendXMLFileCheckEdit.Location = New System.Drawing.Point(150, 108)
        Me.SendXMLFileCheckEdit.MenuManager = Me.RibbonControl
        Me.SendXMLFileCheckEdit.Name = "SendXMLFileCheckEdit"
        Me.SendXMLFileCheckEdit.Properties.Caption = "Enviar archivo XML."
        Me.SendXMLFileCheckEdit.Size = New System.Drawing.Size(116, 19)
        Me.SendXMLFileCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = "Enviar archivo XML"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Opción para adjuntar el archivo XML que hace válida a la factura, la cual se vali" & _
    "da en la página del SAT."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Rallenia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.SendXMLFileCheckEdit.SuperTip = SuperToolTip8
        Me.SendXMLFileCheckEdit.TabIndex = 9
        '
        'SendPDFFileCheckEdit
        '
        Me.SendPDFFileCheckEdit.Location = New System.Drawing.Point(12, 108)
        Me.SendPDFFileCheckEdit.MenuManager = Me.RibbonControl
        Me.SendPDFFileCheckEdit.Name = "SendPDFFileCheckEdit"
        Me.SendPDFFileCheckEdit.Properties.Caption = "Enviar archivo PDF."
        Me.SendPDFFileCheckEdit.Size = New System.Drawing.Size(134, 19)
        Me.SendPDFFileCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem17.Text = "Enviar archivo PDF"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Opción para adjuntar el archivo de impresión de la operación en formato PFD, en o" & _
    "tras palabras la factura impresa."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Rallenia"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.SendPDFFileCheckEdit.SuperTip = SuperToolTip9
        Me.SendPDFFileCheckEdit.TabIndex = 8
        '
        'OperationTypeLookUpEdit
        '
        Me.OperationTypeLookUpEdit.Location = New System.Drawing.Point(139, 12)
        Me.OperationTypeLookUpEdit.MenuManager = Me.RibbonControl
        Me.OperationTypeLookUpEdit.Name = "OperationTypeLookUpEdit"
        Me.OperationTypeLookUpEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperationTypeLookUpEdit.Properties.Appearance.Options.UseFont = True
        Me.OperationTypeLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.OperationTypeLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("NUM_DOC", "Id"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("TypeDescription", "Descripción")})
        Me.OperationTypeLookUpEdit.Properties.NullText = "[Selecciona el tipo de operacion]"
        Me.OperationTypeLookUpEdit.Size = New System.Drawing.Size(185, 20)
        Me.OperationTypeLookUpEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem19.Text = "Tipo de Operación"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Tipo de operación (Factura, Nota de Crédito, Factura Recibida, entre otros) utili" & _
    "zada para la configuración de la plantilla de correo."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Rallenia"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.OperationTypeLookUpEdit.SuperTip = SuperToolTip10
        Me.OperationTypeLookUpEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.OperationTypeLayoutControlItem, Me.DisplayNameLayoutControlItem, Me.EmailLayoutControlItem, Me.SubjectLayoutControlItem, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.BodyLayoutControlGroup2, Me.SimpleSeparator1, Me.IdReportMinetraLayoutControlItem, Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(782, 418)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'OperationTypeLayoutControlItem
        '
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.OperationTypeLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.OperationTypeLayoutControlItem.Control = Me.OperationTypeLookUpEdit
        Me.OperationTypeLayoutControlItem.CustomizationFormText = "LayoutControlItem1"
        Me.OperationTypeLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.OperationTypeLayoutControlItem.Name = "OperationTypeLayoutControlItem"
        Me.OperationTypeLayoutControlItem.Size = New System.Drawing.Size(316, 24)
        Me.OperationTypeLayoutControlItem.Text = "Tipo de Operación :"
        Me.OperationTypeLayoutControlItem.TextSize = New System.Drawing.Size(125, 13)
        '
        'DisplayNameLayoutControlItem
        '
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.DisplayNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.DisplayNameLayoutControlItem.Control = Me.DisplayNameTextEdit
        Me.DisplayNameLayoutControlItem.CustomizationFormText = "LayoutControlItem2"
        Me.DisplayNameLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.DisplayNameLayoutControlItem.Name = "DisplayNameLayoutControlItem"
        Me.DisplayNameLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.DisplayNameLayoutControlItem.Text = "Nombre a desplegar :"
        Me.DisplayNameLayoutControlItem.TextSize = New System.Drawing.Size(125, 13)
        '
        'EmailLayoutControlItem
        '
        Me.EmailLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.EmailLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.EmailLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.EmailLayoutControlItem.Control = Me.EmailTextEdit
        Me.EmailLayoutControlItem.CustomizationFormText = "LayoutControlItem3"
        Me.EmailLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.EmailLayoutControlItem.Name = "EmailLayoutControlItem"
        Me.EmailLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.EmailLayoutControlItem.Text = "Email :"
        Me.EmailLayoutControlItem.TextSize = New System.Drawing.Size(125, 13)
        '
        'SubjectLayoutControlItem
        '
        Me.SubjectLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubjectLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.SubjectLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.SubjectLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.SubjectLayoutControlItem.Control = Me.SubjectTextEdit
        Me.SubjectLayoutControlItem.CustomizationFormText = "LayoutControlItem4"
        Me.SubjectLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.SubjectLayoutControlItem.Name = "SubjectLayoutControlItem"
        Me.SubjectLayoutControlItem.Size = New System.Drawing.Size(762, 24)
        Me.SubjectLayoutControlItem.Text = "Asunto :"
        Me.SubjectLayoutControlItem.TextSize = New System.Drawing.Size(125, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.SendPDFFileCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(138, 24)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.SendXMLFileCheckEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(138, 96)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(120, 24)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.SendByWebServiceCheckEdit
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(258, 96)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(161, 24)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'BodyLayoutControlGroup2
        '
        Me.BodyLayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.BodyLayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem8})
        Me.BodyLayoutControlGroup2.Location = New System.Drawing.Point(0, 120)
        Me.BodyLayoutControlGroup2.Name = "BodyLayoutControlGroup2"
        Me.BodyLayoutControlGroup2.OptionsItemText.TextToControlDistance = 2
        Me.BodyLayoutControlGroup2.Size = New System.Drawing.Size(762, 255)
        Me.BodyLayoutControlGroup2.Text = "Cuerpo del correo."
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.BodyHtmlEditor
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(738, 213)
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextVisible = False
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(316, 0)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(446, 24)
        '
        'IdReportMinetraLayoutControlItem
        '
        Me.IdReportMinetraLayoutControlItem.Control = Me.IdReportMinetra
        Me.IdReportMinetraLayoutControlItem.CustomizationFormText = "Adjuntar Reporte Minetra"
        Me.IdReportMinetraLayoutControlItem.Location = New System.Drawing.Point(581, 96)
        Me.IdReportMinetraLayoutControlItem.Name = "IdReportMinetraLayoutControlItem"
        Me.IdReportMinetraLayoutControlItem.Size = New System.Drawing.Size(181, 24)
        Me.IdReportMinetraLayoutControlItem.Text = "Adjuntar Reporte Minetra"
        Me.IdReportMinetraLayoutControlItem.TextSize = New System.Drawing.Size(125, 13)
        Me.IdReportMinetraLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.CheckEdit1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 375)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(762, 23)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.SendByOutlookCheckEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(419, 96)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(162, 24)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'BodyLayoutControlGroup
        '
        Me.BodyLayoutControlGroup.CustomizationFormText = "Cuerpo del Correo"
        Me.BodyLayoutControlGroup.Location = New System.Drawing.Point(0, 119)
        Me.BodyLayoutControlGroup.Name = "BodyLayoutControlGroup"
        Me.BodyLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.BodyLayoutControlGroup.Size = New System.Drawing.Size(754, 291)
        Me.BodyLayoutControlGroup.Text = "Cuerpo del Correo"
        '
        'xFEC250111
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xFEC250111"
        Me.Text = "Configuración de Plantilla de Correo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.SendByOutlookCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdReportMinetra.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendByWebServiceCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubjectTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendXMLFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendPDFFileCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationTypeLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationTypeLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubjectLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BodyLayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdReportMinetraLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BodyLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPageGeneral As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupPrincipal As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarLargeButtonItemCampos As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents OperationTypeLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents OperationTypeLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SubjectTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmailTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DisplayNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DisplayNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmailLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SubjectLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendByWebServiceCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SendXMLFileCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SendPDFFileCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BodyLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BodyLayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents BodyHtmlEditor As LORVAVEX.MINETRA.WinForms.HTMLEditor
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents IdReportMinetra As DevExpress.XtraEditors.TextEdit
    Friend WithEvents IdReportMinetraLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendByOutlookCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
End Class
