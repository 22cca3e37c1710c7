<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC240210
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC240210))
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.wpBienvenida = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.wpArchivo = New DevExpress.XtraWizard.WizardPage()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.btneFile = New DevExpress.XtraEditors.ButtonEdit()
        Me.wpFinalizar = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.wpTipoDocumentos = New DevExpress.XtraWizard.WizardPage()
        Me.chkTimbraFactura = New System.Windows.Forms.CheckBox()
        Me.cmbTipo = New System.Windows.Forms.ComboBox()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.wpInfo = New DevExpress.XtraWizard.WizardPage()
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.ofdFile = New System.Windows.Forms.OpenFileDialog()
        Me.CachedRpt_Fctrk_CFDsListado1 = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_CFDsListado()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.wpArchivo.SuspendLayout()
        CType(Me.btneFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpTipoDocumentos.SuspendLayout()
        Me.wpInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl1
        '
        Me.WizardControl1.CancelText = "Cancelar"
        Me.WizardControl1.Controls.Add(Me.wpBienvenida)
        Me.WizardControl1.Controls.Add(Me.wpArchivo)
        Me.WizardControl1.Controls.Add(Me.wpFinalizar)
        Me.WizardControl1.Controls.Add(Me.wpTipoDocumentos)
        Me.WizardControl1.Controls.Add(Me.wpInfo)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.FinishText = "&Finalizar"
        Me.WizardControl1.HelpText = "&Ayuda"
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.NextText = "&Siguiente >"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.wpBienvenida, Me.wpArchivo, Me.wpTipoDocumentos, Me.wpInfo, Me.wpFinalizar})
        Me.WizardControl1.PreviousText = "< &Regresar"
        Me.WizardControl1.Size = New System.Drawing.Size(443, 304)
        Me.WizardControl1.Text = "Activacion de Folios"
        '
        'wpBienvenida
        '
        Me.wpBienvenida.IntroductionText = "Este asistente le guiará en el proceso de registro y activación de sus series/fol" & _
    "ios."
        Me.wpBienvenida.Name = "wpBienvenida"
        Me.wpBienvenida.ProceedText = "Para continuar, presione <Siguiente>"
        Me.wpBienvenida.Size = New System.Drawing.Size(226, 171)
        Me.wpBienvenida.Text = "Bienvenido"
        '
        'wpArchivo
        '
        Me.wpArchivo.Controls.Add(Me.LabelControl1)
        Me.wpArchivo.Controls.Add(Me.btneFile)
        Me.wpArchivo.DescriptionText = "Seleccione el archivo (*.lf) que desea activar."
        Me.wpArchivo.Name = "wpArchivo"
        Me.wpArchivo.Size = New System.Drawing.Size(411, 159)
        Me.wpArchivo.Text = "Archivo de activación"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(23, 50)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(43, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Archivo :"
        '
        'btneFile
        '
        Me.btneFile.Location = New System.Drawing.Point(23, 69)
        Me.btneFile.Name = "btneFile"
        Me.btneFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btneFile.Size = New System.Drawing.Size(365, 20)
        Me.btneFile.TabIndex = 0
        '
        'wpFinalizar
        '
        Me.wpFinalizar.FinishText = "Ha concluido el proceso de activación de folios de manera satisfactoria."
        Me.wpFinalizar.Name = "wpFinalizar"
        Me.wpFinalizar.ProceedText = "Para cerrar el asistente, presione <Finalizar>"
        Me.wpFinalizar.Size = New System.Drawing.Size(226, 148)
        Me.wpFinalizar.Text = "Proceso de registro terminado"
        '
        'wpTipoDocumentos
        '
        Me.wpTipoDocumentos.Controls.Add(Me.chkTimbraFactura)
        Me.wpTipoDocumentos.Controls.Add(Me.cmbTipo)
        Me.wpTipoDocumentos.Controls.Add(Me.LabelControl2)
        Me.wpTipoDocumentos.DescriptionText = "Indique el tipo de operación para la serie."
        Me.wpTipoDocumentos.Name = "wpTipoDocumentos"
        Me.wpTipoDocumentos.Size = New System.Drawing.Size(411, 159)
        Me.wpTipoDocumentos.Text = "Tipo de Operación"
        '
        'chkTimbraFactura
        '
        Me.chkTimbraFactura.AutoSize = True
        Me.chkTimbraFactura.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTimbraFactura.Checked = True
        Me.chkTimbraFactura.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTimbraFactura.Location = New System.Drawing.Point(90, 96)
        Me.chkTimbraFactura.Name = "chkTimbraFactura"
        Me.chkTimbraFactura.Size = New System.Drawing.Size(105, 17)
        Me.chkTimbraFactura.TabIndex = 2
        Me.chkTimbraFactura.Text = "¿Puede Timbrar?"
        Me.chkTimbraFactura.UseVisualStyleBackColor = True
        '
        'cmbTipo
        '
        Me.cmbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipo.FormattingEnabled = True
        Me.cmbTipo.Location = New System.Drawing.Point(181, 69)
        Me.cmbTipo.Name = "cmbTipo"
        Me.cmbTipo.Size = New System.Drawing.Size(148, 21)
        Me.cmbTipo.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(81, 72)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(94, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Tipo de Operacion :"
        '
        'wpInfo
        '
        Me.wpInfo.Controls.Add(Me.lblInfo)
        Me.wpInfo.DescriptionText = "Verifique que la información sea correcta."
        Me.wpInfo.Name = "wpInfo"
        Me.wpInfo.Size = New System.Drawing.Size(411, 159)
        Me.wpInfo.Text = "Confirmación de información"
        '
        'lblInfo
        '
        Me.lblInfo.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.lblInfo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblInfo.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(411, 159)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "LabelControl3"
        '
        'ofdFile
        '
        Me.ofdFile.FileName = "OpenFileDialog1"
        '
        'CachedRpt_Fctrk_CFDsListado1
        '
        '
        'xFEC240210
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 304)
        Me.Controls.Add(Me.WizardControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC240210"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "@Facturak"
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.wpArchivo.ResumeLayout(False)
        Me.wpArchivo.PerformLayout()
        CType(Me.btneFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpTipoDocumentos.ResumeLayout(False)
        Me.wpTipoDocumentos.PerformLayout()
        Me.wpInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents wpBienvenida As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents wpArchivo As DevExpress.XtraWizard.WizardPage
    Friend WithEvents wpFinalizar As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents btneFile As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents wpTipoDocumentos As DevExpress.XtraWizard.WizardPage
    Friend WithEvents cmbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ofdFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents wpInfo As DevExpress.XtraWizard.WizardPage
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkTimbraFactura As System.Windows.Forms.CheckBox
    Friend WithEvents CachedRpt_Fctrk_CFDsListado1 As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CachedRpt_Fctrk_CFDsListado

End Class
