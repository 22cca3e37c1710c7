<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC130110
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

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
        Me.GeneralLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.UtilityFactorSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImportSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.FileContentMemoEdit = New DevExpress.XtraEditors.MemoEdit()
        Me.ExpensesFileButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ExpensesFileLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FileContentLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.MarkupLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralLayoutControl.SuspendLayout()
        CType(Me.UtilityFactorSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FileContentMemoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExpensesFileButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExpensesFileLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FileContentLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarkupLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Location = New System.Drawing.Point(0, 406)
        Me.StatusMinetraXtraStatusBar.Size = New System.Drawing.Size(644, 27)
        Me.StatusMinetraXtraStatusBar.Version = "9.0.30729.1"
        '
        'GeneralLayoutControl
        '
        Me.GeneralLayoutControl.Controls.Add(Me.UtilityFactorSpinEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.CancelSimpleButton)
        Me.GeneralLayoutControl.Controls.Add(Me.ImportSimpleButton)
        Me.GeneralLayoutControl.Controls.Add(Me.FileContentMemoEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ExpensesFileButtonEdit)
        Me.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.GeneralLayoutControl.Name = "GeneralLayoutControl"
        Me.GeneralLayoutControl.Root = Me.LayoutControlGroup1
        Me.GeneralLayoutControl.Size = New System.Drawing.Size(644, 406)
        Me.GeneralLayoutControl.TabIndex = 1
        Me.GeneralLayoutControl.Text = "LayoutControl1"
        '
        'UtilityFactorSpinEdit
        '
        Me.UtilityFactorSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UtilityFactorSpinEdit.Location = New System.Drawing.Point(107, 36)
        Me.UtilityFactorSpinEdit.Name = "UtilityFactorSpinEdit"
        Me.UtilityFactorSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.UtilityFactorSpinEdit.Properties.DisplayFormat.FormatString = "p2"
        Me.UtilityFactorSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.UtilityFactorSpinEdit.Properties.EditFormat.FormatString = "p2"
        Me.UtilityFactorSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.UtilityFactorSpinEdit.Properties.MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.UtilityFactorSpinEdit.Size = New System.Drawing.Size(525, 20)
        Me.UtilityFactorSpinEdit.StyleController = Me.GeneralLayoutControl
        Me.UtilityFactorSpinEdit.TabIndex = 8
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.Image = My.Resources.Resources.Deleted
        Me.CancelSimpleButton.Location = New System.Drawing.Point(537, 372)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(95, 22)
        Me.CancelSimpleButton.StyleController = Me.GeneralLayoutControl
        Me.CancelSimpleButton.TabIndex = 7
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'ImportSimpleButton
        '
        Me.ImportSimpleButton.Image = My.Resources.Resources.Check
        Me.ImportSimpleButton.Location = New System.Drawing.Point(441, 372)
        Me.ImportSimpleButton.Name = "ImportSimpleButton"
        Me.ImportSimpleButton.Size = New System.Drawing.Size(92, 22)
        Me.ImportSimpleButton.StyleController = Me.GeneralLayoutControl
        Me.ImportSimpleButton.TabIndex = 6
        Me.ImportSimpleButton.Text = "Importar"
        '
        'FileContentMemoEdit
        '
        Me.FileContentMemoEdit.Location = New System.Drawing.Point(107, 60)
        Me.FileContentMemoEdit.Name = "FileContentMemoEdit"
        Me.FileContentMemoEdit.Properties.Appearance.BackColor = System.Drawing.Color.White
        Me.FileContentMemoEdit.Properties.Appearance.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileContentMemoEdit.Properties.Appearance.Options.UseBackColor = True
        Me.FileContentMemoEdit.Properties.Appearance.Options.UseFont = True
        Me.FileContentMemoEdit.Properties.NullValuePrompt = "Seleccione el archivo de gastos a importar"
        Me.FileContentMemoEdit.Properties.ReadOnly = True
        Me.FileContentMemoEdit.Properties.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.FileContentMemoEdit.Properties.WordWrap = False
        Me.FileContentMemoEdit.Size = New System.Drawing.Size(525, 308)
        Me.FileContentMemoEdit.StyleController = Me.GeneralLayoutControl
        Me.FileContentMemoEdit.TabIndex = 5
        '
        'ExpensesFileButtonEdit
        '
        Me.ExpensesFileButtonEdit.Location = New System.Drawing.Point(107, 12)
        Me.ExpensesFileButtonEdit.Name = "ExpensesFileButtonEdit"
        Me.ExpensesFileButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ExpensesFileButtonEdit.Size = New System.Drawing.Size(525, 20)
        Me.ExpensesFileButtonEdit.StyleController = Me.GeneralLayoutControl
        Me.ExpensesFileButtonEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ExpensesFileLayoutControlItem, Me.FileContentLayoutControlItem, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.EmptySpaceItem1, Me.MarkupLayoutControlItem})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(644, 406)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ExpensesFileLayoutControlItem
        '
        Me.ExpensesFileLayoutControlItem.Control = Me.ExpensesFileButtonEdit
        Me.ExpensesFileLayoutControlItem.CustomizationFormText = "Archivo de Gastos:"
        Me.ExpensesFileLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ExpensesFileLayoutControlItem.Name = "ExpensesFileLayoutControlItem"
        Me.ExpensesFileLayoutControlItem.Size = New System.Drawing.Size(624, 24)
        Me.ExpensesFileLayoutControlItem.Text = "Archivo de Gastos:"
        Me.ExpensesFileLayoutControlItem.TextSize = New System.Drawing.Size(91, 13)
        '
        'FileContentLayoutControlItem
        '
        Me.FileContentLayoutControlItem.Control = Me.FileContentMemoEdit
        Me.FileContentLayoutControlItem.CustomizationFormText = " "
        Me.FileContentLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.FileContentLayoutControlItem.Name = "FileContentLayoutControlItem"
        Me.FileContentLayoutControlItem.Size = New System.Drawing.Size(624, 312)
        Me.FileContentLayoutControlItem.Text = " "
        Me.FileContentLayoutControlItem.TextSize = New System.Drawing.Size(91, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ImportSimpleButton
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(429, 360)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(96, 26)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.CancelSimpleButton
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(525, 360)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(99, 26)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 360)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(429, 26)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'MarkupLayoutControlItem
        '
        Me.MarkupLayoutControlItem.Control = Me.UtilityFactorSpinEdit
        Me.MarkupLayoutControlItem.CustomizationFormText = "Markup:"
        Me.MarkupLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.MarkupLayoutControlItem.Name = "MarkupLayoutControlItem"
        Me.MarkupLayoutControlItem.Size = New System.Drawing.Size(624, 24)
        Me.MarkupLayoutControlItem.Text = "Markup:"
        Me.MarkupLayoutControlItem.TextSize = New System.Drawing.Size(91, 13)
        '
        'xFEC130110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(644, 433)
        Me.Controls.Add(Me.GeneralLayoutControl)
        Me.Name = "xFEC130110"
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.GeneralLayoutControl, 0)
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralLayoutControl.ResumeLayout(False)
        CType(Me.UtilityFactorSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FileContentMemoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExpensesFileButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExpensesFileLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FileContentLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarkupLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GeneralLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ExpensesFileButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ExpensesFileLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FileContentMemoEdit As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents FileContentLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImportSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents UtilityFactorSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents MarkupLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem

End Class
