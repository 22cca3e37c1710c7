<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1110010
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
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImpuestoTextEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TipoFactorTextEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TasaOCuotaTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItem169 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImporteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItem176 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ImpuestoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoFactorTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TasaOCuotaTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImporteTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem169, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem176, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(560, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(560, 116)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 9
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ImpuestoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TipoFactorTextEdit)
        Me.LayoutControl1.Controls.Add(Me.TasaOCuotaTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ImporteTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(556, 112)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ImpuestoTextEdit
        '
        Me.ImpuestoTextEdit.Location = New System.Drawing.Point(130, 12)
        Me.ImpuestoTextEdit.Name = "ImpuestoTextEdit"
        Me.ImpuestoTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ImpuestoTextEdit.Properties.Items.AddRange(New Object() {"001", "002", "003"})
        Me.ImpuestoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.ImpuestoTextEdit.StyleController = Me.LayoutControl1
        Me.ImpuestoTextEdit.TabIndex = 1
        '
        'TipoFactorTextEdit
        '
        Me.TipoFactorTextEdit.Location = New System.Drawing.Point(130, 36)
        Me.TipoFactorTextEdit.Name = "TipoFactorTextEdit"
        Me.TipoFactorTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoFactorTextEdit.Properties.Items.AddRange(New Object() {"Tasa", "Cuota", "Exento"})
        Me.TipoFactorTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.TipoFactorTextEdit.StyleController = Me.LayoutControl1
        Me.TipoFactorTextEdit.TabIndex = 2
        '
        'TasaOCuotaTextEdit
        '
        Me.TasaOCuotaTextEdit.Location = New System.Drawing.Point(130, 60)
        Me.TasaOCuotaTextEdit.Name = "TasaOCuotaTextEdit"
        Me.TasaOCuotaTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.TasaOCuotaTextEdit.StyleController = Me.LayoutControl1
        Me.TasaOCuotaTextEdit.TabIndex = 3
        '
        'ImporteTextEdit
        '
        Me.ImporteTextEdit.Location = New System.Drawing.Point(130, 84)
        Me.ImporteTextEdit.Name = "ImporteTextEdit"
        Me.ImporteTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.ImporteTextEdit.StyleController = Me.LayoutControl1
        Me.ImporteTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem4, Me.LayoutControlItem169, Me.LayoutControlItem176})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(556, 112)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.ImpuestoTextEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem2.Text = "Impuesto"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.TipoFactorTextEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem4.Text = "Tipo factor"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItem169
        '
        Me.LayoutControlItem169.Control = Me.TasaOCuotaTextEdit
        Me.LayoutControlItem169.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem169.Name = "LayoutControlItem169"
        Me.LayoutControlItem169.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem169.Text = "Tasa o cuota"
        Me.LayoutControlItem169.TextSize = New System.Drawing.Size(114, 13)
        '
        'LayoutControlItem176
        '
        Me.LayoutControlItem176.Control = Me.ImporteTextEdit
        Me.LayoutControlItem176.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem176.Name = "LayoutControlItem176"
        Me.LayoutControlItem176.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem176.Text = "Importe"
        Me.LayoutControlItem176.TextSize = New System.Drawing.Size(114, 13)
        '
        'xFEC1110010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 278)
        Me.Name = "xFEC1110010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Traslado"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ImpuestoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoFactorTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TasaOCuotaTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImporteTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem169, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem176, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
End Class
