Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFER130010
	Inherits eBookGeneralRibbonForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    'Required by the Windows Form Designer
    Dim components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFER130010))
        Me.UsersGroupControl = New DevExpress.XtraEditors.GroupControl
        Me.UsersListBoxControl = New DevExpress.XtraEditors.ListBoxControl
        Me.SeriesGroupControl = New DevExpress.XtraEditors.GroupControl
        Me.SeriesCheckedListBoxControl = New DevExpress.XtraEditors.CheckedListBoxControl
        Me.TodosSeriesCheckEdit = New DevExpress.XtraEditors.CheckEdit
        Me.SucursalesGroupControl = New DevExpress.XtraEditors.GroupControl
        Me.SucursalesCheckedListBoxControl = New DevExpress.XtraEditors.CheckedListBoxControl
        Me.TodosSucursalesCheckEdit = New DevExpress.XtraEditors.CheckEdit
        Me.OpcionesRibbonPageCategory = New DevExpress.XtraBars.Ribbon.RibbonPageCategory
        Me.OpcionesRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage
        Me.OpcionesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        Me.SelectBarButtonItem = New DevExpress.XtraBars.BarButtonItem
        Me.GuardarBarButtonItem = New DevExpress.XtraBars.BarButtonItem
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UsersGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UsersGroupControl.SuspendLayout()
        CType(Me.UsersListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeriesGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SeriesGroupControl.SuspendLayout()
        CType(Me.SeriesCheckedListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TodosSeriesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SucursalesGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SucursalesGroupControl.SuspendLayout()
        CType(Me.SucursalesCheckedListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TodosSucursalesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.GuardarBarButtonItem, Me.SelectBarButtonItem})
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.OpcionesRibbonPageCategory})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OpcionesRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(766, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.SucursalesGroupControl)
        Me.ClientPanel.Controls.Add(Me.SeriesGroupControl)
        Me.ClientPanel.Controls.Add(Me.UsersGroupControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(766, 390)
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
        'UsersGroupControl
        '
        Me.UsersGroupControl.Controls.Add(Me.UsersListBoxControl)
        Me.UsersGroupControl.Location = New System.Drawing.Point(12, 6)
        Me.UsersGroupControl.Name = "UsersGroupControl"
        Me.UsersGroupControl.Size = New System.Drawing.Size(200, 378)
        Me.UsersGroupControl.TabIndex = 0
        Me.UsersGroupControl.Text = "Usuarios"
        '
        'UsersListBoxControl
        '
        Me.UsersListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UsersListBoxControl.Location = New System.Drawing.Point(2, 21)
        Me.UsersListBoxControl.Name = "UsersListBoxControl"
        Me.UsersListBoxControl.Size = New System.Drawing.Size(196, 355)
        Me.UsersListBoxControl.TabIndex = 1
        '
        'SeriesGroupControl
        '
        Me.SeriesGroupControl.Controls.Add(Me.SeriesCheckedListBoxControl)
        Me.SeriesGroupControl.Controls.Add(Me.TodosSeriesCheckEdit)
        Me.SeriesGroupControl.Location = New System.Drawing.Point(218, 6)
        Me.SeriesGroupControl.Name = "SeriesGroupControl"
        Me.SeriesGroupControl.Size = New System.Drawing.Size(200, 378)
        Me.SeriesGroupControl.TabIndex = 1
        Me.SeriesGroupControl.Text = "Series"
        '
        'SeriesCheckedListBoxControl
        '
        Me.SeriesCheckedListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeriesCheckedListBoxControl.Location = New System.Drawing.Point(2, 40)
        Me.SeriesCheckedListBoxControl.Name = "SeriesCheckedListBoxControl"
        Me.SeriesCheckedListBoxControl.Size = New System.Drawing.Size(196, 336)
        Me.SeriesCheckedListBoxControl.TabIndex = 3
        '
        'TodosSeriesCheckEdit
        '
        Me.TodosSeriesCheckEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.TodosSeriesCheckEdit.Location = New System.Drawing.Point(2, 21)
        Me.TodosSeriesCheckEdit.MenuManager = Me.RibbonControl
        Me.TodosSeriesCheckEdit.Name = "TodosSeriesCheckEdit"
        Me.TodosSeriesCheckEdit.Properties.Caption = "Selecciona Todo"
        Me.TodosSeriesCheckEdit.Size = New System.Drawing.Size(196, 19)
        Me.TodosSeriesCheckEdit.TabIndex = 1
        '
        'SucursalesGroupControl
        '
        Me.SucursalesGroupControl.Controls.Add(Me.SucursalesCheckedListBoxControl)
        Me.SucursalesGroupControl.Controls.Add(Me.TodosSucursalesCheckEdit)
        Me.SucursalesGroupControl.Location = New System.Drawing.Point(424, 6)
        Me.SucursalesGroupControl.Name = "SucursalesGroupControl"
        Me.SucursalesGroupControl.Size = New System.Drawing.Size(339, 378)
        Me.SucursalesGroupControl.TabIndex = 2
        Me.SucursalesGroupControl.Text = "Sucursales"
        '
        'SucursalesCheckedListBoxControl
        '
        Me.SucursalesCheckedListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SucursalesCheckedListBoxControl.Location = New System.Drawing.Point(2, 40)
        Me.SucursalesCheckedListBoxControl.Name = "SucursalesCheckedListBoxControl"
        Me.SucursalesCheckedListBoxControl.Size = New System.Drawing.Size(335, 336)
        Me.SucursalesCheckedListBoxControl.TabIndex = 3
        '
        'TodosSucursalesCheckEdit
        '
        Me.TodosSucursalesCheckEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.TodosSucursalesCheckEdit.Location = New System.Drawing.Point(2, 21)
        Me.TodosSucursalesCheckEdit.MenuManager = Me.RibbonControl
        Me.TodosSucursalesCheckEdit.Name = "TodosSucursalesCheckEdit"
        Me.TodosSucursalesCheckEdit.Properties.Caption = "Selecciona Todo"
        Me.TodosSucursalesCheckEdit.Size = New System.Drawing.Size(335, 19)
        Me.TodosSucursalesCheckEdit.TabIndex = 2
        '
        'OpcionesRibbonPageCategory
        '
        Me.OpcionesRibbonPageCategory.Color = System.Drawing.Color.Empty
        Me.OpcionesRibbonPageCategory.Name = "OpcionesRibbonPageCategory"
        Me.OpcionesRibbonPageCategory.Text = "Opciones"
        '
        'OpcionesRibbonPage
        '
        Me.OpcionesRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OpcionesRibbonPageGroup})
        Me.OpcionesRibbonPage.Name = "OpcionesRibbonPage"
        Me.OpcionesRibbonPage.Text = "Opciones"
        '
        'OpcionesRibbonPageGroup
        '
        Me.OpcionesRibbonPageGroup.ItemLinks.Add(Me.SelectBarButtonItem)
        Me.OpcionesRibbonPageGroup.ItemLinks.Add(Me.GuardarBarButtonItem)
        Me.OpcionesRibbonPageGroup.Name = "OpcionesRibbonPageGroup"
        Me.OpcionesRibbonPageGroup.Text = "Opciones"
        '
        'SelectBarButtonItem
        '
        Me.SelectBarButtonItem.Caption = "Editar"
        Me.SelectBarButtonItem.Id = 10
        Me.SelectBarButtonItem.LargeGlyph = My.Resources.Resources.Document_2_Edit_2
        Me.SelectBarButtonItem.Name = "SelectBarButtonItem"
        Me.SelectBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        Me.SelectBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'GuardarBarButtonItem
        '
        Me.GuardarBarButtonItem.Caption = "Guardar"
        Me.GuardarBarButtonItem.Id = 9
        Me.GuardarBarButtonItem.LargeGlyph = CType(resources.GetObject("GuardarBarButtonItem.LargeGlyph"), System.Drawing.Image)
        Me.GuardarBarButtonItem.Name = "GuardarBarButtonItem"
        Me.GuardarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'xFER130010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(766, 552)
        Me.Name = "xFER130010"
        Me.Text = "Configuración de Usuarios con Series y Sucursales Permitidas"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UsersGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UsersGroupControl.ResumeLayout(False)
        CType(Me.UsersListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeriesGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SeriesGroupControl.ResumeLayout(False)
        CType(Me.SeriesCheckedListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TodosSeriesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SucursalesGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SucursalesGroupControl.ResumeLayout(False)
        CType(Me.SucursalesCheckedListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TodosSucursalesCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UsersGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents UsersListBoxControl As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents SucursalesGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents SeriesGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GuardarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OpcionesRibbonPageCategory As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents OpcionesRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OpcionesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SelectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SucursalesCheckedListBoxControl As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents TodosSucursalesCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SeriesCheckedListBoxControl As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents TodosSeriesCheckEdit As DevExpress.XtraEditors.CheckEdit
End Class
