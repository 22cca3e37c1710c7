Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateProjectXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.PrincipalLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.WindowsAuthCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.ServerRadioGroup = New DevExpress.XtraEditors.RadioGroup()
        Me.CreateeBookDatabaseCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CreateEstuderDatabaseCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CreatePassDatabaseCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.eBookDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EstuderDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PassDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PasswordTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProjectCodeTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProjectNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProjectLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ProjectInfoLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ProjectNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProjectCodeLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DBConnectionLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ServerLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UserNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswordLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PassDatabaseLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EstuderDatabaseLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.eBookDatabaseLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True, GetType(System.Windows.Forms.UserControl))
        CType(Me.PrincipalLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PrincipalLayoutControl.SuspendLayout()
        CType(Me.WindowsAuthCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerRadioGroup.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateeBookDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateEstuderDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreatePassDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eBookDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EstuderDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PassDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectCodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectInfoLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectCodeLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DBConnectionLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PassDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EstuderDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eBookDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrincipalLayoutControl
        '
        Me.PrincipalLayoutControl.Controls.Add(Me.WindowsAuthCheckEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.ServerRadioGroup)
        Me.PrincipalLayoutControl.Controls.Add(Me.CreateeBookDatabaseCheckEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.CreateEstuderDatabaseCheckEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.CreatePassDatabaseCheckEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.eBookDatabaseTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.EstuderDatabaseTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.PassDatabaseTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.PasswordTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.UserNameTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.ServerTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.ProjectCodeTextEdit)
        Me.PrincipalLayoutControl.Controls.Add(Me.ProjectNameTextEdit)
        Me.PrincipalLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrincipalLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.PrincipalLayoutControl.Name = "PrincipalLayoutControl"
        Me.PrincipalLayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.PrincipalLayoutControl.Root = Me.ProjectLayoutControlGroup
        Me.PrincipalLayoutControl.Size = New System.Drawing.Size(467, 334)
        Me.PrincipalLayoutControl.TabIndex = 0
        Me.PrincipalLayoutControl.Text = "LayoutControl1"
        '
        'WindowsAuthCheckEdit
        '
        Me.WindowsAuthCheckEdit.Location = New System.Drawing.Point(351, 168)
        Me.WindowsAuthCheckEdit.Name = "WindowsAuthCheckEdit"
        Me.WindowsAuthCheckEdit.Properties.Caption = "Windows Auth"
        Me.WindowsAuthCheckEdit.Size = New System.Drawing.Size(92, 19)
        Me.WindowsAuthCheckEdit.StyleController = Me.PrincipalLayoutControl
        Me.WindowsAuthCheckEdit.TabIndex = 16
        '
        'ServerRadioGroup
        '
        Me.ServerRadioGroup.Location = New System.Drawing.Point(24, 132)
        Me.ServerRadioGroup.Name = "ServerRadioGroup"
        Me.ServerRadioGroup.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Servidor Propio"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Servidor Minetra"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Servidor Zalrevik", False)})
        Me.ServerRadioGroup.Size = New System.Drawing.Size(419, 32)
        Me.ServerRadioGroup.StyleController = Me.PrincipalLayoutControl
        Me.ServerRadioGroup.TabIndex = 15
        '
        'CreateeBookDatabaseCheckEdit
        '
        Me.CreateeBookDatabaseCheckEdit.Location = New System.Drawing.Point(351, 288)
        Me.CreateeBookDatabaseCheckEdit.Name = "CreateeBookDatabaseCheckEdit"
        Me.CreateeBookDatabaseCheckEdit.Properties.Caption = "Crear"
        Me.CreateeBookDatabaseCheckEdit.Size = New System.Drawing.Size(92, 19)
        Me.CreateeBookDatabaseCheckEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem1.Text = "Crear"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Indica si la base de datos de eBook se creará como nueva o se conectará a una bas" & _
    "e de datos de eBook existente."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.CreateeBookDatabaseCheckEdit.SuperTip = SuperToolTip1
        Me.CreateeBookDatabaseCheckEdit.TabIndex = 14
        '
        'CreateEstuderDatabaseCheckEdit
        '
        Me.CreateEstuderDatabaseCheckEdit.Location = New System.Drawing.Point(351, 264)
        Me.CreateEstuderDatabaseCheckEdit.Name = "CreateEstuderDatabaseCheckEdit"
        Me.CreateEstuderDatabaseCheckEdit.Properties.Caption = "Crear"
        Me.CreateEstuderDatabaseCheckEdit.Size = New System.Drawing.Size(92, 19)
        Me.CreateEstuderDatabaseCheckEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem3.Text = "Crear"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Indica si la base de datos de Estuder se creará como nueva o se conectará a una b" & _
    "ase de datos de estuder existente."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.CreateEstuderDatabaseCheckEdit.SuperTip = SuperToolTip2
        Me.CreateEstuderDatabaseCheckEdit.TabIndex = 13
        '
        'CreatePassDatabaseCheckEdit
        '
        Me.CreatePassDatabaseCheckEdit.Location = New System.Drawing.Point(351, 240)
        Me.CreatePassDatabaseCheckEdit.Name = "CreatePassDatabaseCheckEdit"
        Me.CreatePassDatabaseCheckEdit.Properties.Caption = "Crear"
        Me.CreatePassDatabaseCheckEdit.Size = New System.Drawing.Size(92, 19)
        Me.CreatePassDatabaseCheckEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem5.Text = "Crear"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Indica si la base de datos de Passwords se creará como nueva o se conectará a una" & _
    " base de datos de passwords existente."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.CreatePassDatabaseCheckEdit.SuperTip = SuperToolTip3
        Me.CreatePassDatabaseCheckEdit.TabIndex = 12
        '
        'eBookDatabaseTextEdit
        '
        Me.eBookDatabaseTextEdit.Location = New System.Drawing.Point(189, 288)
        Me.eBookDatabaseTextEdit.Name = "eBookDatabaseTextEdit"
        Me.eBookDatabaseTextEdit.Properties.MaxLength = 50
        Me.eBookDatabaseTextEdit.Size = New System.Drawing.Size(158, 20)
        Me.eBookDatabaseTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem7.Text = "Base de datos eBook"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Nombre de la base de datos del eBook. El eBook es el módulo de diseño donde se cr" & _
    "ean los books y tablas donde se almacenan los datos del sistema."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.eBookDatabaseTextEdit.SuperTip = SuperToolTip4
        Me.eBookDatabaseTextEdit.TabIndex = 11
        '
        'EstuderDatabaseTextEdit
        '
        Me.EstuderDatabaseTextEdit.Location = New System.Drawing.Point(189, 264)
        Me.EstuderDatabaseTextEdit.Name = "EstuderDatabaseTextEdit"
        Me.EstuderDatabaseTextEdit.Properties.MaxLength = 50
        Me.EstuderDatabaseTextEdit.Size = New System.Drawing.Size(158, 20)
        Me.EstuderDatabaseTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem9.Text = "Base de datos de Estuder"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Nombre de la base de datos del Estuder. Estuder es el módulo para la creación de " & _
    "los menus, botones de acceso rápido y pantalla principal del sistema."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.EstuderDatabaseTextEdit.SuperTip = SuperToolTip5
        Me.EstuderDatabaseTextEdit.TabIndex = 10
        '
        'PassDatabaseTextEdit
        '
        Me.PassDatabaseTextEdit.Location = New System.Drawing.Point(189, 240)
        Me.PassDatabaseTextEdit.Name = "PassDatabaseTextEdit"
        Me.PassDatabaseTextEdit.Properties.MaxLength = 50
        Me.PassDatabaseTextEdit.Size = New System.Drawing.Size(158, 20)
        Me.PassDatabaseTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem11.Text = "Base de datos de Passwords"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Nombre de la base de datos donde se instalarán las tablas para la seguridad del p" & _
    "royecto (usuarios y passwords)"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.PassDatabaseTextEdit.SuperTip = SuperToolTip6
        Me.PassDatabaseTextEdit.TabIndex = 9
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(189, 216)
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Properties.MaxLength = 50
        Me.PasswordTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextEdit.Size = New System.Drawing.Size(158, 20)
        Me.PasswordTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem13.Text = "Password"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Password con el cual se conectará a la base de datos."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "RalleNia"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.PasswordTextEdit.SuperTip = SuperToolTip7
        Me.PasswordTextEdit.TabIndex = 8
        '
        'UserNameTextEdit
        '
        Me.UserNameTextEdit.Location = New System.Drawing.Point(189, 192)
        Me.UserNameTextEdit.Name = "UserNameTextEdit"
        Me.UserNameTextEdit.Properties.MaxLength = 50
        Me.UserNameTextEdit.Size = New System.Drawing.Size(158, 20)
        Me.UserNameTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem15.Text = "Usuario"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Usuario con el cual se conectará a la base de datos. Es importante que el usuario" & _
    " exista dentro de la seguridad de SQL y tenga permisos para crear bases de datos" & _
    "."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.UserNameTextEdit.SuperTip = SuperToolTip8
        Me.UserNameTextEdit.TabIndex = 7
        '
        'ServerTextEdit
        '
        Me.ServerTextEdit.EditValue = ""
        Me.ServerTextEdit.Location = New System.Drawing.Point(189, 168)
        Me.ServerTextEdit.Name = "ServerTextEdit"
        Me.ServerTextEdit.Properties.MaxLength = 150
        Me.ServerTextEdit.Size = New System.Drawing.Size(158, 20)
        Me.ServerTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem17.Text = "Servidor"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Dirección IP o nombre del servidor donde se instalarán las bases de datos de este" & _
    " proyecto. Debe contar con alguna versión de SQL Server."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "RalleNia"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.ServerTextEdit.SuperTip = SuperToolTip9
        Me.ServerTextEdit.TabIndex = 6
        '
        'ProjectCodeTextEdit
        '
        Me.ProjectCodeTextEdit.Location = New System.Drawing.Point(189, 66)
        Me.ProjectCodeTextEdit.Name = "ProjectCodeTextEdit"
        Me.ProjectCodeTextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ProjectCodeTextEdit.Properties.MaxLength = 4
        Me.ProjectCodeTextEdit.Size = New System.Drawing.Size(178, 20)
        Me.ProjectCodeTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem19.Text = "Clave del Proyecto"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Con este campo debe especificar una clave de 4 caracteres la cual le servirán com" & _
    "o clave corta para identificar a su proyecto."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "RalleNia"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.ProjectCodeTextEdit.SuperTip = SuperToolTip10
        Me.ProjectCodeTextEdit.TabIndex = 5
        '
        'ProjectNameTextEdit
        '
        Me.ProjectNameTextEdit.Location = New System.Drawing.Point(189, 42)
        Me.ProjectNameTextEdit.Name = "ProjectNameTextEdit"
        Me.ProjectNameTextEdit.Properties.MaxLength = 50
        Me.ProjectNameTextEdit.Size = New System.Drawing.Size(178, 20)
        Me.ProjectNameTextEdit.StyleController = Me.PrincipalLayoutControl
        ToolTipTitleItem21.Text = "Nombre del Proyecto"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Indica el nombre con el cual va a identificar el proyecto o sistema que va a crea" & _
    "r a continuación"
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "RalleNia"
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.ProjectNameTextEdit.SuperTip = SuperToolTip11
        Me.ProjectNameTextEdit.TabIndex = 4
        '
        'ProjectLayoutControlGroup
        '
        Me.ProjectLayoutControlGroup.CustomizationFormText = "LayoutControlGroup1"
        Me.ProjectLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ProjectLayoutControlGroup.GroupBordersVisible = False
        Me.ProjectLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ProjectInfoLayoutControlGroup, Me.DBConnectionLayoutControlGroup})
        Me.ProjectLayoutControlGroup.Name = "ProjectLayoutControlGroup"
        Me.ProjectLayoutControlGroup.Size = New System.Drawing.Size(467, 334)
        Me.ProjectLayoutControlGroup.TextVisible = False
        '
        'ProjectInfoLayoutControlGroup
        '
        Me.ProjectInfoLayoutControlGroup.CustomizationFormText = "Datos del Proyecto"
        Me.ProjectInfoLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ProjectNameLayoutControlItem, Me.ProjectCodeLayoutControlItem, Me.EmptySpaceItem2})
        Me.ProjectInfoLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.ProjectInfoLayoutControlGroup.Name = "ProjectInfoLayoutControlGroup"
        Me.ProjectInfoLayoutControlGroup.Size = New System.Drawing.Size(447, 90)
        Me.ProjectInfoLayoutControlGroup.Text = "Datos del Proyecto"
        '
        'ProjectNameLayoutControlItem
        '
        Me.ProjectNameLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProjectNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProjectNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProjectNameLayoutControlItem.Control = Me.ProjectNameTextEdit
        Me.ProjectNameLayoutControlItem.CustomizationFormText = "Nombre del Proyecto:"
        Me.ProjectNameLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ProjectNameLayoutControlItem.Name = "ProjectNameLayoutControlItem"
        Me.ProjectNameLayoutControlItem.Size = New System.Drawing.Size(347, 24)
        Me.ProjectNameLayoutControlItem.Text = "Nombre del Proyecto:"
        Me.ProjectNameLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'ProjectCodeLayoutControlItem
        '
        Me.ProjectCodeLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectCodeLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProjectCodeLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProjectCodeLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProjectCodeLayoutControlItem.Control = Me.ProjectCodeTextEdit
        Me.ProjectCodeLayoutControlItem.CustomizationFormText = "Clave del Proyecto:"
        Me.ProjectCodeLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ProjectCodeLayoutControlItem.Name = "ProjectCodeLayoutControlItem"
        Me.ProjectCodeLayoutControlItem.Size = New System.Drawing.Size(347, 24)
        Me.ProjectCodeLayoutControlItem.Text = "Clave del Proyecto:"
        Me.ProjectCodeLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(347, 0)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(76, 48)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'DBConnectionLayoutControlGroup
        '
        Me.DBConnectionLayoutControlGroup.CustomizationFormText = "Conexión a la Base de Datos"
        Me.DBConnectionLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ServerLayoutControlItem, Me.UserNameLayoutControlItem, Me.PasswordLayoutControlItem, Me.PassDatabaseLayoutControlItem, Me.EstuderDatabaseLayoutControlItem, Me.eBookDatabaseLayoutControlItem, Me.LayoutControlItem3, Me.LayoutControlItem2, Me.LayoutControlItem1, Me.EmptySpaceItem1, Me.LayoutControlItem4, Me.LayoutControlItem5})
        Me.DBConnectionLayoutControlGroup.Location = New System.Drawing.Point(0, 90)
        Me.DBConnectionLayoutControlGroup.Name = "DBConnectionLayoutControlGroup"
        Me.DBConnectionLayoutControlGroup.Size = New System.Drawing.Size(447, 224)
        Me.DBConnectionLayoutControlGroup.Text = "Conexión a la Base de Datos"
        '
        'ServerLayoutControlItem
        '
        Me.ServerLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ServerLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ServerLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ServerLayoutControlItem.Control = Me.ServerTextEdit
        Me.ServerLayoutControlItem.CustomizationFormText = "Servidor:"
        Me.ServerLayoutControlItem.Location = New System.Drawing.Point(0, 36)
        Me.ServerLayoutControlItem.Name = "ServerLayoutControlItem"
        Me.ServerLayoutControlItem.Size = New System.Drawing.Size(327, 24)
        Me.ServerLayoutControlItem.Text = "Servidor:"
        Me.ServerLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'UserNameLayoutControlItem
        '
        Me.UserNameLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.UserNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.UserNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.UserNameLayoutControlItem.Control = Me.UserNameTextEdit
        Me.UserNameLayoutControlItem.CustomizationFormText = "Usuario:"
        Me.UserNameLayoutControlItem.Location = New System.Drawing.Point(0, 60)
        Me.UserNameLayoutControlItem.Name = "UserNameLayoutControlItem"
        Me.UserNameLayoutControlItem.Size = New System.Drawing.Size(327, 24)
        Me.UserNameLayoutControlItem.Text = "Usuario:"
        Me.UserNameLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'PasswordLayoutControlItem
        '
        Me.PasswordLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PasswordLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.PasswordLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.PasswordLayoutControlItem.Control = Me.PasswordTextEdit
        Me.PasswordLayoutControlItem.CustomizationFormText = "Password:"
        Me.PasswordLayoutControlItem.Location = New System.Drawing.Point(0, 84)
        Me.PasswordLayoutControlItem.Name = "PasswordLayoutControlItem"
        Me.PasswordLayoutControlItem.Size = New System.Drawing.Size(327, 24)
        Me.PasswordLayoutControlItem.Text = "Password:"
        Me.PasswordLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'PassDatabaseLayoutControlItem
        '
        Me.PassDatabaseLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PassDatabaseLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PassDatabaseLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.PassDatabaseLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.PassDatabaseLayoutControlItem.Control = Me.PassDatabaseTextEdit
        Me.PassDatabaseLayoutControlItem.CustomizationFormText = "Base de datos de Passwords:"
        Me.PassDatabaseLayoutControlItem.Location = New System.Drawing.Point(0, 108)
        Me.PassDatabaseLayoutControlItem.Name = "PassDatabaseLayoutControlItem"
        Me.PassDatabaseLayoutControlItem.Size = New System.Drawing.Size(327, 24)
        Me.PassDatabaseLayoutControlItem.Text = "Base de datos de Passwords:"
        Me.PassDatabaseLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'EstuderDatabaseLayoutControlItem
        '
        Me.EstuderDatabaseLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstuderDatabaseLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.EstuderDatabaseLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.EstuderDatabaseLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.EstuderDatabaseLayoutControlItem.Control = Me.EstuderDatabaseTextEdit
        Me.EstuderDatabaseLayoutControlItem.CustomizationFormText = "Base de datos de Estuder:"
        Me.EstuderDatabaseLayoutControlItem.Location = New System.Drawing.Point(0, 132)
        Me.EstuderDatabaseLayoutControlItem.Name = "EstuderDatabaseLayoutControlItem"
        Me.EstuderDatabaseLayoutControlItem.Size = New System.Drawing.Size(327, 24)
        Me.EstuderDatabaseLayoutControlItem.Text = "Base de datos de Estuder:"
        Me.EstuderDatabaseLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'eBookDatabaseLayoutControlItem
        '
        Me.eBookDatabaseLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eBookDatabaseLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.eBookDatabaseLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.eBookDatabaseLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.eBookDatabaseLayoutControlItem.Control = Me.eBookDatabaseTextEdit
        Me.eBookDatabaseLayoutControlItem.CustomizationFormText = "Base de datos de eBook:"
        Me.eBookDatabaseLayoutControlItem.Location = New System.Drawing.Point(0, 156)
        Me.eBookDatabaseLayoutControlItem.Name = "eBookDatabaseLayoutControlItem"
        Me.eBookDatabaseLayoutControlItem.Size = New System.Drawing.Size(327, 26)
        Me.eBookDatabaseLayoutControlItem.Text = "Base de datos de eBook:"
        Me.eBookDatabaseLayoutControlItem.TextSize = New System.Drawing.Size(162, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.CreateeBookDatabaseCheckEdit
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(327, 156)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(96, 26)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.CreateEstuderDatabaseCheckEdit
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(327, 132)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(96, 24)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.CreatePassDatabaseCheckEdit
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(327, 108)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(96, 24)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(327, 59)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(96, 49)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.ServerRadioGroup
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem4.MaxSize = New System.Drawing.Size(0, 36)
        Me.LayoutControlItem4.MinSize = New System.Drawing.Size(220, 36)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(423, 36)
        Me.LayoutControlItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.WindowsAuthCheckEdit
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(327, 36)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(96, 23)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'SplashScreenManager1
        '
        '
        'CreateProjectXtraUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PrincipalLayoutControl)
        Me.Name = "CreateProjectXtraUserControl"
        Me.Size = New System.Drawing.Size(467, 334)
        CType(Me.PrincipalLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PrincipalLayoutControl.ResumeLayout(False)
        CType(Me.WindowsAuthCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerRadioGroup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateeBookDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateEstuderDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreatePassDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eBookDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EstuderDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PassDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectCodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectInfoLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectCodeLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DBConnectionLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PassDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EstuderDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eBookDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PrincipalLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ProjectLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ServerLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents UserNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PassDatabaseLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EstuderDatabaseLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents eBookDatabaseLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Public WithEvents ProjectNameTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents ProjectCodeTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents ServerTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents UserNameTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents PassDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents EstuderDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents eBookDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents CreateeBookDatabaseCheckEdit As DevExpress.XtraEditors.CheckEdit
    Public WithEvents CreateEstuderDatabaseCheckEdit As DevExpress.XtraEditors.CheckEdit
    Public WithEvents CreatePassDatabaseCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProjectInfoLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ProjectNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjectCodeLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents DBConnectionLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ServerRadioGroup As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents WindowsAuthCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
End Class
End Namespace
