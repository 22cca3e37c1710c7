<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC620010
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC620010))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OKSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.AddendaPictureBox = New System.Windows.Forms.PictureBox()
        Me.AddendaComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.AddendaPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AddendaComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Location = New System.Drawing.Point(12, 78)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(78, 19)
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "Addenda:"
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelSimpleButton.Location = New System.Drawing.Point(192, 136)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(86, 28)
        Me.CancelSimpleButton.TabIndex = 7
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'OKSimpleButton
        '
        Me.OKSimpleButton.Location = New System.Drawing.Point(100, 136)
        Me.OKSimpleButton.Name = "OKSimpleButton"
        Me.OKSimpleButton.Size = New System.Drawing.Size(86, 28)
        Me.OKSimpleButton.TabIndex = 6
        Me.OKSimpleButton.Text = "Aceptar"
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.White
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.Controls.Add(Me.InstructionsLabelControl)
        Me.PanelControl1.Controls.Add(Me.AddendaPictureBox)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.LookAndFeel.UseWindowsXPTheme = True
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(292, 72)
        Me.PanelControl1.TabIndex = 5
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstructionsLabelControl.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.InstructionsLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(43, 5)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(244, 61)
        Me.InstructionsLabelControl.TabIndex = 1
        Me.InstructionsLabelControl.Text = "Se ha detectado que usted tiene mas de una addenda para este cliente. Seleccione " &
    "la addenda a utilizar para el pedido "
        '
        'AddendaPictureBox
        '
        Me.AddendaPictureBox.Image = CType(resources.GetObject("AddendaPictureBox.Image"), System.Drawing.Image)
        Me.AddendaPictureBox.Location = New System.Drawing.Point(5, 5)
        Me.AddendaPictureBox.Name = "AddendaPictureBox"
        Me.AddendaPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.AddendaPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AddendaPictureBox.TabIndex = 0
        Me.AddendaPictureBox.TabStop = False
        '
        'AddendaComboBoxEdit
        '
        Me.AddendaComboBoxEdit.Location = New System.Drawing.Point(100, 78)
        Me.AddendaComboBoxEdit.Name = "AddendaComboBoxEdit"
        Me.AddendaComboBoxEdit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddendaComboBoxEdit.Properties.Appearance.Options.UseFont = True
        Me.AddendaComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AddendaComboBoxEdit.Size = New System.Drawing.Size(178, 22)
        Me.AddendaComboBoxEdit.TabIndex = 9
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC620010
        '
        Me.AcceptButton = Me.OKSimpleButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelSimpleButton
        Me.ClientSize = New System.Drawing.Size(292, 179)
        Me.Controls.Add(Me.AddendaComboBoxEdit)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.CancelSimpleButton)
        Me.Controls.Add(Me.OKSimpleButton)
        Me.Controls.Add(Me.PanelControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFEC620010"
        Me.Text = "Seleccion de Addenda"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.AddendaPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AddendaComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OKSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents AddendaPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents AddendaComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
