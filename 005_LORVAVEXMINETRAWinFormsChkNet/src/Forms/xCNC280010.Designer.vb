Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xCNC280010
    Inherits eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC280010))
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
        Me.InstallWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.doBackupCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.VersionesSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.BoletinSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.WelcomeLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InstallWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ProcessGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProcessGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TareaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EstatusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.ProcesoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemProgressBar2 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.MensajeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.CompletationLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.VerifyWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.VerifySimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.VerifyGridControl = New DevExpress.XtraGrid.GridControl()
        Me.VerifyGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RequerimientoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemPictureEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.ComentarioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InstallWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InstallWizardControl.SuspendLayout()
        Me.WelcomeWizardPage1.SuspendLayout()
        CType(Me.doBackupCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InstallWizardPage.SuspendLayout()
        CType(Me.ProcessGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcessGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CompletionWizardPage1.SuspendLayout()
        Me.XtraScrollableControl1.SuspendLayout()
        Me.VerifyWizardPage.SuspendLayout()
        CType(Me.VerifyGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerifyGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        '
        '
        '
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.[Default]
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl.Size = New System.Drawing.Size(790, 58)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.InstallWizardControl)
        Me.ClientPanel.Size = New System.Drawing.Size(790, 517)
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
        'InstallWizardControl
        '
        Me.InstallWizardControl.Controls.Add(Me.WelcomeWizardPage1)
        Me.InstallWizardControl.Controls.Add(Me.InstallWizardPage)
        Me.InstallWizardControl.Controls.Add(Me.CompletionWizardPage1)
        Me.InstallWizardControl.Controls.Add(Me.VerifyWizardPage)
        Me.InstallWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InstallWizardControl.Name = "InstallWizardControl"
        Me.InstallWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.VerifyWizardPage, Me.InstallWizardPage, Me.CompletionWizardPage1})
        Me.InstallWizardControl.Size = New System.Drawing.Size(790, 517)
        Me.InstallWizardControl.Text = "Asistente de actualización de  Producto"
        Me.InstallWizardControl.UseCancelButton = False
        Me.InstallWizardControl.WizardStyle = DevExpress.XtraWizard.WizardStyle.WizardAero
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.Controls.Add(Me.doBackupCheckEdit)
        Me.WelcomeWizardPage1.Controls.Add(Me.VersionesSimpleButton)
        Me.WelcomeWizardPage1.Controls.Add(Me.BoletinSimpleButton)
        Me.WelcomeWizardPage1.Controls.Add(Me.WelcomeLabelControl)
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(730, 350)
        Me.WelcomeWizardPage1.Text = "Bienvenido al asistente de Actualización"
        '
        'doBackupCheckEdit
        '
        Me.doBackupCheckEdit.Location = New System.Drawing.Point(13, 253)
        Me.doBackupCheckEdit.MenuManager = Me.RibbonControl
        Me.doBackupCheckEdit.Name = "doBackupCheckEdit"
        Me.doBackupCheckEdit.Properties.Caption = "Realizar respaldo de la base de datos"
        Me.doBackupCheckEdit.Size = New System.Drawing.Size(255, 20)
        Me.doBackupCheckEdit.TabIndex = 3
        '
        'VersionesSimpleButton
        '
        Me.VersionesSimpleButton.ImageOptions.Image = My.Resources.Resources.historyitem_32x32
        Me.VersionesSimpleButton.Location = New System.Drawing.Point(13, 298)
        Me.VersionesSimpleButton.Name = "VersionesSimpleButton"
        Me.VersionesSimpleButton.Size = New System.Drawing.Size(144, 40)
        ToolTipTitleItem1.Text = "Historial de Cambios"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Despliega una ventana en donde puede visualizar los cambios entre su version actu" &
    "al y la nueva a actualizar."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.VersionesSimpleButton.SuperTip = SuperToolTip1
        Me.VersionesSimpleButton.TabIndex = 2
        Me.VersionesSimpleButton.Text = "Historial de Cambios"
        '
        'BoletinSimpleButton
        '
        Me.BoletinSimpleButton.ImageOptions.Image = My.Resources.Resources.information_32x32
        Me.BoletinSimpleButton.Location = New System.Drawing.Point(627, 296)
        Me.BoletinSimpleButton.Name = "BoletinSimpleButton"
        Me.BoletinSimpleButton.Size = New System.Drawing.Size(90, 43)
        ToolTipTitleItem3.Text = "Boletin"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Redirecciona a un recurso en la red con mas informacion sobre la actualizacion a " &
    "instalar."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BoletinSimpleButton.SuperTip = SuperToolTip2
        Me.BoletinSimpleButton.TabIndex = 1
        Me.BoletinSimpleButton.Text = "Boletin"
        Me.BoletinSimpleButton.Visible = False
        '
        'WelcomeLabelControl
        '
        Me.WelcomeLabelControl.AllowHtmlString = True
        Me.WelcomeLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 8.5!)
        Me.WelcomeLabelControl.Appearance.Options.UseFont = True
        Me.WelcomeLabelControl.Appearance.Options.UseTextOptions = True
        Me.WelcomeLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.WelcomeLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.WelcomeLabelControl.LineLocation = DevExpress.XtraEditors.LineLocation.Bottom
        Me.WelcomeLabelControl.LineStyle = System.Drawing.Drawing2D.DashStyle.Custom
        Me.WelcomeLabelControl.LineVisible = True
        Me.WelcomeLabelControl.Location = New System.Drawing.Point(0, 3)
        Me.WelcomeLabelControl.Name = "WelcomeLabelControl"
        Me.WelcomeLabelControl.Size = New System.Drawing.Size(585, 77)
        Me.WelcomeLabelControl.TabIndex = 0
        Me.WelcomeLabelControl.Text = resources.GetString("WelcomeLabelControl.Text")
        '
        'InstallWizardPage
        '
        Me.InstallWizardPage.AllowBack = False
        Me.InstallWizardPage.Controls.Add(Me.ProcessGridControl)
        Me.InstallWizardPage.Name = "InstallWizardPage"
        Me.InstallWizardPage.Size = New System.Drawing.Size(730, 350)
        Me.InstallWizardPage.Text = "Proceso de Instalación"
        '
        'ProcessGridControl
        '
        Me.ProcessGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcessGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ProcessGridControl.MainView = Me.ProcessGridView
        Me.ProcessGridControl.MenuManager = Me.RibbonControl
        Me.ProcessGridControl.Name = "ProcessGridControl"
        Me.ProcessGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemProgressBar2, Me.RepositoryItemPictureEdit1})
        Me.ProcessGridControl.Size = New System.Drawing.Size(730, 350)
        Me.ProcessGridControl.TabIndex = 0
        Me.ProcessGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProcessGridView})
        '
        'ProcessGridView
        '
        Me.ProcessGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.TareaGridColumn, Me.EstatusGridColumn, Me.ProcesoGridColumn, Me.MensajeGridColumn})
        Me.ProcessGridView.GridControl = Me.ProcessGridControl
        Me.ProcessGridView.Name = "ProcessGridView"
        Me.ProcessGridView.OptionsView.ShowGroupPanel = False
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "No."
        Me.IdGridColumn.FieldName = "ID"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.AllowEdit = False
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        Me.IdGridColumn.Width = 62
        '
        'TareaGridColumn
        '
        Me.TareaGridColumn.Caption = "Tarea"
        Me.TareaGridColumn.FieldName = "Tarea"
        Me.TareaGridColumn.Name = "TareaGridColumn"
        Me.TareaGridColumn.OptionsColumn.AllowEdit = False
        Me.TareaGridColumn.OptionsColumn.ReadOnly = True
        Me.TareaGridColumn.Visible = True
        Me.TareaGridColumn.VisibleIndex = 1
        Me.TareaGridColumn.Width = 183
        '
        'EstatusGridColumn
        '
        Me.EstatusGridColumn.Caption = "Estatus"
        Me.EstatusGridColumn.ColumnEdit = Me.RepositoryItemPictureEdit1
        Me.EstatusGridColumn.FieldName = "Estatus"
        Me.EstatusGridColumn.Name = "EstatusGridColumn"
        Me.EstatusGridColumn.OptionsColumn.AllowEdit = False
        Me.EstatusGridColumn.OptionsColumn.ReadOnly = True
        Me.EstatusGridColumn.Visible = True
        Me.EstatusGridColumn.VisibleIndex = 2
        Me.EstatusGridColumn.Width = 183
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        '
        'ProcesoGridColumn
        '
        Me.ProcesoGridColumn.Caption = "Proceso"
        Me.ProcesoGridColumn.ColumnEdit = Me.RepositoryItemProgressBar2
        Me.ProcesoGridColumn.FieldName = "Proceso"
        Me.ProcesoGridColumn.Name = "ProcesoGridColumn"
        Me.ProcesoGridColumn.OptionsColumn.AllowEdit = False
        Me.ProcesoGridColumn.OptionsColumn.ReadOnly = True
        Me.ProcesoGridColumn.Visible = True
        Me.ProcesoGridColumn.VisibleIndex = 3
        Me.ProcesoGridColumn.Width = 183
        '
        'RepositoryItemProgressBar2
        '
        Me.RepositoryItemProgressBar2.Name = "RepositoryItemProgressBar2"
        Me.RepositoryItemProgressBar2.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        Me.RepositoryItemProgressBar2.ShowTitle = True
        '
        'MensajeGridColumn
        '
        Me.MensajeGridColumn.Caption = "Mensaje"
        Me.MensajeGridColumn.FieldName = "Mensaje"
        Me.MensajeGridColumn.Name = "MensajeGridColumn"
        Me.MensajeGridColumn.OptionsColumn.AllowEdit = False
        Me.MensajeGridColumn.OptionsColumn.ReadOnly = True
        Me.MensajeGridColumn.Visible = True
        Me.MensajeGridColumn.VisibleIndex = 4
        Me.MensajeGridColumn.Width = 184
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.AllowBack = False
        Me.CompletionWizardPage1.Controls.Add(Me.XtraScrollableControl1)
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(730, 350)
        Me.CompletionWizardPage1.Text = "Finalizando el Asistente de Actualización"
        '
        'XtraScrollableControl1
        '
        Me.XtraScrollableControl1.Controls.Add(Me.CompletationLabelControl)
        Me.XtraScrollableControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraScrollableControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraScrollableControl1.Name = "XtraScrollableControl1"
        Me.XtraScrollableControl1.Size = New System.Drawing.Size(730, 350)
        Me.XtraScrollableControl1.TabIndex = 1
        '
        'CompletationLabelControl
        '
        Me.CompletationLabelControl.AllowHtmlString = True
        Me.CompletationLabelControl.Appearance.Options.UseTextOptions = True
        Me.CompletationLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.CompletationLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.CompletationLabelControl.LineLocation = DevExpress.XtraEditors.LineLocation.Bottom
        Me.CompletationLabelControl.LineStyle = System.Drawing.Drawing2D.DashStyle.Custom
        Me.CompletationLabelControl.LineVisible = True
        Me.CompletationLabelControl.Location = New System.Drawing.Point(3, 20)
        Me.CompletationLabelControl.Name = "CompletationLabelControl"
        Me.CompletationLabelControl.Size = New System.Drawing.Size(617, 74)
        Me.CompletationLabelControl.TabIndex = 0
        Me.CompletationLabelControl.Text = resources.GetString("CompletationLabelControl.Text")
        '
        'VerifyWizardPage
        '
        Me.VerifyWizardPage.Controls.Add(Me.VerifySimpleButton)
        Me.VerifyWizardPage.Controls.Add(Me.VerifyGridControl)
        Me.VerifyWizardPage.Name = "VerifyWizardPage"
        Me.VerifyWizardPage.Size = New System.Drawing.Size(730, 350)
        Me.VerifyWizardPage.Text = "Verificación de requerimientos previos"
        '
        'VerifySimpleButton
        '
        Me.VerifySimpleButton.Appearance.Image = My.Resources.Resources.Symbol_Check
        Me.VerifySimpleButton.Appearance.Options.UseImage = True
        Me.VerifySimpleButton.ImageOptions.Image = My.Resources.Resources.Symbol_Check
        Me.VerifySimpleButton.Location = New System.Drawing.Point(641, 310)
        Me.VerifySimpleButton.Name = "VerifySimpleButton"
        Me.VerifySimpleButton.Size = New System.Drawing.Size(69, 23)
        Me.VerifySimpleButton.TabIndex = 2
        Me.VerifySimpleButton.Text = "Verificar"
        '
        'VerifyGridControl
        '
        Me.VerifyGridControl.Location = New System.Drawing.Point(3, 3)
        Me.VerifyGridControl.MainView = Me.VerifyGridView
        Me.VerifyGridControl.MenuManager = Me.RibbonControl
        Me.VerifyGridControl.Name = "VerifyGridControl"
        Me.VerifyGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemPictureEdit2})
        Me.VerifyGridControl.Size = New System.Drawing.Size(724, 285)
        Me.VerifyGridControl.TabIndex = 1
        Me.VerifyGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.VerifyGridView})
        '
        'VerifyGridView
        '
        Me.VerifyGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.NoGridColumn, Me.RequerimientoGridColumn, Me.StatusGridColumn, Me.ComentarioGridColumn})
        Me.VerifyGridView.GridControl = Me.VerifyGridControl
        Me.VerifyGridView.Name = "VerifyGridView"
        Me.VerifyGridView.OptionsView.ShowGroupPanel = False
        '
        'NoGridColumn
        '
        Me.NoGridColumn.Caption = "No."
        Me.NoGridColumn.FieldName = "ID"
        Me.NoGridColumn.Name = "NoGridColumn"
        Me.NoGridColumn.OptionsColumn.AllowEdit = False
        Me.NoGridColumn.OptionsColumn.ReadOnly = True
        Me.NoGridColumn.Visible = True
        Me.NoGridColumn.VisibleIndex = 0
        Me.NoGridColumn.Width = 73
        '
        'RequerimientoGridColumn
        '
        Me.RequerimientoGridColumn.Caption = "Requerimiento"
        Me.RequerimientoGridColumn.FieldName = "Tarea"
        Me.RequerimientoGridColumn.Name = "RequerimientoGridColumn"
        Me.RequerimientoGridColumn.OptionsColumn.AllowEdit = False
        Me.RequerimientoGridColumn.OptionsColumn.ReadOnly = True
        Me.RequerimientoGridColumn.Visible = True
        Me.RequerimientoGridColumn.VisibleIndex = 1
        Me.RequerimientoGridColumn.Width = 152
        '
        'StatusGridColumn
        '
        Me.StatusGridColumn.Caption = "Estado"
        Me.StatusGridColumn.ColumnEdit = Me.RepositoryItemPictureEdit2
        Me.StatusGridColumn.FieldName = "Estatus"
        Me.StatusGridColumn.Name = "StatusGridColumn"
        Me.StatusGridColumn.OptionsColumn.AllowEdit = False
        Me.StatusGridColumn.OptionsColumn.ReadOnly = True
        Me.StatusGridColumn.Visible = True
        Me.StatusGridColumn.VisibleIndex = 2
        Me.StatusGridColumn.Width = 67
        '
        'RepositoryItemPictureEdit2
        '
        Me.RepositoryItemPictureEdit2.Name = "RepositoryItemPictureEdit2"
        '
        'ComentarioGridColumn
        '
        Me.ComentarioGridColumn.Caption = "Comentarios"
        Me.ComentarioGridColumn.FieldName = "Mensaje"
        Me.ComentarioGridColumn.Name = "ComentarioGridColumn"
        Me.ComentarioGridColumn.OptionsColumn.AllowEdit = False
        Me.ComentarioGridColumn.OptionsColumn.ReadOnly = True
        Me.ComentarioGridColumn.Visible = True
        Me.ComentarioGridColumn.VisibleIndex = 3
        Me.ComentarioGridColumn.Width = 400
        '
        'StatusImageCollection
        '
        Me.StatusImageCollection.ImageStream = CType(resources.GetObject("StatusImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.StatusImageCollection.Images.SetKeyName(0, "if_None.png")
        Me.StatusImageCollection.Images.SetKeyName(1, "if_Wait.png")
        Me.StatusImageCollection.Images.SetKeyName(2, "if_Chek.png")
        Me.StatusImageCollection.Images.SetKeyName(3, "if_Error.png")
        '
        'xCNC280010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(790, 599)
        Me.ControlBox = False
        Me.FechaCreacionFormulario = New Date(2019, 11, 1, 0, 0, 0, 0)
        Me.FechaModificacionFormulario = New Date(2019, 12, 2, 0, 0, 0, 0)
        Me.IconOptions.Icon = CType(resources.GetObject("xCNC280010.IconOptions.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "xCNC280010"
        Me.ProgramadorAutor = "Carlos Mena"
        Me.ProgramadorUltimaModificación = "Jorge Lara"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Asistente de Actualización  Producto"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InstallWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InstallWizardControl.ResumeLayout(False)
        Me.WelcomeWizardPage1.ResumeLayout(False)
        CType(Me.doBackupCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InstallWizardPage.ResumeLayout(False)
        CType(Me.ProcessGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcessGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CompletionWizardPage1.ResumeLayout(False)
        Me.XtraScrollableControl1.ResumeLayout(False)
        Me.VerifyWizardPage.ResumeLayout(False)
        CType(Me.VerifyGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerifyGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InstallWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents InstallWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ProcessGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProcessGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TareaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EstatusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProcesoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MensajeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemPictureEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents RepositoryItemProgressBar2 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Private WithEvents StatusImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents WelcomeLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CompletationLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BoletinSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents VersionesSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents VerifyWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents VerifyGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents VerifyGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents NoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RequerimientoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemPictureEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents ComentarioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VerifySimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents doBackupCheckEdit As DevExpress.XtraEditors.CheckEdit
End Class
End Namespace
