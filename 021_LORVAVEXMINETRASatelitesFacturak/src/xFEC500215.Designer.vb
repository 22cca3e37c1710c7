<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC500215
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC500215))
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PrincipalRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.TotFacturasBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.alcularBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.OtrosLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.PropinaLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.SubtotalLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.ConsumoLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem, Me.TotFacturasBarEditItem, Me.alcularBarButtonItem})
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
        Me.RibbonControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemSpinEdit1})
        Me.RibbonControl.Size = New System.Drawing.Size(739, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl2)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(739, 260)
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
        'PrincipalRibbonPage
        '
        Me.PrincipalRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PrincipalRibbonPageGroup})
        Me.PrincipalRibbonPage.Name = "PrincipalRibbonPage"
        Me.PrincipalRibbonPage.Text = "Principal"
        '
        'PrincipalRibbonPageGroup
        '
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.TotFacturasBarEditItem)
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.alcularBarButtonItem)
        Me.PrincipalRibbonPageGroup.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.PrincipalRibbonPageGroup.Name = "PrincipalRibbonPageGroup"
        Me.PrincipalRibbonPageGroup.Text = "Principal"
        '
        'TotFacturasBarEditItem
        '
        Me.TotFacturasBarEditItem.Caption = "Total de Prefacturas"
        Me.TotFacturasBarEditItem.CausesValidation = True
        Me.TotFacturasBarEditItem.Edit = Me.RepositoryItemSpinEdit1
        Me.TotFacturasBarEditItem.EditHeight = 50
        Me.TotFacturasBarEditItem.EditValue = 2
        Me.TotFacturasBarEditItem.Id = 13
        Me.TotFacturasBarEditItem.Name = "TotFacturasBarEditItem"
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.Appearance.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.RepositoryItemSpinEdit1.Appearance.Options.UseFont = True
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {26, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'alcularBarButtonItem
        '
        Me.alcularBarButtonItem.Caption = "Calcular " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Montos"
        Me.alcularBarButtonItem.Id = 14
        Me.alcularBarButtonItem.ImageIndex = 2
        Me.alcularBarButtonItem.ImageIndexDisabled = 2
        Me.alcularBarButtonItem.Name = "alcularBarButtonItem"
        Me.alcularBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Generar Pre-Facturas"
        Me.GuardarBarButtonItem.Id = 12
        Me.GuardarBarButtonItem.ImageIndex = 4
        Me.GuardarBarButtonItem.ImageIndexDisabled = 4
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        Me.GuardarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.OtrosLabelControl)
        Me.PanelControl1.Controls.Add(Me.PropinaLabelControl)
        Me.PanelControl1.Controls.Add(Me.SubtotalLabelControl)
        Me.PanelControl1.Controls.Add(Me.ConsumoLabelControl)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(739, 41)
        Me.PanelControl1.TabIndex = 1
        '
        'OtrosLabelControl
        '
        Me.OtrosLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.OtrosLabelControl.Location = New System.Drawing.Point(571, 7)
        Me.OtrosLabelControl.Name = "OtrosLabelControl"
        Me.OtrosLabelControl.Size = New System.Drawing.Size(114, 19)
        Me.OtrosLabelControl.TabIndex = 3
        Me.OtrosLabelControl.Text = "LabelControl4"
        '
        'PropinaLabelControl
        '
        Me.PropinaLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PropinaLabelControl.Location = New System.Drawing.Point(382, 7)
        Me.PropinaLabelControl.Name = "PropinaLabelControl"
        Me.PropinaLabelControl.Size = New System.Drawing.Size(114, 19)
        Me.PropinaLabelControl.TabIndex = 2
        Me.PropinaLabelControl.Text = "LabelControl3"
        '
        'SubtotalLabelControl
        '
        Me.SubtotalLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SubtotalLabelControl.Location = New System.Drawing.Point(200, 7)
        Me.SubtotalLabelControl.Name = "SubtotalLabelControl"
        Me.SubtotalLabelControl.Size = New System.Drawing.Size(114, 19)
        Me.SubtotalLabelControl.TabIndex = 1
        Me.SubtotalLabelControl.Text = "LabelControl2"
        '
        'ConsumoLabelControl
        '
        Me.ConsumoLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ConsumoLabelControl.Location = New System.Drawing.Point(25, 7)
        Me.ConsumoLabelControl.Name = "ConsumoLabelControl"
        Me.ConsumoLabelControl.Size = New System.Drawing.Size(114, 19)
        Me.ConsumoLabelControl.TabIndex = 0
        Me.ConsumoLabelControl.Text = "LabelControl1"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GridControl1)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 41)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(739, 219)
        Me.PanelControl2.TabIndex = 2
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(735, 215)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'xFEC500215
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(739, 422)
        Me.Name = "xFEC500215"
        Me.Text = "Dividir Prefactura"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrincipalRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents OtrosLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PropinaLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SubtotalLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ConsumoLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PrincipalRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents TotFacturasBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents alcularBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
