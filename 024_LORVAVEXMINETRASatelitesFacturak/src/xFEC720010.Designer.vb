<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC720010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC720010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.BottomStatusBar = New DevExpress.XtraBars.Bar()
        Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.ProgressRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.menuBar = New DevExpress.XtraBars.Bar()
        Me.acceptBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.editBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.exitBarLargeButtonItem = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ChangeStyleItem1 = New DevExpress.XtraRichEdit.UI.ChangeStyleItem()
        Me.RepositoryItemRichEditStyleEdit1 = New DevExpress.XtraRichEdit.Design.RepositoryItemRichEditStyleEdit()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SelectAllRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTextEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ReportNameRepositoryItemTextEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GeneralDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.RichEditBarController1 = New DevExpress.XtraRichEdit.UI.RichEditBarController()
        Me.hourTimeEdit = New DevExpress.XtraEditors.TimeEdit()
        Me.TopMenuBar = New DevExpress.XtraBars.Bar()
        Me.etiqueta1LabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.etiquetahoraactualLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.horaActualLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SchedulerStorage1 = New DevExpress.XtraScheduler.SchedulerStorage(Me.components)
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRichEditStyleEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectAllRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RichEditBarController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hourTimeEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SchedulerStorage1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "win_32_hot.png")
        Me.SmallImageCollection.Images.SetKeyName(1, "user_32_hot.png")
        Me.SmallImageCollection.Images.SetKeyName(2, "inf_32.png")
        Me.SmallImageCollection.Images.SetKeyName(3, "zoom_16.png")
        '
        'GeneralBarManager
        '
        Me.GeneralBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.BottomStatusBar, Me.menuBar})
        Me.GeneralBarManager.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Main", New System.Guid("430bf02b-bc96-4c31-bd8e-85b0ddf38315"))})
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FormNameBarStaticItem, Me.VersionBarStaticItem, Me.UserNameBarStaticItem, Me.ProgramMessageBarStaticItem, Me.ProgressBarEditItem, Me.BarLargeButtonItem1, Me.ChangeStyleItem1, Me.acceptBarLargeButtonItem, Me.editBarLargeButtonItem, Me.exitBarLargeButtonItem})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.menuBar
        Me.GeneralBarManager.MaxItemId = 46
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ProgressRepositoryItemProgressBar, Me.SelectAllRepositoryItemCheckEdit, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4, Me.RepositoryItemTextEdit5, Me.RepositoryItemTextEdit6, Me.ReportNameRepositoryItemTextEdit, Me.RepositoryItemRichEditStyleEdit1})
        Me.GeneralBarManager.StatusBar = Me.BottomStatusBar
        '
        'BottomStatusBar
        '
        Me.BottomStatusBar.BarName = "Status bar"
        Me.BottomStatusBar.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.BottomStatusBar.DockCol = 0
        Me.BottomStatusBar.DockRow = 0
        Me.BottomStatusBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.BottomStatusBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.FormNameBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.VersionBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.UserNameBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ProgramMessageBarStaticItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ProgressBarEditItem)})
        Me.BottomStatusBar.OptionsBar.AllowQuickCustomization = False
        Me.BottomStatusBar.OptionsBar.DrawDragBorder = False
        Me.BottomStatusBar.OptionsBar.UseWholeRow = True
        Me.BottomStatusBar.Text = "Status bar"
        '
        'FormNameBarStaticItem
        '
        Me.FormNameBarStaticItem.Caption = "FormName"
        Me.FormNameBarStaticItem.Description = "Nombre de la forma"
        Me.FormNameBarStaticItem.Id = 0
        Me.FormNameBarStaticItem.ImageIndex = 0
        Me.FormNameBarStaticItem.ImageIndexDisabled = 0
        Me.FormNameBarStaticItem.Name = "FormNameBarStaticItem"
        Me.FormNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.FormNameBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'VersionBarStaticItem
        '
        Me.VersionBarStaticItem.Caption = "Version"
        Me.VersionBarStaticItem.Description = "Numero de version del programa"
        Me.VersionBarStaticItem.Id = 1
        Me.VersionBarStaticItem.Name = "VersionBarStaticItem"
        Me.VersionBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'UserNameBarStaticItem
        '
        Me.UserNameBarStaticItem.Caption = "UserName"
        Me.UserNameBarStaticItem.Description = "Nombre del usuario"
        Me.UserNameBarStaticItem.Id = 2
        Me.UserNameBarStaticItem.ImageIndex = 1
        Me.UserNameBarStaticItem.ItemAppearance.Normal.Options.UseImage = True
        Me.UserNameBarStaticItem.Name = "UserNameBarStaticItem"
        Me.UserNameBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.UserNameBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'ProgramMessageBarStaticItem
        '
        Me.ProgramMessageBarStaticItem.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.ProgramMessageBarStaticItem.Caption = "ProgramMessage"
        Me.ProgramMessageBarStaticItem.Description = "Mensajes del programa."
        Me.ProgramMessageBarStaticItem.Id = 3
        Me.ProgramMessageBarStaticItem.ImageIndex = 2
        Me.ProgramMessageBarStaticItem.ItemAppearance.Normal.Options.UseImage = True
        Me.ProgramMessageBarStaticItem.Name = "ProgramMessageBarStaticItem"
        Me.ProgramMessageBarStaticItem.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.ProgramMessageBarStaticItem.TextAlignment = System.Drawing.StringAlignment.Near
        Me.ProgramMessageBarStaticItem.Width = 32
        '
        'ProgressBarEditItem
        '
        Me.ProgressBarEditItem.Caption = "ProgramProgress"
        Me.ProgressBarEditItem.Description = "Progreso del programa"
        Me.ProgressBarEditItem.Edit = Me.ProgressRepositoryItemProgressBar
        Me.ProgressBarEditItem.Id = 5
        Me.ProgressBarEditItem.Name = "ProgressBarEditItem"
        Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        Me.ProgressBarEditItem.Width = 100
        '
        'ProgressRepositoryItemProgressBar
        '
        Me.ProgressRepositoryItemProgressBar.Name = "ProgressRepositoryItemProgressBar"
        '
        'menuBar
        '
        Me.menuBar.BarName = "Menú"
        Me.menuBar.DockCol = 0
        Me.menuBar.DockRow = 0
        Me.menuBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.menuBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.acceptBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.editBarLargeButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.exitBarLargeButtonItem)})
        Me.menuBar.OptionsBar.AllowQuickCustomization = False
        Me.menuBar.OptionsBar.DrawDragBorder = False
        Me.menuBar.OptionsBar.MultiLine = True
        Me.menuBar.OptionsBar.UseWholeRow = True
        Me.menuBar.Text = "Custom 3"
        '
        'acceptBarLargeButtonItem
        '
        Me.acceptBarLargeButtonItem.Caption = "Aceptar"
        Me.acceptBarLargeButtonItem.Id = 43
        Me.acceptBarLargeButtonItem.ImageIndexDisabled = 3
        Me.acceptBarLargeButtonItem.LargeImageIndex = 8
        Me.acceptBarLargeButtonItem.Name = "acceptBarLargeButtonItem"
        '
        'editBarLargeButtonItem
        '
        Me.editBarLargeButtonItem.Caption = "Editar"
        Me.editBarLargeButtonItem.Id = 44
        Me.editBarLargeButtonItem.LargeImageIndex = 2
        Me.editBarLargeButtonItem.Name = "editBarLargeButtonItem"
        '
        'exitBarLargeButtonItem
        '
        Me.exitBarLargeButtonItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.exitBarLargeButtonItem.Caption = "Salir"
        Me.exitBarLargeButtonItem.Id = 45
        Me.exitBarLargeButtonItem.LargeImageIndex = 0
        Me.exitBarLargeButtonItem.Name = "exitBarLargeButtonItem"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(514, 56)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 160)
        Me.barDockControlBottom.Size = New System.Drawing.Size(514, 31)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 56)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 104)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(514, 56)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 104)
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Prueba"
        Me.BarLargeButtonItem1.Id = 9
        Me.BarLargeButtonItem1.LargeImageIndex = 0
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        '
        'ChangeStyleItem1
        '
        Me.ChangeStyleItem1.Caption = "Quick Styles"
        Me.ChangeStyleItem1.Edit = Me.RepositoryItemRichEditStyleEdit1
        Me.ChangeStyleItem1.Enabled = False
        Me.ChangeStyleItem1.Id = 36
        Me.ChangeStyleItem1.Name = "ChangeStyleItem1"
        ToolTipTitleItem5.Text = "Quick Styles"
        ToolTipItem5.Text = "Format titles, quotes, and other text using this gallery of styles."
        SuperToolTip1.Items.Add(ToolTipTitleItem5)
        SuperToolTip1.Items.Add(ToolTipItem5)
        Me.ChangeStyleItem1.SuperTip = SuperToolTip1
        '
        'RepositoryItemRichEditStyleEdit1
        '
        Me.RepositoryItemRichEditStyleEdit1.AutoHeight = False
        Me.RepositoryItemRichEditStyleEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemRichEditStyleEdit1.Control = Nothing
        Me.RepositoryItemRichEditStyleEdit1.Name = "RepositoryItemRichEditStyleEdit1"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "exit_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "add_24.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "draw_24.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "delete_32_hot.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "mail_32.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "mailbox_32.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "excel_export.gif")
        Me.LargeImageCollection.Images.SetKeyName(7, "confg_32.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Save Check.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Security.png")
        Me.LargeImageCollection.Images.SetKeyName(10, "Security Delete.png")
        '
        'SelectAllRepositoryItemCheckEdit
        '
        Me.SelectAllRepositoryItemCheckEdit.AutoHeight = False
        Me.SelectAllRepositoryItemCheckEdit.DisplayValueUnchecked = "Seleccionar todos"
        Me.SelectAllRepositoryItemCheckEdit.Name = "SelectAllRepositoryItemCheckEdit"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        'RepositoryItemTextEdit5
        '
        Me.RepositoryItemTextEdit5.AutoHeight = False
        Me.RepositoryItemTextEdit5.Name = "RepositoryItemTextEdit5"
        '
        'RepositoryItemTextEdit6
        '
        Me.RepositoryItemTextEdit6.AutoHeight = False
        Me.RepositoryItemTextEdit6.Name = "RepositoryItemTextEdit6"
        '
        'ReportNameRepositoryItemTextEdit
        '
        Me.ReportNameRepositoryItemTextEdit.AutoHeight = False
        Me.ReportNameRepositoryItemTextEdit.MaxLength = 50
        Me.ReportNameRepositoryItemTextEdit.Name = "ReportNameRepositoryItemTextEdit"
        '
        'GeneralDefaultLookAndFeel
        '
        Me.GeneralDefaultLookAndFeel.LookAndFeel.SkinName = "DevExpress Style"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'RichEditBarController1
        '
        Me.RichEditBarController1.BarItems.Add(Me.ChangeStyleItem1)
        '
        'hourTimeEdit
        '
        Me.hourTimeEdit.EditValue = New Date(2011, 2, 18, 6, 0, 0, 0)
        Me.hourTimeEdit.Location = New System.Drawing.Point(12, 85)
        Me.hourTimeEdit.MenuManager = Me.GeneralBarManager
        Me.hourTimeEdit.Name = "hourTimeEdit"
        Me.hourTimeEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.hourTimeEdit.Size = New System.Drawing.Size(100, 20)
        Me.hourTimeEdit.TabIndex = 6
        '
        'TopMenuBar
        '
        Me.TopMenuBar.BarName = "Main menu"
        Me.TopMenuBar.DockCol = 0
        Me.TopMenuBar.DockRow = 1
        Me.TopMenuBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.TopMenuBar.OptionsBar.AllowQuickCustomization = False
        Me.TopMenuBar.OptionsBar.MultiLine = True
        Me.TopMenuBar.OptionsBar.UseWholeRow = True
        Me.TopMenuBar.Text = "Main menu"
        Me.TopMenuBar.Visible = False
        '
        'etiqueta1LabelControl
        '
        Me.etiqueta1LabelControl.Location = New System.Drawing.Point(12, 66)
        Me.etiqueta1LabelControl.Name = "etiqueta1LabelControl"
        Me.etiqueta1LabelControl.Size = New System.Drawing.Size(362, 13)
        Me.etiqueta1LabelControl.TabIndex = 0
        Me.etiqueta1LabelControl.Text = "Especifique la hora en que realizará la verificación de sellos y folios del SAT."
        '
        'etiquetahoraactualLabelControl
        '
        Me.etiquetahoraactualLabelControl.Location = New System.Drawing.Point(12, 111)
        Me.etiquetahoraactualLabelControl.Name = "etiquetahoraactualLabelControl"
        Me.etiquetahoraactualLabelControl.Size = New System.Drawing.Size(60, 13)
        Me.etiquetahoraactualLabelControl.TabIndex = 7
        Me.etiquetahoraactualLabelControl.Text = "Hora Actual:"
        '
        'horaActualLabelControl
        '
        Me.horaActualLabelControl.Location = New System.Drawing.Point(12, 130)
        Me.horaActualLabelControl.Name = "horaActualLabelControl"
        Me.horaActualLabelControl.Size = New System.Drawing.Size(0, 13)
        Me.horaActualLabelControl.TabIndex = 8
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 1000
        '
        'xFEC720010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(514, 191)
        Me.Controls.Add(Me.horaActualLabelControl)
        Me.Controls.Add(Me.etiquetahoraactualLabelControl)
        Me.Controls.Add(Me.etiqueta1LabelControl)
        Me.Controls.Add(Me.hourTimeEdit)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(524, 223)
        Me.MinimumSize = New System.Drawing.Size(520, 219)
        Me.Name = "xFEC720010"
        Me.Text = "Actualización de Sellos y Folios del SAT"
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRichEditStyleEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectAllRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RichEditBarController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hourTimeEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SchedulerStorage1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Public WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Public WithEvents BottomStatusBar As DevExpress.XtraBars.Bar
    Public WithEvents FormNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents VersionBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents UserNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgressBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents ProgressRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents ReportNameRepositoryItemTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarLargeButtonItem1 As DevExpress.XtraBars.BarLargeButtonItem
    Public WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SelectAllRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Public WithEvents GeneralDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ChangeStyleItem1 As DevExpress.XtraRichEdit.UI.ChangeStyleItem
    Friend WithEvents RepositoryItemRichEditStyleEdit1 As DevExpress.XtraRichEdit.Design.RepositoryItemRichEditStyleEdit
    Friend WithEvents RichEditBarController1 As DevExpress.XtraRichEdit.UI.RichEditBarController
    Friend WithEvents hourTimeEdit As DevExpress.XtraEditors.TimeEdit
    Friend WithEvents etiqueta1LabelControl As DevExpress.XtraEditors.LabelControl
    Public WithEvents TopMenuBar As DevExpress.XtraBars.Bar
    Friend WithEvents menuBar As DevExpress.XtraBars.Bar
    Friend WithEvents acceptBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents editBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents exitBarLargeButtonItem As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents horaActualLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents etiquetahoraactualLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents SchedulerStorage1 As DevExpress.XtraScheduler.SchedulerStorage
End Class
