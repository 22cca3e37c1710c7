Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC300010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC300010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.WizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.DbMinetraWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ServerDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerPasswordTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerUserTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerHostTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.OpenProjectsCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.SuperUsuarioWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.BasicCreateSuperUserUserControl1 = New LORVAVEX.MINETRA.WinForms.ABCP.Controls.BasicCreateSuperUserUserControl()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.MigrationWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.MigrateProjectsXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.MigrateProjectsXtraUserControl()
        Me.UpdateProductsWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.UpdateProductsSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.UpdateProductsXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.UpdateProductsXtraUserControl()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl.SuspendLayout()
        Me.DbMinetraWizardPage.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ServerDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerPasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerUserTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerHostTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompletionWizardPage1.SuspendLayout()
        CType(Me.OpenProjectsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperUsuarioWizardPage.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MigrationWizardPage.SuspendLayout()
        Me.UpdateProductsWizardPage.SuspendLayout()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(788, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl)
        Me.ClientPanel.Size = New System.Drawing.Size(788, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'RepositoryItemProgressBar1
        '
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.WelcomeWizardPage)
        Me.WizardControl.Controls.Add(Me.DbMinetraWizardPage)
        Me.WizardControl.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl.Controls.Add(Me.SuperUsuarioWizardPage)
        Me.WizardControl.Controls.Add(Me.MigrationWizardPage)
        Me.WizardControl.Controls.Add(Me.UpdateProductsWizardPage)
        Me.WizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.LogoMinetra
        Me.WizardControl.ImageWidth = 150
        Me.WizardControl.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl.Name = "WizardControl"
        Me.WizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage, Me.DbMinetraWizardPage, Me.SuperUsuarioWizardPage, Me.MigrationWizardPage, Me.UpdateProductsWizardPage, Me.CompletionWizardPage1})
        Me.WizardControl.ShowHeaderImage = True
        Me.WizardControl.Size = New System.Drawing.Size(788, 499)
        Me.WizardControl.Text = "Importación de Proyectos"
        Me.WizardControl.TitleImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.LogoMinetra2
        Me.WizardControl.UseCancelButton = False
        '
        'WelcomeWizardPage
        '
        Me.WelcomeWizardPage.IntroductionText = "El siguiente asistente le ayudará a configurar la base de datos de Usaurios de Co" & _
    "nsoft. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Esta sera el área de trabajo donde se almacenarán la info" & _
    "rmación de usuarios que manejará en Minetra. "
        Me.WelcomeWizardPage.Name = "WelcomeWizardPage"
        Me.WelcomeWizardPage.Size = New System.Drawing.Size(606, 366)
        '
        'DbMinetraWizardPage
        '
        Me.DbMinetraWizardPage.AllowBack = False
        Me.DbMinetraWizardPage.AllowCancel = False
        Me.DbMinetraWizardPage.Controls.Add(Me.LayoutControl1)
        Me.DbMinetraWizardPage.DescriptionText = "Especifique los parametros del servidor SQL Server para poder instalar la base de " & _
    "datos Minetra."
        Me.DbMinetraWizardPage.Name = "DbMinetraWizardPage"
        Me.DbMinetraWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.DbMinetraWizardPage.Text = "Base de Datos Maestra"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ServerDatabaseTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ServerPasswordTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ServerUserTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ServerHostTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(756, 354)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ServerDatabaseTextEdit
        '
        Me.ServerDatabaseTextEdit.EditValue = "dbMINETRA"
        Me.ServerDatabaseTextEdit.Location = New System.Drawing.Point(183, 74)
        Me.ServerDatabaseTextEdit.MenuManager = Me.RibbonControl
        Me.ServerDatabaseTextEdit.Name = "ServerDatabaseTextEdit"
        Me.ServerDatabaseTextEdit.Properties.ReadOnly = True
        Me.ServerDatabaseTextEdit.Size = New System.Drawing.Size(461, 20)
        Me.ServerDatabaseTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Base de Datos"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Nombre de la base de datos"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Ejemplo Sistemas"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ServerDatabaseTextEdit.SuperTip = SuperToolTip1
        Me.ServerDatabaseTextEdit.TabIndex = 7
        '
        'ServerPasswordTextEdit
        '
        Me.ServerPasswordTextEdit.EditValue = ""
        Me.ServerPasswordTextEdit.Location = New System.Drawing.Point(183, 50)
        Me.ServerPasswordTextEdit.MenuManager = Me.RibbonControl
        Me.ServerPasswordTextEdit.Name = "ServerPasswordTextEdit"
        Me.ServerPasswordTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ServerPasswordTextEdit.Size = New System.Drawing.Size(461, 20)
        Me.ServerPasswordTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "Constraseña"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Constraseña para conexion al servidor"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Ejemplo Sistemas"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ServerPasswordTextEdit.SuperTip = SuperToolTip2
        Me.ServerPasswordTextEdit.TabIndex = 6
        '
        'ServerUserTextEdit
        '
        Me.ServerUserTextEdit.EditValue = ""
        Me.ServerUserTextEdit.Location = New System.Drawing.Point(183, 26)
        Me.ServerUserTextEdit.MenuManager = Me.RibbonControl
        Me.ServerUserTextEdit.Name = "ServerUserTextEdit"
        Me.ServerUserTextEdit.Size = New System.Drawing.Size(461, 20)
        Me.ServerUserTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Usuario"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Usuario para conexion al servidor"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Ejemplo Sistemas"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ServerUserTextEdit.SuperTip = SuperToolTip3
        Me.ServerUserTextEdit.TabIndex = 5
        '
        'ServerHostTextEdit
        '
        Me.ServerHostTextEdit.EditValue = ".\SQLExpress"
        Me.ServerHostTextEdit.Location = New System.Drawing.Point(183, 2)
        Me.ServerHostTextEdit.MenuManager = Me.RibbonControl
        Me.ServerHostTextEdit.Name = "ServerHostTextEdit"
        Me.ServerHostTextEdit.Size = New System.Drawing.Size(461, 20)
        Me.ServerHostTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Servidor"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Nombre o IP del Servidor"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Ejemplo Sistemas"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.ServerHostTextEdit.SuperTip = SuperToolTip4
        Me.ServerHostTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.EmptySpaceItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.EmptySpaceItem3, Me.EmptySpaceItem4})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 0, 0)
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(756, 354)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.ServerHostTextEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(100, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem1.Text = "Servidor"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(68, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(100, 96)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(536, 258)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.ServerUserTextEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(100, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem2.Text = "Usuario"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.ServerPasswordTextEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(100, 48)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem3.Text = "Contraseña"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.ServerDatabaseTextEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(100, 72)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(536, 24)
        Me.LayoutControlItem4.Text = "Base de datos"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(68, 13)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem3.MaxSize = New System.Drawing.Size(100, 147)
        Me.EmptySpaceItem3.MinSize = New System.Drawing.Size(100, 147)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(100, 354)
        Me.EmptySpaceItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(636, 0)
        Me.EmptySpaceItem4.MaxSize = New System.Drawing.Size(100, 147)
        Me.EmptySpaceItem4.MinSize = New System.Drawing.Size(100, 147)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(100, 354)
        Me.EmptySpaceItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.AllowBack = False
        Me.CompletionWizardPage1.AllowCancel = False
        Me.CompletionWizardPage1.Controls.Add(Me.OpenProjectsCheckEdit)
        Me.CompletionWizardPage1.FinishText = "Ha finalizado con éxito el asistente de configuración." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(606, 366)
        '
        'OpenProjectsCheckEdit
        '
        Me.OpenProjectsCheckEdit.EditValue = True
        Me.OpenProjectsCheckEdit.Location = New System.Drawing.Point(20, 307)
        Me.OpenProjectsCheckEdit.MenuManager = Me.RibbonControl
        Me.OpenProjectsCheckEdit.Name = "OpenProjectsCheckEdit"
        Me.OpenProjectsCheckEdit.Properties.Caption = "Abrir Administrador de Proyectos"
        Me.OpenProjectsCheckEdit.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.[Default]
        Me.OpenProjectsCheckEdit.Size = New System.Drawing.Size(190, 19)
        Me.OpenProjectsCheckEdit.TabIndex = 0
        '
        'SuperUsuarioWizardPage
        '
        Me.SuperUsuarioWizardPage.AllowBack = False
        Me.SuperUsuarioWizardPage.AllowCancel = False
        Me.SuperUsuarioWizardPage.Controls.Add(Me.LayoutControl2)
        Me.SuperUsuarioWizardPage.DescriptionText = "Especifique los parametros para crear el Super Usuario"
        Me.SuperUsuarioWizardPage.Name = "SuperUsuarioWizardPage"
        Me.SuperUsuarioWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.SuperUsuarioWizardPage.Text = "Configuración de Super Usuario"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.BasicCreateSuperUserUserControl1)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(756, 354)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'BasicCreateSuperUserUserControl1
        '
        Me.BasicCreateSuperUserUserControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BasicCreateSuperUserUserControl1.License = Nothing
        Me.BasicCreateSuperUserUserControl1.Location = New System.Drawing.Point(222, 2)
        Me.BasicCreateSuperUserUserControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.BasicCreateSuperUserUserControl1.MaximumSize = New System.Drawing.Size(350, 180)
        Me.BasicCreateSuperUserUserControl1.Name = "BasicCreateSuperUserUserControl1"
        Me.BasicCreateSuperUserUserControl1.Size = New System.Drawing.Size(306, 180)
        Me.BasicCreateSuperUserUserControl1.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem5, Me.LayoutControlItem5, Me.EmptySpaceItem2})
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 0, 0)
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(756, 354)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(520, 0)
        Me.EmptySpaceItem5.MaxSize = New System.Drawing.Size(210, 214)
        Me.EmptySpaceItem5.MinSize = New System.Drawing.Size(90, 214)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(216, 354)
        Me.EmptySpaceItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.BasicCreateSuperUserUserControl1
        Me.LayoutControlItem5.Location = New System.Drawing.Point(210, 0)
        Me.LayoutControlItem5.MaxSize = New System.Drawing.Size(310, 214)
        Me.LayoutControlItem5.MinSize = New System.Drawing.Size(310, 214)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(310, 354)
        Me.LayoutControlItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem2.MaxSize = New System.Drawing.Size(210, 214)
        Me.EmptySpaceItem2.MinSize = New System.Drawing.Size(90, 214)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(210, 354)
        Me.EmptySpaceItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'MigrationWizardPage
        '
        Me.MigrationWizardPage.AllowBack = False
        Me.MigrationWizardPage.AllowCancel = False
        Me.MigrationWizardPage.Controls.Add(Me.MigrateProjectsXtraUserControl1)
        Me.MigrationWizardPage.DescriptionText = "Presione en importar para transladar su información a la base de datos dbMinetra"
        Me.MigrationWizardPage.Name = "MigrationWizardPage"
        Me.MigrationWizardPage.Size = New System.Drawing.Size(756, 354)
        Me.MigrationWizardPage.Text = "Importación de proyectos y usuarios."
        '
        'MigrateProjectsXtraUserControl1
        '
        Me.MigrateProjectsXtraUserControl1.Complete = False
        Me.MigrateProjectsXtraUserControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MigrateProjectsXtraUserControl1.LicenseInfo = Nothing
        Me.MigrateProjectsXtraUserControl1.LicenseServiceProxy = Nothing
        Me.MigrateProjectsXtraUserControl1.Location = New System.Drawing.Point(0, 0)
        Me.MigrateProjectsXtraUserControl1.Name = "MigrateProjectsXtraUserControl1"
        Me.MigrateProjectsXtraUserControl1.Size = New System.Drawing.Size(756, 354)
        Me.MigrateProjectsXtraUserControl1.TabIndex = 0
        '
        'UpdateProductsWizardPage
        '
        Me.UpdateProductsWizardPage.Controls.Add(Me.LayoutControl3)
        Me.UpdateProductsWizardPage.Name = "UpdateProductsWizardPage"
        Me.UpdateProductsWizardPage.Size = New System.Drawing.Size(756, 354)
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.UpdateProductsSimpleButton)
        Me.LayoutControl3.Controls.Add(Me.UpdateProductsXtraUserControl1)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl3.Name = "LayoutControl3"
        Me.LayoutControl3.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(104, 224, 650, 400)
        Me.LayoutControl3.Root = Me.LayoutControlGroup3
        Me.LayoutControl3.Size = New System.Drawing.Size(756, 354)
        Me.LayoutControl3.TabIndex = 2
        Me.LayoutControl3.Text = "LayoutControl3"
        '
        'UpdateProductsSimpleButton
        '
        Me.UpdateProductsSimpleButton.Location = New System.Drawing.Point(634, 320)
        Me.UpdateProductsSimpleButton.Name = "UpdateProductsSimpleButton"
        Me.UpdateProductsSimpleButton.Size = New System.Drawing.Size(110, 22)
        Me.UpdateProductsSimpleButton.StyleController = Me.LayoutControl3
        Me.UpdateProductsSimpleButton.TabIndex = 1
        Me.UpdateProductsSimpleButton.Text = "Actualizar"
        '
        'UpdateProductsXtraUserControl1
        '
        Me.UpdateProductsXtraUserControl1.Location = New System.Drawing.Point(12, 12)
        Me.UpdateProductsXtraUserControl1.Name = "UpdateProductsXtraUserControl1"
        Me.UpdateProductsXtraUserControl1.Size = New System.Drawing.Size(732, 304)
        Me.UpdateProductsXtraUserControl1.TabIndex = 0
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem6, Me.LayoutControlItem7, Me.EmptySpaceItem6})
        Me.LayoutControlGroup3.Name = "Root"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(756, 354)
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.UpdateProductsXtraUserControl1
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(736, 308)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.UpdateProductsSimpleButton
        Me.LayoutControlItem7.Location = New System.Drawing.Point(622, 308)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(114, 26)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(0, 308)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(622, 26)
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'xCNC300010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(788, 579)
        Me.DescripcionFormulario = "Asistente de configuración para la base de datos DbConsofr"
        Me.FechaCreacionFormulario = New Date(2020, 1, 7, 12, 40, 48, 0)
        Me.KeyPreview = True
        Me.Name = "xCNC300010"
        Me.ProgramadorAutor = "Juan Pérez Ejemplo"
        Me.Text = "Asistente de Instalación de Minetra"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl.ResumeLayout(False)
        Me.DbMinetraWizardPage.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ServerDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerPasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerUserTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerHostTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompletionWizardPage1.ResumeLayout(False)
        CType(Me.OpenProjectsCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperUsuarioWizardPage.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MigrationWizardPage.ResumeLayout(False)
        Me.UpdateProductsWizardPage.ResumeLayout(False)
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents DbMinetraWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ServerDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerPasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerUserTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerHostTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents SuperUsuarioWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents OpenProjectsCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents BasicCreateSuperUserUserControl1 As LORVAVEX.MINETRA.WinForms.ABCP.Controls.BasicCreateSuperUserUserControl
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MigrationWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents MigrateProjectsXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.MigrateProjectsXtraUserControl
    Friend WithEvents UpdateProductsWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents UpdateProductsXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.UpdateProductsXtraUserControl
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents UpdateProductsSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
End Class
End Namespace
