<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC530130
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC530130))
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
        Me.LargeImage = New DevExpress.Utils.ImageCollection()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel()
        Me.SmallImageStatus = New DevExpress.Utils.ImageCollection()
        Me.VerifyBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.InstallBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.OptionsRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OptionsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ReceivedTemplatesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ReceivedTemplatesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.num_docGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.nameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.typeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.IdOperacionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.statusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.idServicioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CLSRequestTemplateInfoBindingSource = New System.Windows.Forms.BindingSource()
        Me.ERFCTypeBindingSource = New System.Windows.Forms.BindingSource()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReceivedTemplatesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReceivedTemplatesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CLSRequestTemplateInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ERFCTypeBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.VerifyBarButtonItem, Me.InstallBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 9
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OptionsRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(564, 144)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ReceivedTemplatesGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 144)
        Me.ClientPanel.Size = New System.Drawing.Size(564, 209)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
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
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageSize = New System.Drawing.Size(12, 12)
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Robot Configuration.png")
        '
        'VerifyBarButtonItem
        '
        Me.VerifyBarButtonItem.Caption = "Verificar"
        Me.VerifyBarButtonItem.Id = 7
        Me.VerifyBarButtonItem.LargeImageIndex = 26
        Me.VerifyBarButtonItem.Name = "VerifyBarButtonItem"
        ToolTipTitleItem1.Text = "Verificar Plantillas"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Opción para verificar las plantillas que han sido modificadas por el centro de so" & _
    "porte para su modificación."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Tecnoejemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.VerifyBarButtonItem.SuperTip = SuperToolTip1
        '
        'InstallBarButtonItem
        '
        Me.InstallBarButtonItem.Caption = "Instalar"
        Me.InstallBarButtonItem.Id = 8
        Me.InstallBarButtonItem.LargeImageIndex = 8
        Me.InstallBarButtonItem.Name = "InstallBarButtonItem"
        ToolTipTitleItem3.Text = "Instalar Plantillas"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Sirve para instalar las plantillas modificadas que aparecen en el listado enviada" & _
    "s por el centro de soporte."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Tecnoejemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.InstallBarButtonItem.SuperTip = SuperToolTip2
        '
        'OptionsRibbonPage
        '
        Me.OptionsRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OptionsRibbonPageGroup})
        Me.OptionsRibbonPage.Name = "OptionsRibbonPage"
        Me.OptionsRibbonPage.Text = "Opciones"
        '
        'OptionsRibbonPageGroup
        '
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.VerifyBarButtonItem)
        Me.OptionsRibbonPageGroup.ItemLinks.Add(Me.InstallBarButtonItem)
        Me.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup"
        Me.OptionsRibbonPageGroup.Text = "Opciontes"
        '
        'ReceivedTemplatesGridControl
        '
        Me.ReceivedTemplatesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReceivedTemplatesGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ReceivedTemplatesGridControl.MainView = Me.ReceivedTemplatesGridView
        Me.ReceivedTemplatesGridControl.MenuManager = Me.RibbonControl
        Me.ReceivedTemplatesGridControl.Name = "ReceivedTemplatesGridControl"
        Me.ReceivedTemplatesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.StatusRepositoryItemLookUpEdit, Me.TipoRepositoryItemLookUpEdit})
        Me.ReceivedTemplatesGridControl.Size = New System.Drawing.Size(564, 209)
        Me.ReceivedTemplatesGridControl.TabIndex = 0
        Me.ReceivedTemplatesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ReceivedTemplatesGridView})
        '
        'ReceivedTemplatesGridView
        '
        Me.ReceivedTemplatesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.num_docGridColumn, Me.nameGridColumn, Me.typeGridColumn, Me.IdOperacionGridColumn, Me.statusGridColumn, Me.idServicioGridColumn})
        Me.ReceivedTemplatesGridView.GridControl = Me.ReceivedTemplatesGridControl
        Me.ReceivedTemplatesGridView.Name = "ReceivedTemplatesGridView"
        Me.ReceivedTemplatesGridView.OptionsBehavior.Editable = False
        Me.ReceivedTemplatesGridView.OptionsCustomization.AllowGroup = False
        Me.ReceivedTemplatesGridView.OptionsView.ShowGroupPanel = False
        '
        'num_docGridColumn
        '
        Me.num_docGridColumn.Caption = "Id"
        Me.num_docGridColumn.FieldName = "NUM_DOC"
        Me.num_docGridColumn.Name = "num_docGridColumn"
        Me.num_docGridColumn.Visible = True
        Me.num_docGridColumn.VisibleIndex = 0
        Me.num_docGridColumn.Width = 30
        '
        'nameGridColumn
        '
        Me.nameGridColumn.Caption = "Nombre"
        Me.nameGridColumn.FieldName = "name"
        Me.nameGridColumn.Name = "nameGridColumn"
        Me.nameGridColumn.Visible = True
        Me.nameGridColumn.VisibleIndex = 1
        Me.nameGridColumn.Width = 104
        '
        'typeGridColumn
        '
        Me.typeGridColumn.Caption = "Tipo"
        Me.typeGridColumn.ColumnEdit = Me.TipoRepositoryItemLookUpEdit
        Me.typeGridColumn.FieldName = "type"
        Me.typeGridColumn.Name = "typeGridColumn"
        Me.typeGridColumn.Visible = True
        Me.typeGridColumn.VisibleIndex = 2
        Me.typeGridColumn.Width = 104
        '
        'TipoRepositoryItemLookUpEdit
        '
        Me.TipoRepositoryItemLookUpEdit.AutoHeight = False
        Me.TipoRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoRepositoryItemLookUpEdit.Name = "TipoRepositoryItemLookUpEdit"
        '
        'IdOperacionGridColumn
        '
        Me.IdOperacionGridColumn.Caption = "Id Operacion"
        Me.IdOperacionGridColumn.FieldName = "idOperation"
        Me.IdOperacionGridColumn.Name = "IdOperacionGridColumn"
        Me.IdOperacionGridColumn.Visible = True
        Me.IdOperacionGridColumn.VisibleIndex = 3
        Me.IdOperacionGridColumn.Width = 80
        '
        'statusGridColumn
        '
        Me.statusGridColumn.Caption = "status"
        Me.statusGridColumn.ColumnEdit = Me.StatusRepositoryItemLookUpEdit
        Me.statusGridColumn.FieldName = "status"
        Me.statusGridColumn.Name = "statusGridColumn"
        Me.statusGridColumn.Visible = True
        Me.statusGridColumn.VisibleIndex = 4
        Me.statusGridColumn.Width = 115
        '
        'StatusRepositoryItemLookUpEdit
        '
        Me.StatusRepositoryItemLookUpEdit.AutoHeight = False
        Me.StatusRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.StatusRepositoryItemLookUpEdit.Name = "StatusRepositoryItemLookUpEdit"
        '
        'idServicioGridColumn
        '
        Me.idServicioGridColumn.Caption = "Id Servicio"
        Me.idServicioGridColumn.FieldName = "idRequest"
        Me.idServicioGridColumn.Name = "idServicioGridColumn"
        Me.idServicioGridColumn.Visible = True
        Me.idServicioGridColumn.VisibleIndex = 5
        Me.idServicioGridColumn.Width = 80
        '
        'CLSRequestTemplateInfoBindingSource
        '
        Me.CLSRequestTemplateInfoBindingSource.DataSource = GetType(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_RequestTemplateInfo)
        '
        'ERFCTypeBindingSource
        '
        Me.ERFCTypeBindingSource.DataSource = GetType(LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo.eRFCType)
        '
        'xFEC530130
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(564, 384)
        Me.MaximizeBox = False
        Me.Name = "xFEC530130"
        Me.Text = "Recepción de Plantillas"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReceivedTemplatesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReceivedTemplatesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CLSRequestTemplateInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ERFCTypeBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VerifyBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
    Friend WithEvents InstallBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OptionsRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OptionsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ReceivedTemplatesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ReceivedTemplatesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents num_docGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents nameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents typeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IdOperacionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents statusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents idServicioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents TipoRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents CLSRequestTemplateInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ERFCTypeBindingSource As System.Windows.Forms.BindingSource

End Class
