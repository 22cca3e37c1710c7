Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFER140010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFER140010))
        Me.OpcionesRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OpcionesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.UsersGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.UsersListBoxControl = New DevExpress.XtraEditors.ListBoxControl()
        Me.AgrupationGroupControl = New DevExpress.XtraEditors.GroupControl()
        Me.AgrupationCheckedListBoxControl = New DevExpress.XtraEditors.CheckedListBoxControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UsersGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UsersGroupControl.SuspendLayout()
        CType(Me.UsersListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AgrupationGroupControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AgrupationGroupControl.SuspendLayout()
        CType(Me.AgrupationCheckedListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OpcionesRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(606, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.AgrupationGroupControl)
        Me.ClientPanel.Controls.Add(Me.UsersGroupControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(606, 421)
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
        'OpcionesRibbonPage
        '
        Me.OpcionesRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OpcionesRibbonPageGroup})
        Me.OpcionesRibbonPage.Name = "OpcionesRibbonPage"
        Me.OpcionesRibbonPage.Text = "Opciones"
        '
        'OpcionesRibbonPageGroup
        '
        Me.OpcionesRibbonPageGroup.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.OpcionesRibbonPageGroup.Name = "OpcionesRibbonPageGroup"
        Me.OpcionesRibbonPageGroup.Text = "Opciones"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 9
        Me.SaveBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.InsertImage(My.Resources.Resources.Ribbon_Save_32x32, "Ribbon_Save_32x32", GetType(My.Resources.Resources), 0)
        Me.LargeImageCollection.Images.SetKeyName(0, "Ribbon_Save_32x32")
        '
        'UsersGroupControl
        '
        Me.UsersGroupControl.Controls.Add(Me.UsersListBoxControl)
        Me.UsersGroupControl.Location = New System.Drawing.Point(26, 19)
        Me.UsersGroupControl.Name = "UsersGroupControl"
        Me.UsersGroupControl.Size = New System.Drawing.Size(219, 378)
        Me.UsersGroupControl.TabIndex = 0
        Me.UsersGroupControl.Text = "Usuarios"
        '
        'UsersListBoxControl
        '
        Me.UsersListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UsersListBoxControl.Location = New System.Drawing.Point(2, 20)
        Me.UsersListBoxControl.Name = "UsersListBoxControl"
        Me.UsersListBoxControl.Size = New System.Drawing.Size(215, 356)
        Me.UsersListBoxControl.TabIndex = 1
        '
        'AgrupationGroupControl
        '
        Me.AgrupationGroupControl.Controls.Add(Me.AgrupationCheckedListBoxControl)
        Me.AgrupationGroupControl.Location = New System.Drawing.Point(264, 19)
        Me.AgrupationGroupControl.Name = "AgrupationGroupControl"
        Me.AgrupationGroupControl.Size = New System.Drawing.Size(314, 376)
        Me.AgrupationGroupControl.TabIndex = 1
        Me.AgrupationGroupControl.Text = "Agrupación"
        '
        'AgrupationCheckedListBoxControl
        '
        Me.AgrupationCheckedListBoxControl.CheckOnClick = True
        Me.AgrupationCheckedListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AgrupationCheckedListBoxControl.Location = New System.Drawing.Point(2, 20)
        Me.AgrupationCheckedListBoxControl.Name = "AgrupationCheckedListBoxControl"
        Me.AgrupationCheckedListBoxControl.Size = New System.Drawing.Size(310, 354)
        Me.AgrupationCheckedListBoxControl.TabIndex = 1
        '
        'xFER140010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 582)
        Me.DescripcionFormulario = "Formulario que permite hacer la asignación entre las agrupaciones hacia los usuar" & _
    "ios. Permite confiugrar los permisivos que tienen los usuarios para ver las agru" & _
    "paciones de los comprobantes."
        Me.FechaCreacionFormulario = New Date(2019, 5, 13, 7, 12, 55, 0)
        Me.KeyPreview = True
        Me.Name = "xFER140010"
        Me.ProgramadorAutor = "Ing. Carlos Ramírez"
        Me.Text = "xFER140010"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UsersGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UsersGroupControl.ResumeLayout(False)
        CType(Me.UsersListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AgrupationGroupControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AgrupationGroupControl.ResumeLayout(False)
        CType(Me.AgrupationCheckedListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpcionesRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OpcionesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents AgrupationGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents UsersGroupControl As DevExpress.XtraEditors.GroupControl
    Friend WithEvents AgrupationCheckedListBoxControl As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents UsersListBoxControl As DevExpress.XtraEditors.ListBoxControl
End Class
End Namespace
