<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC240110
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC240110))
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.wpWelcome = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.wpSolicitaSat = New DevExpress.XtraWizard.WizardPage()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.wpFinalizar = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.wpSelectOperacion = New DevExpress.XtraWizard.WizardPage()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        Me.wpNuevaSerie = New DevExpress.XtraWizard.WizardPage()
        Me.txtSerie1 = New DevExpress.XtraEditors.TextEdit()
        Me.txtFolioFin1 = New DevExpress.XtraEditors.TextEdit()
        Me.txtFolioInicio1 = New DevExpress.XtraEditors.TextEdit()
        Me.txtNoAprobacion1 = New DevExpress.XtraEditors.TextEdit()
        Me.txtAnio1 = New DevExpress.XtraEditors.TextEdit()
        Me.cmbRfc1 = New System.Windows.Forms.ComboBox()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.wpFoliosAdicionales = New DevExpress.XtraWizard.WizardPage()
        Me.txtRfc2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtFolioFinal2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtFolioInicial2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtNoAprobacion2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtAnio2 = New DevExpress.XtraEditors.TextEdit()
        Me.cmbSerie2 = New System.Windows.Forms.ComboBox()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.wpEnvio = New DevExpress.XtraWizard.WizardPage()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.wpValidacion = New DevExpress.XtraWizard.WizardPage()
        Me.lblInformacion = New DevExpress.XtraEditors.LabelControl()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.wpSolicitaSat.SuspendLayout()
        Me.wpSelectOperacion.SuspendLayout()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpNuevaSerie.SuspendLayout()
        CType(Me.txtSerie1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFolioFin1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFolioInicio1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNoAprobacion1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAnio1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpFoliosAdicionales.SuspendLayout()
        CType(Me.txtRfc2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFolioFinal2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFolioInicial2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNoAprobacion2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAnio2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpEnvio.SuspendLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpValidacion.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl1
        '
        Me.WizardControl1.CancelText = "Cancelar"
        Me.WizardControl1.Controls.Add(Me.wpWelcome)
        Me.WizardControl1.Controls.Add(Me.wpSolicitaSat)
        Me.WizardControl1.Controls.Add(Me.wpFinalizar)
        Me.WizardControl1.Controls.Add(Me.wpSelectOperacion)
        Me.WizardControl1.Controls.Add(Me.wpNuevaSerie)
        Me.WizardControl1.Controls.Add(Me.wpFoliosAdicionales)
        Me.WizardControl1.Controls.Add(Me.wpEnvio)
        Me.WizardControl1.Controls.Add(Me.wpValidacion)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.FinishText = "&Finalizar"
        Me.WizardControl1.HelpText = "&Ayuda"
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.NextText = "&Siguiente >"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.wpWelcome, Me.wpSolicitaSat, Me.wpSelectOperacion, Me.wpNuevaSerie, Me.wpFoliosAdicionales, Me.wpValidacion, Me.wpEnvio, Me.wpFinalizar})
        Me.WizardControl1.PreviousText = "< &Regresar"
        Me.WizardControl1.Size = New System.Drawing.Size(453, 314)
        Me.WizardControl1.Text = "Asistente de Series/Folios"
        '
        'wpWelcome
        '
        Me.wpWelcome.IntroductionText = "Este asistente le ayudará en la configuración y solicitud de series y/o folios pa" &
    "ra su sistema @Facturak"
        Me.wpWelcome.Name = "wpWelcome"
        Me.wpWelcome.ProceedText = "Para continuar, presione <Siguiente>"
        Me.wpWelcome.Size = New System.Drawing.Size(236, 182)
        Me.wpWelcome.Text = "Bienvenido"
        '
        'wpSolicitaSat
        '
        Me.wpSolicitaSat.Controls.Add(Me.LabelControl1)
        Me.wpSolicitaSat.DescriptionText = "Solicitud de folios al SAT."
        Me.wpSolicitaSat.Name = "wpSolicitaSat"
        Me.wpSolicitaSat.Size = New System.Drawing.Size(421, 171)
        Me.wpSolicitaSat.Text = "Solicitud de Folios"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(5, 3)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(413, 117)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = resources.GetString("LabelControl1.Text")
        '
        'wpFinalizar
        '
        Me.wpFinalizar.FinishText = "Se ha enviado su solcitud de folios de forma satisfactoria. En breve recibirá su " &
    "clave de activación."
        Me.wpFinalizar.Name = "wpFinalizar"
        Me.wpFinalizar.ProceedText = "Para cerrar el asistente, presione Finalizar"
        Me.wpFinalizar.Size = New System.Drawing.Size(236, 159)
        Me.wpFinalizar.Text = "Proceso de solicitud terminado."
        '
        'wpSelectOperacion
        '
        Me.wpSelectOperacion.Controls.Add(Me.RadioGroup1)
        Me.wpSelectOperacion.DescriptionText = "Seleccione el tipo de registro que desea realizar."
        Me.wpSelectOperacion.Name = "wpSelectOperacion"
        Me.wpSelectOperacion.Size = New System.Drawing.Size(421, 171)
        Me.wpSelectOperacion.Text = "¿Que desea hacer?"
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Location = New System.Drawing.Point(23, 32)
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Solicitar nueva serie de folios."), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Solicitar folios adicionales para una serie existente.")})
        Me.RadioGroup1.Size = New System.Drawing.Size(375, 105)
        Me.RadioGroup1.TabIndex = 0
        '
        'wpNuevaSerie
        '
        Me.wpNuevaSerie.Controls.Add(Me.txtSerie1)
        Me.wpNuevaSerie.Controls.Add(Me.txtFolioFin1)
        Me.wpNuevaSerie.Controls.Add(Me.txtFolioInicio1)
        Me.wpNuevaSerie.Controls.Add(Me.txtNoAprobacion1)
        Me.wpNuevaSerie.Controls.Add(Me.txtAnio1)
        Me.wpNuevaSerie.Controls.Add(Me.cmbRfc1)
        Me.wpNuevaSerie.Controls.Add(Me.LabelControl7)
        Me.wpNuevaSerie.Controls.Add(Me.LabelControl6)
        Me.wpNuevaSerie.Controls.Add(Me.LabelControl5)
        Me.wpNuevaSerie.Controls.Add(Me.LabelControl4)
        Me.wpNuevaSerie.Controls.Add(Me.LabelControl3)
        Me.wpNuevaSerie.Controls.Add(Me.LabelControl2)
        Me.wpNuevaSerie.DescriptionText = "Ingrese la información requerida."
        Me.wpNuevaSerie.Name = "wpNuevaSerie"
        Me.wpNuevaSerie.Size = New System.Drawing.Size(421, 171)
        Me.wpNuevaSerie.Text = "Solicitar una nueva serie"
        '
        'txtSerie1
        '
        Me.txtSerie1.Location = New System.Drawing.Point(175, 35)
        Me.txtSerie1.Name = "txtSerie1"
        Me.txtSerie1.Size = New System.Drawing.Size(112, 20)
        Me.txtSerie1.TabIndex = 2
        '
        'txtFolioFin1
        '
        Me.txtFolioFin1.Location = New System.Drawing.Point(175, 123)
        Me.txtFolioFin1.Name = "txtFolioFin1"
        Me.txtFolioFin1.Size = New System.Drawing.Size(68, 20)
        Me.txtFolioFin1.TabIndex = 6
        '
        'txtFolioInicio1
        '
        Me.txtFolioInicio1.Location = New System.Drawing.Point(175, 101)
        Me.txtFolioInicio1.Name = "txtFolioInicio1"
        Me.txtFolioInicio1.Size = New System.Drawing.Size(68, 20)
        Me.txtFolioInicio1.TabIndex = 5
        '
        'txtNoAprobacion1
        '
        Me.txtNoAprobacion1.Location = New System.Drawing.Point(175, 57)
        Me.txtNoAprobacion1.Name = "txtNoAprobacion1"
        Me.txtNoAprobacion1.Size = New System.Drawing.Size(68, 20)
        Me.txtNoAprobacion1.TabIndex = 3
        '
        'txtAnio1
        '
        Me.txtAnio1.Location = New System.Drawing.Point(175, 79)
        Me.txtAnio1.Name = "txtAnio1"
        Me.txtAnio1.Size = New System.Drawing.Size(68, 20)
        Me.txtAnio1.TabIndex = 4
        '
        'cmbRfc1
        '
        Me.cmbRfc1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRfc1.FormattingEnabled = True
        Me.cmbRfc1.Location = New System.Drawing.Point(175, 12)
        Me.cmbRfc1.Name = "cmbRfc1"
        Me.cmbRfc1.Size = New System.Drawing.Size(112, 21)
        Me.cmbRfc1.TabIndex = 1
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(80, 126)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(54, 13)
        Me.LabelControl7.TabIndex = 5
        Me.LabelControl7.Text = "Folio Final :"
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(80, 104)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl6.TabIndex = 4
        Me.LabelControl6.Text = "Folio Inicial :"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(80, 82)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl5.TabIndex = 3
        Me.LabelControl5.Text = "Año Aprobación :"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(80, 60)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(81, 13)
        Me.LabelControl4.TabIndex = 2
        Me.LabelControl4.Text = "No. Aprobación :"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(80, 38)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl3.TabIndex = 1
        Me.LabelControl3.Text = "Serie :"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(80, 15)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "RFC :"
        '
        'wpFoliosAdicionales
        '
        Me.wpFoliosAdicionales.Controls.Add(Me.txtRfc2)
        Me.wpFoliosAdicionales.Controls.Add(Me.txtFolioFinal2)
        Me.wpFoliosAdicionales.Controls.Add(Me.txtFolioInicial2)
        Me.wpFoliosAdicionales.Controls.Add(Me.txtNoAprobacion2)
        Me.wpFoliosAdicionales.Controls.Add(Me.txtAnio2)
        Me.wpFoliosAdicionales.Controls.Add(Me.cmbSerie2)
        Me.wpFoliosAdicionales.Controls.Add(Me.LabelControl8)
        Me.wpFoliosAdicionales.Controls.Add(Me.LabelControl9)
        Me.wpFoliosAdicionales.Controls.Add(Me.LabelControl10)
        Me.wpFoliosAdicionales.Controls.Add(Me.LabelControl11)
        Me.wpFoliosAdicionales.Controls.Add(Me.LabelControl12)
        Me.wpFoliosAdicionales.Controls.Add(Me.LabelControl13)
        Me.wpFoliosAdicionales.DescriptionText = "Seleccione la serie e ingrese los datos requeridos."
        Me.wpFoliosAdicionales.Name = "wpFoliosAdicionales"
        Me.wpFoliosAdicionales.Size = New System.Drawing.Size(421, 171)
        Me.wpFoliosAdicionales.Text = "Solicitud de folios adicionales"
        '
        'txtRfc2
        '
        Me.txtRfc2.Location = New System.Drawing.Point(202, 42)
        Me.txtRfc2.Name = "txtRfc2"
        Me.txtRfc2.Size = New System.Drawing.Size(112, 20)
        Me.txtRfc2.TabIndex = 2
        '
        'txtFolioFinal2
        '
        Me.txtFolioFinal2.Location = New System.Drawing.Point(202, 130)
        Me.txtFolioFinal2.Name = "txtFolioFinal2"
        Me.txtFolioFinal2.Size = New System.Drawing.Size(68, 20)
        Me.txtFolioFinal2.TabIndex = 6
        '
        'txtFolioInicial2
        '
        Me.txtFolioInicial2.Location = New System.Drawing.Point(202, 108)
        Me.txtFolioInicial2.Name = "txtFolioInicial2"
        Me.txtFolioInicial2.Size = New System.Drawing.Size(68, 20)
        Me.txtFolioInicial2.TabIndex = 5
        '
        'txtNoAprobacion2
        '
        Me.txtNoAprobacion2.Location = New System.Drawing.Point(202, 64)
        Me.txtNoAprobacion2.Name = "txtNoAprobacion2"
        Me.txtNoAprobacion2.Size = New System.Drawing.Size(68, 20)
        Me.txtNoAprobacion2.TabIndex = 3
        '
        'txtAnio2
        '
        Me.txtAnio2.Location = New System.Drawing.Point(202, 86)
        Me.txtAnio2.Name = "txtAnio2"
        Me.txtAnio2.Size = New System.Drawing.Size(68, 20)
        Me.txtAnio2.TabIndex = 4
        '
        'cmbSerie2
        '
        Me.cmbSerie2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerie2.FormattingEnabled = True
        Me.cmbSerie2.Location = New System.Drawing.Point(202, 19)
        Me.cmbSerie2.Name = "cmbSerie2"
        Me.cmbSerie2.Size = New System.Drawing.Size(112, 21)
        Me.cmbSerie2.TabIndex = 1
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(107, 133)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(54, 13)
        Me.LabelControl8.TabIndex = 17
        Me.LabelControl8.Text = "Folio Final :"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(107, 111)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl9.TabIndex = 16
        Me.LabelControl9.Text = "Folio Inicial :"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(107, 89)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl10.TabIndex = 15
        Me.LabelControl10.Text = "Año Aprobación :"
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(107, 67)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(81, 13)
        Me.LabelControl11.TabIndex = 14
        Me.LabelControl11.Text = "No. Aprobación :"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(107, 22)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl12.TabIndex = 13
        Me.LabelControl12.Text = "Serie :"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(107, 45)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl13.TabIndex = 12
        Me.LabelControl13.Text = "RFC :"
        '
        'wpEnvio
        '
        Me.wpEnvio.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.wpEnvio.Controls.Add(Me.LabelControl14)
        Me.wpEnvio.DescriptionText = "Proceso de envío de solicitud."
        Me.wpEnvio.Name = "wpEnvio"
        Me.wpEnvio.Size = New System.Drawing.Size(421, 171)
        Me.wpEnvio.Text = "Envio de solicitud"
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(49, 76)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Properties.ProgressAnimationMode = DevExpress.Utils.Drawing.ProgressAnimationMode.Cycle
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(323, 16)
        Me.MarqueeProgressBarControl1.TabIndex = 1
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(49, 57)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(85, 13)
        Me.LabelControl14.TabIndex = 0
        Me.LabelControl14.Text = "Enviando solicitud"
        '
        'wpValidacion
        '
        Me.wpValidacion.Controls.Add(Me.lblInformacion)
        Me.wpValidacion.DescriptionText = "Verifique la información es correcta."
        Me.wpValidacion.Name = "wpValidacion"
        Me.wpValidacion.Size = New System.Drawing.Size(421, 171)
        Me.wpValidacion.Text = "Confirmación de informacion"
        '
        'lblInformacion
        '
        Me.lblInformacion.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.lblInformacion.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblInformacion.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.lblInformacion.Location = New System.Drawing.Point(14, 13)
        Me.lblInformacion.Name = "lblInformacion"
        Me.lblInformacion.Size = New System.Drawing.Size(391, 142)
        Me.lblInformacion.TabIndex = 0
        Me.lblInformacion.Text = "Informacion"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "DevExpress Style"
        '
        'xFEC240110
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(453, 314)
        Me.Controls.Add(Me.WizardControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xFEC240110"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "@Facturak"
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.wpSolicitaSat.ResumeLayout(False)
        Me.wpSolicitaSat.PerformLayout()
        Me.wpSelectOperacion.ResumeLayout(False)
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpNuevaSerie.ResumeLayout(False)
        Me.wpNuevaSerie.PerformLayout()
        CType(Me.txtSerie1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFolioFin1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFolioInicio1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNoAprobacion1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAnio1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpFoliosAdicionales.ResumeLayout(False)
        Me.wpFoliosAdicionales.PerformLayout()
        CType(Me.txtRfc2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFolioFinal2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFolioInicial2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNoAprobacion2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAnio2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpEnvio.ResumeLayout(False)
        Me.wpEnvio.PerformLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpValidacion.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents wpWelcome As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents wpSolicitaSat As DevExpress.XtraWizard.WizardPage
    Friend WithEvents wpFinalizar As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents wpSelectOperacion As DevExpress.XtraWizard.WizardPage
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents wpNuevaSerie As DevExpress.XtraWizard.WizardPage
    Friend WithEvents wpFoliosAdicionales As DevExpress.XtraWizard.WizardPage
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSerie1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFolioFin1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFolioInicio1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtNoAprobacion1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtAnio1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmbRfc1 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtRfc2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFolioFinal2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFolioInicial2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtNoAprobacion2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtAnio2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmbSerie2 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents wpEnvio As DevExpress.XtraWizard.WizardPage
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents wpValidacion As DevExpress.XtraWizard.WizardPage
    Friend WithEvents lblInformacion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
