<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC101010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC101010))
        Me.PrintRulesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.PrintRulesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnRuleName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PrioridadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnDown = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.OpcionesRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OpcionesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintRulesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintRulesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OpcionesRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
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
        'PrintRulesGridControl
        '
        Me.PrintRulesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintRulesGridControl.Location = New System.Drawing.Point(2, 2)
        Me.PrintRulesGridControl.MainView = Me.PrintRulesGridView
        Me.PrintRulesGridControl.Name = "PrintRulesGridControl"
        Me.PrintRulesGridControl.Size = New System.Drawing.Size(720, 409)
        Me.PrintRulesGridControl.TabIndex = 3
        Me.PrintRulesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.PrintRulesGridView})
        '
        'PrintRulesGridView
        '
        Me.PrintRulesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId1, Me.GridColumnRuleName, Me.PrioridadGridColumn})
        Me.PrintRulesGridView.GridControl = Me.PrintRulesGridControl
        Me.PrintRulesGridView.Name = "PrintRulesGridView"
        Me.PrintRulesGridView.OptionsBehavior.Editable = False
        Me.PrintRulesGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.PrintRulesGridView.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId1
        '
        Me.GridColumnId1.Caption = "Id"
        Me.GridColumnId1.FieldName = "NUM_DOC"
        Me.GridColumnId1.Name = "GridColumnId1"
        Me.GridColumnId1.OptionsColumn.AllowEdit = False
        Me.GridColumnId1.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridColumnId1.OptionsColumn.ReadOnly = True
        Me.GridColumnId1.Visible = True
        Me.GridColumnId1.VisibleIndex = 0
        Me.GridColumnId1.Width = 101
        '
        'GridColumnRuleName
        '
        Me.GridColumnRuleName.Caption = "Nombre [Regla]"
        Me.GridColumnRuleName.FieldName = "RuleName"
        Me.GridColumnRuleName.Name = "GridColumnRuleName"
        Me.GridColumnRuleName.OptionsColumn.AllowEdit = False
        Me.GridColumnRuleName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridColumnRuleName.OptionsColumn.ReadOnly = True
        Me.GridColumnRuleName.Visible = True
        Me.GridColumnRuleName.VisibleIndex = 1
        Me.GridColumnRuleName.Width = 663
        '
        'PrioridadGridColumn
        '
        Me.PrioridadGridColumn.Caption = "Prioridad"
        Me.PrioridadGridColumn.FieldName = "Prioridad"
        Me.PrioridadGridColumn.Name = "PrioridadGridColumn"
        Me.PrioridadGridColumn.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.PrioridadGridColumn.Visible = True
        Me.PrioridadGridColumn.VisibleIndex = 2
        '
        'btnDown
        '
        Me.btnDown.ImageIndex = 13
        Me.btnDown.ImageList = Me.ImageCollection1
        Me.btnDown.Location = New System.Drawing.Point(6, 49)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(42, 38)
        Me.btnDown.TabIndex = 14
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Report Edit 2.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save 2.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Books 3 Add.png")
        Me.ImageCollection1.Images.SetKeyName(3, "check_24.png")
        Me.ImageCollection1.Images.SetKeyName(4, "cancel_32_hot.png")
        Me.ImageCollection1.Images.SetKeyName(5, "exit_32_hot.png")
        Me.ImageCollection1.Images.SetKeyName(6, "Documents.png")
        Me.ImageCollection1.Images.SetKeyName(7, "Objects 2.png")
        Me.ImageCollection1.Images.SetKeyName(8, "enable.png")
        Me.ImageCollection1.Images.SetKeyName(9, "Symbol Delete.png")
        Me.ImageCollection1.Images.SetKeyName(10, "Rename.png")
        Me.ImageCollection1.Images.SetKeyName(11, "Symbol Down 2.png")
        Me.ImageCollection1.Images.SetKeyName(12, "Symbol Up 2.png")
        Me.ImageCollection1.Images.SetKeyName(13, "Green Down.png")
        Me.ImageCollection1.Images.SetKeyName(14, "Green Up.png")
        '
        'btnUp
        '
        Me.btnUp.ImageIndex = 14
        Me.btnUp.ImageList = Me.ImageCollection1
        Me.btnUp.Location = New System.Drawing.Point(6, 5)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(42, 38)
        Me.btnUp.TabIndex = 13
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.PanelControl3)
        Me.PanelControl1.Controls.Add(Me.PanelControl2)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(780, 417)
        Me.PanelControl1.TabIndex = 1
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.PrintRulesGridControl)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl3.Location = New System.Drawing.Point(2, 2)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(724, 413)
        Me.PanelControl3.TabIndex = 16
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.btnUp)
        Me.PanelControl2.Controls.Add(Me.btnDown)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelControl2.Location = New System.Drawing.Point(726, 2)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(52, 413)
        Me.PanelControl2.TabIndex = 15
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Guardar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.LargeGlyph = CType(resources.GetObject("GuardarBarButtonItem.LargeGlyph"), System.Drawing.Image)
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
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
        'xFEC101010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC101010"
        Me.Text = "xFEC101010"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintRulesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintRulesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PrintRulesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PrintRulesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnRuleName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents PrioridadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OpcionesRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OpcionesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
