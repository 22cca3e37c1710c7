<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.XMLButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ButtonEdit1 = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ValidateXMLLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.XMLFileLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.PfxFileLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.XMLButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ButtonEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidateXMLLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XMLFileLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PfxFileLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'XMLButtonEdit
        '
        Me.XMLButtonEdit.Location = New System.Drawing.Point(88, 43)
        Me.XMLButtonEdit.Name = "XMLButtonEdit"
        Me.XMLButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.XMLButtonEdit.Size = New System.Drawing.Size(371, 20)
        Me.XMLButtonEdit.StyleController = Me.LayoutControl1
        Me.XMLButtonEdit.TabIndex = 0
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ButtonEdit1)
        Me.LayoutControl1.Controls.Add(Me.XMLButtonEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(483, 262)
        Me.LayoutControl1.TabIndex = 1
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ButtonEdit1
        '
        Me.ButtonEdit1.Location = New System.Drawing.Point(88, 110)
        Me.ButtonEdit1.Name = "ButtonEdit1"
        Me.ButtonEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit1.Size = New System.Drawing.Size(371, 20)
        Me.ButtonEdit1.StyleController = Me.LayoutControl1
        Me.ButtonEdit1.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ValidateXMLLayoutControlGroup, Me.LayoutControlGroup2})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(483, 262)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ValidateXMLLayoutControlGroup
        '
        Me.ValidateXMLLayoutControlGroup.CustomizationFormText = "Validar XML"
        Me.ValidateXMLLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.XMLFileLayoutControlItem})
        Me.ValidateXMLLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.ValidateXMLLayoutControlGroup.Name = "ValidateXMLLayoutControlGroup"
        Me.ValidateXMLLayoutControlGroup.OptionsItemText.TextToControlDistance = 2
        Me.ValidateXMLLayoutControlGroup.Size = New System.Drawing.Size(463, 67)
        Me.ValidateXMLLayoutControlGroup.Text = "Validar XML"
        '
        'XMLFileLayoutControlItem
        '
        Me.XMLFileLayoutControlItem.Control = Me.XMLButtonEdit
        Me.XMLFileLayoutControlItem.CustomizationFormText = "Archivo XML:"
        Me.XMLFileLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.XMLFileLayoutControlItem.Name = "XMLFileLayoutControlItem"
        Me.XMLFileLayoutControlItem.Size = New System.Drawing.Size(439, 24)
        Me.XMLFileLayoutControlItem.Text = "Archivo XML:"
        Me.XMLFileLayoutControlItem.TextSize = New System.Drawing.Size(62, 13)
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "Cancelaciones"
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.PfxFileLayoutControlItem})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 67)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(463, 175)
        Me.LayoutControlGroup2.Text = "Cancelaciones"
        '
        'PfxFileLayoutControlItem
        '
        Me.PfxFileLayoutControlItem.Control = Me.ButtonEdit1
        Me.PfxFileLayoutControlItem.CustomizationFormText = "Pfx File:"
        Me.PfxFileLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.PfxFileLayoutControlItem.Name = "PfxFileLayoutControlItem"
        Me.PfxFileLayoutControlItem.Size = New System.Drawing.Size(439, 132)
        Me.PfxFileLayoutControlItem.Text = "Pfx File:"
        Me.PfxFileLayoutControlItem.TextSize = New System.Drawing.Size(62, 13)
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(483, 262)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.XMLButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ButtonEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidateXMLLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XMLFileLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PfxFileLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents XMLButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents XMLFileLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidateXMLLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ButtonEdit1 As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents PfxFileLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
