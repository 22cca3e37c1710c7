<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC230310
    Inherits LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC230310))
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralBarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TopMenuBar = New DevExpress.XtraBars.Bar()
        Me.BottomStatusBar = New DevExpress.XtraBars.Bar()
        Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.ProgressRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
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
        Me.LabelControlSellos = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControlFolios = New DevExpress.XtraEditors.LabelControl()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectAllRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.GeneralBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.TopMenuBar, Me.BottomStatusBar})
        Me.GeneralBarManager.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Main", New System.Guid("430bf02b-bc96-4c31-bd8e-85b0ddf38315"))})
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlTop)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlBottom)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlLeft)
        Me.GeneralBarManager.DockControls.Add(Me.barDockControlRight)
        Me.GeneralBarManager.Form = Me
        Me.GeneralBarManager.Images = Me.SmallImageCollection
        Me.GeneralBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FormNameBarStaticItem, Me.VersionBarStaticItem, Me.UserNameBarStaticItem, Me.ProgramMessageBarStaticItem, Me.ProgressBarEditItem, Me.BarLargeButtonItem1})
        Me.GeneralBarManager.LargeImages = Me.LargeImageCollection
        Me.GeneralBarManager.MainMenu = Me.TopMenuBar
        Me.GeneralBarManager.MaxItemId = 35
        Me.GeneralBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ProgressRepositoryItemProgressBar, Me.SelectAllRepositoryItemCheckEdit, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4, Me.RepositoryItemTextEdit5, Me.RepositoryItemTextEdit6, Me.ReportNameRepositoryItemTextEdit})
        Me.GeneralBarManager.StatusBar = Me.BottomStatusBar
        '
        'TopMenuBar
        '
        Me.TopMenuBar.BarName = "Main menu"
        Me.TopMenuBar.DockCol = 0
        Me.TopMenuBar.DockRow = 0
        Me.TopMenuBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.TopMenuBar.OptionsBar.AllowQuickCustomization = False
        Me.TopMenuBar.OptionsBar.MultiLine = True
        Me.TopMenuBar.OptionsBar.UseWholeRow = True
        Me.TopMenuBar.Text = "Main menu"
        Me.TopMenuBar.Visible = False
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
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Size = New System.Drawing.Size(719, 20)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 126)
        Me.barDockControlBottom.Size = New System.Drawing.Size(719, 31)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 20)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 106)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(719, 20)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 106)
        '
        'BarLargeButtonItem1
        '
        Me.BarLargeButtonItem1.Caption = "Prueba"
        Me.BarLargeButtonItem1.Id = 9
        Me.BarLargeButtonItem1.LargeImageIndex = 0
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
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
        Me.Timer1.Interval = 10000
        '
        'LabelControlSellos
        '
        Me.LabelControlSellos.Location = New System.Drawing.Point(12, 30)
        Me.LabelControlSellos.Name = "LabelControlSellos"
        Me.LabelControlSellos.Size = New System.Drawing.Size(0, 13)
        Me.LabelControlSellos.TabIndex = 4
        '
        'LabelControlFolios
        '
        Me.LabelControlFolios.Location = New System.Drawing.Point(12, 49)
        Me.LabelControlFolios.Name = "LabelControlFolios"
        Me.LabelControlFolios.Size = New System.Drawing.Size(0, 13)
        Me.LabelControlFolios.TabIndex = 5
        '
        'xFEC230310
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(719, 157)
        Me.Controls.Add(Me.LabelControlFolios)
        Me.Controls.Add(Me.LabelControlSellos)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(725, 181)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(725, 181)
        Me.Name = "xFEC230310"
        Me.Text = "Proceso Listado de Sellos y Folios del SAT Automático"
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectAllRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Public WithEvents GeneralBarManager As DevExpress.XtraBars.BarManager
    Public WithEvents TopMenuBar As DevExpress.XtraBars.Bar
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
    Friend WithEvents Timer1 As Timer
    Friend WithEvents LabelControlFolios As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControlSellos As DevExpress.XtraEditors.LabelControl
End Class
