Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC260010
    Inherits eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC260010))
        Me.RestoreProjectWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.DatabaseRestoreWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.RestoreProjectDatabaseXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Common.Controls.RestoreProjectDatabaseXtraUserControl()
        Me.CompletionWizardPage = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.CreateProjectWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.CreateProjectXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestoreProjectWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RestoreProjectWizardControl.SuspendLayout()
        Me.DatabaseRestoreWizardPage.SuspendLayout()
        Me.CreateProjectWizardPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(782, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.RestoreProjectWizardControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'RestoreProjectWizardControl
        '
        Me.RestoreProjectWizardControl.Controls.Add(Me.WelcomeWizardPage)
        Me.RestoreProjectWizardControl.Controls.Add(Me.DatabaseRestoreWizardPage)
        Me.RestoreProjectWizardControl.Controls.Add(Me.CompletionWizardPage)
        Me.RestoreProjectWizardControl.Controls.Add(Me.CreateProjectWizardPage)
        Me.RestoreProjectWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RestoreProjectWizardControl.FinishText = "&Finalizar"
        Me.RestoreProjectWizardControl.HelpText = "&Ayuda"
        Me.RestoreProjectWizardControl.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.LogoMinetra
        Me.RestoreProjectWizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RestoreProjectWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.RestoreProjectWizardControl.Name = "RestoreProjectWizardControl"
        Me.RestoreProjectWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage, Me.DatabaseRestoreWizardPage, Me.CreateProjectWizardPage, Me.CompletionWizardPage})
        Me.RestoreProjectWizardControl.Size = New System.Drawing.Size(782, 499)
        Me.RestoreProjectWizardControl.Text = "Asistente de Restauracion de Proyecto"
        Me.RestoreProjectWizardControl.TitleImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.LogoMinetra2
        '
        'WelcomeWizardPage
        '
        Me.WelcomeWizardPage.IntroductionText = "El siguiente asistente lo guiará en los pasos necesarios para poder restaurar un " &
        "proyecto en base a los archivos de respaldo."
        Me.WelcomeWizardPage.Name = "WelcomeWizardPage"
        Me.WelcomeWizardPage.ProceedText = "Para continuar, clic en siguiente"
        Me.WelcomeWizardPage.Size = New System.Drawing.Size(565, 366)
        Me.WelcomeWizardPage.Text = "Bienvenido al Asistente"
        '
        'DatabaseRestoreWizardPage
        '
        Me.DatabaseRestoreWizardPage.Controls.Add(Me.RestoreProjectDatabaseXtraUserControl1)
        Me.DatabaseRestoreWizardPage.DescriptionText = "Seleccione los archivos de respaldo que desea restaurar."
        Me.DatabaseRestoreWizardPage.Name = "DatabaseRestoreWizardPage"
        Me.DatabaseRestoreWizardPage.Size = New System.Drawing.Size(750, 354)
        Me.DatabaseRestoreWizardPage.Text = "Restauración de los Archivos"
        '
        'RestoreProjectDatabaseXtraUserControl1
        '
        Me.RestoreProjectDatabaseXtraUserControl1.Location = New System.Drawing.Point(19, 17)
        Me.RestoreProjectDatabaseXtraUserControl1.Name = "RestoreProjectDatabaseXtraUserControl1"
        Me.RestoreProjectDatabaseXtraUserControl1.Size = New System.Drawing.Size(711, 214)
        Me.RestoreProjectDatabaseXtraUserControl1.TabIndex = 0
        '
        'CompletionWizardPage
        '
        Me.CompletionWizardPage.FinishText = "Ha finalizado satisfactoriamente este asistente."
        Me.CompletionWizardPage.Name = "CompletionWizardPage"
        Me.CompletionWizardPage.ProceedText = "Para cerrar el asistente, clic en Finalizar"
        Me.CompletionWizardPage.Size = New System.Drawing.Size(565, 366)
        Me.CompletionWizardPage.Text = "Completando el Asistente"
        '
        'CreateProjectWizardPage
        '
        Me.CreateProjectWizardPage.Controls.Add(Me.CreateProjectXtraUserControl1)
        Me.CreateProjectWizardPage.DescriptionText = "En esta sección usted podrá crear el nuevo proyecto con las nuevas bases de datos" &
        " recien restauradas."
        Me.CreateProjectWizardPage.Name = "CreateProjectWizardPage"
        Me.CreateProjectWizardPage.Size = New System.Drawing.Size(750, 354)
        Me.CreateProjectWizardPage.Text = "Creación del Proyecto"
        '
        'CreateProjectXtraUserControl1
        '
        Me.CreateProjectXtraUserControl1.AllowSelectDatabaseCreation = True
        Me.CreateProjectXtraUserControl1.CreateDatabases = False
        Me.CreateProjectXtraUserControl1.LicenseInfo = Nothing
        Me.CreateProjectXtraUserControl1.LicenseServiceProxy = Nothing
        Me.CreateProjectXtraUserControl1.Location = New System.Drawing.Point(142, 3)
        Me.CreateProjectXtraUserControl1.Name = "CreateProjectXtraUserControl1"
        Me.CreateProjectXtraUserControl1.ProjectInfo = Nothing
        Me.CreateProjectXtraUserControl1.ReadOnly = False
        Me.CreateProjectXtraUserControl1.ShowProjectInfo = True
        Me.CreateProjectXtraUserControl1.Size = New System.Drawing.Size(467, 334)
        Me.CreateProjectXtraUserControl1.TabIndex = 0
        '
        'xCNC260010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xCNC260010"
        Me.Text = "Asistente de Restauracion de Proyecto"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestoreProjectWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RestoreProjectWizardControl.ResumeLayout(False)
        Me.DatabaseRestoreWizardPage.ResumeLayout(False)
        Me.CreateProjectWizardPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RestoreProjectWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents DatabaseRestoreWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents RestoreProjectDatabaseXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Common.Controls.RestoreProjectDatabaseXtraUserControl
    Friend WithEvents CreateProjectWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CreateProjectXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl
End Class
End Namespace
