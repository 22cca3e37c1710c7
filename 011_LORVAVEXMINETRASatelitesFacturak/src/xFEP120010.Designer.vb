<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFEP120010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP120010))
        Me.OptionsRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SendXMLBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditXMLBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ModeBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ResponseMemoEdit = New DevExpress.XtraEditors.MemoEdit()
        Me.WebXMLBrowser = New System.Windows.Forms.WebBrowser()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.XmlInvoiceLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ResponseLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ResponseMemoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XmlInvoiceLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ResponseLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SendXMLBarLargeButtonItem, Me.EditXMLBarLargeButtonItem, Me.ModeBarEditItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OptionsRibbonPage})
        Me.RibbonControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1})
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
        'OptionsRibbonPage
        '
        Me.OptionsRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OptionsRibbonPageGroup})
        Me.OptionsRibbonPage.Name = "OptionsRibbonPage"
        Me.OptionsRibbonPage.Text = "Opciones"
        '
        'OptionsRibbonPageGroup
        '
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.SendXMLBarLargeButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.EditXMLBarLargeButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.ModeBarEditItem, True)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        '
        'SendXMLBarLargeButtonItem
        '
        Me.SendXMLBarLargeButtonItem.Caption = "Enviar Datos"
        Me.SendXMLBarLargeButtonItem.Id = 7
        Me.SendXMLBarLargeButtonItem.LargeImageIndex = 14
        Me.SendXMLBarLargeButtonItem.Name = "SendXMLBarLargeButtonItem"
        '
        'EditXMLBarLargeButtonItem
        '
        Me.EditXMLBarLargeButtonItem.Caption = "Editar XML"
        Me.EditXMLBarLargeButtonItem.Id = 8
        Me.EditXMLBarLargeButtonItem.LargeImageIndex = 10
        Me.EditXMLBarLargeButtonItem.Name = "EditXMLBarLargeButtonItem"
        '
        'ModeBarEditItem
        '
        Me.ModeBarEditItem.Caption = "Modo :"
        Me.ModeBarEditItem.Edit = Me.RepositoryItemComboBox1
        Me.ModeBarEditItem.EditValue = "Producción"
        Me.ModeBarEditItem.Id = 9
        Me.ModeBarEditItem.Name = "ModeBarEditItem"
        Me.ModeBarEditItem.Width = 100
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Items.AddRange(New Object() {"PRODUCCIÓN", "PRUEBAS"})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Search.png")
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
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ResponseMemoEdit)
        Me.LayoutControl1.Controls.Add(Me.WebXMLBrowser)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(776, 417)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ResponseMemoEdit
        '
        Me.ResponseMemoEdit.Location = New System.Drawing.Point(12, 291)
        Me.ResponseMemoEdit.MenuManager = Me.RibbonControl
        Me.ResponseMemoEdit.Name = "ResponseMemoEdit"
        Me.ResponseMemoEdit.Size = New System.Drawing.Size(752, 114)
        Me.ResponseMemoEdit.StyleController = Me.LayoutControl1
        Me.ResponseMemoEdit.TabIndex = 5
        '
        'WebXMLBrowser
        '
        Me.WebXMLBrowser.Location = New System.Drawing.Point(12, 27)
        Me.WebXMLBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebXMLBrowser.Name = "WebXMLBrowser"
        Me.WebXMLBrowser.Size = New System.Drawing.Size(752, 245)
        Me.WebXMLBrowser.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.XmlInvoiceLayoutControlItem, Me.ResponseLayoutControlItem})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(776, 417)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'XmlInvoiceLayoutControlItem
        '
        Me.XmlInvoiceLayoutControlItem.Control = Me.WebXMLBrowser
        Me.XmlInvoiceLayoutControlItem.CustomizationFormText = "LayoutControlItem1"
        Me.XmlInvoiceLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.XmlInvoiceLayoutControlItem.Name = "XmlInvoiceLayoutControlItem"
        Me.XmlInvoiceLayoutControlItem.Size = New System.Drawing.Size(756, 264)
        Me.XmlInvoiceLayoutControlItem.Text = "Archivo XML de la factura :"
        Me.XmlInvoiceLayoutControlItem.TextLocation = DevExpress.Utils.Locations.Top
        Me.XmlInvoiceLayoutControlItem.TextSize = New System.Drawing.Size(129, 13)
        '
        'ResponseLayoutControlItem
        '
        Me.ResponseLayoutControlItem.Control = Me.ResponseMemoEdit
        Me.ResponseLayoutControlItem.CustomizationFormText = "LayoutControlItem2"
        Me.ResponseLayoutControlItem.Location = New System.Drawing.Point(0, 264)
        Me.ResponseLayoutControlItem.Name = "ResponseLayoutControlItem"
        Me.ResponseLayoutControlItem.Size = New System.Drawing.Size(756, 133)
        Me.ResponseLayoutControlItem.Text = "Respuesta :"
        Me.ResponseLayoutControlItem.TextLocation = DevExpress.Utils.Locations.Top
        Me.ResponseLayoutControlItem.TextSize = New System.Drawing.Size(129, 13)
        '
        'xFEP120010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.Name = "xFEP120010"
        Me.Text = "Envío de Facturas a Dalvolio"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ResponseMemoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XmlInvoiceLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ResponseLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SendXMLBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditXMLBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OptionsRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OptionsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents ModeBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents WebXMLBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents XmlInvoiceLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ResponseMemoEdit As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents ResponseLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
End Class
