Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC830010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC830010))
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
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.UUIDTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MotivoCancelacionButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UUIDControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GeneralPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.GeneralPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AceptarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.UUIDTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MotivoCancelacionButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UUIDControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AceptarButtonItem})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(556, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(556, 118)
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
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.UUIDTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MotivoCancelacionButtonEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(609, 82, 650, 400))
        Me.LayoutControl1.Root = Me.Root
        Me.LayoutControl1.Size = New System.Drawing.Size(556, 118)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'UUIDTextEdit
        '
        Me.UUIDTextEdit.Location = New System.Drawing.Point(126, 36)
        Me.UUIDTextEdit.MenuManager = Me.RibbonControl
        Me.UUIDTextEdit.Name = "UUIDTextEdit"
        Me.UUIDTextEdit.Properties.Mask.EditMask = "[a-f0-9A-F]{8}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{12}"
        Me.UUIDTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.UUIDTextEdit.Size = New System.Drawing.Size(418, 20)
        Me.UUIDTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Folio relacionado"
        ToolTipItem1.Text = "Folio fiscal del comprobante que sustituye al cancelado."
        ToolTipTitleItem2.Text = "Northwind Sistemas"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.UUIDTextEdit.SuperTip = SuperToolTip1
        Me.UUIDTextEdit.TabIndex = 5
        '
        'MotivoCancelacionButtonEdit
        '
        Me.MotivoCancelacionButtonEdit.Location = New System.Drawing.Point(126, 12)
        Me.MotivoCancelacionButtonEdit.MenuManager = Me.RibbonControl
        Me.MotivoCancelacionButtonEdit.Name = "MotivoCancelacionButtonEdit"
        Me.MotivoCancelacionButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.MotivoCancelacionButtonEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.MotivoCancelacionButtonEdit.Size = New System.Drawing.Size(418, 20)
        Me.MotivoCancelacionButtonEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "Motivo de cancelación"
        ToolTipItem2.Text = "Motivo de cancelación del comprobante"
        ToolTipTitleItem4.Text = "Northwind Sistemas"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.MotivoCancelacionButtonEdit.SuperTip = SuperToolTip2
        Me.MotivoCancelacionButtonEdit.TabIndex = 4
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.UUIDControlItem})
        Me.Root.Name = "Root"
        Me.Root.Size = New System.Drawing.Size(556, 118)
        Me.Root.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.MotivoCancelacionButtonEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem1.Text = "Motivo de cancelación:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(111, 13)
        '
        'UUIDControlItem
        '
        Me.UUIDControlItem.Control = Me.UUIDTextEdit
        Me.UUIDControlItem.Location = New System.Drawing.Point(0, 24)
        Me.UUIDControlItem.Name = "UUIDControlItem"
        Me.UUIDControlItem.Size = New System.Drawing.Size(536, 74)
        Me.UUIDControlItem.Text = "Folio fiscal relacionado:"
        Me.UUIDControlItem.TextSize = New System.Drawing.Size(111, 13)
        '
        'GeneralPage
        '
        Me.GeneralPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.GeneralPageGroup})
        Me.GeneralPage.Name = "GeneralPage"
        Me.GeneralPage.Text = "General"
        '
        'GeneralPageGroup
        '
        Me.GeneralPageGroup.ItemLinks.Add(Me.AceptarButtonItem)
        Me.GeneralPageGroup.Name = "GeneralPageGroup"
        Me.GeneralPageGroup.Text = "General"
        '
        'AceptarButtonItem
        '
        Me.AceptarButtonItem.Caption = "Aceptar"
        Me.AceptarButtonItem.Id = 9
        Me.AceptarButtonItem.ImageOptions.Image = CType(resources.GetObject("AceptarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.AceptarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("AceptarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.AceptarButtonItem.Name = "AceptarButtonItem"
        ToolTipTitleItem5.Text = "Aceptar"
        ToolTipItem3.Text = "Acepta el motivo de la cancelación del comprobante"
        ToolTipTitleItem6.Text = "Northwind Sistemas"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.AceptarButtonItem.SuperTip = SuperToolTip3
        '
        'xFEC830010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 279)
        Me.IconOptions.Icon = CType(resources.GetObject("xFEC830010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC830010"
        Me.Text = "Motivo de cancelación"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.UUIDTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MotivoCancelacionButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UUIDControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents AceptarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents GeneralPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents UUIDTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents UUIDControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MotivoCancelacionButtonEdit As DevExpress.XtraEditors.ButtonEdit
End Class
End Namespace
