<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC270010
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC270010))
        Me.LicenciaLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LicenciaLabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.FoliosDisponiblesLabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.FoliosSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DevolverBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        'RibbonControl.ExpandCollapseItem
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.DevolverBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(611, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.FoliosSpinEdit)
        Me.ClientPanel.Controls.Add(Me.FoliosDisponiblesLabelControl1)
        Me.ClientPanel.Controls.Add(Me.LicenciaLabelControl1)
        Me.ClientPanel.Controls.Add(Me.LabelControl3)
        Me.ClientPanel.Controls.Add(Me.LabelControl2)
        Me.ClientPanel.Controls.Add(Me.LicenciaLabelControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(611, 145)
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
        'LicenciaLabelControl
        '
        Me.LicenciaLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LicenciaLabelControl.Location = New System.Drawing.Point(30, 18)
        Me.LicenciaLabelControl.Name = "LicenciaLabelControl"
        Me.LicenciaLabelControl.Size = New System.Drawing.Size(56, 16)
        Me.LicenciaLabelControl.TabIndex = 0
        Me.LicenciaLabelControl.Text = "Licencia:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl2.Location = New System.Drawing.Point(30, 57)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(115, 16)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "Folios disponibles:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl3.Location = New System.Drawing.Point(30, 94)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(122, 16)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Folios a descargar:"
        '
        'LicenciaLabelControl1
        '
        Me.LicenciaLabelControl1.Location = New System.Drawing.Point(175, 18)
        Me.LicenciaLabelControl1.Name = "LicenciaLabelControl1"
        Me.LicenciaLabelControl1.Size = New System.Drawing.Size(74, 13)
        Me.LicenciaLabelControl1.TabIndex = 3
        Me.LicenciaLabelControl1.Text = "Sin Información"
        '
        'FoliosDisponiblesLabelControl1
        '
        Me.FoliosDisponiblesLabelControl1.Location = New System.Drawing.Point(175, 57)
        Me.FoliosDisponiblesLabelControl1.Name = "FoliosDisponiblesLabelControl1"
        Me.FoliosDisponiblesLabelControl1.Size = New System.Drawing.Size(74, 13)
        Me.FoliosDisponiblesLabelControl1.TabIndex = 4
        Me.FoliosDisponiblesLabelControl1.Text = "Sin Información"
        '
        'FoliosSpinEdit
        '
        Me.FoliosSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.FoliosSpinEdit.Location = New System.Drawing.Point(175, 94)
        Me.FoliosSpinEdit.MenuManager = Me.RibbonControl
        Me.FoliosSpinEdit.Name = "FoliosSpinEdit"
        Me.FoliosSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FoliosSpinEdit.Size = New System.Drawing.Size(100, 20)
        Me.FoliosSpinEdit.TabIndex = 5
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Principal"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.DevolverBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Operación"
        '
        'AgregarBarButtonItem
        '
        Me.AgregarBarButtonItem.Caption = "Descargar"
        Me.AgregarBarButtonItem.Id = 9
        Me.AgregarBarButtonItem.LargeImageIndex = 0
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        '
        'DevolverBarButtonItem
        '
        Me.DevolverBarButtonItem.Caption = "Devolver"
        Me.DevolverBarButtonItem.Id = 11
        Me.DevolverBarButtonItem.LargeImageIndex = 1
        Me.DevolverBarButtonItem.Name = "DevolverBarButtonItem"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(72, 72)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Symbol Down.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Symbol Up.png")
        '
        'xFEC270010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 307)
        Me.Name = "xFEC270010"
        Me.Text = "Descarga de Folios"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AgregarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents FoliosSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents FoliosDisponiblesLabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LicenciaLabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LicenciaLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DevolverBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
