<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC240410
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.TextEditRFC = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemEmisorRFC = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditSerie = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemSerie = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditNodeAprobacion = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemNoAprobacion = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditAnodeAprobacion = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemAnodeAprobacion = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditFolioInicial = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemFolioInicial = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditFolioFinal = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemFolioFinal = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditIdLicencia = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemIdLicencia = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TextEditIdProyecto = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItemIdProyecto = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleButtonGenerarArchivo = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemEmisorRFC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditSerie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemSerie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditNodeAprobacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemNoAprobacion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditAnodeAprobacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemAnodeAprobacion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditFolioInicial.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemFolioInicial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditFolioFinal.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemFolioFinal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditIdLicencia.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemIdLicencia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditIdProyecto.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemIdProyecto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SimpleButtonGenerarArchivo)
        Me.LayoutControl1.Controls.Add(Me.TextEditIdProyecto)
        Me.LayoutControl1.Controls.Add(Me.TextEditIdLicencia)
        Me.LayoutControl1.Controls.Add(Me.TextEditFolioFinal)
        Me.LayoutControl1.Controls.Add(Me.TextEditFolioInicial)
        Me.LayoutControl1.Controls.Add(Me.TextEditAnodeAprobacion)
        Me.LayoutControl1.Controls.Add(Me.TextEditNodeAprobacion)
        Me.LayoutControl1.Controls.Add(Me.TextEditSerie)
        Me.LayoutControl1.Controls.Add(Me.TextEditRFC)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(284, 262)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItemEmisorRFC, Me.LayoutControlItemSerie, Me.LayoutControlItemNoAprobacion, Me.LayoutControlItemAnodeAprobacion, Me.LayoutControlItemFolioInicial, Me.LayoutControlItemFolioFinal, Me.LayoutControlItemIdLicencia, Me.LayoutControlItemIdProyecto, Me.LayoutControlItem9})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(284, 262)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'TextEditRFC
        '
        Me.TextEditRFC.Location = New System.Drawing.Point(111, 12)
        Me.TextEditRFC.Name = "TextEditRFC"
        Me.TextEditRFC.Properties.MaxLength = 14
        Me.TextEditRFC.Size = New System.Drawing.Size(161, 20)
        Me.TextEditRFC.StyleController = Me.LayoutControl1
        Me.TextEditRFC.TabIndex = 4
        '
        'LayoutControlItemEmisorRFC
        '
        Me.LayoutControlItemEmisorRFC.Control = Me.TextEditRFC
        Me.LayoutControlItemEmisorRFC.CustomizationFormText = "RFC :"
        Me.LayoutControlItemEmisorRFC.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemEmisorRFC.Name = "LayoutControlItemEmisorRFC"
        Me.LayoutControlItemEmisorRFC.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemEmisorRFC.Text = "RFC :"
        Me.LayoutControlItemEmisorRFC.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditSerie
        '
        Me.TextEditSerie.Location = New System.Drawing.Point(111, 36)
        Me.TextEditSerie.Name = "TextEditSerie"
        Me.TextEditSerie.Size = New System.Drawing.Size(161, 20)
        Me.TextEditSerie.StyleController = Me.LayoutControl1
        Me.TextEditSerie.TabIndex = 5
        '
        'LayoutControlItemSerie
        '
        Me.LayoutControlItemSerie.Control = Me.TextEditSerie
        Me.LayoutControlItemSerie.CustomizationFormText = "Serie"
        Me.LayoutControlItemSerie.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItemSerie.Name = "LayoutControlItemSerie"
        Me.LayoutControlItemSerie.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemSerie.Text = "Serie"
        Me.LayoutControlItemSerie.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditNodeAprobacion
        '
        Me.TextEditNodeAprobacion.Location = New System.Drawing.Point(111, 60)
        Me.TextEditNodeAprobacion.Name = "TextEditNodeAprobacion"
        Me.TextEditNodeAprobacion.Properties.Mask.EditMask = "f0"
        Me.TextEditNodeAprobacion.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditNodeAprobacion.Properties.MaxLength = 7
        Me.TextEditNodeAprobacion.Size = New System.Drawing.Size(161, 20)
        Me.TextEditNodeAprobacion.StyleController = Me.LayoutControl1
        Me.TextEditNodeAprobacion.TabIndex = 6
        '
        'LayoutControlItemNoAprobacion
        '
        Me.LayoutControlItemNoAprobacion.Control = Me.TextEditNodeAprobacion
        Me.LayoutControlItemNoAprobacion.CustomizationFormText = "No. de aprobación :"
        Me.LayoutControlItemNoAprobacion.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItemNoAprobacion.Name = "LayoutControlItemNoAprobacion"
        Me.LayoutControlItemNoAprobacion.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemNoAprobacion.Text = "No. de aprobación :"
        Me.LayoutControlItemNoAprobacion.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditAnodeAprobacion
        '
        Me.TextEditAnodeAprobacion.Location = New System.Drawing.Point(111, 84)
        Me.TextEditAnodeAprobacion.Name = "TextEditAnodeAprobacion"
        Me.TextEditAnodeAprobacion.Properties.Mask.EditMask = "f0"
        Me.TextEditAnodeAprobacion.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditAnodeAprobacion.Properties.MaxLength = 4
        Me.TextEditAnodeAprobacion.Size = New System.Drawing.Size(161, 20)
        Me.TextEditAnodeAprobacion.StyleController = Me.LayoutControl1
        Me.TextEditAnodeAprobacion.TabIndex = 7
        '
        'LayoutControlItemAnodeAprobacion
        '
        Me.LayoutControlItemAnodeAprobacion.Control = Me.TextEditAnodeAprobacion
        Me.LayoutControlItemAnodeAprobacion.CustomizationFormText = "Año de aprobación :"
        Me.LayoutControlItemAnodeAprobacion.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItemAnodeAprobacion.Name = "LayoutControlItemAnodeAprobacion"
        Me.LayoutControlItemAnodeAprobacion.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemAnodeAprobacion.Text = "Año de aprobación :"
        Me.LayoutControlItemAnodeAprobacion.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditFolioInicial
        '
        Me.TextEditFolioInicial.Location = New System.Drawing.Point(111, 108)
        Me.TextEditFolioInicial.Name = "TextEditFolioInicial"
        Me.TextEditFolioInicial.Properties.Mask.EditMask = "f0"
        Me.TextEditFolioInicial.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditFolioInicial.Size = New System.Drawing.Size(161, 20)
        Me.TextEditFolioInicial.StyleController = Me.LayoutControl1
        Me.TextEditFolioInicial.TabIndex = 8
        '
        'LayoutControlItemFolioInicial
        '
        Me.LayoutControlItemFolioInicial.Control = Me.TextEditFolioInicial
        Me.LayoutControlItemFolioInicial.CustomizationFormText = "Folio Inicial :"
        Me.LayoutControlItemFolioInicial.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItemFolioInicial.Name = "LayoutControlItemFolioInicial"
        Me.LayoutControlItemFolioInicial.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemFolioInicial.Text = "Folio Inicial :"
        Me.LayoutControlItemFolioInicial.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditFolioFinal
        '
        Me.TextEditFolioFinal.Location = New System.Drawing.Point(111, 132)
        Me.TextEditFolioFinal.Name = "TextEditFolioFinal"
        Me.TextEditFolioFinal.Properties.Mask.EditMask = "f0"
        Me.TextEditFolioFinal.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditFolioFinal.Size = New System.Drawing.Size(161, 20)
        Me.TextEditFolioFinal.StyleController = Me.LayoutControl1
        Me.TextEditFolioFinal.TabIndex = 9
        '
        'LayoutControlItemFolioFinal
        '
        Me.LayoutControlItemFolioFinal.Control = Me.TextEditFolioFinal
        Me.LayoutControlItemFolioFinal.CustomizationFormText = "Folio Final :"
        Me.LayoutControlItemFolioFinal.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItemFolioFinal.Name = "LayoutControlItemFolioFinal"
        Me.LayoutControlItemFolioFinal.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemFolioFinal.Text = "Folio Final :"
        Me.LayoutControlItemFolioFinal.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditIdLicencia
        '
        Me.TextEditIdLicencia.Location = New System.Drawing.Point(111, 156)
        Me.TextEditIdLicencia.Name = "TextEditIdLicencia"
        Me.TextEditIdLicencia.Properties.Mask.EditMask = "f0"
        Me.TextEditIdLicencia.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditIdLicencia.Properties.MaxLength = 6
        Me.TextEditIdLicencia.Size = New System.Drawing.Size(161, 20)
        Me.TextEditIdLicencia.StyleController = Me.LayoutControl1
        Me.TextEditIdLicencia.TabIndex = 10
        '
        'LayoutControlItemIdLicencia
        '
        Me.LayoutControlItemIdLicencia.Control = Me.TextEditIdLicencia
        Me.LayoutControlItemIdLicencia.CustomizationFormText = "Id Licencia :"
        Me.LayoutControlItemIdLicencia.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItemIdLicencia.Name = "LayoutControlItemIdLicencia"
        Me.LayoutControlItemIdLicencia.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemIdLicencia.Text = "Id Licencia :"
        Me.LayoutControlItemIdLicencia.TextSize = New System.Drawing.Size(97, 13)
        '
        'TextEditIdProyecto
        '
        Me.TextEditIdProyecto.Location = New System.Drawing.Point(111, 180)
        Me.TextEditIdProyecto.Name = "TextEditIdProyecto"
        Me.TextEditIdProyecto.Properties.Mask.EditMask = "f0"
        Me.TextEditIdProyecto.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditIdProyecto.Properties.MaxLength = 6
        Me.TextEditIdProyecto.Size = New System.Drawing.Size(161, 20)
        Me.TextEditIdProyecto.StyleController = Me.LayoutControl1
        Me.TextEditIdProyecto.TabIndex = 11
        '
        'LayoutControlItemIdProyecto
        '
        Me.LayoutControlItemIdProyecto.Control = Me.TextEditIdProyecto
        Me.LayoutControlItemIdProyecto.CustomizationFormText = "Id Proyecto :"
        Me.LayoutControlItemIdProyecto.Location = New System.Drawing.Point(0, 168)
        Me.LayoutControlItemIdProyecto.Name = "LayoutControlItemIdProyecto"
        Me.LayoutControlItemIdProyecto.Size = New System.Drawing.Size(264, 24)
        Me.LayoutControlItemIdProyecto.Text = "Id Proyecto :"
        Me.LayoutControlItemIdProyecto.TextSize = New System.Drawing.Size(97, 13)
        '
        'SimpleButtonGenerarArchivo
        '
        Me.SimpleButtonGenerarArchivo.Location = New System.Drawing.Point(12, 204)
        Me.SimpleButtonGenerarArchivo.Name = "SimpleButtonGenerarArchivo"
        Me.SimpleButtonGenerarArchivo.Size = New System.Drawing.Size(260, 22)
        Me.SimpleButtonGenerarArchivo.StyleController = Me.LayoutControl1
        Me.SimpleButtonGenerarArchivo.TabIndex = 12
        Me.SimpleButtonGenerarArchivo.Text = "Generar Archivo"
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.SimpleButtonGenerarArchivo
        Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 192)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(264, 50)
        Me.LayoutControlItem9.Text = "LayoutControlItem9"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextToControlDistance = 0
        Me.LayoutControlItem9.TextVisible = False
        '
        'xFEC240410
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Name = "xFEC240410"
        Me.Text = "Generar Archivo LF"
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditRFC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemEmisorRFC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditSerie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemSerie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditNodeAprobacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemNoAprobacion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditAnodeAprobacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemAnodeAprobacion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditFolioInicial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemFolioInicial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditFolioFinal.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemFolioFinal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditIdLicencia.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemIdLicencia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditIdProyecto.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemIdProyecto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SimpleButtonGenerarArchivo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TextEditIdProyecto As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditIdLicencia As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditFolioFinal As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditFolioInicial As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditAnodeAprobacion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditNodeAprobacion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditSerie As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditRFC As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItemEmisorRFC As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemSerie As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemNoAprobacion As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemAnodeAprobacion As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemFolioInicial As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemFolioFinal As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemIdLicencia As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemIdProyecto As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
End Class
