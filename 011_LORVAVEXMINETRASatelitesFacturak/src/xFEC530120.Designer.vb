<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC530120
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC530120))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SendFileSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CommentMemoEdit = New DevExpress.XtraEditors.MemoEdit()
        Me.eMailTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.FacturakTemplatesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReportNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReportTypeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BookGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OperationGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.FacturakTemplatesLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.eMailLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CommentsLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LargeImage = New DevExpress.Utils.ImageCollection()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel()
        Me.SmallImageStatus = New DevExpress.Utils.ImageCollection()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.CommentMemoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eMailTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturakTemplatesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturakTemplatesLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eMailLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CommentsLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(538, 49)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(538, 503)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SendFileSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.CommentMemoEdit)
        Me.LayoutControl1.Controls.Add(Me.eMailTextEdit)
        Me.LayoutControl1.Controls.Add(Me.FacturakTemplatesGridControl)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(659, 179, 250, 350)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(538, 503)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'SendFileSimpleButton
        '
        Me.SendFileSimpleButton.Location = New System.Drawing.Point(12, 469)
        Me.SendFileSimpleButton.Name = "SendFileSimpleButton"
        Me.SendFileSimpleButton.Size = New System.Drawing.Size(149, 22)
        Me.SendFileSimpleButton.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Enviar archivo"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Al capturar los datos se envía al centro de soporte la plantilla de impresión par" & _
    "a la modificación en base a los comentarios."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SendFileSimpleButton.SuperTip = SuperToolTip1
        Me.SendFileSimpleButton.TabIndex = 7
        Me.SendFileSimpleButton.Text = "Enviar"
        '
        'CommentMemoEdit
        '
        Me.CommentMemoEdit.EnterMoveNextControl = True
        Me.CommentMemoEdit.Location = New System.Drawing.Point(127, 315)
        Me.CommentMemoEdit.MenuManager = Me.RibbonControl
        Me.CommentMemoEdit.Name = "CommentMemoEdit"
        Me.CommentMemoEdit.Size = New System.Drawing.Size(399, 139)
        Me.CommentMemoEdit.StyleController = Me.LayoutControl1
        Me.CommentMemoEdit.TabIndex = 6
        '
        'eMailTextEdit
        '
        Me.eMailTextEdit.EnterMoveNextControl = True
        Me.eMailTextEdit.Location = New System.Drawing.Point(127, 291)
        Me.eMailTextEdit.MenuManager = Me.RibbonControl
        Me.eMailTextEdit.Name = "eMailTextEdit"
        Me.eMailTextEdit.Size = New System.Drawing.Size(399, 20)
        Me.eMailTextEdit.StyleController = Me.LayoutControl1
        Me.eMailTextEdit.TabIndex = 5
        '
        'FacturakTemplatesGridControl
        '
        Me.FacturakTemplatesGridControl.Location = New System.Drawing.Point(12, 27)
        Me.FacturakTemplatesGridControl.MainView = Me.GridView1
        Me.FacturakTemplatesGridControl.MenuManager = Me.RibbonControl
        Me.FacturakTemplatesGridControl.Name = "FacturakTemplatesGridControl"
        Me.FacturakTemplatesGridControl.Size = New System.Drawing.Size(514, 260)
        Me.FacturakTemplatesGridControl.TabIndex = 4
        Me.FacturakTemplatesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.ReportNameGridColumn, Me.ReportTypeGridColumn, Me.BookGridColumn, Me.OperationGridColumn})
        Me.GridView1.GridControl = Me.FacturakTemplatesGridControl
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsFilter.AllowFilterEditor = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "NUM_DOC"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        Me.IdGridColumn.Width = 27
        '
        'ReportNameGridColumn
        '
        Me.ReportNameGridColumn.Caption = "Nombre del Reporte"
        Me.ReportNameGridColumn.FieldName = "ReportName"
        Me.ReportNameGridColumn.Name = "ReportNameGridColumn"
        Me.ReportNameGridColumn.Visible = True
        Me.ReportNameGridColumn.VisibleIndex = 3
        Me.ReportNameGridColumn.Width = 127
        '
        'ReportTypeGridColumn
        '
        Me.ReportTypeGridColumn.Caption = "Tipo"
        Me.ReportTypeGridColumn.FieldName = "ReportType"
        Me.ReportTypeGridColumn.Name = "ReportTypeGridColumn"
        Me.ReportTypeGridColumn.Visible = True
        Me.ReportTypeGridColumn.VisibleIndex = 4
        Me.ReportTypeGridColumn.Width = 33
        '
        'BookGridColumn
        '
        Me.BookGridColumn.Caption = "Book"
        Me.BookGridColumn.FieldName = "CVE_BLOQ"
        Me.BookGridColumn.Name = "BookGridColumn"
        Me.BookGridColumn.Visible = True
        Me.BookGridColumn.VisibleIndex = 1
        Me.BookGridColumn.Width = 30
        '
        'OperationGridColumn
        '
        Me.OperationGridColumn.Caption = "Operación"
        Me.OperationGridColumn.FieldName = "TypeDescription"
        Me.OperationGridColumn.Name = "OperationGridColumn"
        Me.OperationGridColumn.Visible = True
        Me.OperationGridColumn.VisibleIndex = 2
        Me.OperationGridColumn.Width = 74
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.FacturakTemplatesLayoutControlItem, Me.eMailLayoutControlItem, Me.CommentsLayoutControlItem, Me.LayoutControlItem3, Me.SimpleSeparator1, Me.EmptySpaceItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(538, 503)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'FacturakTemplatesLayoutControlItem
        '
        Me.FacturakTemplatesLayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.FacturakTemplatesLayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.FacturakTemplatesLayoutControlItem.Control = Me.FacturakTemplatesGridControl
        Me.FacturakTemplatesLayoutControlItem.CustomizationFormText = "Seleccionar Plantilla(s)"
        Me.FacturakTemplatesLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.FacturakTemplatesLayoutControlItem.Name = "FacturakTemplatesLayoutControlItem"
        Me.FacturakTemplatesLayoutControlItem.Size = New System.Drawing.Size(518, 279)
        Me.FacturakTemplatesLayoutControlItem.Text = "Seleccionar Plantilla(s) :"
        Me.FacturakTemplatesLayoutControlItem.TextLocation = DevExpress.Utils.Locations.Top
        Me.FacturakTemplatesLayoutControlItem.TextSize = New System.Drawing.Size(113, 13)
        '
        'eMailLayoutControlItem
        '
        Me.eMailLayoutControlItem.Control = Me.eMailTextEdit
        Me.eMailLayoutControlItem.CustomizationFormText = "Correo Electrónico :"
        Me.eMailLayoutControlItem.Location = New System.Drawing.Point(0, 279)
        Me.eMailLayoutControlItem.Name = "eMailLayoutControlItem"
        Me.eMailLayoutControlItem.Size = New System.Drawing.Size(518, 24)
        Me.eMailLayoutControlItem.Text = "Correo Electrónico :"
        Me.eMailLayoutControlItem.TextSize = New System.Drawing.Size(113, 13)
        '
        'CommentsLayoutControlItem
        '
        Me.CommentsLayoutControlItem.Control = Me.CommentMemoEdit
        Me.CommentsLayoutControlItem.CustomizationFormText = "Comentarios :"
        Me.CommentsLayoutControlItem.Location = New System.Drawing.Point(0, 303)
        Me.CommentsLayoutControlItem.Name = "CommentsLayoutControlItem"
        Me.CommentsLayoutControlItem.Size = New System.Drawing.Size(518, 143)
        Me.CommentsLayoutControlItem.Text = "Comentarios :"
        Me.CommentsLayoutControlItem.TextSize = New System.Drawing.Size(113, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.SendFileSimpleButton
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 457)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(153, 26)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.CustomizationFormText = "SimpleSeparator1"
        Me.SimpleSeparator1.Location = New System.Drawing.Point(153, 457)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(365, 26)
        Me.SimpleSeparator1.Text = "SimpleSeparator1"
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 446)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(518, 11)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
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
        'DefaultLookAndFeel1
        '
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageSize = New System.Drawing.Size(12, 12)
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Robot Configuration.png")
        '
        'xFEC530120
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(538, 583)
        Me.MaximizeBox = False
        Me.Name = "xFEC530120"
        Me.Text = "Modificación de Plantilla(s)"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.CommentMemoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eMailTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturakTemplatesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturakTemplatesLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eMailLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CommentsLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents FacturakTemplatesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents FacturakTemplatesLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendFileSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CommentMemoEdit As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents eMailTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents eMailLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CommentsLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReportNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReportTypeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BookGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OperationGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
