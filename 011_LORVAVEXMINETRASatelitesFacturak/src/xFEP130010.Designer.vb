<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEP130010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEP130010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GeneralRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AcceptBarLargeButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.TitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.BarLargeButtonItem2 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.FormTitleBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ExitBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.YearBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.YearRepositoryItemSpinEdit = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.MonthBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.MonthRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RichEditControl1 = New DevExpress.XtraRichEdit.RichEditControl()
        Me.XMLMemoEdit = New DevExpress.XtraEditors.MemoEdit()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XMLMemoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.ExpandCollapseItem.Name = ""
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AcceptBarLargeButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 8
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(776, 145)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.RichEditControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 145)
        Me.ClientPanel.Size = New System.Drawing.Size(776, 399)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'GeneralRibbonPage
        '
        Me.GeneralRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OptionsRibbonPageGroup})
        Me.GeneralRibbonPage.Name = "GeneralRibbonPage"
        Me.GeneralRibbonPage.Text = "General"
        '
        'OptionsRibbonPageGroup
        '
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.AcceptBarLargeButtonItem)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        Me.OptionsRibbonPageGroup.Text = "Opciones"
        '
        'AcceptBarLargeButtonItem
        '
        Me.AcceptBarLargeButtonItem.Caption = "Aceptar"
        Me.AcceptBarLargeButtonItem.Id = 7
        Me.AcceptBarLargeButtonItem.LargeImageIndex = 15
        Me.AcceptBarLargeButtonItem.Name = "AcceptBarLargeButtonItem"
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
        Me.LargeImageCollection.Images.SetKeyName(15, "check_24.png")
        '
        'GeneralDefaultLookAndFeel
        '
        Me.GeneralDefaultLookAndFeel.LookAndFeel.SkinName = "DevExpress Style"
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.TitleBarStaticItem, Me.BarLargeButtonItem2, Me.FormTitleBarStaticItem, Me.ExitBarLargeButtonItem, Me.YearBarEditItem, Me.MonthBarEditItem, Me.SearchBarButtonItem, Me.BarLargeButtonItem1})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MaxItemId = 28
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ReportNameRepositoryItemTextEdit, Me.YearRepositoryItemSpinEdit, Me.MonthRepositoryItemComboBox})
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(776, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 579)
        Me.barDockControlBottom.Size = New System.Drawing.Size(776, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 579)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(776, 0)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 579)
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
        'BarLargeButtonItem2
        '
        Me.BarLargeButtonItem2.Caption = "Prueba"
        Me.BarLargeButtonItem2.Id = 1
        Me.BarLargeButtonItem2.LargeImageIndex = 0
        Me.BarLargeButtonItem2.Name = "BarLargeButtonItem2"
        '
        'FormTitleBarStaticItem
        '
        Me.FormTitleBarStaticItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.FormTitleBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.FormTitleBarStaticItem.Caption = "EDITOR DE XML"
        Me.FormTitleBarStaticItem.Id = 2
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormTitleBarStaticItem.ItemAppearance.Normal.Options.UseFont = True
        Me.FormTitleBarStaticItem.Name = "FormTitleBarStaticItem"
        Me.FormTitleBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Center
        Me.FormTitleBarStaticItem.Width = 32
        '
        'ExitBarLargeButtonItem
        '
        Me.ExitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitBarLargeButtonItem.Caption = "Salir"
        Me.ExitBarLargeButtonItem.Id = 16
        Me.ExitBarLargeButtonItem.LargeImageIndex = 3
        Me.ExitBarLargeButtonItem.Name = "ExitBarLargeButtonItem"
        ToolTipTitleItem1.Text = "Salir"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Salir de esta pantalla y regresar a la pantalla anterior."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Northwind Sistemas"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ExitBarLargeButtonItem.SuperTip = SuperToolTip1
        '
        'YearBarEditItem
        '
        Me.YearBarEditItem.Caption = "Año:"
        Me.YearBarEditItem.Edit = Me.YearRepositoryItemSpinEdit
        Me.YearBarEditItem.Id = 21
        Me.YearBarEditItem.Name = "YearBarEditItem"
        Me.YearBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.YearBarEditItem.Width = 75
        '
        'YearRepositoryItemSpinEdit
        '
        Me.YearRepositoryItemSpinEdit.AutoHeight = False
        Me.YearRepositoryItemSpinEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearRepositoryItemSpinEdit.Name = "YearRepositoryItemSpinEdit"
        '
        'MonthBarEditItem
        '
        Me.MonthBarEditItem.Caption = "Mes:"
        Me.MonthBarEditItem.Edit = Me.MonthRepositoryItemComboBox
        Me.MonthBarEditItem.Id = 22
        Me.MonthBarEditItem.Name = "MonthBarEditItem"
        Me.MonthBarEditItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.MonthBarEditItem.Width = 100
        '
        'MonthRepositoryItemComboBox
        '
        Me.MonthRepositoryItemComboBox.AutoHeight = False
        Me.MonthRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthRepositoryItemComboBox.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthRepositoryItemComboBox.Name = "MonthRepositoryItemComboBox"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar:"
        Me.SearchBarButtonItem.Id = 23
        Me.SearchBarButtonItem.ImageIndex = 0
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Aceptar"
        Me.BarLargeButtonItem1.Id = 25
        Me.BarLargeButtonItem1.LargeImageIndex = 15
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'RichEditControl1
        '
        Me.RichEditControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichEditControl1.Location = New System.Drawing.Point(0, 0)
        Me.RichEditControl1.MenuManager = Me.RibbonControl
        Me.RichEditControl1.Name = "RichEditControl1"
        Me.RichEditControl1.Size = New System.Drawing.Size(776, 399)
        Me.RichEditControl1.TabIndex = 0
        Me.RichEditControl1.Text = "RichEditControl1"
        '
        'XMLMemoEdit
        '
        Me.XMLMemoEdit.Location = New System.Drawing.Point(300, 47)
        Me.XMLMemoEdit.MenuManager = Me.RibbonControl
        Me.XMLMemoEdit.Name = "XMLMemoEdit"
        Me.XMLMemoEdit.Size = New System.Drawing.Size(100, 96)
        Me.XMLMemoEdit.TabIndex = 9
        '
        'xFEP130010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.Controls.Add(Me.XMLMemoEdit)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "xFEP130010"
        Me.Text = "Editor de XML"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.XMLMemoEdit, 0)
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearRepositoryItemSpinEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XMLMemoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AcceptBarLargeButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OptionsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents FormTitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExitBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents TitleBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarLargeButtonItem2 As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents YearBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents YearRepositoryItemSpinEdit As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents MonthBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents MonthRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RichEditControl1 As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents XMLMemoEdit As DevExpress.XtraEditors.MemoEdit
End Class
