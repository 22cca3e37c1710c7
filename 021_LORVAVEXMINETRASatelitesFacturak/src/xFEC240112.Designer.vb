<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC240112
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC240112))
        Me.OpcionesRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OpcionesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrincipalRibbonPageCategory = New DevExpress.XtraBars.Ribbon.RibbonPageCategory()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.OmitirFacturaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.TimbraFacturaCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.FolioSigSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.TipoComprobanteLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.SerieTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.OmitirFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimbraFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FolioSigSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoComprobanteLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SerieTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.PrincipalRibbonPageCategory})
        Me.RibbonControl.Size = New System.Drawing.Size(461, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(461, 265)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "Save Check.png")
        '
        'OpcionesRibbonPage
        '
        Me.OpcionesRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OpcionesRibbonPageGroup})
        Me.OpcionesRibbonPage.Name = "OpcionesRibbonPage"
        Me.OpcionesRibbonPage.Text = "Opciones"
        '
        'OpcionesRibbonPageGroup
        '
        Me.OpcionesRibbonPageGroup.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.OpcionesRibbonPageGroup.Name = "OpcionesRibbonPageGroup"
        Me.OpcionesRibbonPageGroup.Text = "Opciones"
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Guardar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.LargeImageIndex = 0
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        '
        'PrincipalRibbonPageCategory
        '
        Me.PrincipalRibbonPageCategory.Color = System.Drawing.Color.Empty
        Me.PrincipalRibbonPageCategory.Name = "PrincipalRibbonPageCategory"
        Me.PrincipalRibbonPageCategory.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OpcionesRibbonPage})
        Me.PrincipalRibbonPageCategory.Text = "Principal"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Save 2 Add.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.OmitirFacturaCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.TimbraFacturaCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.FolioSigSpinEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoComprobanteLookUpEdit)
        Me.LayoutControl1.Controls.Add(Me.SerieTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(473, 75, 250, 350))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(461, 265)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'OmitirFacturaCheckEdit
        '
        Me.OmitirFacturaCheckEdit.Location = New System.Drawing.Point(236, 132)
        Me.OmitirFacturaCheckEdit.MenuManager = Me.RibbonControl
        Me.OmitirFacturaCheckEdit.Name = "OmitirFacturaCheckEdit"
        Me.OmitirFacturaCheckEdit.Properties.Caption = "Omitir para generar factura"
        Me.OmitirFacturaCheckEdit.Size = New System.Drawing.Size(201, 19)
        Me.OmitirFacturaCheckEdit.StyleController = Me.LayoutControl1
        Me.OmitirFacturaCheckEdit.TabIndex = 9
        '
        'TimbraFacturaCheckEdit
        '
        Me.TimbraFacturaCheckEdit.EditValue = True
        Me.TimbraFacturaCheckEdit.Location = New System.Drawing.Point(24, 132)
        Me.TimbraFacturaCheckEdit.MenuManager = Me.RibbonControl
        Me.TimbraFacturaCheckEdit.Name = "TimbraFacturaCheckEdit"
        Me.TimbraFacturaCheckEdit.Properties.Caption = "Timbra Factura"
        Me.TimbraFacturaCheckEdit.Size = New System.Drawing.Size(208, 19)
        Me.TimbraFacturaCheckEdit.StyleController = Me.LayoutControl1
        Me.TimbraFacturaCheckEdit.TabIndex = 8
        '
        'FolioSigSpinEdit
        '
        Me.FolioSigSpinEdit.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FolioSigSpinEdit.Location = New System.Drawing.Point(118, 91)
        Me.FolioSigSpinEdit.MenuManager = Me.RibbonControl
        Me.FolioSigSpinEdit.Name = "FolioSigSpinEdit"
        Me.FolioSigSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FolioSigSpinEdit.Properties.MaxValue = Decimal.MaxValue
        Me.FolioSigSpinEdit.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FolioSigSpinEdit.Size = New System.Drawing.Size(319, 20)
        Me.FolioSigSpinEdit.StyleController = Me.LayoutControl1
        Me.FolioSigSpinEdit.TabIndex = 6
        '
        'TipoComprobanteLookUpEdit
        '
        Me.TipoComprobanteLookUpEdit.Location = New System.Drawing.Point(118, 67)
        Me.TipoComprobanteLookUpEdit.MenuManager = Me.RibbonControl
        Me.TipoComprobanteLookUpEdit.Name = "TipoComprobanteLookUpEdit"
        Me.TipoComprobanteLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoComprobanteLookUpEdit.Size = New System.Drawing.Size(319, 20)
        Me.TipoComprobanteLookUpEdit.StyleController = Me.LayoutControl1
        Me.TipoComprobanteLookUpEdit.TabIndex = 5
        '
        'SerieTextEdit
        '
        Me.SerieTextEdit.Location = New System.Drawing.Point(118, 43)
        Me.SerieTextEdit.MenuManager = Me.RibbonControl
        Me.SerieTextEdit.Name = "SerieTextEdit"
        Me.SerieTextEdit.Size = New System.Drawing.Size(319, 20)
        Me.SerieTextEdit.StyleController = Me.LayoutControl1
        Me.SerieTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup2})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(461, 265)
        Me.LayoutControlGroup1.Text = "Root"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.SimpleLabelItem1, Me.LayoutControlItem1})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(441, 245)
        Me.LayoutControlGroup2.Text = "Datos de la Serie"
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 112)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(417, 90)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.TipoComprobanteLookUpEdit
        Me.LayoutControlItem2.CustomizationFormText = "Tipo de Operación:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(417, 24)
        Me.LayoutControlItem2.Text = "Tipo de Operación:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(91, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.FolioSigSpinEdit
        Me.LayoutControlItem3.CustomizationFormText = "Folio Siguiente:"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(417, 24)
        Me.LayoutControlItem3.Text = "Folio Siguiente:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(91, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.TimbraFacturaCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 89)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(212, 23)
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.OmitirFacturaCheckEdit
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(212, 89)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(205, 23)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = False
        Me.SimpleLabelItem1.CustomizationFormText = " "
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(0, 72)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(417, 17)
        Me.SimpleLabelItem1.Text = " "
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(91, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.SerieTextEdit
        Me.LayoutControlItem1.CustomizationFormText = "Serie"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(417, 24)
        Me.LayoutControlItem1.Text = "Serie"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(91, 13)
        '
        'xFEC240112
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 345)
        Me.Name = "xFEC240112"
        Me.Text = "xFEC240112"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.OmitirFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimbraFacturaCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FolioSigSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoComprobanteLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SerieTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OpcionesRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OpcionesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents PrincipalRibbonPageCategory As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents OmitirFacturaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents TimbraFacturaCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents FolioSigSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents TipoComprobanteLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents SerieTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleLabelItem1 As DevExpress.XtraLayout.SimpleLabelItem
End Class
