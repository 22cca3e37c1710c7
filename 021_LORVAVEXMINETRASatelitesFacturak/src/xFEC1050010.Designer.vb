<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1050010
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
        Me.IdDocumentoTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.IdDocumentoLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MonedaDRTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MonedaDRLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MetodoDePagoDRTextEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MetodoDePagoDRLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.IdDocumentoTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonedaDRTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MetodoDePagoDRTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IdDocumentoLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonedaDRLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MetodoDePagoDRLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.ClientPanel.Size = New System.Drawing.Size(560, 92)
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
        Me.LayoutControl1.Controls.Add(Me.IdDocumentoTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MonedaDRTextEdit)
        Me.LayoutControl1.Controls.Add(Me.MetodoDePagoDRTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(556, 88)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'IdDocumentoTextEdit
        '
        Me.IdDocumentoTextEdit.Location = New System.Drawing.Point(130, 12)
        Me.IdDocumentoTextEdit.Name = "IdDocumentoTextEdit"
        Me.IdDocumentoTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.IdDocumentoTextEdit.StyleController = Me.LayoutControl1
        Me.IdDocumentoTextEdit.TabIndex = 1
        '
        'MonedaDRTextEdit
        '
        Me.MonedaDRTextEdit.Location = New System.Drawing.Point(130, 36)
        Me.MonedaDRTextEdit.Name = "MonedaDRTextEdit"
        Me.MonedaDRTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.MonedaDRTextEdit.StyleController = Me.LayoutControl1
        Me.MonedaDRTextEdit.TabIndex = 2
        '
        'MetodoDePagoDRTextEdit
        '
        Me.MetodoDePagoDRTextEdit.Location = New System.Drawing.Point(130, 60)
        Me.MetodoDePagoDRTextEdit.Name = "MetodoDePagoDRTextEdit"
        Me.MetodoDePagoDRTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MetodoDePagoDRTextEdit.Properties.Items.AddRange(New Object() {"PUE", "PPD"})
        Me.MetodoDePagoDRTextEdit.Size = New System.Drawing.Size(414, 20)
        Me.MetodoDePagoDRTextEdit.StyleController = Me.LayoutControl1
        Me.MetodoDePagoDRTextEdit.TabIndex = 3
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.IdDocumentoLayoutControlItem, Me.MonedaDRLayoutControlItem, Me.MetodoDePagoDRLayoutControlItem})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(556, 88)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'IdDocumentoLayoutControlItem
        '
        Me.IdDocumentoLayoutControlItem.Control = Me.IdDocumentoTextEdit
        Me.IdDocumentoLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.IdDocumentoLayoutControlItem.Name = "IdDocumentoLayoutControlItem"
        Me.IdDocumentoLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.IdDocumentoLayoutControlItem.Text = "Id documento"
        Me.IdDocumentoLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'MonedaDRLayoutControlItem
        '
        Me.MonedaDRLayoutControlItem.Control = Me.MonedaDRTextEdit
        Me.MonedaDRLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.MonedaDRLayoutControlItem.Name = "MonedaDRLayoutControlItem"
        Me.MonedaDRLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.MonedaDRLayoutControlItem.Text = "Moneda DR"
        Me.MonedaDRLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'MetodoDePagoDRLayoutControlItem
        '
        Me.MetodoDePagoDRLayoutControlItem.Control = Me.MetodoDePagoDRTextEdit
        Me.MetodoDePagoDRLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.MetodoDePagoDRLayoutControlItem.Name = "MetodoDePagoDRLayoutControlItem"
        Me.MetodoDePagoDRLayoutControlItem.Size = New System.Drawing.Size(536, 24)
        Me.MetodoDePagoDRLayoutControlItem.Text = "Método de pago DR"
        Me.MetodoDePagoDRLayoutControlItem.TextSize = New System.Drawing.Size(114, 13)
        '
        'xFEC1050010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 254)
        Me.Name = "xFEC1050010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Documento relacionado"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.IdDocumentoTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonedaDRTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MetodoDePagoDRTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IdDocumentoLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonedaDRLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MetodoDePagoDRLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents IdDocumentoLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MonedaDRLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MetodoDePagoDRLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
End Class
