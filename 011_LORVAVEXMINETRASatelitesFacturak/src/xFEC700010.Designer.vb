<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC700010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC700010))
        Me.RibbonPageOpciones = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupGeneral = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemNew = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemEdit = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Export2ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.SmallImageStatus = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GridControlAddendas = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnNum_Doc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRFC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNombreComercial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlAddendas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemNew, Me.BarButtonItemEdit, Me.BarButtonItemDelete, Me.PreviewBarButtonItem, Me.Export2ExcelBarButtonItem, Me.SearchBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageOpciones})
        Me.RibbonControl.Size = New System.Drawing.Size(776, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControlAddendas)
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
        Me.RibbonPageOpciones.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupGeneral, Me.RibbonPageGroup1})
        Me.RibbonPageOpciones.Name = "RibbonPageOpciones"
        Me.RibbonPageOpciones.Text = "Addendas"
        '
        'RibbonPageGroupGeneral
        '
        Me.RibbonPageGroupGeneral.ItemLinks.Add(Me.BarButtonItemNew)
        Me.RibbonPageGroupGeneral.ItemLinks.Add(Me.BarButtonItemEdit)
        Me.RibbonPageGroupGeneral.ItemLinks.Add(Me.BarButtonItemDelete)
        Me.RibbonPageGroupGeneral.Name = "RibbonPageGroupGeneral"
        Me.RibbonPageGroupGeneral.Text = "Documento"
        '
        'BarButtonItemNew
        '
        Me.BarButtonItemNew.Caption = "Nuevo"
        Me.BarButtonItemNew.Id = 7
        Me.BarButtonItemNew.LargeImageIndex = 0
        Me.BarButtonItemNew.Name = "BarButtonItemNew"
        '
        'BarButtonItemEdit
        '
        Me.BarButtonItemEdit.Caption = "Editar"
        Me.BarButtonItemEdit.Id = 8
        Me.BarButtonItemEdit.LargeImageIndex = 28
        Me.BarButtonItemEdit.Name = "BarButtonItemEdit"
        '
        'BarButtonItemDelete
        '
        Me.BarButtonItemDelete.Caption = "Eliminar"
        Me.BarButtonItemDelete.Id = 9
        Me.BarButtonItemDelete.LargeImageIndex = 4
        Me.BarButtonItemDelete.Name = "BarButtonItemDelete"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.Export2ExcelBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 10
        Me.PreviewBarButtonItem.LargeImageIndex = 30
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'Export2ExcelBarButtonItem
        '
        Me.Export2ExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.Export2ExcelBarButtonItem.Id = 11
        Me.Export2ExcelBarButtonItem.LargeImageIndex = 29
        Me.Export2ExcelBarButtonItem.Name = "Export2ExcelBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 12
        Me.SearchBarButtonItem.LargeImageIndex = 31
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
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
        Me.LargeImage.Images.SetKeyName(29, "Excel.png")
        Me.LargeImage.Images.SetKeyName(30, "Printer.png")
        Me.LargeImage.Images.SetKeyName(31, "Search.png")
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageSize = New System.Drawing.Size(12, 12)
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Robot Configuration.png")
        '
        'GridControlAddendas
        '
        Me.GridControlAddendas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControlAddendas.Location = New System.Drawing.Point(0, 0)
        Me.GridControlAddendas.MainView = Me.GridView1
        Me.GridControlAddendas.MenuManager = Me.RibbonControl
        Me.GridControlAddendas.Name = "GridControlAddendas"
        Me.GridControlAddendas.Size = New System.Drawing.Size(776, 417)
        Me.GridControlAddendas.TabIndex = 0
        Me.GridControlAddendas.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnNum_Doc, Me.GridColumnRFC, Me.GridColumnNombreComercial})
        Me.GridView1.GridControl = Me.GridControlAddendas
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnNum_Doc
        '
        Me.GridColumnNum_Doc.Caption = "Id"
        Me.GridColumnNum_Doc.FieldName = "Id"
        Me.GridColumnNum_Doc.Name = "GridColumnNum_Doc"
        Me.GridColumnNum_Doc.Visible = True
        Me.GridColumnNum_Doc.VisibleIndex = 0
        '
        'GridColumnRFC
        '
        Me.GridColumnRFC.Caption = "RFC"
        Me.GridColumnRFC.FieldName = "Rfc"
        Me.GridColumnRFC.Name = "GridColumnRFC"
        Me.GridColumnRFC.Visible = True
        Me.GridColumnRFC.VisibleIndex = 1
        '
        'GridColumnNombreComercial
        '
        Me.GridColumnNombreComercial.Caption = "Nombre Comercial"
        Me.GridColumnNombreComercial.FieldName = "NombreComercial"
        Me.GridColumnNombreComercial.Name = "GridColumnNombreComercial"
        Me.GridColumnNombreComercial.Visible = True
        Me.GridColumnNombreComercial.VisibleIndex = 2
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.GridControlAddendas
        Me.GridView2.Name = "GridView2"
        '
        'xFEC700010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.Name = "xFEC700010"
        Me.Text = "Configuración de Addendas"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlAddendas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BarButtonItemNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemEdit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageOpciones As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupGeneral As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItemDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
    Friend WithEvents GridControlAddendas As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnNum_Doc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnNombreComercial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Export2ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
