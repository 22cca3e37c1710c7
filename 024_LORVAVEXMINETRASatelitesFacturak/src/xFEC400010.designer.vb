<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC400010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC400010))
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.wpBienvenida = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.wpSeleccion = New DevExpress.XtraWizard.WizardPage()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        Me.wpFinalizar = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.wpArchivo = New DevExpress.XtraWizard.WizardPage()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.btneFile = New DevExpress.XtraEditors.ButtonEdit()
        Me.wpManual = New DevExpress.XtraWizard.WizardPage()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.txtFolioFin = New DevExpress.XtraEditors.TextEdit()
        Me.txtFolioInicio = New DevExpress.XtraEditors.TextEdit()
        Me.txtAnioAprobacion = New DevExpress.XtraEditors.TextEdit()
        Me.txtNoAprobacion = New DevExpress.XtraEditors.TextEdit()
        Me.txtSerie = New DevExpress.XtraEditors.TextEdit()
        Me.txtRfc = New DevExpress.XtraEditors.TextEdit()
        Me.wpGenerarcion = New DevExpress.XtraWizard.WizardPage()
        Me.btnGenerar = New DevExpress.XtraEditors.SimpleButton()
        Me.btneFileOutput = New DevExpress.XtraEditors.ButtonEdit()
        Me.lblFolioFinal = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl19 = New DevExpress.XtraEditors.LabelControl()
        Me.lblFolioInicial = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.lblAnioAprobacion = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.lblNoAprobacion = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.lblSerie = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.lblRfc = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.ofdFile = New System.Windows.Forms.OpenFileDialog()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.wpSeleccion.SuspendLayout()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpArchivo.SuspendLayout()
        CType(Me.btneFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpManual.SuspendLayout()
        CType(Me.txtFolioFin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFolioInicio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAnioAprobacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNoAprobacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSerie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRfc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpGenerarcion.SuspendLayout()
        CType(Me.btneFileOutput.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WizardControl1
        '
        Me.WizardControl1.CancelText = "Cancelar"
        Me.WizardControl1.Controls.Add(Me.wpBienvenida)
        Me.WizardControl1.Controls.Add(Me.wpSeleccion)
        Me.WizardControl1.Controls.Add(Me.wpFinalizar)
        Me.WizardControl1.Controls.Add(Me.wpArchivo)
        Me.WizardControl1.Controls.Add(Me.wpManual)
        Me.WizardControl1.Controls.Add(Me.wpGenerarcion)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.FinishText = "&Finalizar"
        Me.WizardControl1.HelpText = "&Ayuda"
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.NextText = "&Siguiente >"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.wpBienvenida, Me.wpSeleccion, Me.wpArchivo, Me.wpManual, Me.wpGenerarcion, Me.wpFinalizar})
        Me.WizardControl1.PreviousText = "< &Regresar"
        Me.WizardControl1.Size = New System.Drawing.Size(529, 328)
        Me.WizardControl1.Text = "Asistente para activacion de Series/Folios"
        '
        'wpBienvenida
        '
        Me.wpBienvenida.IntroductionText = "Este asistente le ayudara en la generacion de llaves de activacion de sus series/" &
    "folios para el sistema @Facturak"
        Me.wpBienvenida.Name = "wpBienvenida"
        Me.wpBienvenida.ProceedText = "Para continuar, presione Siguiente"
        Me.wpBienvenida.Size = New System.Drawing.Size(312, 173)
        Me.wpBienvenida.Text = "Bienvenido al asistente de activacion y control."
        '
        'wpSeleccion
        '
        Me.wpSeleccion.Controls.Add(Me.RadioGroup1)
        Me.wpSeleccion.DescriptionText = "Seleccione el origen de la informacion a activar"
        Me.wpSeleccion.Name = "wpSeleccion"
        Me.wpSeleccion.Size = New System.Drawing.Size(497, 185)
        Me.wpSeleccion.Text = "Origen de informacion"
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Location = New System.Drawing.Point(77, 41)
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Seleccionar un archivo de solicitud (Request)"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Generar informacion de forma manual")})
        Me.RadioGroup1.Size = New System.Drawing.Size(342, 91)
        Me.RadioGroup1.TabIndex = 0
        '
        'wpFinalizar
        '
        Me.wpFinalizar.FinishText = "Ha completado el aistente de activacion de forma exitosa"
        Me.wpFinalizar.Name = "wpFinalizar"
        Me.wpFinalizar.ProceedText = "Para cerrar el asistente, presione Finalizar"
        Me.wpFinalizar.Size = New System.Drawing.Size(312, 173)
        Me.wpFinalizar.Text = "Asistente de activacion terminado"
        '
        'wpArchivo
        '
        Me.wpArchivo.Controls.Add(Me.LabelControl1)
        Me.wpArchivo.Controls.Add(Me.btneFile)
        Me.wpArchivo.DescriptionText = "Selecciones el archivo (.lf) de la solicitud a activar"
        Me.wpArchivo.Name = "wpArchivo"
        Me.wpArchivo.Size = New System.Drawing.Size(497, 185)
        Me.wpArchivo.Text = "Archivo de solicitud"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(19, 53)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(148, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Seleccione archivo de solicitud:"
        '
        'btneFile
        '
        Me.btneFile.Location = New System.Drawing.Point(19, 72)
        Me.btneFile.Name = "btneFile"
        Me.btneFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btneFile.Size = New System.Drawing.Size(454, 20)
        Me.btneFile.TabIndex = 0
        '
        'wpManual
        '
        Me.wpManual.Controls.Add(Me.LabelControl7)
        Me.wpManual.Controls.Add(Me.LabelControl6)
        Me.wpManual.Controls.Add(Me.LabelControl5)
        Me.wpManual.Controls.Add(Me.LabelControl4)
        Me.wpManual.Controls.Add(Me.LabelControl3)
        Me.wpManual.Controls.Add(Me.LabelControl2)
        Me.wpManual.Controls.Add(Me.txtFolioFin)
        Me.wpManual.Controls.Add(Me.txtFolioInicio)
        Me.wpManual.Controls.Add(Me.txtAnioAprobacion)
        Me.wpManual.Controls.Add(Me.txtNoAprobacion)
        Me.wpManual.Controls.Add(Me.txtSerie)
        Me.wpManual.Controls.Add(Me.txtRfc)
        Me.wpManual.DescriptionText = "Ingrese la informacion requerida"
        Me.wpManual.Name = "wpManual"
        Me.wpManual.Size = New System.Drawing.Size(497, 185)
        Me.wpManual.Text = "Generacion manual"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(117, 129)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(54, 13)
        Me.LabelControl7.TabIndex = 11
        Me.LabelControl7.Text = "Folio Final :"
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(117, 107)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl6.TabIndex = 10
        Me.LabelControl6.Text = "Folio Inicial :"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(117, 85)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl5.TabIndex = 9
        Me.LabelControl5.Text = "Año Aprobacion :"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(117, 63)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(81, 13)
        Me.LabelControl4.TabIndex = 8
        Me.LabelControl4.Text = "No. Aprobacion :"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(117, 41)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl3.TabIndex = 7
        Me.LabelControl3.Text = "Serie :"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(117, 19)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl2.TabIndex = 6
        Me.LabelControl2.Text = "RFC :"
        '
        'txtFolioFin
        '
        Me.txtFolioFin.Location = New System.Drawing.Point(229, 126)
        Me.txtFolioFin.Name = "txtFolioFin"
        Me.txtFolioFin.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtFolioFin.Size = New System.Drawing.Size(74, 20)
        Me.txtFolioFin.TabIndex = 5
        '
        'txtFolioInicio
        '
        Me.txtFolioInicio.Location = New System.Drawing.Point(229, 104)
        Me.txtFolioInicio.Name = "txtFolioInicio"
        Me.txtFolioInicio.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtFolioInicio.Size = New System.Drawing.Size(74, 20)
        Me.txtFolioInicio.TabIndex = 4
        '
        'txtAnioAprobacion
        '
        Me.txtAnioAprobacion.Location = New System.Drawing.Point(229, 82)
        Me.txtAnioAprobacion.Name = "txtAnioAprobacion"
        Me.txtAnioAprobacion.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAnioAprobacion.Size = New System.Drawing.Size(74, 20)
        Me.txtAnioAprobacion.TabIndex = 3
        '
        'txtNoAprobacion
        '
        Me.txtNoAprobacion.Location = New System.Drawing.Point(229, 60)
        Me.txtNoAprobacion.Name = "txtNoAprobacion"
        Me.txtNoAprobacion.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNoAprobacion.Size = New System.Drawing.Size(74, 20)
        Me.txtNoAprobacion.TabIndex = 2
        '
        'txtSerie
        '
        Me.txtSerie.Location = New System.Drawing.Point(229, 38)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSerie.Properties.MaxLength = 10
        Me.txtSerie.Size = New System.Drawing.Size(74, 20)
        Me.txtSerie.TabIndex = 1
        '
        'txtRfc
        '
        Me.txtRfc.Location = New System.Drawing.Point(229, 16)
        Me.txtRfc.Name = "txtRfc"
        Me.txtRfc.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRfc.Size = New System.Drawing.Size(128, 20)
        Me.txtRfc.TabIndex = 0
        '
        'wpGenerarcion
        '
        Me.wpGenerarcion.Controls.Add(Me.btnGenerar)
        Me.wpGenerarcion.Controls.Add(Me.btneFileOutput)
        Me.wpGenerarcion.Controls.Add(Me.lblFolioFinal)
        Me.wpGenerarcion.Controls.Add(Me.LabelControl19)
        Me.wpGenerarcion.Controls.Add(Me.lblFolioInicial)
        Me.wpGenerarcion.Controls.Add(Me.LabelControl17)
        Me.wpGenerarcion.Controls.Add(Me.lblAnioAprobacion)
        Me.wpGenerarcion.Controls.Add(Me.LabelControl15)
        Me.wpGenerarcion.Controls.Add(Me.lblNoAprobacion)
        Me.wpGenerarcion.Controls.Add(Me.LabelControl13)
        Me.wpGenerarcion.Controls.Add(Me.lblSerie)
        Me.wpGenerarcion.Controls.Add(Me.LabelControl11)
        Me.wpGenerarcion.Controls.Add(Me.lblRfc)
        Me.wpGenerarcion.Controls.Add(Me.LabelControl8)
        Me.wpGenerarcion.DescriptionText = "Proceso de generacion de archivo de activacion de serie/folios"
        Me.wpGenerarcion.Name = "wpGenerarcion"
        Me.wpGenerarcion.Size = New System.Drawing.Size(497, 185)
        Me.wpGenerarcion.Text = "Generacion de archivo"
        '
        'btnGenerar
        '
        Me.btnGenerar.Location = New System.Drawing.Point(396, 150)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(86, 22)
        Me.btnGenerar.TabIndex = 13
        Me.btnGenerar.Text = "Generar"
        '
        'btneFileOutput
        '
        Me.btneFileOutput.Location = New System.Drawing.Point(14, 151)
        Me.btneFileOutput.Name = "btneFileOutput"
        Me.btneFileOutput.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btneFileOutput.Size = New System.Drawing.Size(364, 20)
        Me.btneFileOutput.TabIndex = 12
        '
        'lblFolioFinal
        '
        Me.lblFolioFinal.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblFolioFinal.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.lblFolioFinal.Location = New System.Drawing.Point(240, 103)
        Me.lblFolioFinal.Name = "lblFolioFinal"
        Me.lblFolioFinal.Size = New System.Drawing.Size(68, 15)
        Me.lblFolioFinal.TabIndex = 11
        '
        'LabelControl19
        '
        Me.LabelControl19.Location = New System.Drawing.Point(151, 105)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Size = New System.Drawing.Size(54, 13)
        Me.LabelControl19.TabIndex = 10
        Me.LabelControl19.Text = "Folio Final :"
        '
        'lblFolioInicial
        '
        Me.lblFolioInicial.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblFolioInicial.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.lblFolioInicial.Location = New System.Drawing.Point(240, 85)
        Me.lblFolioInicial.Name = "lblFolioInicial"
        Me.lblFolioInicial.Size = New System.Drawing.Size(68, 15)
        Me.lblFolioInicial.TabIndex = 9
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(151, 87)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl17.TabIndex = 8
        Me.LabelControl17.Text = "Folio Inicial :"
        '
        'lblAnioAprobacion
        '
        Me.lblAnioAprobacion.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblAnioAprobacion.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.lblAnioAprobacion.Location = New System.Drawing.Point(240, 67)
        Me.lblAnioAprobacion.Name = "lblAnioAprobacion"
        Me.lblAnioAprobacion.Size = New System.Drawing.Size(68, 15)
        Me.lblAnioAprobacion.TabIndex = 7
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(151, 69)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl15.TabIndex = 6
        Me.LabelControl15.Text = "Año Aprobacion :"
        '
        'lblNoAprobacion
        '
        Me.lblNoAprobacion.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblNoAprobacion.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.lblNoAprobacion.Location = New System.Drawing.Point(240, 49)
        Me.lblNoAprobacion.Name = "lblNoAprobacion"
        Me.lblNoAprobacion.Size = New System.Drawing.Size(68, 15)
        Me.lblNoAprobacion.TabIndex = 5
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(151, 51)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(81, 13)
        Me.LabelControl13.TabIndex = 4
        Me.LabelControl13.Text = "No. Aprobacion :"
        '
        'lblSerie
        '
        Me.lblSerie.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblSerie.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.lblSerie.Location = New System.Drawing.Point(240, 31)
        Me.lblSerie.Name = "lblSerie"
        Me.lblSerie.Size = New System.Drawing.Size(106, 15)
        Me.lblSerie.TabIndex = 3
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(151, 33)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl11.TabIndex = 2
        Me.LabelControl11.Text = "Serie :"
        '
        'lblRfc
        '
        Me.lblRfc.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblRfc.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.lblRfc.Location = New System.Drawing.Point(240, 13)
        Me.lblRfc.Name = "lblRfc"
        Me.lblRfc.Size = New System.Drawing.Size(106, 15)
        Me.lblRfc.TabIndex = 1
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(151, 15)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl8.TabIndex = 0
        Me.LabelControl8.Text = "RFC :"
        '
        'ofdFile
        '
        Me.ofdFile.FileName = "OpenFileDialog1"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC400010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(529, 328)
        Me.Controls.Add(Me.WizardControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC400010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "@Facturak"
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.wpSeleccion.ResumeLayout(False)
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpArchivo.ResumeLayout(False)
        Me.wpArchivo.PerformLayout()
        CType(Me.btneFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpManual.ResumeLayout(False)
        Me.wpManual.PerformLayout()
        CType(Me.txtFolioFin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFolioInicio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAnioAprobacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNoAprobacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSerie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRfc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpGenerarcion.ResumeLayout(False)
        Me.wpGenerarcion.PerformLayout()
        CType(Me.btneFileOutput.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents wpBienvenida As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents wpSeleccion As DevExpress.XtraWizard.WizardPage
    Friend WithEvents wpFinalizar As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents wpArchivo As DevExpress.XtraWizard.WizardPage
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btneFile As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents wpManual As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ofdFile As OpenFileDialog
    Friend WithEvents txtNoAprobacion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtSerie As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRfc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFolioFin As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFolioInicio As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtAnioAprobacion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents wpGenerarcion As DevExpress.XtraWizard.WizardPage
    Friend WithEvents lblRfc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFolioFinal As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl19 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFolioInicial As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblAnioAprobacion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNoAprobacion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSerie As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btneFileOutput As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents btnGenerar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
